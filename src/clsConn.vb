Namespace Global.clsConn

    ''' <summary>
    ''' Data access: clsConnSQL for the account database on SQL Server, clsConnAccess for the
    ''' tool's settings file.
    ''' </summary>
    Public Class clsConn

        Public Class clsConnSQL

            Public DBServer As String = ""
            Public DBUser As String = ""
            Public DBPass As String = ""
            Public DBName As String = ""
            Public ErrMsg As String = ""

            ''' <summary>
            ''' Returns an open connection, or Nothing with the reason in ErrMsg.
            ''' </summary>
            Public Function ConnSQL() As SqlClient.SqlConnection
                Dim conn As New SqlClient.SqlConnection("Data Source=" & DBServer & _
                    ";Initial Catalog=" & DBName & ";User ID=" & DBUser & ";Password=" & DBPass)
                Try
                    conn.Open()
                    ErrMsg = ""
                    Return conn
                Catch ex As Exception
                    ErrMsg = ex.Message
                    Return Nothing
                End Try
            End Function

            Public Function GetDR(ByVal SqlStr As String, ByVal conn As SqlClient.SqlConnection) As SqlClient.SqlDataReader
                Return New SqlClient.SqlCommand(SqlStr, conn).ExecuteReader()
            End Function

            ''' <summary>
            ''' Runs a statement on a connection of its own. False means it failed, with the
            ''' reason in ErrMsg.
            ''' </summary>
            Public Function ExecSQL(ByVal SqlStr As String) As Boolean
                Dim conn As SqlClient.SqlConnection = ConnSQL()
                If conn Is Nothing Then Return False
                Try
                    Dim cmd As New SqlClient.SqlCommand(SqlStr, conn)
                    cmd.ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ErrMsg = ex.Message
                    Return False
                Finally
                    conn.Close()
                End Try
            End Function

        End Class

        Public Class clsConnAccess

            ''' <summary>
            ''' The path of the database file.
            ''' </summary>
            Public DBName As String = ""
            Public DBPass As String = ""

            Public Function AccessLink() As OleDb.OleDbConnection
                Dim conn As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                    DBName & ";Jet OLEDB:Database Password=" & DBPass)
                conn.Open()
                Return conn
            End Function

            Public Function GetDROle(ByVal SqlStr As String, ByVal conn As OleDb.OleDbConnection) As OleDb.OleDbDataReader
                Return New OleDb.OleDbCommand(SqlStr, conn).ExecuteReader()
            End Function

            Public Sub ExecSQLOle(ByVal SqlStr As String, ByVal conn As OleDb.OleDbConnection)
                Dim cmd As New OleDb.OleDbCommand(SqlStr, conn)
                cmd.ExecuteNonQuery()
            End Sub

        End Class

    End Class

End Namespace
