' Runs every public Sub of Tests under Xvfb, each on a fresh sample account database (served by
' the SQL Server stand-in in this process), settings file and platform folder.
Imports Mono.Data.Sqlite

Module Runner

    ''' <summary>
    ''' Server and port in SqlClient's "host,port" form; the port is the one that Start is given
    ''' below.
    ''' </summary>
    Public Const Server As String = "127.0.0.1,11433"
    Public Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Public Data As String = Path.Combine(Path.GetTempPath(), "alvora-tests")
    Public PingTai As String = Path.Combine(Data, "PingTai")

    Function Main() As Integer
        Environment.CurrentDirectory = Dir
        ' Read once before any test so it can be written back before each one, whatever the
        ' previous test deleted or saved into it.
        Dim settings() As Byte = File.ReadAllBytes("System_Setting.btd")
        Directory.CreateDirectory(PingTai)
        ' Started once for the whole run; its threads are background threads, so they end with the
        ' process.
        SqlServer.SqlServer.Start(Data, "sa", "", 11433)
        Dim passed As Integer = 0, failed As Integer = 0
        ' Only Shared methods declared on Tests come back, as inherited statics would need
        ' FlattenHierarchy; reflection gives no fixed order, so each test begins from restored
        ' files.
        For Each test As Reflection.MethodInfo In GetType(Tests).GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            File.WriteAllBytes("System_Setting.btd", settings)
            File.Delete(Path.Combine(Data, "UFDATA_001_2005.db"))
            ' The script rebuilds the sample database from scratch; Sql opens it without
            ' FailIfMissing, so SQLite creates the file removed just above.
            Sql(File.ReadAllText("UFDATA_001_2005.sql"))
            For Each name As String In New String() {"PingTai.ini", "GongJu.ini"}
                File.Copy(name, Path.Combine(PingTai, name), True)
            Next
            Environment.SetEnvironmentVariable("PINGTAI_DIR", PingTai)
            clsCN.DBServer = Server : clsCN.DBUser = "sa" : clsCN.DBPass = "" : clsCN.DBName = "UFDATA_001_2005"
            Try
                test.Invoke(Nothing, Nothing)
                passed += 1
                Console.WriteLine("PASS " & test.Name)
            Catch ex As Reflection.TargetInvocationException
                failed += 1
                Console.WriteLine("FAIL " & test.Name & ": " & ex.InnerException.ToString())
            End Try
            ' Copied first because closing a form removes it from OpenForms while the loop runs.
            For Each f As Form In New Collections.Generic.List(Of Form)(Application.OpenForms.Cast(Of Form)())
                f.Close()
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function

    ''' <summary>
    ''' Runs SQL on the sample account database or another SQLite file; gives the first column.
    ''' </summary>
    Function Sql(ByVal text As String, Optional ByVal dbFile As String = Nothing) As String
        ' A relative dbFile, such as the settings file, resolves against Dir, which Main sets as
        ' the current directory.
        Using conn As New SqliteConnection("Data Source=" & If(dbFile, Path.Combine(Data, "UFDATA_001_2005.db")))
            conn.Open()
            Dim r As SqliteDataReader = New SqliteCommand(text, conn).ExecuteReader()
            Dim values As New Collections.Generic.List(Of String)
            While r.Read()
                values.Add(r(0).ToString())
            End While
            r.Close()
            Return String.Join(" ", values)
        End Using
    End Function

    Sub Eq(ByVal expected As Object, ByVal actual As Object)
        ' Object.Equals compares type as well as value, so the integer 3 does not equal the string
        ' "3".
        If Not Object.Equals(expected, actual) Then Throw New Exception("expected <" & expected.ToString() & "> got <" & actual.ToString() & ">")
    End Sub

    ''' <summary>
    ''' Acts on the window of that type once it opens, for windows shown modally.
    ''' </summary>
    Sub WhenOpen(ByVal typeName As String, ByVal action As Action(Of Form))
        ' Must be set up before the click that shows a modal window, since that click returns only
        ' after the window closes; the modal loop still dispatches these ticks, and the timer
        ' stops before the action so that it runs once.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = typeName Then
                                       t.Stop()
                                       action(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Sub ClickButton(ByVal f As Form, ByVal text As String)
        For Each c As Control In f.Controls
            ' Buttons are matched by their shown text, and each match is clicked.
            If TypeOf c Is Button AndAlso c.Text = text Then CType(c, Button).PerformClick()
        Next
    End Sub

    Function ShowMain() As frmMain
        ShowMain = New frmMain
        ShowMain.Show()
    End Function

    Function ShowGongJu() As frmGongJu
        ShowGongJu = New frmGongJu
        ShowGongJu.Show()
    End Function

End Module
