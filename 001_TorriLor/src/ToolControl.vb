' Base class for change and status notifications: setting ChangeData raises DataChange, and
' derived classes call the protected On helpers to raise stop, caption, percent, combined status
' and update events with Me as sender.
Option Explicit On
Option Infer On
Public Class ToolControl
    Public Event DataChange As EventHandler
    Public Event StatusStop As EventHandler
    Public Event StatusCaptionChange As EventHandler(Of Events.String_Argument)
    Public Event StatusPercentChange As EventHandler(Of Events.Integer_Argument)
    Public Event StatusChange As EventHandler(Of Events.Status_Argument)
    Public Event UpdateChange As EventHandler
    Private _ChangeData As Boolean

    Public Property ChangeData As Boolean
        Get
            Return Me._ChangeData
        End Get
        Set(value As Boolean)
            ' DataChange fires on every assignment, even when the value is unchanged, so handlers
            ' must tolerate repeated notifications.
            Me._ChangeData = value
            RaiseEvent DataChange(Me, New EventArgs())
        End Set
    End Property
    Protected Sub OnStatusStop()
        RaiseEvent StatusStop(Me, New EventArgs)
    End Sub
    Protected Sub OnStatusCaptionChange(caption As String)
        RaiseEvent StatusCaptionChange(Me, New Events.String_Argument(caption))
    End Sub
    Protected Sub OnStatusPercentChange(percent As Integer)
        RaiseEvent StatusPercentChange(Me, New Events.Integer_Argument(percent))
    End Sub
    ''' <summary>
    ''' Raises only StatusChange, so subscribers to StatusCaptionChange or StatusPercentChange do
    ''' not see combined updates.
    ''' </summary>
    Protected Sub OnStatusChange(caption As String, percent As Integer)
        RaiseEvent StatusChange(Me, New Events.Status_Argument(caption, percent))
    End Sub
    Protected Sub OnUpdateChange()
        RaiseEvent UpdateChange(Me, New EventArgs)
    End Sub
End Class
