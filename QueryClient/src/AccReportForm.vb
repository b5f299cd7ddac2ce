''' <summary>
''' 自定义报表（TUserReportBill：资产负债表、损益表……）列表：双击或“查询”按期间计算打开 frmUserReport，
''' “修改”打开其模板设置。由会计客户端的自定义报表、集团报表菜单打开（iReportType 由菜单给出，集团报表为 2）。
''' </summary>
Public Class AccReportForm
    Inherits UIBrowseForm

    Public iReportType As Integer
    Private WithEvents flgReportList As New C1FlexGrid

    Public Sub New()
        MyBase.New()
        Text = "自定义报表"
        sVTableName = "TUserReportBill"
        sVSelectCondition = " order by JID"
        flgReportList.Dock = DockStyle.Fill
        flgReportList.AllowEditing = False
        pnlUIBrowse.Controls.Add(flgReportList)
        For Each oButton As ToolBarButton In tlbUISupport.Buttons
            oButton.Visible = Array.IndexOf(New String() {"PSeek", "PModify", "PExit"}, CStr(oButton.Tag)) >= 0
        Next
    End Sub

    Private Sub AccReportForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        objDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
        flgReportList.SetDataBinding(objDataSet, objDataSet.Tables(0).TableName)
        For Each sCol As String In New String() {"JID", "JDeptID"}
            If flgReportList.Cols.Contains(sCol) Then flgReportList.Cols(sCol).Visible = False
        Next
        If flgReportList.Cols.Contains("JReportName") Then flgReportList.Cols("JReportName").Caption = "报表名称"
        If flgReportList.Cols.Contains("JMemo") Then flgReportList.Cols("JMemo").Caption = "备注"
        If flgReportList.Cols.Contains("JCode") Then flgReportList.Cols("JCode").Caption = "编号"
    End Sub

    ''' <summary>打开当前行的报表：bQuery 为 True 时按期间计算，否则为模板设置。</summary>
    Private Sub POpenUserReport(ByVal bQuery As Boolean)
        If flgReportList.Row < flgReportList.Rows.Fixed Then Exit Sub
        Dim oUserReport As New frmUserReport
        oUserReport.iUserReportID = CInt(flgReportList.Rows(flgReportList.Row)("JID"))
        oUserReport.sReportName = CStr(flgReportList.Rows(flgReportList.Row)("JReportName"))
        oUserReport.bQuery = bQuery
        oUserReport.MdiParent = MdiParent
        oUserReport.Show()
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PSeek"
                POpenUserReport(True)
            Case "PModify"
                POpenUserReport(False)
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

    Private Sub flgReportList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles flgReportList.DoubleClick
        POpenUserReport(True)
    End Sub

End Class
