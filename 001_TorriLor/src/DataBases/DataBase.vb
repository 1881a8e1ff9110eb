' Wraps one ConnectData, which stays Nothing after the parameterless constructor until it is set.
Namespace DataBases
Public Class DataBase

    Property ConnectData As ConnectData

    Sub New()

    End Sub
    Sub New(connectData As ConnectData)
        Me.ConnectData = connectData
    End Sub

End Class
End Namespace
