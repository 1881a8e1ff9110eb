' Runs a subclass's long task on a background worker as soon as the form loads, passing it the
' Arguments property. The base class shows the worker's progress on a bar, logs and displays any
' error, and then closes the form. Subclasses supply both the work and the completion step, and
' can raise StatusChange to notify listeners.
Imports System.ComponentModel
Imports TorriLor.Events

Public MustInherit Class Status_Dialog
    Inherits Form

    Protected Sub New()
        InitializeComponent()
    End Sub

#Region "Event"

    ' Declare the event
    Public Event StatusChange As EventHandler(Of Status_Argument)

    ' Raise the event
    Protected Sub OnStatusChange(e As Status_Argument)
        RaiseEvent StatusChange(Me, e)
    End Sub

#End Region

    Private Sub Status_Dialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Arguments must be set before the form is shown, because Load passes its current value to
        ' the worker.
        bw_run.RunWorkerAsync(Arguments)
    End Sub

    Public MustOverride Sub Run_DoWork(bw As BackgroundWorker, e As System.ComponentModel.DoWorkEventArgs)
    Public MustOverride Sub Run_RunWorkerCompleted(bw_run As BackgroundWorker, e As System.ComponentModel.RunWorkerCompletedEventArgs)

    Private Sub bw_run_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw_run.DoWork
        ' This runs on the worker thread, so overrides should not touch controls directly.
        Run_DoWork(bw_run, e)
    End Sub

    Private Sub bw_run_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw_run.RunWorkerCompleted
        ' The window always closes, even after an error. The completion step runs only when the
        ' work raised no error, was not cancelled and set e.Result to something other than Nothing.
        If e.Error IsNot Nothing Then
            LogWrite(e.Error)
            MsgBox(e.Error.Message, vbCritical)
        ElseIf Not e.Cancelled AndAlso e.Result IsNot Nothing Then
            Run_RunWorkerCompleted(bw_run, e)
        End If
        Me.Close()
    End Sub

    Private Sub bw_run_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bw_run.ProgressChanged
        ' A reported percentage outside the bar's Minimum to Maximum range makes this assignment
        ' throw.
        pr_1.Value = e.ProgressPercentage
    End Sub

    Public Property Arguments As Object

    Public Property Caption As String
        Get
            Return lbl_1.Text
        End Get
        Set(value As String)
            lbl_1.Text = value
        End Set
    End Property

End Class
