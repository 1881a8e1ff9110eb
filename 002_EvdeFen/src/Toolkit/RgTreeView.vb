' Provides an owner-drawn tree control that paints every node itself and lets a node be moved up
' or down, either by code or by drag and drop. Each node gets an expand glyph, a folder or page
' icon, an optional checkbox, an optional ImageList image, a selection background and its text,
' all colored from the shared RgManager palette. The constructor turns on full owner drawing and
' subscribes SetRgStyle to palette changes, so a palette or RG_Style change recolors the control
' and repaints it. OnDrawNode lays the elements out from left to right and hands each rectangle to
' a Draw helper. Selection, expand and collapse raise events that say whether move buttons should
' be enabled, and SelectNodeMove and OnDragDrop raise NodeMoved after a move.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Toolkit

  <ToolboxBitmap(GetType(RgTreeView), "EvdeFen.RgTreeView.bmp")>
  Public Class RgTreeView
    Inherits TreeView

#Region "TREEVIEW.WARNING"

    ' Il TreeView di .NET, soprattutto se personalizzato è molto lento e se si deve gestire un numero maggiore di 1000 nodi si raccomanda di utilizzare un 
    ' controllo non basato su TreeView di Microsoft.

    ' VEDI EvdeFen.RgSelector.VB

#End Region

    ''' <summary>
    ''' Carries whether a move button should be enabled; OnAfterSelect, OnAfterExpand and
    ''' OnAfterCollapse create it.
    ''' </summary>
    Public Class ButtonMoveEnabled_EventArgm
      Inherits EventArgs
      Public Property Enabled As Boolean
      Public Sub New(ByVal enabled As Boolean)
        Me.Enabled = enabled
      End Sub
    End Class

    ''' <summary>
    ''' Carries the node that was just repositioned, by SelectNodeMove or by a drop.
    ''' </summary>
    Public Class NodeMoved_EventArgm
      Inherits EventArgs
      Public Property node As TreeNode
      Public Sub New(ByVal node As TreeNode)
        Me.node = node
      End Sub
    End Class

    ''' <summary>
    ''' Up state is raised only on selection, while Down state is also raised on expand and
    ''' collapse, because those change which node follows as the next visible one.
    ''' </summary>
    Public Event ButtonUpEnabledChange As EventHandler(Of ButtonMoveEnabled_EventArgm)
    Public Event ButtonDownEnabledChange As EventHandler(Of ButtonMoveEnabled_EventArgm)
    Public Event NodeMoved As EventHandler(Of NodeMoved_EventArgm)

#Region "PROPERTIES"

    ''' <summary>
    ''' Style key passed to every palette lookup in SetRgStyle and the Draw helpers.
    ''' </summary>
    Private _style As Enums.Style = Enums.Style.Base
    Private _backColor As Color = SystemColors.Control
    Private _mousePosition As Point
    ''' <summary>
    ''' The image setters below ignore Nothing, so these fields keep their last image for
    ''' DrawIconNode to draw.
    ''' </summary>
    Private _imageGroupClose As Image = My.Resources.FolderClosed_16x
    Private _imageGroupOpen As Image = My.Resources.FolderOpened_16x
    Private _imageNoGroup As Image = My.Resources.PageContent_16x

    ''' <summary>
    ''' Pixel sizes used by OnDrawNode; each element drawn there is followed by a further 2 px gap.
    ''' </summary>
    Private Const SIZE_SPLIT As Integer = 12
    Private Const SIZE_ICON As Integer = 16
    Private Const SIZE_CHECK As Integer = 12
    Private Const SIZE_IMAGE As Integer = 16

    <Category("RG")>
    Public Property RG_Style As Enums.Style
      Get
        Return _style
      End Get
      Set(value As Enums.Style)
        ' Repaints only on a real change; SetRgStyle recomputes the background for the new style.
        If _style <> value Then
          _style = value
          SetRgStyle(Nothing, Nothing)
        End If
      End Set
    End Property

    <Category("RG")>
    Public Property RG_ImageGroupClose As Image
      Get
        Return _imageGroupClose
      End Get
      Set(value As Image)
        ' A Nothing value is ignored and the previous image kept; Invalidate makes the new image
        ' show on the next paint.
        If value IsNot Nothing Then
          _imageGroupClose = value
          Invalidate()
        End If
      End Set
    End Property

    <Category("RG")>
    Public Property RG_ImageGroupOpen As Image
      Get
        Return _imageGroupOpen
      End Get
      Set(value As Image)
        If value IsNot Nothing Then
          _imageGroupOpen = value
          Invalidate()
        End If
      End Set
    End Property

    <Category("RG")>
    Public Property RG_ImageNoGroup As Image
      Get
        Return _imageNoGroup
      End Get
      Set(value As Image)
        If value IsNot Nothing Then
          _imageNoGroup = value
          Invalidate()
        End If
      End Set
    End Property

#End Region

    Public Sub New()
      ' Double buffering limits flicker, because with OwnerDrawAll OnDrawNode paints each node
      ' completely.
      SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
      DrawMode = TreeViewDrawMode.OwnerDrawAll
      SetRgStyle(Nothing, Nothing)
      ' This goes through the shadowed Indent property below, which stores 32 whatever value is
      ' assigned.
      Indent = 25
      ' Palette changes anywhere in the application rerun SetRgStyle for this control.
      AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

#Region "  NON USARE  "

#Region " PROPRIETA' "

    <Browsable(False)>
    Public Shadows Property ShowLines As Boolean
      Get
        Return MyBase.ShowLines
      End Get
      Set(value As Boolean)
        ' Any assigned value is replaced by True.
        MyBase.ShowLines = True
      End Set
    End Property

    <Browsable(False)>
    Public Shadows Property ShowPlusMinus As Boolean
      Get
        Return MyBase.ShowLines
      End Get
      Set(value As Boolean)
        MyBase.ShowLines = value
      End Set
    End Property

    <Browsable(False)>
    Public Shadows Property ShowRootLines As Boolean
      Get
        Return MyBase.ShowRootLines
      End Get
      Set(value As Boolean)
        ' Any assigned value is replaced by True.
        MyBase.ShowRootLines = True
      End Set

    End Property

    <Browsable(False)>
    Public Shadows Property Indent As Integer
      Get
        Return MyBase.Indent
      End Get
      Set(value As Integer)
        ' Indent is pinned at 32; GetBoundsNode adds a fixed 32 to its width to cover the same
        ' space.
        MyBase.Indent = 32
      End Set
    End Property

#End Region

#End Region

#Region " METODI "

    ''' <summary>
    ''' Has an event-handler signature so it can be the GlobalPaleteChanged handler; the constructor
    ''' and RG_Style call it directly with Nothing. The "other" palette falls back to the system
    ''' control color, and any other palette supplies the panel back color for the current style in
    ''' the Normal state.
    ''' </summary>
    Private Sub SetRgStyle(sender As Object, e As EventArgs)
      Select Case RgManager.GetPaleteType
        Case Enums.PaleteType.other

          _backColor = SystemColors.Control

        Case Else

          _backColor = RgManager.GetBasePalette.PanelPalette.GetBackColor(_style, Enums.State.Normal)

      End Select

      BackColor = _backColor
      Invalidate()
    End Sub

    Private Function GetBoundsNode(node As TreeNode) As Rectangle
      ' node.Bounds covers only the text, so the rectangle is widened leftwards by Indent, 14 px
      ' with checkboxes and 18 px with a non-empty ImageList. Example: Indent 32, checkboxes on,
      ' no images, Bounds X 80 width 50 height 20 gives X 34, width 96, height 19.
      Dim rect As New Rectangle(New Point(node.Bounds.X - Indent - If(CheckBoxes, 14, 0) - If(ImageList Is Nothing OrElse ImageList.Images.Count = 0, 0, 18), node.Bounds.Y), New Size(32 + If(CheckBoxes, 14, 0) + If(ImageList Is Nothing OrElse ImageList.Images.Count = 0, 0, 18) + node.Bounds.Width, node.Bounds.Height - 1))
      Return rect
    End Function

    ''' <summary>
    ''' Builds the expand glyph. A collapsed parent gets a right-pointing triangle in the right half
    ''' of the rectangle, an expanded parent gets a right-angle triangle in the bottom-right corner,
    ''' and any other node gets an ellipse inset by 2 px. Example: an 8 px box at X 4 is narrowed to
    ''' X 8–12 for the collapsed triangle.
    ''' </summary>
    Private Function getPathSplit(ByVal splitRect As Rectangle, ByVal node As TreeNode) As GraphicsPath
      Dim path As New GraphicsPath

      If node.Nodes.Count <> 0 AndAlso Not node.IsExpanded Then
        splitRect = Rectangle.FromLTRB(splitRect.X + splitRect.Width \ 2, splitRect.Y, splitRect.Right, splitRect.Bottom)
        path.AddPath(Functions.GetTrianglePath(splitRect, Enums.Position.Right), False)
      ElseIf node.Nodes.Count <> 0 AndAlso node.IsExpanded Then
        path.AddLines({
                 New Point(splitRect.Right, splitRect.Y),
                 New Point(splitRect.Right, splitRect.Bottom),
                 New Point(splitRect.X, splitRect.Bottom)
                 })
      Else
        splitRect.Inflate(-2, -2)
        path.AddEllipse(splitRect)
      End If

      path.CloseFigure()

      Return path
    End Function

    Public Sub SelectNodeMove(direct As Enums.MoveDirect)
      ' Without a selection there is nothing to move.
      If SelectedNode Is Nothing Then Exit Sub

      Try

        ' BeginUpdate suspends repainting during the remove and insert; EndUpdate in Finally
        ' resumes it even when a move throws.
        BeginUpdate()

        Dim nod As TreeNode = SelectedNode

        Select Case direct

          Case Enums.MoveDirect.up

            ' PrevVisibleNode and NextVisibleNode follow the on-screen order, so moves cross group
            ' boundaries as the user sees them.
            If MoveNodeUp(nod, nod.PrevVisibleNode) Then
              RaiseEvent NodeMoved(Me, New NodeMoved_EventArgm(nod))
            End If

          Case Enums.MoveDirect.down

            If MoveNodeDown(nod, nod.NextVisibleNode) Then
              RaiseEvent NodeMoved(Me, New NodeMoved_EventArgm(nod))
            End If

        End Select

        ' Remove detaches the node from the tree, so it is selected again at its new place.
        SelectedNode = nod

      Catch ex As Exception
        ' Any failure reaches the caller as an ArgumentException, with the original exception kept
        ' as InnerException.
        Throw New ArgumentException(ex.Message, ex)

      Finally
        EndUpdate()

      End Try
    End Sub

    ''' <summary>
    ''' The toNode argument is discarded. Collapsing first makes NextVisibleNode the node after
    ''' nod's whole subtree rather than its first child. With no following node, nod is appended to
    ''' the root level. A following parent receives nod as its first child. Otherwise nod goes right
    ''' after the following node in that node's collection. Always returns True.
    ''' </summary>
    Private Function MoveNodeDown(nod As TreeNode, toNode As TreeNode) As Boolean
      nod.Collapse()

      toNode = nod.NextVisibleNode

      nod.Remove()

      If toNode Is Nothing Then
        Nodes.Add(nod)

      ElseIf toNode.Nodes.Count <> 0 Then
        toNode.Nodes.Insert(0, nod)

      Else
        Dim targetNodes As TreeNodeCollection = Me.Nodes
        If toNode.Parent IsNot Nothing Then targetNodes = toNode.Parent.Nodes

        ' Index is read after the Remove, so it already accounts for nod's removal. Example:
        ' siblings A, B, C with nod A: B's index drops to 0, and inserting at 1 gives B, A, C.
        targetNodes.Insert(toNode.Index + 1, nod)
      End If

      Return True
    End Function

    ''' <summary>
    ''' toNode is the node shown just above nod; Nothing means nod is already at the top, and False
    ''' is returned so no NodeMoved is raised.
    ''' </summary>
    Private Function MoveNodeUp(nod As TreeNode, toNode As TreeNode) As Boolean
      If toNode Is Nothing Then
        Return False

      ElseIf toNode.Nodes.Count <> 0 AndAlso Not toNode.IsExpanded Then
        nod.Remove()
        toNode.Nodes.Insert(toNode.Nodes.Count, nod)
        Return True

      ElseIf toNode.Nodes.Count <> 0 AndAlso toNode.IsExpanded Then

        Dim index As Integer = toNode.Index

        toNode = toNode.PrevVisibleNode

        ' The parent is the first root node, so nod is placed before it at root level.
        If toNode Is Nothing Then
          nod.Remove()
          Nodes.Insert(index, nod)
          Return True

        ElseIf toNode.Nodes.Count <> 0 AndAlso Not toNode.IsExpanded Then
          nod.Remove()
          toNode.Nodes.Insert(toNode.Nodes.Count, nod)
          Return True

        ElseIf toNode.Nodes.Count <> 0 AndAlso toNode.IsExpanded Then
          nod.Remove()
          toNode.Nodes.Insert(index, nod)
          Return True

        ElseIf Not toNode.Parent Is Nothing Then
          ' Beside a leaf sibling of the former parent, nod goes just before that parent;
          ' otherwise to the end of the leaf's group.
          Dim position = If(toNode.Parent Is nod.Parent.Parent, index, toNode.Parent.Nodes.Count)
          nod.Remove()
          toNode.Parent.Nodes.Insert(position, nod)
          Return True

        Else
          ' The node above is a root-level leaf, so nod goes to the root level just before its
          ' former parent.
          nod.Remove()
          Nodes.Insert(index, nod)
          Return True

        End If

      Else
        ' A leaf above nod: nod is inserted just before that leaf in the leaf's own collection.
        Dim parent As TreeNode = toNode.Parent

        If Not parent Is Nothing Then
          nod.Remove()
          parent.Nodes.Insert(toNode.Index, nod)
          Return True

        Else
          nod.Remove()
          Nodes.Insert(toNode.Index, nod)
          Return True

        End If

      End If

    End Function

    ''' <summary>
    ''' Drag event coordinates are in screen space, so they are converted to client coordinates
    ''' before HitTest; empty space gives Nothing.
    ''' </summary>
    Private Function GetHoveringNode(screen_x As Integer, screen_y As Integer) As TreeNode
      Dim loc As Point = PointToClient(New Point(screen_x, screen_y))
      Dim hti As TreeViewHitTestInfo = HitTest(loc)

      Return hti.Node
    End Function

    ''' <summary>
    ''' Walks the tree depth first, each parent before its children. With onlyChecked, unchecked
    ''' nodes are left out but still searched, so a checked child of an unchecked root is returned
    ''' on its own.
    ''' </summary>
    Public Function GetAllNodes(Optional ByVal onlyChecked As Boolean = False) As List(Of TreeNode)

      Dim listNodes As New List(Of TreeNode)

      For Each node As TreeNode In Nodes
        listNodes.AddRange(GetSubNode(node, onlyChecked))
      Next

      Return listNodes
    End Function

    Private Function GetSubNode(nod As TreeNode, onlyChecked As Boolean) As List(Of TreeNode)
      Dim listNodes As New List(Of TreeNode)

      If onlyChecked Then
        If nod.Checked Then listNodes.Add(nod)
      Else
        listNodes.Add(nod)
      End If

      For Each subnod In nod.Nodes
        listNodes.AddRange(GetSubNode(subnod, onlyChecked))
      Next

      Return listNodes
    End Function

