Imports System.Reflection
Imports EvdeFen
Imports EvdeFen.Diagram
Imports EvdeFen.RgTreeViewNew
Imports EvdeFen.Toolkit

''' <summary>
''' The toolkit's rules that its controls' callers rest on: input, trees, grid, tabs and palettes.
''' </summary>
Public Class ToolkitReviewTests
    ''' <summary>
    ''' Reads a private instance field by name through reflection, so the tests can check the
    ''' toolkit's layout rectangles and inner controls; a misspelt name gives Nothing, and GetValue
    ''' then throws a NullReferenceException.
    ''' </summary>
    Private Shared Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>
    ''' What the control's own OnPaint puts on the screen.
    ''' </summary>
    Private Shared Function Painted(control As Control) As Bitmap
        ' The bitmap is sized to the control, so a control with zero width or height makes the
        ' Bitmap constructor throw; the clip rectangle covers the whole control.
        Dim shot As New Bitmap(control.Width, control.Height)
        Using gr = Graphics.FromImage(shot)
            CallHidden(control, "OnPaint", New PaintEventArgs(gr, New Rectangle(Point.Empty, control.Size)))
        End Using
        Return shot
    End Function

    Private Shared Function Filled(colour As Color) As Bitmap
        ' A single solid colour lets a test tell which of two images was drawn by reading one
        ' pixel.
        Dim picture As New Bitmap(16, 16)
        Using gr = Graphics.FromImage(picture)
            gr.Clear(colour)
        End Using
        Return picture
    End Function

    <Fact>
    Public Sub HeadersAndMenusRedrawWhatChanged()
        Using form As New Form With {.Size = New Size(400, 300)}
            Dim header As New RgEditHeader() With {.Dock = DockStyle.Top, .Height = 30, .ActiveOnly = True}
            header.ButtonAdd.Visible = True
            header.ButtonAdd.Image = Filled(Color.Red)
            header.ButtonAdd.ImageDisabled = Filled(Color.Blue)
            Shown(form, header)
            ' The hovered button shows its active image.
            Dim add = CType(Field(header, "rectSpecButtons"), Rectangle())(0)
            Dim centre As New Point(add.X + add.Width \ 2, add.Y + add.Height \ 2)
            CallHidden(header, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, centre.X, centre.Y, 0))
            Using shot = Painted(header)
                ' Red is the active image and blue the disabled one, so a red centre pixel shows
                ' the hover was taken up.
                Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(centre.X, centre.Y).ToArgb())
            End Using
            header.ButtonAdd.Visible = False
            ' Hiding the button must clear its rectangle, so no hit area is left behind.
            Assert.True(CType(Field(header, "rectSpecButtons"), Rectangle())(0).IsEmpty)
            Dim repaints = 0
            AddHandler header.Invalidated, Sub() repaints += 1
            ' A control docked to the top takes its width from the parent, so docking is undone
            ' first for the width change to count.
            header.Dock = DockStyle.None
            header.Width -= 40
            Assert.NotEqual(0, repaints)

            Dim tabs = Shown(form, New RgHTabControl())
            repaints = 0
            AddHandler tabs.Invalidated, Sub() repaints += 1
            tabs.RG_Style = EvdeFen.Enums.Style.Dark
            Assert.NotEqual(0, repaints)

            Dim split = Shown(form, New VSplitHeader() With {.Text = "Раздел", .Dock = DockStyle.Bottom, .Height = 28})
            Using before = Painted(split)
                split.TextIndent = 60
                Using after = Painted(split)
                    ' Row 14 runs through the middle of the 28-pixel header; moving the text 60
                    ' pixels in has to change at least one pixel of that row.
                    Assert.NotEqual(Enumerable.Range(0, split.Width).Select(Function(x) before.GetPixel(x, 14).ToArgb()),
                                    Enumerable.Range(0, split.Width).Select(Function(x) after.GetPixel(x, 14).ToArgb()))
                End Using
            End Using

            ' The default palette leaves separators to the base renderer, which draws their line.
            Dim menu = Shown(form, New RgMenuStrip())
            Dim file As New ToolStripMenuItem("Файл")
            menu.Items.Add(file)
            Dim separator As New ToolStripSeparator()
            file.DropDownItems.Add(separator)
            file.DropDownItems.Add("Открыть")
            ' Opening and closing the drop-down lays the separator out, giving it a width and
            ' height for the bitmap below.
            file.ShowDropDown()
            Pump()
            file.HideDropDown()
            Using shot As New Bitmap(separator.Width, separator.Height), gr = Graphics.FromImage(shot)
                ' The renderer draws into a fresh, fully transparent bitmap, so any pixel with
                ' alpha above zero shows a line was drawn.
                menu.Renderer.DrawSeparator(New ToolStripSeparatorRenderEventArgs(gr, separator, False))
                Assert.Contains(Enumerable.Range(0, shot.Width).SelectMany(Function(x) Enumerable.Range(0, shot.Height).Select(Function(y) shot.GetPixel(x, y).A)), Function(a) a > 0)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InputsClampCountAndTakeTheirState()
        Using form As New Form()
            Dim numeric = Shown(form, New RGNumericDownUpEx() With {.Minimum = 0, .Maximum = 100})
            ' Text above Maximum typed into the inner text box is taken as the value clamped to
            ' it: 500 becomes 100.
            CType(Field(numeric, "_txt_data"), TextBox).Text = "500"
            Assert.Equal(100, numeric.Value)

            Dim combo = Shown(form, New RgComboBox())
            ' A click on the text takes the focus and draws the frame.
            CallHidden(combo, "box_MouseClick", combo, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Using shot = Painted(combo)
                ' The top-edge pixel and the one two pixels below must differ, as they do once a
                ' frame is drawn around the focused box.
                Assert.NotEqual(shot.GetPixel(combo.Width \ 2, 0).ToArgb(), shot.GetPixel(combo.Width \ 2, 2).ToArgb())
            End Using
            ' Passing through Simple and back checks that the style set last is the one kept.
            combo.DropDownStyle = ComboBoxStyle.Simple
            combo.DropDownStyle = ComboBoxStyle.DropDownList
            Assert.Equal(ComboBoxStyle.DropDownList, combo.DropDownStyle)

            Dim check = Shown(form, New Rg_CheckBox())
            Dim changes = 0
            AddHandler check.CheckedChange, Sub() changes += 1
            ClickOn(check)
            Assert.Equal(1, changes)

            ' The pointer goes from the up arrow straight to the down arrow; the click steps down.
            Dim updown = Shown(form, New RGNumericDownUp() With {.Value = 5})
            ' These are the arrow areas the control hit-tests; each event below is aimed one pixel
            ' inside their top-left corners.
            Dim up = CType(Field(updown, "upRectagle"), Rectangle), down = CType(Field(updown, "downRectagle"), Rectangle)
            CallHidden(updown, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, up.X + 1, up.Y + 1, 0))
            CallHidden(updown, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, down.X + 1, down.Y + 1, 0))
            ' The down arrow, hovered last, takes the click, so the value steps from 5 to 4 rather
            ' than up to 6.
            CallHidden(updown, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, down.X + 1, down.Y + 1, 0))
            Assert.Equal(4D, updown.Value)
        End Using
        ' The low word 1 and the high word &H8000 shifted up sixteen bits combine to &H80000001,
        ' with no sign extension.
        Assert.Equal(New IntPtr(&H80000001L), USER32.PARAM.FromLowHighUnsigned(1, &H8000))
        ' An IntPtr of -1 has all bits set and reads back as the unsigned &HFFFFFFFF.
        Assert.Equal(&HFFFFFFFFUI, USER32.PARAM.ToUInt(New IntPtr(-1)))
        ' A combined Pressed and Focus state must resolve to a palette colour rather than fall
        ' back to red.
        Assert.NotEqual(Color.Red, New ButtonPalete_Dark().GetBackColor(EvdeFen.Enums.Style.Base, EvdeFen.Enums.State.Pressed Or EvdeFen.Enums.State.Focus))
        Assert.NotEqual(Color.Red, New ButtonPalete_Dark().GetBorderColor(EvdeFen.Enums.Style.Base, EvdeFen.Enums.State.Pressed Or EvdeFen.Enums.State.Focus))
    End Sub

    <Fact>
    Public Sub DisposedControlsLeaveThePaletteEvent()
        Dim controls As New List(Of ComponentModel.IComponent) From {New RgHTabControl(), New RgLabel(), New RgTextBox(), New RgImageSlider(), New RgLinkLabel()}
        For Each control In controls
            control.Dispose()
        Next
        ' Visual Basic keeps a shared event's handlers in a field named after the event plus
        ' Event; it is Nothing while no handler is attached, which the If below turns into an
        ' empty array.
        Dim palette = CType(GetType(RgManager).GetField("GlobalPaleteChangedEvent", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), [Delegate])
        ' No handler left on the shared event may belong to a disposed control.
        Assert.Empty(If(palette?.GetInvocationList(), {}).Where(Function(handler) controls.Contains(TryCast(handler.Target, ComponentModel.IComponent))))
    End Sub

    <Fact>
    Public Sub IconFontsOutliveADisposedManager()
        Using manager As New RgManager()
        End Using
        ' The family asked for in lower case comes back as "Ionicons", and drawing a glyph with it
        ' must still work after the manager was disposed.
        Using bmp As New Bitmap(40, 40), gr = Graphics.FromImage(bmp), font = RgManager.GetFont("ionicons", 16)
            gr.DrawString(ChrW(&HF100), font, Brushes.Black, 0, 0)
            Assert.Equal("Ionicons", font.FontFamily.Name)
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewNewSelectsSortsAndAddsByRow()
        Using form As New Form()
            Dim tree = Shown(form, New TreeViewNew() With {.Dock = DockStyle.Fill, .CheckedMode = True, .MultiSelect = True})
            tree.DataSource = New DS_TreeView().Tables("NodeItem")
            ' Three rows with no parent are added in the order В, Б, А; Sort(0) has to put А at
            ' draw index 0.
            tree.AddNode(1, 0, 0, "В")
            tree.AddNode(2, 0, 1, "Б")
            tree.AddNode(3, 0, 2, "А")
            tree.Sort(0)
            Assert.Equal("А", tree.GetNode(0)("caption"))

            ' A hidden row under a collapsed top-level row is shown and selected.
            tree.AddNode(4, 3, 0, "А1")
            ' Collapsing row 3 and rebuilding the draw buffer leaves row 4 undrawn before it is
            ' selected.
            tree.DataSource.Select("id=3")(0)("expand") = False
            tree.CreateBuffer()
            tree.SelectNode = tree.DataSource.Select("id=4")(0)
            Assert.Equal(4, tree.SelectNode("id"))

            ' A child takes its place among its siblings, and the selection stays on its row.
            Dim child = tree.AddNode(3, "А2")
            ' Row 3 already has А1 at position 0, so the new child А2 goes to position 1.
            Assert.Equal(1, tree.DataSource.Select("id=" & child)(0)("position"))
            tree.SelectNode = tree.DataSource.Select("id=2")(0)
            tree.AddNode(5, 0, -1, "Я")
            Assert.Equal(2, tree.SelectNode("id"))

            ' Multi-selected rows stay selected through a sort; empty space adds none.
            tree.MultiSelectedIdList.Clear()
            ' After a descending sort SelectedNodes must still resolve to ids 1 and 2, ordered
            ' here for the comparison.
            tree.MultiSelectedIdList.AddRange({tree.GetDrawIndex(1), tree.GetDrawIndex(2)})
            tree.Sort(0, isDesk:=True)
            Assert.Equal({1, 2}, tree.SelectedNodes.Select(Function(r) CInt(r("id"))).OrderBy(Function(i) i))
            ' With Ctrl held, a click two pixels above the bottom edge lands below the last row;
            ' Ctrl is released afterwards so later clicks are not additive.
            CallHidden(tree, "OnKeyDown", New KeyEventArgs(Keys.ControlKey))
            CallHidden(tree, "myMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, tree.Height - 2, 0))
            Assert.DoesNotContain(-1, tree.MultiSelectedIdList)
            CallHidden(tree, "OnKeyUp", New KeyEventArgs(Keys.ControlKey))

            ' A row with no checked value is checked by a click on its box.
            Dim row = tree.GetNode(0)
            row("checked") = DBNull.Value
            tree.CreateBuffer()
            ' CreateBuffer has just rebuilt drawNodes, so the check box rectangle read here
            ' matches the DBNull row.
            Dim box = CType(Field(tree, "drawNodes"), Dictionary(Of Rectangle, NodeDrawItem)).Values(0).CheckedRectagle
            ' With the multi-selection cleared, the next click is a plain one on the first drawn
            ' row's box and must set checked to True.
            tree.MultiSelectedIdList.Clear()
            CallHidden(tree, "myMouseDown", New MouseEventArgs(MouseButtons.Left, 1, box.X + box.Width \ 2, box.Y + box.Height \ 2, 0))
            Assert.Equal(True, row("checked"))

            ' With no table the rows are gone.
            tree.DataSource = Nothing
            Assert.Null(tree.GetNode(0))
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewMovesFirstChildBeforeItsParentWithUnnamedNodes()
        Using form As New Form()
            Dim tree = Shown(form, New RgTreeView() With {.Dock = DockStyle.Fill})
            ' Nodes are added by text alone, with no key, so the move below cannot rely on node
            ' names.
            Dim group = tree.Nodes.Add("Группа")
            group.Nodes.Add("Лист")
            Dim parent = group.Nodes.Add("Родитель")
            Dim child = parent.Nodes.Add("Ребёнок")
            group.Nodes.Add("После")
            tree.ExpandAll()

            Dim upEnabled As New List(Of Boolean)
            AddHandler tree.ButtonUpEnabledChange, Sub(s, e) upEnabled.Add(e.Enabled)
            ' The parent has Лист before it, so selecting it raises ButtonUpEnabledChange exactly
            ' once, with True.
            tree.SelectedNode = parent
            Assert.Equal({True}, upEnabled)

            tree.SelectedNode = child
            ' The first child leaves its parent and lands just before it among the group's nodes.
            tree.SelectNodeMove(EvdeFen.Enums.MoveDirect.up)
            Assert.Equal({"Лист", "Ребёнок", "Родитель", "После"}, group.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

        End Using
    End Sub

    <Fact>
    Public Sub GridPaintsNullChecksAndDropPastLastRow()
        Using form As New Form()
            Dim grid = Shown(form, New RgDataGridView() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False})
            grid.Columns.Add(New RG_DataGridViewCheckBoxColumn())
            grid.Rows.Add(DBNull.Value)
            ' With no new-row line Rows.Count is 1, so the drop index is one past the last row;
            ' the test passes when this and painting a DBNull check cell finish without an
            ' exception.
            grid.SetInputDrop(grid.Rows.Count)
            Using bmp As New Bitmap(grid.Width, grid.Height)
                grid.DrawToBitmap(bmp, New Rectangle(Point.Empty, grid.Size))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TabHeaderFitsCaptionBesideCloseButtonAndCollapses()
        Using form As New Form()
            Dim header = Shown(form, New RgTabHeader() With {.Dock = DockStyle.Top, .Height = 30})
            Dim tab As New TabButton() With {.Caption = "Кузов", .ButtonClose = True}
            header.Tabs = {tab}
            header.Refresh()
            Assert.Null(tab.DiasplayCaption)
            ' Undocking lets the width reach 0, and OnResize at that width must finish without an
            ' exception.
            header.Dock = DockStyle.None
            header.Width = 0
            CallHidden(header, "OnResize", EventArgs.Empty)
        End Using
    End Sub

    <Fact>
    Public Sub SliderKeepsImagesOfTheSameListAndGraphTakesOneValue()
        Using form As New Form()
            Dim slider = Shown(form, New RgImageSlider() With {.Size = New Size(400, 120)})
            Dim images As New List(Of Image) From {New Bitmap(30, 20)}
            slider.Rg_ImageList = images
            images.Add(New Bitmap(30, 20))
            ' The same list object is assigned again after an image was added; both images must be
            ' kept.
            slider.Rg_ImageList = images
            Assert.Equal(2, slider.Rg_ImageList.Count)

            Dim graph = Shown(form, New Lines_Graphis() With {.Size = New Size(200, 100)})
            graph.SetData({5.0})
            Dim box = CType(Field(graph, "_pn_box"), Control)
            Using bmp As New Bitmap(200, 100), gr = Graphics.FromImage(bmp)
                ' One value gives the graph a single point; the panel's paint handler must finish
                ' with it.
                CallHidden(graph, "pn_box_Paint", box, New PaintEventArgs(gr, New Rectangle(0, 0, 200, 100)))
            End Using
        End Using
    End Sub
End Class
