' Stand-in for Microsoft SQL Server: a small TDS server on 127.0.0.1 that speaks as much of the
' protocol as Mono's SqlClient uses (PRELOGIN without encryption, LOGIN7 with one login, SQL
' batches) and hands the SQL to SQLite, one file <database>.db per database in one folder.
' Usage: SqlServer.exe <folder> <user> <password> [port, 1433]
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Public Module SqlServer

    Private Folder, User, Pass As String

    Sub Main(ByVal args() As String)
        Start(args(0), args(1), args(2), If(args.Length > 3, CInt(args(3)), 1433))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Listens on 127.0.0.1 and serves each client on a thread of its own.
    ''' </summary>
    Public Sub Start(ByVal DataFolder As String, ByVal UserName As String, ByVal Password As String, ByVal Port As Integer)
        Folder = DataFolder : User = UserName : Pass = Password
        ' Only the loopback address is listened on, where SQL Server can take connections from
        ' other machines.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, Port)
        listener.Start()
        Dim accept As New Threading.Thread(
            Sub()
                Do
                    Dim t As New Threading.Thread(AddressOf Serve)
                    t.IsBackground = True
                    t.Start(listener.AcceptTcpClient())
                Loop
            End Sub)
        accept.IsBackground = True
        accept.Start()
    End Sub

    Private Sub Serve(ByVal client As Object)
        Dim s As Stream = CType(client, Net.Sockets.TcpClient).GetStream()
        Dim dbFile As String = Nothing
        Try
            Do
                Dim type As Byte
                Dim msg() As Byte = ReadMessage(s, type)
                Dim w As New BinaryWriter(New MemoryStream())
                Select Case type
                    Case 18 ' PRELOGIN: version 15.0, encryption not supported
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 255, 15, 0, 0, 0, 0, 0, 2})
                    Case 16 ' LOGIN7
                        dbFile = Login(msg, w)
                    Case 1 ' SQL batch
                        Batch(msg, dbFile, w)
                    Case Else ' attention and anything else
                        Done(w, &H20, 0)
                End Select
                Send(s, CType(w.BaseStream, MemoryStream).ToArray())
            Loop
        Catch ex As IOException
        Finally
            CType(client, Net.Sockets.TcpClient).Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the packets of one message up to the one marked end of message.
    ''' </summary>
    Private Function ReadMessage(ByVal s As Stream, ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream()
        Do
            Dim head() As Byte = ReadBytes(s, 8)
            type = head(0)
            ms.Write(ReadBytes(s, head(2) * 256 + head(3) - 8), 0, head(2) * 256 + head(3) - 8)
            If (head(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadBytes(ByVal s As Stream, ByVal count As Integer) As Byte()
        Dim b(count - 1) As Byte
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = s.Read(b, got, count - got)
            If n = 0 Then Throw New EndOfStreamException()
            got += n
        End While
        Return b
    End Function

    ''' <summary>
    ''' Sends one reply message in packets of at most 4096 bytes.
    ''' </summary>
    Private Sub Send(ByVal s As Stream, ByVal data() As Byte)
        Dim pos As Integer = 0
        Do
            Dim n As Integer = Math.Min(4088, data.Length - pos)
            Dim last As Boolean = pos + n = data.Length
            s.Write(New Byte() {4, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, 1, 0}, 0, 8)
            s.Write(data, pos, n)
            pos += n
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Checks the login and opens its database. Returns the database's file, or Nothing.
    ''' </summary>
    Private Function Login(ByVal msg() As Byte, ByVal w As BinaryWriter) As String
        Dim userName As String = Field(msg, 40)
        Dim pw() As Byte = Encoding.Unicode.GetBytes(Field(msg, 44))
        For i As Integer = 0 To pw.Length - 1 ' undo the wire format's nibble swap and XOR
            Dim b As Integer = pw(i) Xor &HA5
            pw(i) = CByte(((b << 4) Or (b >> 4)) And 255)
        Next
        Dim db As String = Field(msg, 68)
        Dim dbFile As String = Path.Combine(Folder, db & ".db")
        If userName <> User OrElse Encoding.Unicode.GetString(pw) <> Pass Then
            ErrorToken(w, 18456, 14, "Login failed for user '" & userName & "'.")
        ElseIf db = "" OrElse Not File.Exists(dbFile) Then
            ErrorToken(w, 4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
        Else
            Dim env As New BinaryWriter(New MemoryStream())
            env.Write(CByte(1))
            BVarChar(env, db)
            BVarChar(env, "")
            Token(w, &HE3, env)
            Dim ack As New BinaryWriter(New MemoryStream())
            ack.Write(New Byte() {1, &H74, 0, 0, 4})
            BVarChar(ack, "SqlServer")
            ack.Write(New Byte() {15, 0, 0, 0})
            Token(w, &HAD, ack)
            Done(w, 0, 0)
            Return dbFile
        End If
        Done(w, 2, 0)
        Return Nothing
    End Function

    Private Function Field(ByVal msg() As Byte, ByVal pos As Integer) As String
        Return Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, pos), BitConverter.ToUInt16(msg, pos + 2) * 2)
    End Function

    ''' <summary>
    ''' Runs a batch on SQLite and answers with its rows or the number of rows changed.
    ''' </summary>
    Private Sub Batch(ByVal msg() As Byte, ByVal dbFile As String, ByVal w As BinaryWriter)
        Dim skip As Integer = BitConverter.ToInt32(msg, 0) ' ALL_HEADERS
        Dim sql As String = Encoding.Unicode.GetString(msg, skip, msg.Length - skip)
        ' Only a batch that is one SELECT TOP statement is rewritten to SQLite's LIMIT; any other
        ' T-SQL-only syntax reaches SQLite unchanged and fails.
        sql = RegularExpressions.Regex.Replace(sql, "^\s*SELECT\s+TOP\s+(\d+)\s+(.*?)\s*;?\s*$", "SELECT $2 LIMIT $1",
            RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.Singleline)
        Try
            ' A fresh SQLite connection per batch means a transaction begun in one batch does not
            ' carry into the next, unlike SQL Server, where it lasts for the session.
            Using conn As New SqliteConnection("Data Source=" & dbFile & ";FailIfMissing=True")
                conn.Open()
                Using r As SqliteDataReader = New SqliteCommand(sql, conn).ExecuteReader()
                    If r.FieldCount = 0 Then
                        Done(w, &H10, r.RecordsAffected)
                        Return
                    End If
                    Dim rows As New Collections.Generic.List(Of Object())
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        rows.Add(row)
                    End While
                    ' A column whose values are all integers goes as bigint, any other as nvarchar.
                    Dim isInt(r.FieldCount - 1) As Boolean
                    w.Write(CByte(&H81))
                    w.Write(CUShort(r.FieldCount))
                    For c As Integer = 0 To r.FieldCount - 1
                        Dim col As Integer = c
                        ' Column types come from the values, not the declared types, so a real or
                        ' date column reaches the client as text where SQL Server would send its
                        ' own type, and a query with no rows reports every column as bigint.
                        isInt(c) = rows.TrueForAll(Function(v) TypeOf v(col) Is Long OrElse TypeOf v(col) Is DBNull)
                        w.Write(0UI)
                        w.Write(CUShort(1))
                        If isInt(c) Then
                            w.Write(New Byte() {&H26, 8})
                        Else
                            w.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
                        End If
                        BVarChar(w, r.GetName(c))
                    Next
                    For Each row As Object() In rows
                        w.Write(CByte(&HD1))
                        For c As Integer = 0 To row.Length - 1
                            If isInt(c) Then
                                If TypeOf row(c) Is DBNull Then
                                    w.Write(CByte(0))
                                Else
                                    w.Write(CByte(8))
                                    w.Write(CLng(row(c)))
                                End If
                            ElseIf TypeOf row(c) Is DBNull Then
                                w.Write(&HFFFFUS)
                            Else
                                Dim text() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(row(c)))
                                w.Write(CUShort(text.Length))
                                w.Write(text)
                            End If
                        Next
                    Next
                    Done(w, &H10, rows.Count)
                End Using
            End Using
        Catch ex As SqliteException
            ' Every SQLite failure is reported as error 50000 with SQLite's message, not the
            ' number SQL Server would give for that error.
            ErrorToken(w, 50000, 16, ex.Message)
            Done(w, 2, 0)
        End Try
    End Sub

    Private Sub BVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>
    ''' Writes a token whose body is preceded by its length.
    ''' </summary>
    Private Sub Token(ByVal w As BinaryWriter, ByVal type As Byte, ByVal body As BinaryWriter)
        Dim data() As Byte = CType(body.BaseStream, MemoryStream).ToArray()
        w.Write(type)
        w.Write(CUShort(data.Length))
        w.Write(data)
    End Sub

    Private Sub ErrorToken(ByVal w As BinaryWriter, ByVal number As Integer, ByVal severity As Byte, ByVal text As String)
        Dim e As New BinaryWriter(New MemoryStream())
        e.Write(number)
        e.Write(New Byte() {1, severity})
        e.Write(CUShort(text.Length))
        e.Write(Encoding.Unicode.GetBytes(text))
        BVarChar(e, "SqlServer")
        BVarChar(e, "")
        e.Write(1)
        Token(w, &HAA, e)
    End Sub

    ''' <summary>
    ''' DONE with its status (&amp;H10 count, 2 error, &amp;H20 attention) and row count.
    ''' </summary>
    Private Sub Done(ByVal w As BinaryWriter, ByVal status As UShort, ByVal count As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(CUShort(0))
        w.Write(count)
    End Sub

End Module
