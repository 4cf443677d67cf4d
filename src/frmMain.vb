''' <summary>
''' Login form for the tool. The constructor registers the tool with the platform and shows the
''' result in lbMsg. Load then reads the saved connection settings from the Access settings file
''' beside the executable and fills any empty box with a default. The confirm button checks the
''' inputs, looks up the database name from the account set and year, and test-connects through the
''' shared clsCN. It then saves the settings back through clsAccCN and opens frmGongJu modally. Load
''' must run before confirm, because Load turns SysDBName into the full path that confirm reuses.
''' </summary>
Public Class frmMain

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        '注册平台注册信息
        Dim clsTmp As New clsGongJu.clsGongJu
        ' Negative results are failures shown in ErrColor, and 1 to 3 are successes shown in
        ' OKColor; any other value leaves lbMsg as it was.
        Select Case clsTmp.PingTaiZHuCe(Application.ExecutablePath, "MIREDEX006", ZHUCEKEY)
            Case -1
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "工具注册文件不存在，不能够完成注册。"
            Case -2
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "没有安装平台，不能完成注册。"
            Case -3
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "工具注册文件编号不正确，不能完成注册。"
            Case -4
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "工具版本和维护通平台版本不符，不能完成注册。"
            Case -5
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "工具信息读取失败，不能完成注册。"
            Case -6
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "维护通平台信息读取失败，不能完成注册。"
            Case -7
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "发生异常错误，工具注册失败。"
            Case 1
                lbMsg.ForeColor = OKColor
                lbMsg.Text = "工具注册成功。"
            Case 2
                lbMsg.ForeColor = OKColor
                lbMsg.Text = "工具注册信息更新成功。"
            Case 3
                lbMsg.ForeColor = OKColor
                lbMsg.Text = "工具注册成功。但无法复制公司LOGO文件。"
        End Select

    End Sub

    Private Sub btQuXiao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQuXiao.Click
        Me.Close()
    End Sub

    Private Sub btQueDing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQueDing.Click
        ' These shared values are set before validation, so a rejected attempt still changes
        ' ZHangTaoHao and NianDu.
        ZHangTaoHao = Trim(txtZHangTao.Text)
        NianDu = numNianDu.Text
        ' Server, user and account set are checked in that order, and the first empty one gets
        ' focus; an empty password is accepted.
        If txtServer.Text = "" Then
            lbMsg.ForeColor = Color.Red
            lbMsg.Text = "请录入服务器名称！"
            txtServer.Focus()
            Exit Sub
        End If
        If txtUser.Text = "" Then
            lbMsg.ForeColor = Color.Red
            lbMsg.Text = "请录入服务器用户名！"
            txtUser.Focus()
            Exit Sub
        End If
        If ZHangTaoHao = "" Then
            lbMsg.ForeColor = Color.Red
            lbMsg.Text = "请录入账套号！"
            txtZHangTao.Focus()
            Exit Sub
        End If
        Dim clsTmp As New clsGongJu.clsGongJu
        ' The shared clsCN keeps these values even if a later check fails.
        clsCN.DBServer = txtServer.Text
        clsCN.DBUser = txtUser.Text
        clsCN.DBPass = txtPass.Text
        ' An empty name means the account set and year were rejected, and clsTmp.ErrMsg holds the
        ' reason.
        clsCN.DBName = clsTmp.GetTongDBName(False, ZHangTaoHao, NianDu)
        If clsCN.DBName = "" Then
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = "录入的帐套号或会计年度错误。" & clsTmp.ErrMsg
            txtZHangTao.Focus()
            Exit Sub
        End If
        Dim connTmp As SqlClient.SqlConnection
        ' Nothing means it could not connect. Otherwise it is only a test and is closed at once.
        connTmp = clsCN.ConnSQL()
        If Not connTmp Is Nothing Then
            connTmp.Close()
        Else
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = "录入的帐套号或会计年度错误。" & clsCN.ErrMsg
            txtZHangTao.Focus()
            Exit Sub
        End If
        Dim connAccTmp As OleDb.OleDbConnection
        ' Load already made SysDBName a full path, so this opens the same settings file it read.
        clsAccCN.DBName = SysDBName
        clsAccCN.DBPass = SysDBPass
        connAccTmp = clsAccCN.AccessLink()

        ' Doubling each single quote keeps a value such as O'Brien inside its literal as O''Brien.
        ' With no WHERE clause, every row of XinXi gets these values, and Load reads back only the
        ' first.
        Dim sqlTmp As String = "UPDATE XinXi SET " & _
        "DBServer = '" & Replace(clsCN.DBServer, "'", "''") & "', " & _
        "DBUser = '" & Replace(clsCN.DBUser, "'", "''") & "', " & _
        "DBPass = '" & Replace(clsCN.DBPass, "'", "''") & "', " & _
        "ZHangTao = '" & Replace(ZHangTaoHao, "'", "''") & "', " & _
        "NianDu = '" & Replace(NianDu, "'", "''") & "'"
        clsAccCN.ExecSQLOle(sqlTmp, connAccTmp)
        connAccTmp.Close()
        lbMsg.ForeColor = OKColor
        lbMsg.Text = "正常登录"
        ' ShowDialog blocks here until frmGongJu closes, with this form still open beneath it.
        Dim frmGongJu As frmGongJu = New frmGongJu
        frmGongJu.ShowDialog()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For "C:\Tools\MIREDEX006.exe" this gives "C:\Tools\MIREDEX006". LastIndexOf is zero-based
        ' (8) and Mid is one-based, so +2 starts at "B" and gives "MIREDEX006".
        MyName = Replace(Application.ExecutablePath, ".exe", "")
        MyName = Mid(MyName, MyName.LastIndexOf("\") + 2)
        Me.Text = MyName

        Dim connTmp As OleDb.OleDbConnection
        Dim drTmp As OleDb.OleDbDataReader
        Dim strTmpSQL As String
        Dim strTmp As String = Application.ExecutablePath
        ' For an executable in "C:\Tools\", Mid keeps "C:\Tools\" and the settings file name is
        ' appended to it.
        SysDBName = Mid(strTmp, 1, strTmp.LastIndexOf("\") + 1) & SysDBName
        ' Dir returns "" when the file is absent, so this exit also skips the defaults below and
        ' leaves the boxes empty.
        If Dir(SysDBName) = "" Then
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = "工具配置文件丢失，工具无法运行。"
            Exit Sub
        End If
        clsAccCN.DBName = SysDBName
        clsAccCN.DBPass = SysDBPass
        connTmp = clsAccCN.AccessLink()
        strTmpSQL = "SELECT DBServer, DBUser, DBPass, ZHangTao, NianDu, " & _
        "CHanPinLei, GongSiMingCHeng FROM XinXi"
        drTmp = clsAccCN.GetDROle(strTmpSQL, connTmp)
        ' Only the first row is read.
        If drTmp.Read() Then
            txtServer.Text = Trim(drTmp.Item("DBServer").ToString)
            txtUser.Text = Trim(drTmp.Item("DBUser").ToString)
            txtPass.Text = Trim(drTmp.Item("DBPass").ToString)
            txtZHangTao.Text = Trim(drTmp.Item("ZHangTao").ToString)
            numNianDu.Text = Trim(drTmp.Item("NianDu").ToString)
            CHanPinLei = Trim(drTmp.Item("CHanPinLei").ToString) & "工具"
            Me.lbCHanPinLei.Text = CHanPinLei
            Me.Text = Me.Text & "  " & Trim(drTmp.Item("GongSiMingCHeng").ToString)
        End If
        drTmp.Close()
        connTmp.Close()

        ' Defaults apply only to values that are still empty after loading. A blank year becomes
        ' the current year.
        If txtServer.Text = "" Then txtServer.Text = "127.0.0.1"
        If txtUser.Text = "" Then txtUser.Text = "sa"
        If txtZHangTao.Text = "" Then txtZHangTao.Text = "001"
        If numNianDu.Text = "" Then numNianDu.Text = Year(Now)

    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        ' Show is not modal, so each click opens another instance.
        Dim frmTmp As New frmXinXi
        frmTmp.Show()
    End Sub

End Class