#End Region

#Region "PROTECTED"

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
      Get
        Dim ccp As CreateParams = MyBase.CreateParams
        ' ORs the extended style bit &H2000000 into the base creation parameters, keeping every
        ' style the base class set.
        ccp.ExStyle = ccp.ExStyle Or &H2000000
        Return ccp

      End Get
    End Property

    Protected Overrides Sub OnDrawNode(ByVal e As DrawTreeNodeEventArgs)

      ' Nodes reporting a Bounds.X of 0 are not painted at all.
      If e.Node.Bounds.X = 0 Then Exit Sub

      Dim nodeRect As Rectangle = GetBoundsNode(e.Node)
      Dim splitRect As Rectangle = New Rectangle(nodeRect.Location, New Size(SIZE_SPLIT, SIZE_SPLIT))

      nodeRect.Width -= SIZE_SPLIT + 2
      nodeRect.X += SIZE_SPLIT + 2

      ' The integer rectangle fields take the fractional centering offset by rounding. Example:
      ' height 19 gives 9.5 − 6 = 3.5, which rounds to 4 for the glyph; the icon gets 9.5 − 8 =
      ' 1.5, which rounds to 2.
      splitRect.Y += (nodeRect.Height / 2 - SIZE_SPLIT / 2)
      Dim iconRect As Rectangle = New Rectangle(New Point(nodeRect.X, nodeRect.Y + (nodeRect.Height / 2 - SIZE_ICON / 2)), New Size(SIZE_ICON, SIZE_ICON))

      ' After each element, nodeRect shrinks from the left by that element's size plus 2. Example:
      ' X 34 becomes 48 after the glyph and 66 after the icon.
      nodeRect.Width -= SIZE_ICON + 2
      nodeRect.X += SIZE_ICON + 2

      DrawIconSplit(e.Graphics, splitRect, e.Node)

      DrawIconNode(e.Graphics, iconRect, e.Node)

      If CheckBoxes Then

        Dim checkRect As Rectangle = New Rectangle(New Point(nodeRect.X, nodeRect.Y + (nodeRect.Height / 2 - SIZE_CHECK / 2)), New Size(SIZE_CHECK, SIZE_CHECK))

        nodeRect.Width -= SIZE_CHECK + 2
        nodeRect.X += SIZE_CHECK + 2

        DrawCheckNode(e.Graphics, checkRect, e.Node)

      End If

      If ImageList IsNot Nothing AndAlso ImageList.Images.Count <> 0 Then

        Dim imageRect As Rectangle = New Rectangle(New Point(nodeRect.X, nodeRect.Y + (nodeRect.Height / 2 - SIZE_IMAGE / 2)), New Size(SIZE_IMAGE, SIZE_IMAGE))

        nodeRect.Width -= SIZE_IMAGE + 2
        nodeRect.X += SIZE_IMAGE + 2

        DrawImageNode(e.Graphics, imageRect, e.Node)

      End If

      ' The background is drawn only over what is left of nodeRect, so it sits under the text but
      ' never covers the glyph, icon, checkbox or image.
      DrawBackgroundNode(e.Graphics, nodeRect, e.Node)

      DrawTextNode(e.Graphics, nodeRect, e.Node)

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
      _mousePosition = e.Location

      MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Overridden without calling the base, so the NodeMouseHover event is not raised.
    ''' </summary>
    Protected Overrides Sub OnNodeMouseHover(ByVal e As TreeNodeMouseHoverEventArgs)

    End Sub

    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)

      ' With no selection or an empty tree, both move buttons are disabled.
      If SelectedNode Is Nothing OrElse Nodes.Count = 0 Then

        RaiseEvent ButtonUpEnabledChange(Me, New ButtonMoveEnabled_EventArgm(False))
        RaiseEvent ButtonDownEnabledChange(Me, New ButtonMoveEnabled_EventArgm(False))

      Else

        ' Up is disabled when the selected node is the first root node.
        RaiseEvent ButtonUpEnabledChange(Me, New ButtonMoveEnabled_EventArgm(SelectedNode IsNot Nodes(0)))
        ' Down is enabled only when some node is shown below the selection.
        RaiseEvent ButtonDownEnabledChange(Me, New ButtonMoveEnabled_EventArgm(SelectedNode.NextVisibleNode IsNot Nothing))

      End If

      MyBase.OnAfterSelect(e)

    End Sub

    Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)

      ' Expanding or collapsing changes which node is shown below the selection, so only the Down
      ' state is recomputed.
      If SelectedNode Is Nothing OrElse Nodes.Count = 0 Then
        RaiseEvent ButtonDownEnabledChange(Me, New ButtonMoveEnabled_EventArgm(False))
      Else
        RaiseEvent ButtonDownEnabledChange(Me, New ButtonMoveEnabled_EventArgm(SelectedNode.NextVisibleNode IsNot Nothing))
      End If

      MyBase.OnAfterExpand(e)

    End Sub

    Protected Overrides Sub OnAfterCollapse(ByVal e As TreeViewEventArgs)

      If SelectedNode Is Nothing OrElse Nodes.Count = 0 Then
        RaiseEvent ButtonDownEnabledChange(Me, New ButtonMoveEnabled_EventArgm(False))
      Else
        RaiseEvent ButtonDownEnabledChange(Me, New ButtonMoveEnabled_EventArgm(SelectedNode.NextVisibleNode IsNot Nothing))
      End If

      MyBase.OnAfterCollapse(e)

    End Sub

    ''' <summary>
    ''' Cursor clip in effect before a drag; OnDragDrop and OnDragLeave restore it.
    ''' </summary>
    Private _originalClip As Rectangle

    Protected Overrides Sub OnItemDrag(e As ItemDragEventArgs)

      ' Dragging starts only when AllowDrop is set. The cursor is confined to the control, 3 px
      ' inside its far edges, and DoDragDrop does not return until the drag ends, so the base
      ' handler runs afterwards.
      If AllowDrop Then
        _originalClip = Cursor.Clip
        Cursor.Clip = Me.RectangleToScreen(New Rectangle(0, 0, Me.Width - 3, Me.Height - 3))
        Me.DoDragDrop(e.Item, DragDropEffects.All)
        MyBase.OnItemDrag(e)
      End If

    End Sub

    Protected Overrides Sub OnDragOver(drgevent As DragEventArgs)
      Dim hoveringNode As TreeNode = GetHoveringNode(drgevent.X, drgevent.Y)
      ' Only TreeNode data is handled; for other data the Effect is left as it was.
      Dim draggedNode As TreeNode = TryCast(drgevent.Data.GetData(GetType(TreeNode)), TreeNode)

      If draggedNode IsNot Nothing Then
        ' Dropping is refused when the hovered node's Name occurs among the dragged node's
        ' descendants, so a node cannot be put under its own child; an empty Name is not searched.
        ' The hovered node is selected as visual feedback.
        If hoveringNode IsNot Nothing AndAlso draggedNode IsNot Nothing AndAlso (hoveringNode.Name = "" OrElse draggedNode.Nodes.Find(hoveringNode.Name, True).Count = 0) Then
          drgevent.Effect = DragDropEffects.Move
          hoveringNode.TreeView.SelectedNode = hoveringNode
        ElseIf hoveringNode Is Nothing Then
          ' Empty space below the nodes accepts the drop, which moves the node to the root level.
          drgevent.Effect = DragDropEffects.Move
        Else
          drgevent.Effect = DragDropEffects.None
        End If
      End If

      MyBase.OnDragOver(drgevent)
    End Sub

    Protected Overrides Sub OnDragDrop(drgevent As DragEventArgs)
      ' The clip is restored first, so the cursor is freed whatever the drop effect.
      Cursor.Clip = _originalClip

      If drgevent.Effect = DragDropEffects.Move Then
        Dim hoveringNode As TreeNode = GetHoveringNode(drgevent.X, drgevent.Y)
        Dim draggedNode As TreeNode = TryCast(drgevent.Data.GetData(GetType(TreeNode)), TreeNode)

        If draggedNode IsNot Nothing Then
          If draggedNode IsNot Nothing Then
            Me.BeginUpdate()
            ' A drop on empty space appends the node at root level, and a drop on another node
            ' makes it that node's last child. A target with the same Name as the dragged node is
            ' not reparented.
            If hoveringNode Is Nothing Then
              draggedNode.Remove()
              Me.Nodes.Add(draggedNode)
            ElseIf hoveringNode.Name <> draggedNode.Name Then
              draggedNode.Remove()
              hoveringNode.Nodes.Add(draggedNode)
            End If

            ' Expanding the target makes the moved child visible before it is selected.
            If hoveringNode IsNot Nothing Then hoveringNode.Expand()
            Me.EndUpdate()

            SelectedNode = draggedNode

            RaiseEvent NodeMoved(Me, New NodeMoved_EventArgm(draggedNode))

          End If
        End If
      End If

      MyBase.OnDragDrop(drgevent)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
      Cursor.Clip = _originalClip

      MyBase.OnDragLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      ' Expand and collapse by click are handled here only when an ImageList is set.
      If ImageList IsNot Nothing Then

        Dim hti As TreeViewHitTestInfo = HitTest(e.Location)

        If hti.Node IsNot Nothing Then

          Dim rectButton As Rectangle = hti.Node.Bounds
          ' The hot area is a 16 px strip to the left of the text, shifted by Indent plus 16 with
          ' checkboxes or plus 3 without. Example: Bounds X 100, Indent 32, no checkboxes gives X
          ' 49, so clicks from 49 to 64 toggle.
          rectButton.Width = 16

          If CheckBoxes Then
            rectButton.Offset(-rectButton.Width - Indent - 16, 0)
          Else
            rectButton.Offset(-rectButton.Width - Indent - 3, 0)
          End If

          ' Only X is tested, because the probe point takes its Y from inside the strip.
          If rectButton.Contains(New Point(e.X, rectButton.Y + 5)) Then

            If hti.Node.IsExpanded Then
              hti.Node.Collapse()
            Else
              hti.Node.Expand()
            End If

          End If

        End If

      End If

      ' The base still handles the click, so selection and checkbox behavior continue.
      MyBase.OnMouseDown(e)
    End Sub

