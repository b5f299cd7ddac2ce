''' <summary>
''' 单据浏览：列出 iFunctionID 所指单据类型（浏览功能号如 130199 取前四位）的表头记录。
''' 新增、修改经 BrowseListForm 打开该类型的单据窗体（UseBillEditClass.PNewBillForm），删除经 PDeleteBill。
''' iDoubleClickID = 1 时为选单：双击（或修改）把当前行放入 oReturnRow 后关闭。
''' </summary>
Public Class BillBrowseForm
    Inherits BrowseListForm

#Region " 调用者设置的变量 "
    Public bStandard As Boolean
    Public bMemSys As Boolean
    Public iChooseID As Integer
    Public iDoubleClickID As Integer
    Public iSeleType As Integer
    Public iJVID As Integer
    Public iPurchSaleMethod As Integer
    Public iSendFunctionID As Integer
    Public oReturnRow As DataRow
#End Region

    Private oBillForm As BillEditForm

    Protected ReadOnly Property iBillType() As Integer
        Get
            Return IIf(iFunctionID > 9999, iFunctionID \ 100, iFunctionID)
        End Get
    End Property

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            If oBillForm Is Nothing Then oBillForm = UseBillEditClass.PNewBillForm(iBillType)
            Return oBillForm
        End Get
    End Property

    Public Overrides Sub PFlashListBox()
        If sVTableName = "" Then sVTableName = CType(oEditForm, BillEditForm).sVTableName
        If Text = "" Then Text = CType(oEditForm, BillEditForm).Text
        If sVSelectCondition = "" Then sVSelectCondition = " where JBillType = " & iBillType
        MyBase.PFlashListBox()
    End Sub

    ' 选单时的"修改"只是取回当前行，不需修改权限
    Protected Overrides Function PChkOperation(ByVal sTag As String) As Boolean
        Return (iDoubleClickID = 1 AndAlso sTag = "PModify") OrElse MyBase.PChkOperation(sTag)
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PModify"
                If iDoubleClickID <> 1 Then
                    MyBase.tlbUISupport_ButtonClick(sender, e)
                ElseIf PCurrentID() > 0 Then
                    oReturnRow = objDataSet.Tables(0).Select("JID = " & PCurrentID())(0)
                    Close()
                End If
            Case "PDelete"
                If PCurrentID() > 0 AndAlso objClientData.PDeleteBill(sVTableName, PCurrentID()) Then PFlashListBox()
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

End Class

''' <summary>单据审核（1000 审核、1001 作废等）：列出未审核的单据，审核把当前单据的审核人设为当前用户后经 PBatchCheckBill 写回。</summary>
Public Class ChkBillBrowseForm
    Inherits BillBrowseForm

    Public Sub New()
        MyBase.New()
        Text = "单据审核"
        sVTableName = "TStockIOBill"
        sVSelectCondition = " where JChkrID = 0 and JUseID >= 0"
        tbbPChkBill.Visible = True
        tbbPAdding.Visible = False
    End Sub

    ' 审核、作废（1000、1001）在权限中只有"编辑"（35010，007 UserGroupFunctionForm.PAddCheckRow），审核按它检查
    Protected Overrides Function PChkOperation(ByVal sTag As String) As Boolean
        Return MyBase.PChkOperation(IIf(sTag = "PChkBill", "PAdding", sTag))
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PChkBill" Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
        ElseIf PCurrentID() > 0 Then
            Dim oDS As DataSet = objDataSet.Clone
            oDS.Tables(0).ImportRow(objDataSet.Tables(0).Select("JID = " & PCurrentID())(0))
            If iFunctionID = 1001 Then oDS.Tables(0).Rows(0)("JUseID") = -1 Else oDS.Tables(0).Rows(0)("JChkrID") = ClientPara.iUserID
            If objClientData.PBatchCheckBill(oDS, IIf(iFunctionID = 1001, 1001, 1000)) Then PFlashListBox()
        End If
    End Sub

End Class

''' <summary>发票浏览（111499、121499、30095…30098）。</summary>
Public Class InvoiceBillBrowse
    Inherits BillBrowseForm
End Class

''' <summary>收付款单浏览（150199 等）。</summary>
Public Class PayCollectBillBrowseForm
    Inherits BillBrowseForm
End Class

''' <summary>费用、收入单浏览（150399、150499）。</summary>
Public Class IncomeExpensesBillBrowseForm
    Inherits BillBrowseForm
End Class

''' <summary>银行存取款单浏览（150599）。</summary>
Public Class BankIOBillBrowseForm
    Inherits BillBrowseForm
End Class

''' <summary>银行转账单浏览（150699）。</summary>
Public Class BankTransBillBrowseForm
    Inherits BillBrowseForm
End Class

''' <summary>一费用单浏览（160199）。</summary>
Public Class InOneAccBillBrowseForm
    Inherits BillBrowseForm
End Class
