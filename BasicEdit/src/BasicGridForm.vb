''' <summary>
''' 基础资料表格窗体：表格 flgBasic 列出 sVTableName 中符合 sVSelectCondition 的记录，可直接编辑。
''' 新增加一行（取 oNewValues 中的固定值，如 JFunctionID），删除删去当前行，保存经 objClientData.PUpdate 写回，
''' 查询重新取数，输出、退出同 UISupportForm。以功能号为窗体名登记的实例在关闭时注销。
''' </summary>
Public Class BasicGridForm
    Inherits UISupportForm

#Region " 调用者设置的变量 "
    Public bStandard As Boolean
    Public bMemSys As Boolean
    Public iChooseID As Integer
    Public iChooseType As Integer
    Public iRecJID As Integer
    Public iSeleID As Integer
    Public iFunID As Integer
#End Region

    Protected WithEvents flgBasic As New C1FlexGrid
    ' 新增行的固定字段值
    Protected oNewValues As New Hashtable

    Public Sub New()
        MyBase.New()
        flgBasic.Dock = DockStyle.Fill
        Controls.Add(flgBasic)
        Controls.SetChildIndex(flgBasic, 0)
        PShowButtons(tlbUISupport, "PAdding", "PDelete", "PSave", "PSeek", "PExcel", "PExit")
    End Sub

    ''' <summary>标题、表名与条件。</summary>
    Protected Sub PSetTable(ByVal sTitle As String, ByVal sTable As String, Optional ByVal sCondition As String = "")
        Text = sTitle
        sVTableName = sTable
        sVSelectCondition = sCondition
    End Sub

    ''' <summary>只显示所列 Tag 的工具栏按钮。</summary>
    Friend Shared Sub PShowButtons(ByVal oBar As ToolBar, ByVal ParamArray sTags() As String)
        For Each oButton As ToolBarButton In oBar.Buttons
            oButton.Visible = Array.IndexOf(sTags, CStr(oButton.Tag)) >= 0
        Next
    End Sub

    Private Sub BasicGridForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        PLoadData()
    End Sub

    ''' <summary>按 sVTableName、sVSelectCondition 取数并显示。</summary>
    Protected Overridable Sub PLoadData()
        If sVTableName = "" Then Exit Sub
        objDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
        If objDataSet Is Nothing Then Exit Sub
        flgBasic.SetDataBinding(objDataSet, objDataSet.Tables(0).TableName)
        If flgBasic.Cols.Contains("JID") Then flgBasic.Cols("JID").Visible = False
        For Each sKey As String In oNewValues.Keys
            If flgBasic.Cols.Contains(sKey) Then flgBasic.Cols(sKey).Visible = False
        Next
    End Sub

    ''' <summary>保存：默认经 PUpdate 写回 objDataSet。</summary>
    Protected Overridable Function PSave() As Boolean
        Return objDataSet IsNot Nothing AndAlso objClientData.PUpdate(objDataSet)
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PAdding"
                If objDataSet Is Nothing Then Exit Sub
                Dim oRow As DataRow = objDataSet.Tables(0).NewRow
                PFillNewRow(oRow, oNewValues)
                objDataSet.Tables(0).Rows.Add(oRow)
            Case "PDelete"
                Dim oRow As DataRow = PCurrentRow(flgBasic)
                If oRow IsNot Nothing Then oRow.Delete()
            Case "PSave"
                If Not PSave() Then Exit Sub
                objMsg.PMsgIDFromXml(60020)
                PLoadData()
            Case "PSeek"
                PLoadData()
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

    ''' <summary>表格当前行对应的数据行（表格按表的 DefaultView 显示）。</summary>
    Friend Shared Function PCurrentRow(ByVal oGrid As C1FlexGrid) As DataRow
        Dim oView As DataView = Nothing
        If TypeOf oGrid.DataSource Is DataSet Then oView = CType(oGrid.DataSource, DataSet).Tables(0).DefaultView
        If TypeOf oGrid.DataSource Is DataTable Then oView = CType(oGrid.DataSource, DataTable).DefaultView
        Dim i As Integer = oGrid.Row - oGrid.Rows.Fixed
        If oView Is Nothing OrElse i < 0 OrElse i >= oView.Count Then Return Nothing
        Return oView(i).Row
    End Function

    ''' <summary>新行：先经 SystemLogic.PClearRows（如原有窗体），其余数值字段为 0，字符字段为空串，oValues 中的字段取其值。</summary>
    Friend Shared Sub PFillNewRow(ByVal oRow As DataRow, ByVal oValues As Hashtable)
        Call New SystemLogic().PClearRows(oRow, 0)
        For Each oCol As DataColumn In oRow.Table.Columns
            If oCol.ColumnName <> "JID" AndAlso oRow(oCol) Is DBNull.Value Then
                Select Case Type.GetTypeCode(oCol.DataType)
                    Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                        oRow(oCol) = 0
                    Case TypeCode.Boolean
                        oRow(oCol) = False
                    Case TypeCode.String
                        oRow(oCol) = ""
                End Select
            End If
        Next
        For Each sKey As String In oValues.Keys
            If oRow.Table.Columns.Contains(sKey) Then oRow(sKey) = oValues(sKey)
        Next
    End Sub

    Private Sub BasicGridForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        If IsNumeric(Name) Then DelInstance(CInt(Name))
    End Sub

End Class
