Partial Class frmXinXi
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbMingCHeng As System.Windows.Forms.Label
    Friend WithEvents lbCHanPinLei As System.Windows.Forms.Label
    Friend WithEvents lbSHuoMing As System.Windows.Forms.Label
    Friend WithEvents btGuanBi As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbMingCHeng = New System.Windows.Forms.Label
        Me.lbCHanPinLei = New System.Windows.Forms.Label
        Me.lbSHuoMing = New System.Windows.Forms.Label
        Me.btGuanBi = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbMingCHeng
        '
        Me.lbMingCHeng.Location = New System.Drawing.Point(16, 16)
        Me.lbMingCHeng.Size = New System.Drawing.Size(320, 16)
        '
        'lbCHanPinLei
        '
        Me.lbCHanPinLei.Location = New System.Drawing.Point(16, 40)
        Me.lbCHanPinLei.Size = New System.Drawing.Size(320, 16)
        '
        'lbSHuoMing
        '
        Me.lbSHuoMing.Location = New System.Drawing.Point(16, 72)
        Me.lbSHuoMing.Size = New System.Drawing.Size(320, 64)
        Me.lbSHuoMing.Text = "1. 录入服务器、用户名、密码、账套号和会计年度，按［确定］登录。" & vbCrLf & _
            "2. 选择凭证类别，录入要插入的凭证号，按［确定］。" & vbCrLf & _
            "   本期间该类别此号及以后的凭证号依次加一，空出此号。"
        '
        'btGuanBi
        '
        Me.btGuanBi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btGuanBi.Location = New System.Drawing.Point(256, 144)
        Me.btGuanBi.Size = New System.Drawing.Size(80, 24)
        Me.btGuanBi.Text = "关 闭(&X)"
        '
        'frmXinXi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btGuanBi
        Me.ClientSize = New System.Drawing.Size(352, 180)
        Me.Controls.Add(Me.lbMingCHeng)
        Me.Controls.Add(Me.lbCHanPinLei)
        Me.Controls.Add(Me.lbSHuoMing)
        Me.Controls.Add(Me.btGuanBi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "帮助"
        Me.ResumeLayout(False)

    End Sub

End Class
