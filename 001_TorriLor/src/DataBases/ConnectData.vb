' Holds the server, database, user and password for one connection and builds a connection string
' from them.
Namespace DataBases
Public Class ConnectData
    Property host As String
    Property dbName As String
    Property user As String
    Property password As String

    Sub New()

    End Sub

    Sub New(host As String, dbName As String, user As String, password As String)
        Me.host = host
        Me.dbName = dbName
        Me.user = user
        Me.password = password
    End Sub

    ''' <summary>
    ''' Copies all four values from another instance; a Nothing argument throws when its first
    ''' member is read.
    ''' </summary>
    Sub New(value As ConnectData)
        With value
            Me.host = .host
            Me.dbName = .dbName
            Me.user = .user
            Me.password = .password
        End With
    End Sub

    ''' <summary>
    ''' For example, host h, user u, password p and dbName d give Server=h;User
    ''' id=u;password=p;database=d.
    ''' </summary>
    Friend Function ConnectedString() As String
        Return $"Server={host};User id={user};password={password};database={dbName}"
    End Function

End Class
End Namespace
