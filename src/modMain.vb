' Holds the state shared across the tool: the registration key, login and account-set values,
' colours for OK and error messages, and the file names of the settings file and style file. The
' single clsCN and clsAccCN instances are set by frmMain and reused for every connection.
' GetSysPath returns the startup folder with a trailing backslash.
Imports clsSystem.clsAccess
Imports clsConn.clsConn
Imports clsConn.clsConfig
Imports clsGongJu.clsGongJu

Module modMain

    Public Const ZHUCEKEY As String = "-1"

    ' *** 登录信息 ***
    Public GongSiMingCHeng As String = ""
    Public UserID As String = "1"
    Public UserName As String = ""
    Public CHanPinLei As String = ""

    ' *** 操作员登录 ***
    Public MyName As String = ""
    Public StyleName As String = ""
    Public MyAuthority As String = ""
    Public SysStyleName As String = "System_Style.ini"
    ''' <summary>
    ''' Stored as a bare file name. frmMain_Load prefixes the executable's folder once.
    ''' </summary>
    Public SysDBName As String = "System_Setting.btd"
    Public SysDBPass As String = "<ACCESS_DB_PASSWORD>"

    ' *** 当前帐套号 ***
    Public ZHangTaoHao As String = ""
    Public ZHangTaoMing As String = ""
    Public NianDu As String = ""
    Public zYuE As Boolean
    Public zChuNa As Boolean

    Public OKColor As Color = Color.MediumBlue
    Public OKStyle As FontStyle = FontStyle.Regular
    Public ErrColor As Color = Color.Red
    Public ErrStyle As FontStyle = FontStyle.Bold
    Public BackColor As Color = Color.Linen

    Public tmpTime As Long

    Public clsCN As New clsConn.clsConn.clsConnSQL
    Public clsAccCN As New clsConn.clsConn.clsConnAccess

    ''' <summary>
    ''' The VB upper bound gives four elements, 0 to 3.
    ''' </summary>
    Public Pic(3) As String

    Public Function GetSysPath() As String
        Dim st As String

        st = Application.StartupPath

        ' For "C:\Tools" this gives "C:\Tools\"; a path that already ends in a backslash, such as
        ' "C:\", is left unchanged.
        If Mid(st, Len(st), 1) <> "\" Then
            st = st & "\"
        End If

        GetSysPath = st
    End Function

End Module
