Imports EvdeFen.Diagram
Imports EvdeFen.RgTreeViewNew

''' <summary>
''' Пример набора элементов EvdeFen: каждый элемент на одном окне, по вкладкам, с небольшими данными.
''' </summary>
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' The palette menu items change this manager's PaleteType and BaseSelectedColor.
    ''' </summary>
    Private ReadOnly manager As New RgManager()

    Public Sub New()
        Text = "EvdeFen: пример"
        Size = New Size(960, 640)

        Dim menu As New RgMenuStrip()
        Dim palette As New ToolStripMenuItem("Палитра")
        palette.DropDownItems.Add("TalleDor", Nothing, Sub() manager.PaleteType = EvdeFen.Enums.PaleteType.TalleDor)
        palette.DropDownItems.Add("Dark", Nothing, Sub() manager.PaleteType = EvdeFen.Enums.PaleteType.Dark)
        ' Four colours to choose from. SelectColor passes the chosen one in e.Color, which becomes
        ' the base selection colour.
        Dim colours As New RgColorStripMenuItem() With {.ToolTipText = "Цвет выделения", .ColorItems = {Color.Orange, Color.SteelBlue, Color.SeaGreen, Color.Crimson}}
        AddHandler colours.SelectColor, Sub(s, e) manager.BaseSelectedColor = e.Color
        palette.DropDownItems.Add(colours)
        menu.Items.Add(palette)

        Dim tools As New RgToolStrip()
        tools.Items.Add("Новый")
        tools.Items.Add("Открыть")
        Dim status As New RgStatusStrip()
        status.Items.Add(New ToolStripStatusLabel("Готово"))

        Dim tabs As New RgTabControl() With {.Dock = DockStyle.Fill}
        ' Indices 0–3 are the first four pages added next, so only the fifth page can show a
        ' closer. The list must follow the order of that AddRange.
        tabs.NoClosetTabs.AddRange({0, 1, 2, 3})
        tabs.TabPages.AddRange({InputsPage(), PanelsPage(), DataPage(), PicturesPage(), New TabPage("Закрываемая")})

        ' The Fill-docked tabs are first in the collection and are therefore laid out last, taking
        ' whatever space the strips leave.
        Controls.AddRange({tabs, tools, menu, status})
        MainMenuStrip = menu
    End Sub

    ''' <summary>
    ''' Fills the page with a scrolling flow panel with 8 px padding. Callers add their controls to
    ''' the returned panel.
    ''' </summary>
    Private Function Flow(page As TabPage) As FlowLayoutPanel
        Dim panel As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .Padding = New Padding(8), .AutoScroll = True}
        page.Controls.Add(panel)
        Return panel
    End Function

    Private Function InputsPage() As TabPage
        Dim page As New TabPage("Кнопки и ввод")
        Dim panel = Flow(page)
        Dim context As New RgContextMenu()
        context.Items.AddRange({New ToolStripMenuItem("Копировать"), New ToolStripMenuItem("Вставить")})
        ' The split button opens the same context menu instance that is later attached to the
        ' panel, so both show one menu.
        Dim imageButton As New RGImageButton() With {.RG_Text = "Меню", .RG_GlifFontName = "FontAwesome", .RG_GlifCharUtf8 = "F0C9", .RG_IsSplitButton = True, .RG_ContextMenu = context, .Size = New Size(90, 60)}
        Dim combo As New RgComboBox() With {.Width = 160}
        combo.Items.AddRange({"Седан", "Хэтчбек", "Универсал"})
        combo.SelectedIndex = 0
        Dim list As New RGListBox() With {.Size = New Size(160, 80), .BorderStyle = BorderStyle.FixedSingle}
        list.Items.AddRange({"Toyota", "Лада", "Volvo"})
        Dim complete As New AutoComplitTextBox() With {.Width = 200, .Placeholder = "Марка..."}
        complete.Items.AddRange({"Toyota", "Tesla", "Лада", "Volvo"})
        panel.Controls.AddRange({
            New RgButton() With {.Text = "Кнопка", .Size = New Size(90, 30)},
            imageButton,
            New Rg_CheckBox() With {.Text = "Флажок", .Checked = True, .Size = New Size(100, 24)},
            New RG_RadioButton() With {.Text = "Первый", .Checked = True, .Size = New Size(100, 24)},
            New RG_RadioButton() With {.Text = "Второй", .Size = New Size(100, 24)},
            New RgLabel() With {.Text = "Метка", .BorderStyle = BorderStyle.FixedSingle, .Size = New Size(100, 24)},
            New RgLinkLabel() With {.Text = "Ссылка", .Size = New Size(100, 24)},
            New RgTextBox() With {.Placeholder = "Введите текст", .Width = 160, .BorderStyle = BorderStyle.FixedSingle},
            New RgNumericTextBox() With {.DecimalPlaces = 2, .Width = 100, .BorderStyle = BorderStyle.FixedSingle},
            complete, combo, list,
            New RGNumericDownUp() With {.Value = 5},
            New RGNumericDownUpEx() With {.Size = New Size(120, 28)}})
        ' The panel's right-click menu shares its items with the image button's split part.
        panel.ContextMenuStrip = context
        Return page
    End Function

    Private Function PanelsPage() As TabPage
        Dim page As New TabPage("Панели")
        ' hTabs comes later in the page's collection, so it is docked first and keeps its 150 px
        ' at the bottom. The split container fills the rest.
        Dim split As New RGSplitContainer() With {.Dock = DockStyle.Fill}
        Dim header As New VSplitHeader() With {.Text = "Заголовок раздела", .Dock = DockStyle.Top, .Height = 28, .ShowButton = True}
        Dim editHeader As New RgEditHeader() With {.Caption = "Заголовок с кнопками", .Dock = DockStyle.Top, .Height = 28}
        Dim tabHeader As New RgTabHeader() With {.Dock = DockStyle.Top, .Height = 30,
            .Tabs = {New TabButton() With {.Caption = "Первая"}, New TabButton() With {.Caption = "Вторая"}, New TabButton() With {.Caption = "Третья"}}}
        Dim transparent As New RgPanelTransporent() With {.Dock = DockStyle.Fill}
        transparent.Controls.Add(New RgLabel() With {.Text = "Прозрачная панель", .AutoSize = True, .Location = New Point(10, 10)})
        ' The header comes later in the collection, so it takes the top of Panel1 and the dark
        ' panel fills below it. Panel2 likewise stacks editHeader above tabHeader, with the
        ' transparent panel filling below.
        split.Panel1.Controls.AddRange({New RgPanel() With {.Dock = DockStyle.Fill, .Style = EvdeFen.Enums.Style.Dark, .BorderWidthRg = 1}, header})
        split.Panel2.Controls.AddRange({transparent, tabHeader, editHeader})
        Dim hTabs As New RgHTabControl() With {.Dock = DockStyle.Bottom, .Height = 150}
        hTabs.TabPages.AddRange({New TabPage("Общие"), New TabPage("Дополнительно")})
        page.Controls.AddRange({split, hTabs})
        Return page
    End Function

    Private Function DataPage() As TabPage
        Dim page As New TabPage("Данные")
        Dim grid As New RgDataGridView() With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.FixedSingle}
        grid.Columns.AddRange({New RG_DataGridViewTextBoxColumn() With {.HeaderText = "Модель", .Name = "model"},
                               New RG_DataGridViewCheckBoxColumn() With {.HeaderText = "В наличии", .Name = "ready"}})
        grid.Rows.Add("Corolla", True)
        grid.Rows.Add("Vesta", False)

        Dim tree As New RgTreeView() With {.Dock = DockStyle.Left, .Width = 200}
        Dim root = tree.Nodes.Add("Марки")
        root.Nodes.Add("Toyota")
        root.Nodes.Add("Лада")
        root.Expand()

        Dim nodes As New DS_TreeView()
        Dim treeNew As New TreeViewNew() With {.Dock = DockStyle.Right, .Width = 220, .EditableLabel = True, .CheckedMode = True}
        ' The tree's DataSource is the NodeItem table of a new DS_TreeView, and the AddNode calls
        ' follow after it.
        treeNew.DataSource = nodes.Tables("NodeItem")
        treeNew.AddNode(1, 0, 0, "Кузов", False)
        treeNew.AddNode(2, 1, 0, "Двери", False)
        treeNew.AddNode(3, 1, 1, "Капот", False)
        treeNew.AddNode(4, 0, 1, "Двигатель")

        Dim rich As New RgRichTextBox() With {.Dock = DockStyle.Bottom, .Height = 140, .Text = "Выделите текст и нажмите кнопку или Ctrl+B"}
        Dim richTools As New RgRichToolStrip() With {.Dock = DockStyle.Bottom}
        ' Each tuple pairs a formatting action with a button caption. Assigning the strip to
        ' RG_ToolBox links it to the editor.
        For Each button In {(RichBox.ButtonType.Bold, "Ж"), (RichBox.ButtonType.Italic, "К"), (RichBox.ButtonType.Underline, "Ч"),
                            (RichBox.ButtonType.Strikeout, "З"), (RichBox.ButtonType.HAlignmentCentr, "По центру"), (RichBox.ButtonType.Bullet, "Список")}
            richTools.Items.Add(New RgRichToolButton() With {.ButtonType = button.Item1, .Text = button.Item2})
        Next
        rich.RG_ToolBox = richTools
        ' Docking runs from the end of the collection: the editor and its strip take the bottom,
        ' the two trees take the sides, and the grid fills the middle.
        page.Controls.AddRange({grid, tree, treeNew, richTools, rich})
        Return page
    End Function

    Private Function PicturesPage() As TabPage
        Dim page As New TabPage("Изображения")
        Dim pictures As New List(Of Image)
        For Each colour In {Color.SteelBlue, Color.SeaGreen, Color.Goldenrod}
            ' Each bitmap is 320×200 with a 100 px circle centred on it: (320-100)/2=110 and
            ' (200-100)/2=50.
            Dim picture As New Bitmap(320, 200)
            Using gr = Graphics.FromImage(picture)
                gr.Clear(colour)
                gr.FillEllipse(Brushes.WhiteSmoke, 110, 50, 100, 100)
            End Using
            pictures.Add(picture)
        Next
        Dim slider As New RgImageSlider() With {.Dock = DockStyle.Fill, .Rg_ImageList = pictures}
        Dim graph As New Lines_Graphis() With {.Dock = DockStyle.Bottom, .Height = 200}
        ' The graph is docked at the bottom and comes after the slider in the collection, so it is
        ' laid out first and the slider fills the rest.
        graph.SetData({3, 5, 4, 8, 6, 9})
        page.Controls.AddRange({slider, graph})
        Return page
    End Function
End Class
