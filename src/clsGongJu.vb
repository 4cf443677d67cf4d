Namespace Global.clsGongJu

    Public Class clsGongJu

        Public ErrMsg As String = ""

        ''' <summary>
        ''' The account database of an account set and year, such as UFDATA_001_2005, or "" with
        ''' the reason in ErrMsg.
        ''' </summary>
        Public Function GetTongDBName(ByVal bSys As Boolean, ByVal ZHangTao As String, ByVal NianDu As String) As String
            ErrMsg = ""
            If Not ZHangTao Like "###" Then
                ErrMsg = "帐套号应为三位数字。"
                Return ""
            End If
            If Not NianDu Like "####" Then
                ErrMsg = "会计年度应为四位数字。"
                Return ""
            End If
            Return "UFDATA_" & ZHangTao & "_" & NianDu
        End Function

        ''' <summary>
        ''' Reads the key=value lines of a file.
        ''' </summary>
        Private Function ReadIni(ByVal FileName As String) As Collections.Generic.Dictionary(Of String, String)
            Dim ini As New Collections.Generic.Dictionary(Of String, String)
            For Each line As String In IO.File.ReadAllLines(FileName)
                Dim i As Integer = line.IndexOf("=")
                If i > 0 Then ini(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
            Next
            Return ini
        End Function

        ''' <summary>
        ''' Registers the tool with the maintenance platform, found through the setting
        ''' PINGTAI_DIR: its entry in the platform's tool list GongJu.ini, and its logo copied
        ''' into the platform's folder. The tool's own file is ZHuCe.ini beside the executable.
        ''' Returns -1 to -7 on failure, 1 registered, 2 updated, 3 registered without the logo.
        ''' </summary>
        Public Function PingTaiZHuCe(ByVal ExePath As String, ByVal BianHao As String, ByVal ZHuCeMa As String) As Integer
            Try
                Dim GongJuDir As String = IO.Path.GetDirectoryName(ExePath)
                Dim ZHuCeFile As String = IO.Path.Combine(GongJuDir, "ZHuCe.ini")
                If Not IO.File.Exists(ZHuCeFile) Then Return -1
                Dim GongJu As Collections.Generic.Dictionary(Of String, String)
                Try
                    GongJu = ReadIni(ZHuCeFile)
                Catch
                    Return -5
                End Try
                For Each key As String In New String() {"BianHao", "BanBen", "MingCHeng", "LOGO"}
                    If Not GongJu.ContainsKey(key) Then Return -5
                Next
                If GongJu("BianHao") <> BianHao Then Return -3

                Dim PingTaiDir As String = Environment.GetEnvironmentVariable("PINGTAI_DIR")
                If PingTaiDir = "" OrElse Not IO.Directory.Exists(PingTaiDir) Then Return -2
                Dim PingTai As Collections.Generic.Dictionary(Of String, String)
                Try
                    PingTai = ReadIni(IO.Path.Combine(PingTaiDir, "PingTai.ini"))
                Catch
                    Return -6
                End Try
                If Not PingTai.ContainsKey("BanBen") Then Return -6
                If PingTai("BanBen") <> GongJu("BanBen") Then Return -4

                Dim ListFile As String = IO.Path.Combine(PingTaiDir, "GongJu.ini")
                Dim Lines As New Collections.Generic.List(Of String)(IO.File.ReadAllLines(ListFile))
                Dim Entry As String = BianHao & "=" & GongJu("MingCHeng") & "|" & GongJu("BanBen") & "|" & ExePath & "|" & ZHuCeMa
                Dim Result As Integer = 1
                For i As Integer = 0 To Lines.Count - 1
                    If Lines(i).StartsWith(BianHao & "=") Then
                        Lines(i) = Entry
                        Result = 2
                    End If
                Next
                If Result = 1 Then Lines.Add(Entry)
                IO.File.WriteAllLines(ListFile, Lines.ToArray())

                Try
                    IO.File.Copy(IO.Path.Combine(GongJuDir, GongJu("LOGO")), IO.Path.Combine(PingTaiDir, GongJu("LOGO")), True)
                Catch
                    Return 3
                End Try
                Return Result
            Catch
                Return -7
            End Try
        End Function

    End Class

End Namespace
