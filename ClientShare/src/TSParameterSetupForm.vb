''' <summary>单据或报表的栏目设置：TBodyCol 中该功能各列的自定义名称、列宽、是否打印。</summary>
Public Class TSParameterSetupForm
    Inherits ImeForm

    Public iBillOrReportJID As Integer
    Public iDeptID As Integer
    Private oBodyDS As DataSet
    Private grdBody As New DataGridView
    Private oMsg As New MsgShow

    Public Sub New()
        MyBase.New()
        Text = "栏目设置"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(560, 420)
        grdBody.Dock = DockStyle.Fill
        grdBody.AllowUserToAddRows = False
        grdBody.AllowUserToDeleteRows = False
        Dim pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 36}
        Dim btnPSave As New Button With {.Text = "保存"}
        btnPSave.SetBounds(370, 5, 80, 26)
        AddHandler btnPSave.Click, AddressOf btnPSave_Click
        Dim btnPExit As New Button With {.Text = "退出", .DialogResult = DialogResult.Cancel}
        btnPExit.SetBounds(460, 5, 80, 26)
        pnlButton.Controls.AddRange(New Control() {btnPSave, btnPExit})
        Controls.Add(grdBody)
        Controls.Add(pnlButton)
        CancelButton = btnPExit
    End Sub

    Private Sub TSParameterSetupForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        oBodyDS = UISupportForm.objClientData.PSelect("TBodyCol", " Where JFunctionID = " & iBillOrReportJID & " order by JNameNumber")
        grdBody.DataSource = oBodyDS.Tables(0)
        Dim sCaptions As New Dictionary(Of String, String) From {{"JFieldName", "字段"}, {"JSystemName", "系统名称"}, {"JCustomName", "自定义名称"}, {"JColumnWidth", "列宽"}, {"JIsPrint", "打印"}}
        For Each oCol As DataGridViewColumn In grdBody.Columns
            oCol.Visible = sCaptions.ContainsKey(oCol.DataPropertyName)
            If oCol.Visible Then oCol.HeaderText = sCaptions(oCol.DataPropertyName)
            oCol.ReadOnly = oCol.DataPropertyName = "JFieldName" OrElse oCol.DataPropertyName = "JSystemName"
        Next
    End Sub

    Private Sub btnPSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        grdBody.EndEdit()
        If UISupportForm.objClientData.PUpdate(oBodyDS) Then oMsg.PMsgIDFromXml(60020)
    End Sub

End Class
