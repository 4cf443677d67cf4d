''' <summary>
''' Drives the forms through their controls and checks their labels, the platform's files and the
''' sample account database. Runner.Main calls each Shared Sub after restoring the settings file,
''' the database and the platform folder, so a test may change them freely. Registration happens
''' when frmMain opens, logging in opens frmGongJu, and frmGongJu renumbers the vouchers of one type
''' and period.
''' </summary>
Public Class Tests

    Public Shared Sub StartRegistersAndLoadsSettings()
        Dim f As frmMain = ShowMain()
        Eq("工具注册成功。", f.lbMsg.Text)
        ' The entry follows PingTaiZHuCe's layout, number=name|version|exe path|code, with the
        ' name and version taken from ZHuCe.ini beside the test executable.
        Eq(True, File.ReadAllText(Path.Combine(PingTai, "GongJu.ini")).StartsWith("MIREDEX006=插入空凭证号|1.0|"))
        Eq(True, File.Exists(Path.Combine(PingTai, "LOGO.png")))
        Eq("127.0.0.1|sa|001|2005|总账工具", String.Join("|", f.txtServer.Text, f.txtUser.Text, f.txtZHangTao.Text, f.numNianDu.Text, f.lbCHanPinLei.Text))
        Eq(True, f.Text.EndsWith("  示例公司"))
        ' A second start finds its own entry already listed, so PingTaiZHuCe returns 2 and the
        ' update message shows.
        Eq("工具注册信息更新成功。", ShowMain().lbMsg.Text)
    End Sub

    Public Shared Sub RegistrationFailures()
        Dim g As New clsGongJu.clsGongJu
        Dim exe As String = Path.Combine(Dir, "ALVORA.exe")
        Dim other As String = Path.Combine(Data, "tool")
        Directory.CreateDirectory(other)
        File.Delete(Path.Combine(other, "ZHuCe.ini"))
        ' The other folder has no ZHuCe.ini, which gives -1.
        Eq(-1, g.PingTaiZHuCe(Path.Combine(other, "ALVORA.exe"), "MIREDEX006", "-1"))
        File.WriteAllText(Path.Combine(other, "ZHuCe.ini"), "BianHao=MIREDEX006" & vbLf & "BanBen=1.0" & vbLf & "MingCHeng=x")
        ' With three of the four required keys present and LOGO missing, the result is -5.
        Eq(-5, g.PingTaiZHuCe(Path.Combine(other, "ALVORA.exe"), "MIREDEX006", "-1"))
        File.AppendAllText(Path.Combine(other, "ZHuCe.ini"), vbLf & "LOGO=none.png")
        ' A LOGO file that does not exist makes only the copy fail, after the list is already
        ' written, which gives 3.
        Eq(3, g.PingTaiZHuCe(Path.Combine(other, "ALVORA.exe"), "MIREDEX006", "-1"))
        ' ZHuCe.ini beside the real executable names MIREDEX006, so asking for MIREDEX007 gives
        ' -3.
        Eq(-3, g.PingTaiZHuCe(exe, "MIREDEX007", "-1"))
        File.WriteAllText(Path.Combine(PingTai, "PingTai.ini"), "BanBen=2.0")
        ' Platform version 2.0 against the tool's 1.0 gives -4.
        Eq(-4, g.PingTaiZHuCe(exe, "MIREDEX006", "-1"))
        File.Delete(Path.Combine(PingTai, "PingTai.ini"))
        ' Without PingTai.ini, ReadIni throws and the result is -6.
        Eq(-6, g.PingTaiZHuCe(exe, "MIREDEX006", "-1"))
        ' A platform folder that does not exist gives -2, which frmMain shows as this message.
        Environment.SetEnvironmentVariable("PINGTAI_DIR", Path.Combine(Data, "none"))
        Eq("没有安装平台，不能完成注册。", ShowMain().lbMsg.Text)
    End Sub

    Public Shared Sub MissingSettingsFile()
        File.Delete("System_Setting.btd")
        Eq("工具配置文件丢失，工具无法运行。", ShowMain().lbMsg.Text)
    End Sub

    Public Shared Sub LogInOpensToolWindowAndSavesSettings()
        Dim f As frmMain = ShowMain()
        f.txtServer.Text = Server
        Dim period As String = Nothing
        ' Set up before the click, because btQueDing shows frmGongJu modally and PerformClick
        ' returns only after it closes.
        WhenOpen("frmGongJu", Sub(g)
                                  period = CType(g, frmGongJu).lbQiJian.Text
                                  g.Close()
                              End Sub)
        f.btQueDing.PerformClick()
        Eq("3", period)
        Eq("正常登录", f.lbMsg.Text)
        ' After a good login, the server typed is saved in the XinXi table of the settings file,
        ' and a new frmMain reads it back.
        Eq(Server, Sql("SELECT DBServer FROM XinXi", "System_Setting.btd"))
        Eq(Server, ShowMain().txtServer.Text)
    End Sub

    Public Shared Sub LogInFailures()
        Dim f As frmMain = ShowMain()
        ' Each row holds the server, user, password, account set and the expected start of the
        ' message.
        Dim tries()() As String = {
            New String() {"", "sa", "", "001", "请录入服务器名称！"},
            New String() {Server, "", "", "001", "请录入服务器用户名！"},
            New String() {Server, "sa", "", "", "请录入账套号！"},
            New String() {Server, "sa", "", "01", "录入的帐套号或会计年度错误。帐套号应为三位数字。"},
            New String() {Server, "sa", "", "002", "录入的帐套号或会计年度错误。Cannot open database ""UFDATA_002_2005"" requested by the login. The login failed."},
            New String() {Server, "sa", "x", "001", "录入的帐套号或会计年度错误。Login failed for user 'sa'."}}
        ' SqlClient tries a login refused with 4060 twice, so that message may stand twice.
        For Each t() As String In tries
            f.txtServer.Text = t(0) : f.txtUser.Text = t(1) : f.txtPass.Text = t(2) : f.txtZHangTao.Text = t(3)
            f.btQueDing.PerformClick()
            Eq(t(4), Left(f.lbMsg.Text, Len(t(4))))
        Next
        ' Nothing listens on port 1, so the connection fails with a message whose text is not
        ' fixed; the check is only that something follows the prefix.
        f.txtServer.Text = "127.0.0.1,1" : f.txtPass.Text = "" : f.txtZHangTao.Text = "001"
        f.btQueDing.PerformClick()
        Eq(True, f.lbMsg.Text.Length > "录入的帐套号或会计年度错误。".Length)
        Eq("127.0.0.1", Sql("SELECT DBServer FROM XinXi", "System_Setting.btd"))
        Dim g As New clsGongJu.clsGongJu
        ' The account set passes its three-digit check, so the error reported is the year's.
        Eq("", g.GetTongDBName(False, "001", "05"))
        Eq("会计年度应为四位数字。", g.ErrMsg)
    End Sub

    Public Shared Sub HelpOpensInfoWindow()
        ShowMain().btHelp.PerformClick()
        Dim x As frmXinXi = Application.OpenForms.OfType(Of frmXinXi)().First()
        Eq("工具名称：" & MyName, x.lbMingCHeng.Text)
        Eq("产品类别：总账工具", x.lbCHanPinLei.Text)
        x.btGuanBi.PerformClick()
        Eq(True, x.IsDisposed)
    End Sub

    Public Shared Sub CloseButtonsCloseWindows()
        Dim f As frmMain = ShowMain()
        f.btQuXiao.PerformClick()
        Dim g As frmGongJu = ShowGongJu()
        g.btQuXiao.PerformClick()
        Eq(True, f.IsDisposed AndAlso g.IsDisposed)
    End Sub

    Public Shared Sub ToolWindowListsTypesAndPeriod()
        Dim g As frmGongJu = ShowGongJu()
        Eq("记 收 付", String.Join(" ", g.cbLeiBie.Items.Cast(Of String)()))
        Eq("3", g.lbQiJian.Text)
        Sql("DELETE FROM gl_mend WHERE iperiod = 3; INSERT INTO gl_mend VALUES (3, 0)")
        Eq("3", ShowGongJu().lbQiJian.Text)
    End Sub

    Public Shared Sub ChoosingTypeShowsItsText()
        Dim g As frmGongJu = ShowGongJu()
        g.cbLeiBie.SelectedIndex = 1
        Eq("收款凭证", g.lbLeiBie.Text)
    End Sub

    Public Shared Sub InsertMovesLaterNumbersUp()
        Dim g As frmGongJu = ShowGongJu()
        g.cbLeiBie.SelectedIndex = 0
        g.nudPingZHeng.Value = 2
        g.btQueDing.PerformClick()
        Eq("插入凭证号成功。", g.lbMsg.Text)
        ' Inserting before 记 voucher 2 of period 3 moves 2, 3 and 4 up to 3, 4 and 5, leaving 2
        ' free; each number sits on two rows.
        Eq("1 1 3 3 4 4 5 5", Sql("SELECT ino_id FROM gl_accvouch WHERE csign = '记' AND iperiod = 3"))
        ' Other periods and other types keep their numbers.
        Eq("1 2 3", Sql("SELECT ino_id FROM gl_accvouch WHERE csign = '记' AND iperiod = 2"))
        Eq("1 1 2 2 4 4 5 5", Sql("SELECT ino_id FROM gl_accvouch WHERE csign = '收'"))
    End Sub

    Public Shared Sub InsertFailuresAndGap()
        Dim g As frmGongJu = ShowGongJu()
        g.btQueDing.PerformClick()
        Eq("请选择凭证类别", g.lbMsg.Text)
        g.cbLeiBie.SelectedIndex = 0
        g.nudPingZHeng.Value = 9
        g.btQueDing.PerformClick()
        Eq("凭证号为9的凭证不存在。不能插入。", g.lbMsg.Text)
        g.cbLeiBie.SelectedIndex = 1
        g.nudPingZHeng.Value = 4
        ' 收 voucher 3 is missing, so inserting before 4 asks for confirmation, and Cancel leaves
        ' the numbers as they are.
        WhenOpen("MessageBoxForm", Sub(m) ClickButton(m, "Cancel"))
        g.btQueDing.PerformClick()
        Eq("凭证号为4的凭证前已经有空号。", g.lbMsg.Text)
        Eq("1 1 2 2 4 4 5 5", Sql("SELECT ino_id FROM gl_accvouch WHERE csign = '收'"))
        ' OK goes ahead: 4 and 5 become 5 and 6, and the gap at 3 stays.
        WhenOpen("MessageBoxForm", Sub(m) ClickButton(m, "OK"))
        g.btQueDing.PerformClick()
        Eq("插入凭证号成功。", g.lbMsg.Text)
        Eq("1 1 2 2 5 5 6 6", Sql("SELECT ino_id FROM gl_accvouch WHERE csign = '收'"))
    End Sub

End Class
