''' <summary>
''' 基础资料浏览窗体的共同做法：表格 flgBrowse 列出 sVTableName 中符合 sVSelectCondition 的记录；
''' 新增、修改打开配对的编辑窗体（iFunctionID、iOperationID 35010/35020、iRecJID），删除、查询、输出、退出。
''' 由主窗体以功能号为窗体名登记实例，关闭时注销。
''' </summary>
Public Class BrowseListForm
    Inherits UIBrowseForm

    Protected Friend WithEvents flgBrowse As New C1FlexGrid

    Public Sub New()
        MyBase.New()
        flgBrowse.Dock = DockStyle.Fill
        flgBrowse.AllowEditing = False
        pnlUIBrowse.Controls.Add(flgBrowse)
        For Each oButton As ToolBarButton In tlbUISupport.Buttons
            oButton.Visible = Array.IndexOf(New String() {"PAdding", "PModify", "PDelete", "PSeek", "PExcel", "PExit"}, CStr(oButton.Tag)) >= 0
        Next
    End Sub

    ''' <summary>配对的编辑窗体（BasicEdit 中的窗体）。</summary>
    Protected Overridable ReadOnly Property oEditForm() As Object
        Get
            Return Nothing
        End Get
    End Property

    Private Sub BrowseListForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        PFlashListBox()
    End Sub

    ''' <summary>重新取数（编辑窗体保存后也调用）。</summary>
    Public Overridable Sub PFlashListBox()
        If sVTableName = "" Then Exit Sub
        objDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
        flgBrowse.SetDataBinding(objDataSet, objDataSet.Tables(0).TableName)
        If flgBrowse.Cols.Contains("JID") Then flgBrowse.Cols("JID").Visible = False
    End Sub

    Protected Function PCurrentID() As Integer
        If flgBrowse.Row < flgBrowse.Rows.Fixed OrElse Not flgBrowse.Cols.Contains("JID") Then Return 0
        Return CInt(Val(flgBrowse.Rows(flgBrowse.Row)("JID").ToString))
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PAdding", "PModify"
                Dim iOperID As Integer = IIf(CStr(e.Button.Tag) = "PAdding", 35010, 35020)
                If oEditForm Is Nothing OrElse (iOperID = 35020 AndAlso PCurrentID() = 0) Then Exit Sub
                oEditForm.iFunctionID = iFunctionID
                oEditForm.iOperationID = iOperID
                If iOperID = 35020 Then oEditForm.iRecJID = PCurrentID()
                oEditForm.ShowDialog()
                PFlashListBox()
            Case "PDelete"
                If PCurrentID() = 0 Then Exit Sub
                If objClientData.PDelete(iFunctionID, "JID", sVTableName, PCurrentID()) Then PFlashListBox()
            Case "PSeek"
                PFlashListBox()
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

    Private Sub BrowseListForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        If IsNumeric(Name) Then DelInstance(CInt(Name))
    End Sub

    Private Sub flgBrowse_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles flgBrowse.DoubleClick
        If tbbPModify.Visible AndAlso PChkOperation("PModify") Then tlbUISupport_ButtonClick(tlbUISupport, New ToolBarButtonClickEventArgs(tbbPModify))
    End Sub

End Class
