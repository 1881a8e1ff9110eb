Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Namespace RgTreeViewNew
    Public Class NodeNewEventArgm
        Inherits EventArgs

        ''' <summary>
        ''' ReadOnly only fixes which row is referenced; handlers can still change the DataRow's own
        ''' values.
        ''' </summary>
        Public ReadOnly nod As DataRow
        Sub New(nod As DataRow)
            Me.nod = nod
        End Sub

    End Class

    ''' <summary>
    ''' Carries a caption string together with the DataRow it belongs to, both fixed at
    ''' construction.
    ''' </summary>
    Public Class TreeCaption_EventArgm
        Inherits EventArgs

        Public ReadOnly caption As String
        Public ReadOnly nod As DataRow
        Sub New(caption As String, nod As DataRow)
            Me.caption = caption
            Me.nod = nod
        End Sub

    End Class

    ''' <summary>
    ''' Pairs a DataRow with two drawing rectangles, which can be set after construction while the
    ''' row cannot.
    ''' </summary>
    Public Class NodeDrawItem
        Public ReadOnly mNode As DataRow
        ''' <summary>
        ''' Both areas are Rectangle.Empty until assigned, and Empty.Contains is false for every
        ''' point.
        ''' </summary>
        Public Property CheckedRectagle As Rectangle
        Public Property TextRectagle As Rectangle

        Public Sub New(node As DataRow)
            mNode = node
        End Sub
    End Class
End Namespace
