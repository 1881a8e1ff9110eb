' Carries one page's drawing context to a print-page handler: a Graphics to draw on, the margin
' and page rectangles and the page settings, all fixed at construction except the Graphics. The
' handler reports back through HasMorePages and Cancel, which stay False until it sets them. Code
' in the same assembly can swap the Graphics with SetGraphics and later free it with Dispose.
Imports System.Drawing

Public Class PrintPageEventArgs
    Inherits System.EventArgs
    Private _hasMorePages As Boolean
    Private _cancel As Boolean
    Private _graphics As Graphics
    Private ReadOnly _marginBounds As Rectangle
    Private ReadOnly _pageBounds As Rectangle
    Private ReadOnly _pageSettings As Printing.PageSettings

    Public Property Cancel As Boolean
        Get
            Return _cancel
        End Get
        Set(ByVal value As Boolean)
            _cancel = Value
        End Set
    End Property

    Public ReadOnly Property Graphics As Graphics
        Get
            Return _graphics
        End Get
    End Property

    Public Property HasMorePages As Boolean
        Get
            Return _hasMorePages
        End Get
        Set(ByVal value As Boolean)
            _hasMorePages = Value
        End Set
    End Property

    Public ReadOnly Property MarginBounds As Rectangle
        Get
            Return _marginBounds
        End Get
    End Property

    Public ReadOnly Property PageBounds As Rectangle
        Get
            Return _pageBounds
        End Get
    End Property

    Public ReadOnly Property PageSettings As Printing.PageSettings
        Get
            Return _pageSettings
        End Get
    End Property

    Public Sub New(ByVal graphics As Graphics, ByVal marginBounds As Rectangle, ByVal pageBounds As Rectangle, ByVal pageSettings As Printing.PageSettings)
        _graphics = graphics
        _marginBounds = marginBounds
        _pageBounds = pageBounds
        _pageSettings = pageSettings
    End Sub

    ' Disposes the graphics object.
    Friend Sub Dispose()
        ' Disposes whatever Graphics is current when called, so after SetGraphics it is the
        ' replacement that gets disposed, not the one passed to the constructor.
        Me.Graphics.Dispose()
    End Sub

    ' Replaces the graphics object.
    Friend Sub SetGraphics(ByVal value As Graphics)
        _graphics = value
    End Sub
End Class
