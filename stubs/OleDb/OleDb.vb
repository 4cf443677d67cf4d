' Stand-in for the OLE DB (Jet) provider, which Mono does not implement: the classes that
' clsConnAccess and frmMain use, handing the SQL to a SQLite file through Mono.Data.Sqlite.
' The Jet database password in the connection string is accepted as given and not checked:
' the SQLite file has none.
Imports Mono.Data.Sqlite

Public Class OleDbConnection

    Friend Conn As SqliteConnection

    ''' <summary>
    ''' Takes the file from "Data Source=" of a Jet connection string.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        For Each part As String In ConnectionString.Split(";"c)
            Dim kv() As String = part.Split(New Char() {"="c}, 2)
            If kv(0).Trim().ToLower() = "data source" Then
                Conn = New SqliteConnection("Data Source=" & kv(1).Trim() & ";FailIfMissing=True")
            End If
        Next
    End Sub

    Public Sub Open()
        Conn.Open()
    End Sub

    Public Sub Close()
        Conn.Close()
    End Sub

End Class

Public Class OleDbCommand

    Private Cmd As SqliteCommand

    Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
        Cmd = New SqliteCommand(CommandText, Connection.Conn)
    End Sub

    Public Function ExecuteReader() As OleDbDataReader
        Return New OleDbDataReader(Cmd.ExecuteReader())
    End Function

    Public Function ExecuteNonQuery() As Integer
        Return Cmd.ExecuteNonQuery()
    End Function

End Class

Public Class OleDbDataReader

    Private Reader As SqliteDataReader

    Friend Sub New(ByVal Reader As SqliteDataReader)
        Me.Reader = Reader
    End Sub

    Public Function Read() As Boolean
        Return Reader.Read()
    End Function

    Default Public ReadOnly Property Item(ByVal Name As String) As Object
        Get
            Return Reader(Name)
        End Get
    End Property

    Public Sub Close()
        Reader.Close()
    End Sub

End Class
