''' <summary>
''' 执行前的确认窗体：显示说明 sExplain，可选“生成的单据直接审核”。
''' 按“确定”时 bOK = True，bChkrID 为该选项的勾选状态。
''' </summary>
Public Class PromptForm
    Inherits ImeForm
    Public sExplain As String
    Public bOK As Boolean = False
    Public bChkrID As Boolean = False
    Private lblExplain As New Label With {.Location = New Point(16, 16), .Size = New Size(328, 48)}
    Private chkChkrID As New CheckBox With {.Text = "生成的单据直接审核", .Location = New Point(16, 72), .AutoSize = True}
    Private WithEvents btnOK As New Button With {.Text = "确定", .Location = New Point(176, 104)}
    Private WithEvents btnCancel As New Button With {.Text = "取消", .Location = New Point(264, 104)}

    Public Sub New()
        Me.ClientSize = New Size(360, 140)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "提示"
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblExplain, chkChkrID, btnOK, btnCancel})
    End Sub

    Private Sub PromptForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblExplain.Text = sExplain
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        bOK = True
        bChkrID = chkChkrID.Checked
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
