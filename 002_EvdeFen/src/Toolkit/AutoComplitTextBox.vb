' Wraps an inner text box (txt) and a status panel (pnl) in a user control that suggests matching
' entries from Items in a drop-down list while the user types. Each text change trims the text and
' compares it with Items, ignoring case, to set Complitestatus, which repaints the panel icon and
' raises CompletedChange. Each key release rebuilds the list hosted in a ToolStripDropDown, which
' is created once the handle exists. Because the drop-down never closes on its own, Enter, a click
' on an item, a search with no matches and losing focus each close it. Two mouse flags keep it
' open while the pointer is over the control or the list.
Imports System.ComponentModel

Namespace Toolkit
Partial Public Class AutoComplitTextBox : Inherits UserControl
    Public Event TextChange As EventHandler
    Public Event CompletedChange As EventHandler

    Public Enum CompliteEnum : none : complite : noComplite : End Enum
    Private _borderColor As Color = Color.Gray
    Private _focusBorderColor As Color

    Private WithEvents box As RGListBox
    Private dropDown As ToolStripDropDown
    Private _Items As New List(Of String)()

    Private _ImageComplite As Image
    Private _ImageNoComplite As Image
    Private _ImageNoText As Image

    Private _ImageSize As Integer = 10
    Private _CompliteStatus As CompliteEnum = CompliteEnum.none
    ''' <summary>
    ''' Both flags start as False and record whether the pointer is over the control (mMouse) or
    ''' over the list (bMouse).
    ''' </summary>
    Private mMouse As Boolean = Nothing
    Private bMouse As Boolean = Nothing

    Public Sub New()
        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.

        DoubleBuffered = True
        SetRgStyle(Nothing, Nothing)
        ' Repaints with the new border color whenever the global palette changes.
        AddHandler RgManager.GlobalPaleteChanged, AddressOf SetRgStyle
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        'Создаем список
        box = New RGListBox
        ' Width is set from the control's current width, and OnResize keeps it in step later.
        box.Sorted = True
        box.Width = Width - 2
        'Создаем форму выпадающего списка
        dropDown = New ToolStripDropDown
        'Создаем хост с контролом
        Dim itemHost = New ToolStripControlHost(box)
        'Сбрасываем все стили
        itemHost.AutoSize = False
        itemHost.Margin = Padding.Empty
        itemHost.Padding = Padding.Empty
        'Добавляем контрол в форму выпадающего списка
        dropDown.Items.Add(itemHost)
        dropDown.AutoSize = False
        dropDown.Margin = Padding.Empty
        dropDown.Padding = Padding.Empty
        dropDown.Width = Width
        ' The drop-down is at most 150 pixels tall, or shorter if the list is shorter.
        dropDown.Height = If(box.Height < 150, box.Height, 150)
        ' With AutoClose off, the drop-down stays open until the code calls Close.
        dropDown.AutoClose = False
    End Sub
    ''' <summary>
    ''' The drop-down is no child of the control: it is disposed with it, not left to the finalizer.
    ''' </summary>
    Private Sub AutoComplitTextBox_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If dropDown IsNot Nothing Then dropDown.Dispose()
    End Sub
    Private Sub SetRgStyle(sender As Object, e As EventArgs)
        _focusBorderColor = RgManager.GetBorderSelectedColor
        Invalidate()
    End Sub


#Region " Events of Items "
    Public Property Placeholder As String
        Get
            Return txt.Placeholder
        End Get
        Set(value As String)
            txt.Placeholder = value
        End Set
    End Property

    <Localizable(True)>
    <MergableProperty(False)>
    <Editor("System.Windows.Forms.Design.ListControlStringCollectionEditor, System.Design, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a",
            GetType(System.Drawing.Design.UITypeEditor))>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Items As List(Of String)
        Get
            Return _Items
        End Get
    End Property

    <System.ComponentModel.Description("Изображение при совпадении текста с содержимым")>
    Public Property ImageComplite As Image
        Get
            Return _ImageComplite
        End Get
        Set(value As Image)
            _ImageComplite = value
        End Set
    End Property

    <System.ComponentModel.Description("Изображение при несовпадении текста с содержимым")>
    Public Property ImageNoComplite As Image
        Get
            Return _ImageNoComplite
        End Get
        Set(value As Image)
            _ImageNoComplite = value
        End Set
    End Property

    <System.ComponentModel.Description("Изображение при отсутствии текста")>
    Public Property ImageNoText As Image
        Get
            Return _ImageNoText
        End Get
        Set(value As Image)
            _ImageNoText = value
        End Set
    End Property

    <System.ComponentModel.Description("Размер изображения результата")>
    Public Property ImageSize As Integer
        Get
            Return _ImageSize
        End Get
        Set(value As Integer)
            ' Clamps the value to the range 6 to 20: for example, 3 becomes 6 and 25 becomes 20.
            If value < 6 Then
                value = 6
            ElseIf value > 20 Then
                value = 20
            End If
            If _ImageSize <> value Then
                _ImageSize = value
                pnl.Invalidate()
            End If
        End Set
    End Property

    Public Property Complitestatus As CompliteEnum
        Get
            Return _CompliteStatus
        End Get
        Set(value As CompliteEnum)
            ' Repaints and raises CompletedChange only when the status actually changes. Setting
            ' the same value again does nothing.
            If _CompliteStatus <> value Then
                _CompliteStatus = value
                pnl.Invalidate()
                RaiseEvent CompletedChange(Me, New EventArgs())
            End If
        End Set
    End Property

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        If box IsNot Nothing Then
            box.Width = Width - 2
        End If
    End Sub

    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Text As String
        Get
            Return txt.Text
        End Get
        Set(value As String)
            txt.Text = value
        End Set
    End Property


#End Region
#Region " Paint and event of controls_Events "

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' ActiveControl is set only while focus is inside this control, so the colored border
        ' marks focus. The txt focus handlers invalidate so that the border appears and
        ' disappears.
        If BorderStyle <> BorderStyle.None AndAlso ActiveControl IsNot Nothing Then
            'Если контрол активный, тогда рисуем рамку
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, _focusBorderColor, ButtonBorderStyle.Solid)
        End If
    End Sub

    Private Sub pnl_Paint(sender As Object, e As PaintEventArgs) Handles pnl.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Centers a square of ImageSize in the panel. For a 30x20 panel and size 10, its corner is
        ' at (10,5).
        Dim rectangle As Rectangle = New Rectangle(New Point(CInt(pnl.Width / 2 - ImageSize / 2), CInt(pnl.Height / 2 - ImageSize / 2)), New Size(ImageSize, ImageSize))

        ' A user-supplied image for the current status wins. If the control is disabled or that
        ' image is missing, a filled circle is drawn instead.
        If Me.Enabled AndAlso Complitestatus = CompliteEnum.none AndAlso ImageNoText IsNot Nothing Then
            e.Graphics.DrawImage(ImageNoText, rectangle)
        ElseIf Me.Enabled AndAlso Complitestatus = CompliteEnum.complite AndAlso ImageComplite IsNot Nothing Then
            e.Graphics.DrawImage(ImageComplite, rectangle)
        ElseIf Me.Enabled AndAlso Complitestatus = CompliteEnum.noComplite AndAlso ImageNoComplite IsNot Nothing Then
            e.Graphics.DrawImage(ImageNoComplite, rectangle)
        Else
            Using borderpen As New Pen(Color.LightGray)
                Using backgrBrush As New SolidBrush(Color.Gray)
                    ' The colors are green for a match, red for no match, light gray when
                    ' disabled, and gray for empty text.
                    If Me.Enabled AndAlso Complitestatus = CompliteEnum.complite Then
                        backgrBrush.Color = Color.FromArgb(26, 179, 148)
                    ElseIf Me.Enabled AndAlso Complitestatus = CompliteEnum.noComplite Then
                        backgrBrush.Color = Color.FromArgb(237, 85, 100)
                    ElseIf Not Me.Enabled Then
                        backgrBrush.Color = Color.LightGray
                    End If
                    e.Graphics.FillEllipse(backgrBrush, rectangle)
                    e.Graphics.DrawEllipse(borderpen, rectangle)
                End Using
            End Using
        End If
    End Sub

    Private Sub txt_GotFocus(sender As Object, e As EventArgs) Handles txt.GotFocus
        Invalidate()
    End Sub
    Private Sub txt_LostFocus(sender As Object, e As EventArgs) Handles txt.LostFocus
        Invalidate()
        'Скрываем выпадающий список, если был фокус в выпадающем списке Or находимся в ней то не закрываем вообще
        If mMouse = False AndAlso bMouse = False AndAlso dropDown.Focused = False Then
            dropDown.Close()
        End If
    End Sub

    Private Sub pnl_MouseClick(sender As Object, e As MouseEventArgs) Handles pnl.MouseClick
        txt.Focus()
    End Sub

    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txt.TextChanged
        ' Leading and trailing spaces are ignored, so "  abc " is checked as "abc", and text of
        ' only spaces counts as empty.
        Dim search As String = txt.Text.Trim
        'Check if Empty
        If search = "" Then
            Me.Complitestatus = CompliteEnum.none
        Else
            'Search complite
            If Me.Items.Contains(search, New CompareItem()) Then
                Me.Complitestatus = CompliteEnum.complite
            Else
                Me.Complitestatus = CompliteEnum.noComplite
            End If
        End If
        ' Raised after the status is updated, so handlers already see the new Complitestatus.
        RaiseEvent TextChange(Me, New EventArgs())
    End Sub

    Private Sub txt_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt.KeyUp
        ' The arrow keys move the selection in the list while focus stays in the text box, and
        ' Enter takes the selected suggestion.
        If e.KeyCode = Keys.Enter AndAlso dropDown.Visible Then
            ' Focus stays in txt while the list is shown, so Enter is passed on to the list's own
            ' handler with the same key data.
            box_KeyDown(box, e)
        ElseIf e.KeyCode = Keys.Up Then
            ' Up and Down move the selection even when the drop-down is hidden. Each stops at the
            ' first or last item.
            If box.SelectedIndex > 0 Then
                box.SelectedIndex -= 1
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If box.SelectedIndex < box.Items.Count - 1 Then
                box.SelectedIndex += 1
            End If
        Else
            Dim ac As String = txt.Text.Trim
            ' Empty or space-only text leaves the list and drop-down as they were.
            If ac.Count = 0 Then Exit Sub
            ' Takes the first run of digits in the text. For "ab12c3" this is "12", and it is
            ' empty if the text has no digits.
            Dim digits = System.Text.RegularExpressions.Regex.Match(ac, "\d+").Value
            ' An item matches if it starts with the text, ignoring case, or if it contains the
            ' digit run. With "ab12", an item "x12y" matches. The query is lazy and is run again
            ' each time matches is counted or read.
            Dim matches = Items.Where(Function(q) q.StartsWith(ac, StringComparison.CurrentCultureIgnoreCase) OrElse (digits.Count <> 0 AndAlso q.Contains(digits)))

            If matches.Count > 0 Then
                ' If the only match equals the typed text exactly, nothing is left to suggest, so
                ' the drop-down is closed.
                If matches.Count = 1 AndAlso matches(0) = ac Then
                    dropDown.Close()
                    Exit Sub
                End If
                box.Items.Clear()
                For Each item In matches
                    box.Items.Add(item)
                Next
                ' The first match is preselected, so Enter alone accepts it.
                box.SelectedIndex = 0
                dropDown.Width = Width - 2

                ' Shown just below the control. Focus is then moved back to txt so typing can go
                ' on.
                dropDown.Show(Me, New Point(0, Height))
                txt.Focus()
            Else
                dropDown.Close()
            End If
        End If
    End Sub


    Private Sub box_KeyDown(sender As Object, e As KeyEventArgs) Handles box.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' A negative index means nothing is selected, so Enter is ignored.
            If box.SelectedIndex >= 0 Then
                ' Setting txt.Text fires txt_TextChanged, which updates Complitestatus for the
                ' chosen item.
                txt.Text = box.SelectedItem.ToString
                dropDown.Close()
            End If
        End If
    End Sub

    Private Sub box_Click(sender As Object, e As EventArgs) Handles box.Click
        ' Takes the item that the click has just selected and closes the list.
        txt.Text = box.SelectedItem.ToString
        dropDown.Close()
    End Sub

    ''' <summary>
    ''' Shared by the panel, the text box and the control itself, so moving between them keeps
    ''' mMouse set.
    ''' </summary>
    Private Sub AutoComplitTextBox_MouseEnter(sender As Object, e As EventArgs) Handles pnl.MouseEnter, txt.MouseEnter, Me.MouseEnter
        mMouse = True
    End Sub

    Private Sub AutoComplitTextBox_MouseLeave(sender As Object, e As EventArgs) Handles pnl.MouseLeave, txt.MouseLeave, Me.MouseLeave
        mMouse = False
    End Sub

    Private Sub box_MouseEnter(sender As Object, e As EventArgs) Handles box.MouseEnter
        bMouse = True
    End Sub

    Private Sub box_MouseLeave(sender As Object, e As EventArgs) Handles box.MouseLeave
        bMouse = False
    End Sub

#End Region

    Private Class CompareItem
        Inherits EqualityComparer(Of String)

        ''' <summary>
        ''' Matching ignores case and surrounding spaces. Enumerable.Contains calls only this
        ''' method, so GetHashCode does not affect the status check.
        ''' </summary>
        Public Overrides Function Equals(x As String, y As String) As Boolean
            Return x.Trim.ToLower = y.Trim.ToLower
        End Function

        Public Overrides Function GetHashCode(obj As String) As Integer
            Return obj.GetHashCode()
        End Function
    End Class

End Class
End Namespace
