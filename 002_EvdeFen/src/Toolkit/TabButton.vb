' Models header tabs and the ordered list that tracks them for a tab header. TabButton keeps a
' trimmed caption, a display caption, a width kept at or above the header's minimum, a visibility
' flag and a bit set of special buttons (close, edit, delete), and raises TabChange when the
' caption, visibility or special-button flags change. TabsList subscribes to each tab's AddNew and
' TabChange events, turns them and every insert, replace, remove or clear into ListChange, and
' keeps track of which tab is active. SetActive makes the list's one IsActive flag follow an
' index, and GetActive reads it back.
Namespace Toolkit
    Public Class TabButton

        Public Event AddNew As EventHandler
        Public Event TabChange As EventHandler

#Region "Public Properties"

        ''' <summary>
        ''' The auto-property raises no event, so activity changes are announced only when they go
        ''' through TabsList.SetActive.
        ''' </summary>
        <ComponentModel.Browsable(False)>
        Public Property IsActive As Boolean

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                ' Blank or null captions are rejected without an event; "  Tab 1 " becomes "Tab
                ' 1".
                If value Is Nothing OrElse value.Trim.Count = 0 Then Exit Property
                _caption = value.Trim
                RaiseEvent TabChange(Me, New EventArgs)
            End Set
        End Property

        <ComponentModel.Browsable(False)>
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                ' Widths below the header's minimum are raised to it, so any smaller value,
                ' including zero or a negative one, stores TAB_MIN_WIDTH; no event is raised.
                If value < RgTabHeader.TAB_MIN_WIDTH Then value = RgTabHeader.TAB_MIN_WIDTH
                _width = value
            End Set
        End Property

        <ComponentModel.Category("Buttons")>
        Public Property ButtonClose As Boolean
            Get
                ' Each special button is one bit in the flag set, so the three Boolean properties
                ' can be combined freely.
                Return (_specButton And Enums.TabSpecButton.Closed) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    _specButton = _specButton Or Enums.TabSpecButton.Closed
                Else
                    ' Clearing uses And Not, so with Closed and Edited both set, turning off
                    ' ButtonClose leaves only Edited.
                    _specButton = _specButton And (Not Enums.TabSpecButton.Closed)
                End If
                RaiseEvent TabChange(Me, New EventArgs)
            End Set
        End Property

        <ComponentModel.Category("Buttons")>
        Public Property ButtonEdit As Boolean
            Get
                Return (_specButton And Enums.TabSpecButton.Edited) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    _specButton = _specButton Or Enums.TabSpecButton.Edited
                Else
                    _specButton = _specButton And (Not Enums.TabSpecButton.Edited)
                End If
                RaiseEvent TabChange(Me, New EventArgs)
            End Set
        End Property

        <ComponentModel.Category("Buttons")>
        Public Property ButtonDelet As Boolean
            Get
                Return (_specButton And Enums.TabSpecButton.Deleted) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    _specButton = _specButton Or Enums.TabSpecButton.Deleted
                Else
                    _specButton = _specButton And (Not Enums.TabSpecButton.Deleted)
                End If
                RaiseEvent TabChange(Me, New EventArgs)
            End Set
        End Property

        <ComponentModel.Browsable(False)>
        Public ReadOnly Property SpecButton As Enums.TabSpecButton
            Get
                Return _specButton
            End Get
        End Property

        ''' <summary>
        ''' The setter stores the value as given, with no trimming and no event.
        ''' </summary>
        <ComponentModel.Browsable(False)>
        Public Property DiasplayCaption As String
            Get
                Return _displayCaption
            End Get
            Set(value As String)
                _displayCaption = value
            End Set
        End Property

        <ComponentModel.ReadOnly(True)>
        Public ReadOnly Property UID As String
            Get
                Return _UID
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                ' Unlike the caption and flag setters, assigning the current value returns early
                ' and raises nothing.
                If _Visible = value Then Exit Property
                _Visible = value
                RaiseEvent TabChange(Me, New EventArgs)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Caption
        End Function

#End Region

#Region "Privat Propertyes"

        Private _UID As String
        Private _caption As String = "Вкладка"
        Private _displayCaption As String
        Private _specButton As Enums.TabSpecButton = Enums.TabSpecButton.None
        ''' <summary>
        ''' A new tab starts at the minimum width, the same value the Width setter enforces.
        ''' </summary>
        Private _width As Integer = RgTabHeader.TAB_MIN_WIDTH
        Private _Visible As Boolean = True

