Option Strict On
Option Explicit On

Namespace My

    'ПРИМЕЧАНИЕ. Этот файл создаётся автоматически; не изменяйте его напрямую. Чтобы внести изменения,
    ' или если в этом файле возникают ошибки построения, перейдите в конструктор проектов
    ' (откройте свойства проекта или дважды щёлкните узел "Мой проект" в обозревателе решений) и внесите изменения на вкладке "Приложение".
    '
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TorriLor.Main_Form
        End Sub
    End Class
End Namespace
