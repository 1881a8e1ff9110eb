''' <summary>
''' Panel that turns on double buffering at construction to reduce repaint flicker.
''' </summary>
Public Class Panel_new
    Inherits Panel
    Public Sub New()
        MyBase.New
        Me.DoubleBuffered = True
    End Sub
End Class
