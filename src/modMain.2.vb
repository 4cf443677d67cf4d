Module modMain

    Public MyName, ZHangTaoHao, NianDu As String

    Public CHanPinLei As String

    Public clsAccCN As New clsConn.clsConn

    Public clsCN As New clsConn.clsConn

    Public OKColor As Color = Color.Black
    Public ErrColor As Color = Color.Red

    ''' <summary>
    ''' Holds four paths, indexes 0 through 3.
    ''' </summary>
    Public Pic(3) As String


    Public SysDBName As String = "\bin\Config.TST"

    Public SysDBPass As String = "YOUR_DB_PASSWORD"

    Public Function GetSysPath() As String
        Dim st As String

        st = Application.StartupPath

        ' Appends a backslash only when missing, so callers can join file names onto the result
        ' directly.
        If Mid(st, Len(st), 1) <> "\" Then
            st = st & "\"
        End If

        GetSysPath = st
    End Function

End Module