#End Region

        Sub New()
            ' Each tab gets its own GUID string at construction, and UID has no setter to change
            ' it.
            _UID = Guid.NewGuid.ToString
            RaiseEvent AddNew(Me, New EventArgs)
        End Sub

    End Class

    Public Class TabsList
        Inherits ObjectModel.Collection(Of TabButton)
        Public Event ListChange As EventHandler
        Public Event ActiveChange As EventHandler

        Protected Overrides Sub InsertItem(index As Integer, item As TabButton)
            ' The subscription is skipped for an instance already in the list, so a tab present at
            ' two indexes has only one set of handlers.
            If Not Me.Contains(item) Then
                AddHandler item.AddNew, AddressOf TabChange
                AddHandler item.TabChange, AddressOf TabChange
            End If
            MyBase.InsertItem(index, item)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As TabButton)
            ' Replacing an index with the tab already there leaves its handlers alone, because
            ' Contains is true and the outgoing check below fails.
            If Not Me.Contains(item) Then
                AddHandler item.AddNew, AddressOf TabChange
                AddHandler item.TabChange, AddressOf TabChange
            End If
            ' The outgoing tab is detached unless it stays in the list at another index.
            If Me.Item(index) IsNot item AndAlso Me.Items.Where(Function(x) x Is Me.Item(index)).Count = 1 Then
                RemoveHandler Me.Item(index).AddNew, AddressOf TabChange
                RemoveHandler Me.Item(index).TabChange, AddressOf TabChange
            End If
            MyBase.SetItem(index, item)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        Protected Overrides Sub ClearItems()
            ' Every tab is detached before the base clear, while the items can still be
            ' enumerated.
            For Each itm In Me.Items
                RemoveHandler itm.AddNew, AddressOf TabChange
                RemoveHandler itm.TabChange, AddressOf TabChange
            Next
            MyBase.ClearItems()
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            ' The handlers must be detached before the base removal, while Item(index) still
            ' refers to the outgoing tab.
            ' A tab that is in the list twice keeps its handlers for the other occurrence.
            If Me.Items.Where(Function(x) x Is Me.Item(index)).Count = 1 Then
                RemoveHandler Me.Item(index).AddNew, AddressOf TabChange
                RemoveHandler Me.Item(index).TabChange, AddressOf TabChange
            End If
            MyBase.RemoveItem(index)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Tab-level changes reach listeners only through this handler, reported as a list change
        ''' with the list as sender.
        ''' </summary>
        Private Sub TabChange(sender As Object, e As EventArgs)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Устанавливает выбранный элемент в соответствии с индексом
        ''' Вызывается на подписанном обработчике только! Так как ущеплен через события не ставить Itm.IsActive=
        ''' Лучше использовать этот метод
        ''' </summary>
        ''' <param name="index"></param>
        Friend Sub SetActive(index As Integer)
            ' needEvent becomes True only if at least one IsActive flag actually flips, so calling
            ' SetActive with the current active index raises nothing.
            Dim needEvent = False
            For indx As Integer = 0 To Me.Count - 1
                Dim item = Me.Item(indx)
                ' The loop activates only the tab at index and clears the flag everywhere else; an
                ' index outside 0 to Count - 1, such as -1, just deactivates all tabs.
                If indx = index AndAlso item.IsActive = False Then
                    needEvent = True
                    item.IsActive = True
                ElseIf indx <> index AndAlso item.IsActive = True Then
                    needEvent = True
                    item.IsActive = False
                End If
            Next
            ' ListChange is raised before ActiveChange, and both are raised once per call, however
            ' many flags changed.
            If needEvent Then
                RaiseEvent ListChange(Me, New EventArgs)
                RaiseEvent ActiveChange(Me, New EventArgs)
            End If
        End Sub

        Friend Function GetActive() As Integer
            ' The first tab whose IsActive is set wins, so if two tabs were marked active, the
            ' lower index is returned.
            For indx As Integer = 0 To Me.Count - 1
                If Me.Item(indx).IsActive Then
                    Return indx
                End If
            Next
            ' With no active tab, a non-empty list reports index 0 and an empty list reports -1;
            ' three inactive tabs give 0.
            If Me.Count <> 0 Then
                Return 0
            End If
            Return -1
        End Function

    End Class

End Namespace
