''' <summary>
''' Shows the tool's name and product category from MyName and CHanPinLei when it loads, and closes
''' on its button.
''' </summary>
Public Class frmXinXi

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmXinXi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbMingCHeng.Text = "工具名称：" & MyName
        lbCHanPinLei.Text = "产品类别：" & CHanPinLei
    End Sub

    Private Sub btGuanBi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGuanBi.Click
        Me.Close()
    End Sub

End Class
