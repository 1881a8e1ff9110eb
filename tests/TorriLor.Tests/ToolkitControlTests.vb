Imports System.Reflection
Imports EvdeFen
Imports EvdeFen.Diagram
Imports EvdeFen.RgTreeViewNew
Imports EvdeFen.Toolkit

''' <summary>
''' The toolkit's controls with rules of their own, each on a shown form as the example holds it.
''' </summary>
Public Class ToolkitControlTests
    <Fact>
    Public Sub NumericTextBoxAcceptsDigitsAndOneSeparator()
        Using form As New Form()
            Dim box = Shown(form, New RgNumericTextBox() With {.DecimalPlaces = 2})
            Dim separator = box.decimalSeparator
            Dim typed As New List(Of Boolean)
            ' The keys are "1", "a" and the separator twice; only the letter is held back, and
            ' both separators pass this check.
            For Each ch In "1a" & separator & separator
                Dim press As New KeyPressEventArgs(ch)
                CallHidden(box, "OnKeyPress", press)
                typed.Add(Not press.Handled)
            Next
            Assert.Equal({True, False, True, True}, typed)
            ' With two decimal places, "3" separator "14159" is kept as 3 separator 14, and text
            ' that is not a number becomes 0 separator 00.
            box.Text = "3" & separator & "14159"
            Assert.Equal("3" & separator & "14", box.Text)
            box.Text = "не число"
            Assert.Equal("0" & separator & "00", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NumericTextBoxKeepsTypedDigitsInOrder()
        Using form As New Form()
            Dim box = Shown(form, New RgNumericTextBox() With {.DecimalPlaces = 2})
            ' Focus and SelectAll come first, so the typed digits replace the whole content; they
            ' must land in typed order, with two zero decimals added.
            box.Focus()
            box.SelectAll()
            For Each ch In "123"
                CallHidden(box, "WndProc", Message.Create(box.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero))
            Next
            Assert.Equal("123" & box.decimalSeparator & "00", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AutoCompleteMarksCompletionAndSuggests()
        Using form As New Form()
            Dim complete = Shown(form, New AutoComplitTextBox() With {.Width = 200})
            complete.Items.AddRange({"Toyota", "Tesla", "Лада", "Volvo 240"})
            ' "to" is only a start, so nothing is complete; " TOYOTA " counts as complete despite
            ' case and outer spaces; empty text gives none.
            complete.Text = "to"
            Assert.Equal(AutoComplitTextBox.CompliteEnum.noComplite, complete.Complitestatus)
            complete.Text = " TOYOTA "
            Assert.Equal(AutoComplitTextBox.CompliteEnum.complite, complete.Complitestatus)
            complete.Text = ""
            Assert.Equal(AutoComplitTextBox.CompliteEnum.none, complete.Complitestatus)

            complete.Text = "t"
            ' The inner text box is read from the private _txt field and passed as sender, as its
            ' KeyUp event would pass it.
            Dim txt = GetType(AutoComplitTextBox).GetField("_txt", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(complete)
            CallHidden(complete, "txt_KeyUp", txt, New KeyEventArgs(Keys.T))
            Dim box = DirectCast(GetType(AutoComplitTextBox).GetField("_box", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(complete), ListBox)
            ' "t" lists Tesla then Toyota, not in the order added, and leaves out Лада and Volvo
            ' 240.
            Assert.Equal({"Tesla", "Toyota"}, box.Items.Cast(Of String)())
            ' The text "x240" with the 0 key leaves only "Volvo 240" in the list.
            complete.Text = "x240"
            CallHidden(complete, "txt_KeyUp", txt, New KeyEventArgs(Keys.D0))
            Assert.Equal({"Volvo 240"}, box.Items.Cast(Of String)())

            ' Down then Enter in the text box takes the second suggestion and closes the list.
            Dim dropDown = DirectCast(GetType(AutoComplitTextBox).GetField("dropDown", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(complete), ToolStripDropDown)
            complete.Text = "t"
            ' After "t" the list is Tesla then Toyota, so Down reaches Toyota at index 1.
            CallHidden(complete, "txt_KeyUp", txt, New KeyEventArgs(Keys.T))
            CallHidden(complete, "txt_KeyUp", txt, New KeyEventArgs(Keys.Down))
            CallHidden(complete, "txt_KeyUp", txt, New KeyEventArgs(Keys.Enter))
            Assert.Equal("Toyota", complete.Text)
            Assert.False(dropDown.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewMovesSelectedNode()
        Using form As New Form()
            Dim tree = Shown(form, New RgTreeView() With {.Dock = DockStyle.Fill})
            ' A root with children A, B and C; B, at index 1, is selected below.
            Dim root = tree.Nodes.Add("Марки")
            For Each caption In {"A", "B", "C"}
                root.Nodes.Add(caption)
            Next
            root.Expand()
            Dim moved As TreeNode = Nothing
            ' NodeMoved hands over the moved node, which is kept in moved.
            AddHandler tree.NodeMoved, Sub(s, e) moved = e.node
            tree.SelectedNode = root.Nodes(1)
            ' Moving B up swaps it with A and reports B; moving it down puts it back between A and
            ' C.
            tree.SelectNodeMove(EvdeFen.Enums.MoveDirect.up)
            Assert.Equal({"B", "A", "C"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal("B", moved.Text)
            tree.SelectNodeMove(EvdeFen.Enums.MoveDirect.down)
            Assert.Equal({"A", "B", "C"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ImageSliderTakesPicturesBeforeLayoutAndClampsIndex()
        Using form As New Form()
            Dim slider As New RgImageSlider()
            ' The pictures are given before the size is set and before the slider is shown.
            slider.Rg_ImageList = New List(Of Image) From {New Bitmap(30, 20), New Bitmap(30, 20), New Bitmap(30, 20)}
            slider.Size = New Size(400, 120)
            Shown(form, slider)
            ' With three pictures the index is clamped: 9 becomes 2, the last one, and -3 becomes
            ' 0.
            slider.CurrentImageIndex = 9
            Assert.Equal(2, slider.CurrentImageIndex)
            slider.CurrentImageIndex = -3
            Assert.Equal(0, slider.CurrentImageIndex)
            ' SelectImage must return the very Image object at the current index.
            Assert.Same(slider.Rg_ImageList(0), slider.SelectImage())
        End Using
    End Sub

    <Fact>
    Public Sub TransparentPanelShowsAtZeroSize()
        Using form As New Form()
            Dim panel = Shown(form, New RgPanelTransporent() With {.Size = New Size(100, 50)})
            ' The height goes to 0 first, then a new size is set; the panel must take 120 by 60
            ' once messages are handled.
            panel.Height = 0
            panel.Size = New Size(120, 60)
            Application.DoEvents()
            Assert.Equal(New Size(120, 60), panel.Size)
        End Using
    End Sub

    <Fact>
    Public Sub HeaderButtonCollapses()
        Using form As New Form()
            Dim header = Shown(form, New VSplitHeader() With {.Text = "Раздел", .ShowButton = True, .Dock = DockStyle.Top, .Height = 28})
            Dim states As New List(Of Boolean)
            ' Each CollapseChange event's Value is kept, in order.
            AddHandler header.CollapseChange, Sub(s, e) states.Add(e.Value)
            header.Refresh()
            ' The private buttonRectangle is read after Refresh painted the header, and the click
            ' goes to its centre.
            Dim button = DirectCast(GetType(VSplitHeader).GetField("buttonRectangle", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(header), Rectangle)
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, button.X + button.Width \ 2, button.Y + button.Height \ 2, 0)
            ' Two mouse-ups on the button toggle the state: the first reports True, the second
            ' False.
            CallHidden(header, "OnMouseUp", click)
            CallHidden(header, "OnMouseUp", click)
            Assert.Equal({True, False}, states)
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewNewChecksChildrenAndKeepsCaptionOnBlankEdit()
        Using form As New Form()
            Dim tree = Shown(form, New TreeViewNew() With {.Dock = DockStyle.Fill, .CheckedMode = True, .EditableLabel = True})
            ' The tree works on the NodeItem table of a new DS_TreeView data set.
            tree.DataSource = New DS_TreeView().Tables("NodeItem")
            tree.AddNode(1, 0, 0, "Кузов", False)
            tree.AddNode(2, 1, 0, "Двери", False)
            tree.AddNode(3, 2, 0, "Ручки")
            Dim body = tree.DataSource.Select("id=1")(0)
            ' Checking the children of row 1 leaves row 1 itself unchecked and checks rows 2 and
            ' 3, listed by id.
            tree.SetCheckedChildren(body, True)
            Assert.Equal({False, True, True}, tree.DataSource.Select("", "id").Select(Function(r) CBool(r("checked"))))

            tree.SelectIndex = 0
            ' Editing uses the txt_label text box; a label of only spaces is ended, and the
            ' caption "Кузов" must stay.
            tree.StartEditLabel()
            Dim label = Find(Of TextBox)(tree, "txt_label")
            label.Text = "  "
            CallHidden(tree, "EndEditLabel")
            Assert.Equal("Кузов", body("caption"))
        End Using
    End Sub

    <Fact>
    Public Sub ColourSwatchesShowAndSelectInDropDown()
        Using form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
            Dim palette As New ToolStripMenuItem("Палитра")
            ' Four swatches; SeaGreen is at index 2, the third, which the clicks below aim at.
            Dim colours As New RgColorStripMenuItem() With {.ColorItems = {Color.Orange, Color.SteelBlue, Color.SeaGreen, Color.Crimson}}
            palette.DropDownItems.Add("TalleDor")
            palette.DropDownItems.Add(colours)
            Dim menu = Shown(form, New RgMenuStrip())
            menu.Items.Add(palette)
            Dim selected As New List(Of Integer)
            AddHandler colours.SelectColor, Sub(s, e) selected.Add(e.Index)
            palette.ShowDropDown()
            Pump()

            ' The third swatch's centre, 44 px into the item plus a step of 20 for each swatch before it.
            Dim inStrip = colours.Bounds.Location + New Size(44 + 2 * 20, colours.Height \ 2)
            ' Bounds are in the drop-down's coordinates: the third swatch's centre is Bounds.X +
            ' 84 across and half the item's height down, then turned into a screen point.
            Dim onScreen = palette.DropDown.PointToScreen(inStrip)
            ' The screen pixel there must be SeaGreen, so the swatch is drawn where the step of 20
            ' puts it.
            Assert.Equal(Color.SeaGreen.ToArgb(), ScreenColour(onScreen))

            ' Mono's drop-down hands its item the pointer in the strip's coordinates.
            Cursor.Position = onScreen
            ' The cursor is moved there too; then a move and a left press are sent to the
            ' drop-down at the strip point.
            CallHidden(palette.DropDown, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, inStrip.X, inStrip.Y, 0))
            CallHidden(palette.DropDown, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, inStrip.X, inStrip.Y, 0))
            palette.HideDropDown()
            ' Exactly one SelectColor event, with index 2, is expected.
            Assert.Equal({2}, selected)
        End Using
    End Sub

    <Fact>
    Public Sub GraphColoursTrendByAngle()
        Using graph As New Lines_Graphis()
            ' The angles map to colours by trend: -30 Crimson, -10 OrangeRed, -5 and 5 Gray, 10
            ' LimeGreen and 20 Green.
            Assert.Equal({Color.Crimson, Color.OrangeRed, Color.Gray, Color.Gray, Color.LimeGreen, Color.Green},
                         {-30.0, -10.0, -5.0, 5.0, 10.0, 20.0}.Select(Function(a) graph.GetColorFromTrendAngle(a)))
        End Using
    End Sub
End Class
