Partial Class frmGongJu
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbMsg As System.Windows.Forms.Label
    Friend WithEvents btQuXiao As System.Windows.Forms.Button
    Friend WithEvents btQueDing As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbLeiBie As System.Windows.Forms.ComboBox
    Friend WithEvents lbLeiBie As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbQiJian As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudPingZHeng As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGongJu))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lbMsg = New System.Windows.Forms.Label
        Me.btQuXiao = New System.Windows.Forms.Button
        Me.btQueDing = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbLeiBie = New System.Windows.Forms.ComboBox
        Me.lbLeiBie = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbQiJian = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.nudPingZHeng = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.nudPingZHeng, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 8)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        '
        'lbMsg
        '
        Me.lbMsg.Location = New System.Drawing.Point(8, 112)
        Me.lbMsg.Name = "lbMsg"
        Me.lbMsg.Size = New System.Drawing.Size(304, 16)
        Me.lbMsg.TabIndex = 30
        '
        'btQuXiao
        '
        Me.btQuXiao.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btQuXiao.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btQuXiao.Location = New System.Drawing.Point(168, 144)
        Me.btQuXiao.Name = "btQuXiao"
        Me.btQuXiao.Size = New System.Drawing.Size(80, 24)
        Me.btQuXiao.TabIndex = 33
        Me.btQuXiao.Text = "关 闭(&X)"
        '
        'btQueDing
        '
        Me.btQueDing.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btQueDing.Location = New System.Drawing.Point(72, 144)
        Me.btQueDing.Name = "btQueDing"
        Me.btQueDing.Size = New System.Drawing.Size(80, 24)
        Me.btQueDing.TabIndex = 32
        Me.btQueDing.Text = "确 定(&E)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "凭证类别："
        '
        'cbLeiBie
        '
        Me.cbLeiBie.Location = New System.Drawing.Point(104, 16)
        Me.cbLeiBie.Name = "cbLeiBie"
        Me.cbLeiBie.Size = New System.Drawing.Size(72, 20)
        Me.cbLeiBie.TabIndex = 35
        '
        'lbLeiBie
        '
        Me.lbLeiBie.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbLeiBie.Location = New System.Drawing.Point(184, 16)
        Me.lbLeiBie.Name = "lbLeiBie"
        Me.lbLeiBie.Size = New System.Drawing.Size(128, 16)
        Me.lbLeiBie.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "当前会计期间："
        '
        'lbQiJian
        '
        Me.lbQiJian.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbQiJian.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbQiJian.Location = New System.Drawing.Point(104, 48)
        Me.lbQiJian.Name = "lbQiJian"
        Me.lbQiJian.Size = New System.Drawing.Size(208, 16)
        Me.lbQiJian.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "插入位置："
        '
        'nudPingZHeng
        '
        Me.nudPingZHeng.Location = New System.Drawing.Point(104, 80)
        Me.nudPingZHeng.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudPingZHeng.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPingZHeng.Name = "nudPingZHeng"
        Me.nudPingZHeng.Size = New System.Drawing.Size(72, 21)
        Me.nudPingZHeng.TabIndex = 40
        Me.nudPingZHeng.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(184, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "号凭证之前"
        '
        'frmGongJu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btQuXiao
        Me.ClientSize = New System.Drawing.Size(322, 176)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nudPingZHeng)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbQiJian)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbLeiBie)
        Me.Controls.Add(Me.cbLeiBie)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbMsg)
        Me.Controls.Add(Me.btQuXiao)
        Me.Controls.Add(Me.btQueDing)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGongJu"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "插入空凭证号"
        CType(Me.nudPingZHeng, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