#End Region

#Region " DRAW "
    Private Sub DrawTextNode(ByVal graphics As Graphics, ByVal rect As Rectangle, ByVal node As TreeNode)

      ' Color priority: the selected color from RgManager, then the node's own ForeColor, then the
      ' palette content color, and the control ForeColor only for the "other" palette.
      Dim colorText As Color = ForeColor

      If node.IsSelected Then
        colorText = RgManager.GetForeSelectedColor()
      ElseIf Not node.ForeColor.IsEmpty Then
        colorText = node.ForeColor
      ElseIf RgManager.GetPaleteType <> Enums.PaleteType.other Then
        colorText = RgManager.GetBasePalette.PanelPalette.GetContentColor(_style, Enums.State.Normal)
      End If

      graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

      Using sbrushText As New SolidBrush(colorText)
        ' Text starts 1 px right of the background edge; the rendering hint is put back afterwards
        ' for the later drawing.
        rect.Offset(1, 0)
        graphics.DrawString(
                    node.Text,
                    Me.Font,
                    sbrushText,
                    rect.Location
                 )
      End Using

      graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault

    End Sub

    Private Sub DrawImageNode(ByVal graphics As Graphics, ByVal imageRect As Rectangle, ByVal node As TreeNode)
      '  ATTENZIONE: il supporto alle immagini lo posso realizzare in questa forma
      '  perche ho associato una SuperTooltip indipendente ad ogni TreeView
      '  mettendoli nella lista Me.Controls dello user
      '   se NON metto nel Controls dello user le SuperTooltip allora devo caricarle in ListImage del TreeView e va modificata tutto
      '  qesta funzione

      Dim index As Integer = If(node.IsSelected, If(node.SelectedImageIndex < 0, SelectedImageIndex, node.SelectedImageIndex), If(node.ImageIndex < 0, ImageIndex, node.ImageIndex))

      graphics.DrawImage(ImageList.Images(index), imageRect)

    End Sub

    Private Sub DrawBackgroundNode(ByVal graphics As Graphics, ByVal rect As Rectangle, ByVal node As TreeNode)
      ' An empty rectangle returns early, because LinearGradientBrush throws on a zero-width or
      ' zero-height rectangle.
      If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub

      ' Only the selected node gets a painted background; the rest show the control BackColor set
      ' by SetRgStyle.
      If node.IsSelected Then
        graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Using path As GraphicsPath = Functions.DrawRoundRect(rect, 2)
          Dim colorOther As Color = RgManager.GetOtherSelectedColor()
          Dim colorBase As Color = RgManager.GetBaseSelectedColor()

          ' With gradients turned off, both ends take the base color, so the fill comes out flat.
          If Not RgManager.GetGradientSelected Then
            colorOther = colorBase
          End If

          Using gbrush As New LinearGradientBrush(rect,
                                       colorOther,
                                       colorBase,
                                       LinearGradientMode.Vertical
                                                )

            gbrush.Blend = Functions.GetGradientBlend()

            graphics.FillPath(gbrush, path)
          End Using

          ' The border is stroked after the fill, so it stays visible on top of it.
          Using pen As New Pen(New SolidBrush(RgManager.GetBorderSelectedColor))
            graphics.DrawPath(pen, path)
          End Using

        End Using

        graphics.SmoothingMode = Drawing2D.SmoothingMode.Default
      End If

    End Sub

    ''' <summary>
    ''' Draws a rounded box with a WhiteSmoke fill and a gray border, plus a 2 px tick when checked.
    ''' </summary>
    Private Sub DrawCheckNode(ByVal graphics As Graphics, ByVal checkRect As Rectangle, ByVal node As TreeNode)

      graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

      Using path As GraphicsPath = Functions.DrawRoundRect(checkRect, 2)

        Using sbrushChecked As New SolidBrush(Color.WhiteSmoke)
          graphics.FillPath(sbrushChecked, path)

          sbrushChecked.Color = Color.Gray

          Using pen As New Pen(sbrushChecked)

            graphics.DrawPath(pen, path)

            If node.Checked Then

              ' The tick takes the button palette color, except under the "other" palette, where
              ' it keeps the gray border color.
              If RgManager.GetPaleteType <> Enums.PaleteType.other Then
                pen.Color = RgManager.GetBasePalette.ButtonPalette.GetBackColor(_style, Enums.State.Normal)
              End If

              pen.Width = 2

              ' The tick sits 3 px inside the box. Example: a 12 px box at (66, y) gives the
              ' points (69, y+6), (72, y+9) and (75, y+3).
              checkRect.Inflate(-3, -3)

              Using pathCheck As New GraphicsPath

                pathCheck.AddLines({
                                    New Point(checkRect.X, checkRect.Y + checkRect.Height / 2),
                                    New Point(checkRect.X + checkRect.Width / 2, checkRect.Bottom),
                                    New Point(checkRect.Right, checkRect.Y)
                                    })

                graphics.DrawPath(pen, pathCheck)

              End Using
            End If
          End Using
        End Using
      End Using

      graphics.SmoothingMode = Drawing2D.SmoothingMode.Default
    End Sub

    Private Sub DrawIconSplit(ByVal graphics As Graphics, ByVal splitRect As Rectangle, ByVal node As TreeNode)
      Dim splitRectCalc As Rectangle = splitRect

      ' Expanded parents get one extra pixel of inset, so their corner triangle is smaller.
      ' Example: 12 px becomes 8 px when collapsed and 6 px when expanded.
      splitRectCalc.Inflate(-2, -2)
      If node.Nodes.Count <> 0 AndAlso node.IsExpanded Then
        splitRectCalc.Inflate(-1, -1)
      End If

      ' Only nodes with children get a glyph; leaves leave the split area blank.
      If node.Nodes.Count <> 0 Then

        graphics.SmoothingMode = SmoothingMode.AntiAlias

        Using path As GraphicsPath = getPathSplit(splitRectCalc, node)

          Using sbrushText As New SolidBrush(If(RgManager.GetPaleteType = Enums.PaleteType.other, Color.Gray, RgManager.GetBasePalette.PanelPalette.GetContentColor(_style, Enums.State.Normal)))
            graphics.FillPath(sbrushText, path)
          End Using

        End Using

        graphics.SmoothingMode = Drawing2D.SmoothingMode.Default
      End If

    End Sub

    Private Sub DrawIconNode(ByVal graphics As Graphics, ByVal iconRect As Rectangle, ByVal node As TreeNode)
      ' The icon depends on child count and expansion, not on the ImageList: page for a leaf, open
      ' folder for an expanded parent, closed folder otherwise.
      If node.Nodes.Count = 0 Then
        graphics.DrawImage(_imageNoGroup, iconRect)

      ElseIf node.IsExpanded Then
        graphics.DrawImage(_imageGroupOpen, iconRect)

      Else
        graphics.DrawImage(_imageGroupClose, iconRect)

      End If
    End Sub

#End Region

  End Class

End Namespace
