''' <summary>
''' Frees a voucher number inside one voucher category of the earliest open period by shifting
''' existing voucher numbers up by one. On load, the category list is filled from Dsign and the
''' period is read from gl_mend. Picking a category shows its description. The OK button checks that
''' the target voucher exists and warns about a gap before it. It then renumbers every voucher from
''' that number upward. Each handler opens the shared CN connection through clsCN and closes it
''' before returning.
''' </summary>
Public Class frmGongJu

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    ''' <summary>
    ''' Shared by every handler and reassigned on each use, so no connection stays open between
    ''' events.
    ''' </summary>
    Dim CN As SqlClient.SqlConnection

    Private Sub frmGongJu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '添加凭证类别到 ComboBox中
        AddCombo(cbLeiBie, "Dsign")

        Dim SqlStr As String
        Dim DR As SqlClient.SqlDataReader

        ' Picks the lowest period still flagged 0. If none exists, lbQiJian keeps its previous
        ' text, and the OK button puts that text into its queries as the period.
        SqlStr = "SELECT TOP 1 iperiod FROM gl_mend WHERE bflag=0 ORDER BY iperiod"
        CN = clsCN.ConnSQL
        DR = clsCN.GetDR(SqlStr, CN)
        If DR.Read Then
            lbQiJian.Text = Trim(DR.Item("iperiod").ToString)
        End If
        DR.Close()
        CN.Close()

    End Sub

    Private Sub AddCombo(ByVal cmb As ComboBox, ByVal TableName As String)

        Dim SqlStr As String
        Dim DR As SqlClient.SqlDataReader

        cmb.Items.Clear()

        ' The categories follow the isignseq order. DropDownList is set so only listed csign
        ' values can be chosen.
        SqlStr = "SELECT csign FROM " & TableName & " ORDER BY isignseq"
        CN = clsCN.ConnSQL
        DR = clsCN.GetDR(SqlStr, CN)
        While DR.Read
            cmb.Items.Add(DR.Item("csign").ToString)
        End While
        DR.Close()
        CN.Close()

        cmb.DropDownStyle = ComboBoxStyle.DropDownList

    End Sub

    Private Sub cbLeiBie_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLeiBie.SelectedIndexChanged

        Dim SqlStr As String
        Dim DR As SqlClient.SqlDataReader

        ' Doubling quotes keeps a category containing an apostrophe inside the SQL literal. If no
        ' row matches, lbLeiBie keeps its old text.
        SqlStr = "SELECT cText FROM Dsign WHERE csign = '" & Replace(cbLeiBie.Text, "'", "''") & "'"
        CN = clsCN.ConnSQL
        DR = clsCN.GetDR(SqlStr, CN)
        If DR.Read Then
            lbLeiBie.Text = Trim(DR.Item("cText").ToString)
        End If
        DR.Close()
        CN.Close()

    End Sub

    Private Sub btQuXiao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQuXiao.Click
        Me.Close()
    End Sub

    Private Sub btQueDing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQueDing.Click

        Dim SqlStr As String
        Dim DR As SqlClient.SqlDataReader

        Dim Leibie As String = cbLeiBie.Text
        Select Case Leibie

            Case "" '没选凭证类别
                lbMsg.ForeColor = ErrColor
                lbMsg.Text = "请选择凭证类别"
                cbLeiBie.Focus()
                GoTo ExitF
            Case Else '选择了凭证类别

                '求出计数器中凭证号
                Dim PzhValue As String = nudPingZHeng.Value.ToString

                CN = clsCN.ConnSQL

                '查询要插入凭证号的凭证是否存在
                SqlStr = "SELECT ino_id " & _
                        "FROM gl_accvouch " & _
                        "WHERE ino_id = " & PzhValue & " AND csign = '" & Replace(Leibie, "'", "''") & "' " & _
                                "and iperiod = " & Trim(lbQiJian.Text)

                DR = clsCN.GetDR(SqlStr, CN)
                ' The chosen number must already exist in this category and period; otherwise
                ' nothing is changed.
                If Not DR.Read Then '凭证不存在
                    lbMsg.ForeColor = ErrColor
                    lbMsg.Text = "凭证号为" & PzhValue & "的凭证不存在。不能插入。"

                    DR.Close()
                    CN.Close()
                    GoTo ExitF

                End If
                DR.Close()

                '查询此号前一号是否有凭证存在（无空号情况）
                If PzhValue <> "1" Then

                    '查询要插入凭证号之前一号的凭证是否存在
                    SqlStr = "SELECT ino_id " & _
                            "FROM gl_accvouch " & _
                            "WHERE ino_id = " & (Val(PzhValue) - 1).ToString & " AND csign = '" & Replace(Leibie, "'", "''") & "' " & _
                                    "and iperiod = " & Trim(lbQiJian.Text)

                    ' This checks the number just below, so inserting at 5 looks for 4; number 1
                    ' skips the check. At the prompt, Cancel leaves without changes and OK carries
                    ' on.
                    DR = clsCN.GetDR(SqlStr, CN)
                    If Not DR.Read Then '要插入号之前一号无凭证
                        lbMsg.ForeColor = ErrColor
                        lbMsg.Text = "凭证号为" & PzhValue & "的凭证前已经有空号。"

                        If MsgBox("凭证号为" & PzhValue & "的凭证前已经有空号，是否再继续插入？", MsgBoxStyle.OKCancel Or MsgBoxStyle.Question, "提示") = MsgBoxResult.Cancel Then
                            DR.Close()
                            CN.Close()
                            Exit Sub
                        End If
                    End If
                    DR.Close()

                End If

                '更新凭证号 大于等于此号的操作
                SqlStr = "UPDATE gl_accvouch " & _
                        "SET ino_id = ino_id + 1 " & _
                        "WHERE ino_id >= " & PzhValue & " AND csign = '" & Replace(Leibie, "'", "''") & "' " & _
                                "and iperiod = " & Trim(lbQiJian.Text)

                ' Every voucher at or above the number moves up one, so 5, 6, 7 become 6, 7, 8,
                ' leaving 5 free. This runs through clsCN.ExecSQL rather than CN.
                If clsCN.ExecSQL(SqlStr) Then
                    lbMsg.ForeColor = OKColor
                    lbMsg.Text = "插入凭证号成功。"

                Else
                    lbMsg.ForeColor = ErrColor
                    lbMsg.Text = "插入凭证号失败。" & clsCN.ErrMsg
                End If
                CN.Close()

        End Select

' Early exits jump here after closing their reader and connection. The empty-category path never
' opened any.
ExitF:

    End Sub

End Class
