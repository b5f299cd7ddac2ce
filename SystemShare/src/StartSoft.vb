''' <summary>
''' 启动画面：创建时即显示，调用方在登录准备（PPreShow、服务器验证）完成后 Close。
''' </summary>
Public Class StartSoft
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(400, 120)
        Me.BackgroundImage = My.Resources.titlebg
        Me.BackgroundImageLayout = ImageLayout.Stretch
        Me.Controls.Add(New Label With {.Text = "正在启动，请稍候……", .Dock = DockStyle.Fill, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("宋体", 10.5!)})
        Me.Show()
        Me.Refresh()
    End Sub
End Class
