' Holds a configurable button description and the list that collects such buttons. SpecButton
' stores a caption, two bitmaps and enabled and visible flags, and raises a separate event on each
' setter. SpecButtonList subscribes to each added button's AddNew and TabChange events and turns
' them into its own ListChange, which is also raised after every insert, replace, remove and
' clear. Only caption changes reach the list, because the list never subscribes to ImageChange,
' EnabledChange or VisibleChange.
Namespace Toolkit
    ''' <summary>
    ''' ExpandableObjectConverter lets a property grid expand a SpecButton to edit its members in
    ''' place, and ToString supplies the text shown when it is collapsed.
    ''' </summary>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    Public Class SpecButton
        Public Event AddNew As EventHandler
        Public Event TabChange As EventHandler
        Public Event EnabledChange As EventHandler
        Public Event VisibleChange As EventHandler
        Public Event ImageChange As EventHandler

#Region "Public propertyes"

        <ComponentModel.Browsable(False)>
        Public Property IsActive As Boolean

        ''' <summary>
        ''' ReadOnly(True) keeps the identifier visible in a property grid but not editable there.
        ''' </summary>
        <ComponentModel.ReadOnly(True)>
        Public ReadOnly Property UID As String
            Get
                Return _UID
            End Get
        End Property

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                ' Null, empty or whitespace-only input is ignored without an event; otherwise the
                ' value is trimmed, so "  Save " is stored as "Save".
                If value Is Nothing OrElse value.Trim.Count = 0 Then Exit Property
                _caption = value.Trim
                RaiseEvent TabChange(Me, New EventArgs)
            End Set
        End Property

        Public Property Image As Bitmap
            Get
                Return _image
            End Get
            Set(value As Bitmap)
                ' The setter does not compare with the old bitmap, so assigning the same image
                ' still raises ImageChange.
                _image = value
                RaiseEvent ImageChange(Me, New EventArgs)
            End Set
        End Property

        Public Property ImageDisabled As Bitmap
            Get
                Return _imageD
            End Get
            Set(value As Bitmap)
                _imageD = value
                RaiseEvent ImageChange(Me, New EventArgs)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                ' EnabledChange is raised on every assignment, including when the value is
                ' unchanged.
                _enabled = value
                RaiseEvent EnabledChange(Me, New EventArgs)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                RaiseEvent VisibleChange(Me, New EventArgs)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Caption
        End Function

#End Region

#Region "Privat Propertys"
        Private _UID As String
        Private _caption As String = "Button"
        Private _image As Bitmap = Nothing
        Private _imageD As Bitmap = Nothing
        Private _enabled As Boolean = True
        Private _visible As Boolean = True

#End Region

        Sub New()
            MyBase.New
            ' The constructor overwrites the field initializer, so a new button's caption is
            ' "button", not "Button".
            _caption = "button"
            ' A fresh GUID string is made once per instance and stays fixed, since UID has no
            ' setter.
            _UID = Guid.NewGuid.ToString
        End Sub

    End Class

    Public Class SpecButtonList
        Inherits ObjectModel.Collection(Of SpecButton)

        Public Event ListChange As EventHandler
        Public Event ActiveChange As EventHandler

        Protected Overrides Sub InsertItem(index As Integer, item As SpecButton)
            ' The Contains check runs before the base insert, so inserting the same instance twice
            ' attaches its handlers only once.
            If Not Me.Contains(item) Then
                AddHandler item.AddNew, AddressOf TabChange
                AddHandler item.TabChange, AddressOf TabChange
            End If
            MyBase.InsertItem(index, item)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As SpecButton)
            ' When the same instance is already at this index, Contains is true, so nothing new is
            ' attached, and the check below leaves its handlers in place.
            If Not Me.Contains(item) Then
                AddHandler item.AddNew, AddressOf TabChange
                AddHandler item.TabChange, AddressOf TabChange
            End If
            ' The outgoing button is detached unless it stays in the list at another index.
            If Me.Item(index) IsNot item AndAlso Me.Items.Where(Function(x) x Is Me.Item(index)).Count = 1 Then
                RemoveHandler Me.Item(index).AddNew, AddressOf TabChange
                RemoveHandler Me.Item(index).TabChange, AddressOf TabChange
            End If
            MyBase.SetItem(index, item)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        Protected Overrides Sub ClearItems()
            ' All handlers are detached before the base clears the items, while the buttons can
            ' still be reached.
            For Each itm In Me.Items
                RemoveHandler itm.AddNew, AddressOf TabChange
                RemoveHandler itm.TabChange, AddressOf TabChange
            Next
            MyBase.ClearItems()
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            ' The handlers must be detached before the base removal, while Item(index) still
            ' refers to the outgoing button.
            ' A button that is in the list twice keeps its handlers for the other occurrence.
            If Me.Items.Where(Function(x) x Is Me.Item(index)).Count = 1 Then
                RemoveHandler Me.Item(index).AddNew, AddressOf TabChange
                RemoveHandler Me.Item(index).TabChange, AddressOf TabChange
            End If
            MyBase.RemoveItem(index)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Any subscribed button change is forwarded as a ListChange whose sender is the list, not
        ''' the button.
        ''' </summary>
        Private Sub TabChange(sender As Object, e As EventArgs)
            RaiseEvent ListChange(Me, New EventArgs)
        End Sub

    End Class


End Namespace
