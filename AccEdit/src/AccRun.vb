''' <summary>
''' 期间损益结转（80121）：列出损益类科目，“生成”以所选凭证类别、本年利润科目经 AccData.PAutoCarryOverProfitBill
''' 为本机构生成结转凭证。
''' </summary>
Public Class AccCarryLoss
    Inherits AccGridForm

    Private cmbClass, cmbProfit As ComboBox

    Protected Overrides Sub PInit()
        Text = "期间损益结转"
        sButtons = New String() {"PAutoGen", "PExit"}
        flgAcc.AllowEditing = False
        sVTableName = "VAccount"
        sVSelectCondition = " where JClassID = 5 and JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode"
        cmbClass = PAddCombo("凭证类别", "TAccBillClass", "", "JClassName")
        cmbProfit = PAddCombo("本年利润科目", "VAccount", " where JClassID = 3 and JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        If cmbClass.SelectedValue Is Nothing OrElse cmbProfit.SelectedValue Is Nothing Then Exit Sub
        oAccData.PAutoCarryOverProfitBill(New Integer() {ClientPara.iDeptID}, cmbClass.SelectedValue, cmbProfit.SelectedValue, CType(cmbClass.SelectedItem, DataRowView)("JClassCode"))
    End Sub

End Class

''' <summary>凭证号重排（80125）：本机构当前期间所选凭证类别的凭证号经 AccData.PReOrderBillCode 重新连续编号。</summary>
Public Class ReOrderBillCode
    Inherits AccGridForm

    Private cmbClass As ComboBox

    Protected Overrides Sub PInit()
        Text = "凭证号重排"
        sButtons = New String() {"PAutoGen", "PExit"}
        flgAcc.AllowEditing = False
        sVTableName = "TDepartment"
        sVSelectCondition = " where JID = " & ClientPara.iDeptID
        cmbClass = PAddCombo("凭证类别", "TAccBillClass", "", "JClassName")
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        If cmbClass.SelectedValue Is Nothing OrElse objDataSet Is Nothing Then Exit Sub
        oAccData.PReOrderBillCode(ClientPara.iCurYear, ClientPara.iCurMonth, objDataSet, cmbClass.SelectedValue)
    End Sub

End Class

''' <summary>
''' 自动转账（80128）：列出自动转账定义，“生成”把当前行的转账编码（JCode）经 AccData.PAutoTransferAccBill
''' 生成本期转账凭证，并显示生成的凭证号。
''' </summary>
Public Class TransferAccBill
    Inherits AccGridForm

    Private chkNoMark As New CheckBox With {.Text = "包含未记账凭证", .AutoSize = True}

    Protected Overrides Sub PInit()
        Text = "自动转账"
        sButtons = New String() {"PAutoGen", "PSeek", "PExit"}
        flgAcc.AllowEditing = False
        sVTableName = "TAutoAccBillDefine"
        sVSelectCondition = " order by JCode, JID"
        pnlPara.Controls.Add(chkNoMark)
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        If PCurrentRow() Is Nothing Then Exit Sub
        Dim sRetBillCode As String = Today.ToString("yyyy-MM-dd")
        Dim iRet As Integer = oAccData.PAutoTransferAccBill(ClientPara.iDeptID, PCurrentRow("JCode"), ClientPara.iUserID, sRetBillCode, IIf(chkNoMark.Checked, "1", "0"))
        If iRet < 0 Then
            objMsg.PMsgIDFromXml(iRet)
        Else
            objMsg.PShowMsgFrom("生成的凭证", sRetBillCode)
        End If
    End Sub

End Class

''' <summary>
''' 生成凭证：80123 单据生成凭证、80124 期末销售成本生成凭证（AccData.PAutoTransAccBill，逐单生成）；
''' 80126、80127 为对应的用友（U8）凭证，经 PAutoTransAccBillForUF2 取回凭证数据显示在表格中以便输出。
''' 所选单据种类的过账视图列出本机构当期未生成凭证的单据，“生成”对表格中的全部单据生成。
''' </summary>
Public Class CreateAccBillForm
    Inherits AccGridForm

    ' 单据种类：名称|过账视图|单据表|单据功能号
    Private Shared ReadOnly sBillKinds() As String = { _
        "采购入库单|VAccBillForPurch|TStockIOBill|1101", "销售出库单|VAccBillForSaleAndReturn|TStockIOBill|1201", _
        "内部采购单|VAccBillForInnerPurch|TStockIOBill|1106", "内部销售单|VAccBillForInnerSale|TStockIOBill|1206", _
        "盘盈单|VAccBillForOverage|TStockIOBill|1104", "盘亏单|VAccBillForShortage|TStockIOBill|1204", _
        "付款单|VAccBillForPay|TPayCollectBill|1501", "收款单|VAccBillForCollect|TPayCollectBill|1502", _
        "费用单|VAccBillForExpenses|TIncomeExpensesBill|1503", "收入单|VAccBillForIncome|TIncomeExpensesBill|1504", _
        "银行转账单|VAccBillForBankTrans|TBankTransBill|1506", "发票|VAccBillForPurchInvoice|TInvoiceBill|1114"}
    Private Shared ReadOnly sCostKinds() As String = { _
        "销售成本|VAccBillForSaleCost|TStockIOBill|1201", "零售成本|VAccBillForPosCost|TPosBillHist|1207"}
    Private cmbKind As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
    Private cmbClass As ComboBox

    Private ReadOnly Property sKind() As String()
        Get
            Return IIf(iFunctionID = 80124 OrElse iFunctionID = 80127, sCostKinds, sBillKinds)(cmbKind.SelectedIndex).Split("|"c)
        End Get
    End Property

    Protected Overrides Sub PInit()
        Text = "生成凭证"
        sButtons = New String() {"PAutoGen", "PSeek", "PExcel", "PExit"}
        flgAcc.AllowEditing = False
        pnlPara.Controls.Add(New Label With {.Text = "单据", .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
        pnlPara.Controls.Add(cmbKind)
        For Each sItem As String In IIf(iFunctionID = 80124 OrElse iFunctionID = 80127, sCostKinds, sBillKinds)
            cmbKind.Items.Add(sItem.Split("|"c)(0))
        Next
        cmbKind.SelectedIndex = 0
        cmbClass = PAddCombo("凭证类别", "TAccBillClass", "", "JClassName")
        AddHandler cmbKind.SelectionChangeCommitted, Sub() PLoadData()
    End Sub

    Protected Overrides Sub PLoadData()
        sVTableName = sKind(1)
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & " and JBillDate >= '" & ClientPara.iCurYear & "-" & ClientPara.iCurMonth & "-1' order by JBillDate"
        MyBase.PLoadData()
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        If objDataSet Is Nothing OrElse objDataSet.Tables(0).Rows.Count = 0 OrElse cmbClass.SelectedValue Is Nothing Then
            objMsg.PMsgIDFromXml(60332)
            Exit Sub
        End If
        If iFunctionID = 80126 OrElse iFunctionID = 80127 Then
            Dim oRetDS As DataSet = oAccData.PAutoTransAccBillForUF2(sKind(1), sKind(2), PAllIDs(), cmbClass.SelectedValue, 0, Today.ToString("yyyy-MM-dd"), "", 3, True, ClientPara.sUserName, CInt(sKind(3)), ClientPara.iCostMethodID, ClientPara.sAmtDecbit)
            If oRetDS Is Nothing Then Exit Sub
            objDataSet = oRetDS
            flgAcc.SetDataBinding(oRetDS, oRetDS.Tables(0).TableName)
        ElseIf oAccData.PAutoTransAccBill(sKind(1), sKind(2), PAllIDs(), cmbClass.SelectedValue, 0, Today.ToString("yyyy-MM-dd"), "", 3, ClientPara.iUserID, True, CInt(sKind(3)), ClientPara.iCostMethodID, ClientPara.sAmtDecbit) Then
            objMsg.PMsgIDFromXml(60414)
            PLoadData()
        End If
    End Sub

End Class
