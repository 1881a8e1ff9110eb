' Holds one user's account record. It is built either empty, to be filled property by property, or
' all at once through the full constructor. Emptiness is judged solely by the token, so a record
' with other fields set still counts as empty without one.
Namespace Settings
Public Class UserData

    Public Property id As Integer
    Public Property login As String
    Public Property token As String
    Public Property email As String
    Public Property userTypeId As Integer
    Public Property blocked As Boolean
    Public Property deleted As Boolean

    Sub New()

    End Sub

    Sub New(id As Integer,
            login As String,
            token As String,
            email As String,
            userTypeId As Integer,
            blocked As Boolean,
            deleted As Boolean)

        Me.id = id
        Me.login = login
        Me.token = token
        Me.email = email
        Me.userTypeId = userTypeId
        Me.blocked = blocked
        Me.deleted = deleted
    End Sub

    'Проверка на пустоту
    Friend Function IsEmpty() As Boolean
        ' A whitespace-only token counts as empty; for example "  " trims to length zero.
        Return token Is Nothing OrElse token.Trim().Count = 0
    End Function

End Class
End Namespace
