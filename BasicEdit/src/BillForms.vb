''' <summary>进货、销售及其退货单（1101、1201、1106、1206、1109、1209…）；iPurchSaleMethod 为购销方式。</summary>
Public Class PurchSaleBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("进销单据", "TStockIOBill", "TStockIOGrid")
    End Sub

End Class

''' <summary>调拨、移库单（1103、1203、1205、1216）。</summary>
Public Class MoveBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("调拨单", "TStockIOBill", "TStockIOGrid")
    End Sub

End Class

''' <summary>其他出入库单（1102、1202、1108、1208）。</summary>
Public Class MoveOutInBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("出入库单", "TStockIOBill", "TStockIOGrid")
    End Sub

End Class

''' <summary>报溢（1104）、报损（1204）单。</summary>
Public Class InventBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("报溢报损单", "TStockIOBill", "TStockIOGrid")
    End Sub

End Class

''' <summary>自动销售单（31301）。</summary>
Public Class AutoSellBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("自动销售单", "TStockIOBill", "TStockIOGrid")
    End Sub

End Class

''' <summary>组装、拆卸单（1110、1210）。</summary>
Public Class ConstructionBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("组装拆卸单", "TConstructionBill", "TConstructionGrid")
    End Sub

End Class

''' <summary>进、销项发票登记（1114、1214）。</summary>
Public Class InvoiceRegBillform
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("发票登记", "TInvoiceBill", "TInvoiceGrid")
    End Sub

End Class

''' <summary>串码替换单（1215）。</summary>
Public Class CodeReplaceForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("串码替换单", "TProductCodeReplaceBill", "TProductCodeReplaceGrid")
    End Sub

End Class

''' <summary>采购、销售、调拨订单（1301、1302、1303、1304、1310）。</summary>
Public Class OrderBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("订单", "TOrderBill", "TOrderGrid")
    End Sub

End Class

''' <summary>生产订单。</summary>
Public Class ProductOrderBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("生产订单", "TOrderBill", "TOrderGrid")
    End Sub

End Class

''' <summary>补货单（订单）。</summary>
Public Class AutoRepairBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("补货单", "TOrderBill", "TOrderGrid")
    End Sub

End Class

''' <summary>报价单（1307）。</summary>
Public Class QuotationBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("报价单", "TQuotationBill", "TQuotationGrid")
    End Sub

End Class

''' <summary>合同（1308、1309、1311、1312）。</summary>
Public Class ContractBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("合同", "TContractBill", "TContractGrid")
    End Sub

End Class

''' <summary>成本调价单（1401）。</summary>
Public Class CostAdjBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("成本调价单", "TAdjBill", "TAdjGrid")
    End Sub

End Class

''' <summary>调价单（1402、1404、1405、1406）。</summary>
Public Class AdjBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("调价单", "TAdjBill", "TAdjGrid")
    End Sub

End Class

''' <summary>费用分摊单（1413）。</summary>
Public Class ShareBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("分摊单", "TAdjBill", "TAdjGrid")
    End Sub

End Class

''' <summary>盘点表（1403）；iJVID 为要对照修改的盘点表。</summary>
Public Class InventTableForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("盘点表", "TInventTableBill", "TInventTableGrid")
    End Sub

End Class

''' <summary>盘点数录入（1407）。</summary>
Public Class InputInventQtyForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("盘点数录入", "TInventTableBill", "TInventTableGrid")
    End Sub

End Class

''' <summary>POS 调价单（1409）。</summary>
Public Class PosAdjBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("POS调价单", "TPosAdjBill", "TPosAdjGrid")
    End Sub

End Class

''' <summary>促销单（1410、1411、1412）。</summary>
Public Class SalePromotionBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("促销单", "TSecondPromoleBill", "TSecondPromoleGrid")
    End Sub

End Class

''' <summary>
''' 付款、收款单（1501、1502、1507、1508）：明细为所付单据，取中间层写入时的名称 VPayCollectGrid（TPayCollectGrid
''' 的字段旁有所付单据的编号、日期、金额、已结与余额）；单据编号为空的行不保存，表头金额为各行本次结算、折扣、费用之和。
''' </summary>
Public Class PayCollectBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("收付款单", "TPayCollectBill", "VPayCollectGrid")
    End Sub

    Protected Overrides Sub PLoadRecord()
        MyBase.PLoadRecord()
        If oGridDS IsNot Nothing Then AddHandler oGridDS.Tables(0).ColumnChanged, AddressOf PBillCodeChanged
    End Sub

    ''' <summary>录入所付单据的编号：在表头往来单位的单据（VPSClrBalance）中找出，带出其 ID、类型、日期、金额、已结与余额。</summary>
    Private Sub PBillCodeChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        If e.Column.ColumnName <> "JBillCode" OrElse e.ProposedValue.ToString = "" Then Exit Sub
        Dim oDS As DataSet = objClientData.PSelect("VPSClrBalance", " where JSupClientID = " & Val(objDataSet.Tables(0).Rows(0)("JSupClientID").ToString))
        If oDS Is Nothing Then Exit Sub
        For Each oBill As DataRow In oDS.Tables(0).Rows
            If oBill("JBillCode").ToString <> e.ProposedValue.ToString Then Continue For
            e.Row("JUseID") = oBill("JID")
            e.Row("JUseBillType") = oBill("JBillType")
            e.Row("JBillDaten") = oBill("JBillDate")
            e.Row("JBillAmt") = oBill("JBillAmt")
            e.Row("JClredAmt") = oBill("JClrAmt")
            e.Row("JBalanceAmt") = oBill("JClrBalance")
            Exit For
        Next
    End Sub

End Class

''' <summary>
''' 按往来账收付款（1501、1502 按账）：明细为收付款的账户行（TPayCollectAccGrid，没有账户的行不保存），表头金额为其金额之和；
''' 与所付单据（VPayCollectGrid，可为空）一起经 PUpdateBillWithDS4 保存。
''' </summary>
Public Class PayCollectBillByAccForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("按账收付款", "TPayCollectBill", "TPayCollectAccGrid")
    End Sub

    Protected Overrides Function PSave() As Boolean
        If Not ValidateChildren() Then Return False
        BindingContext(objDataSet.Tables(0)).EndCurrentEdit()
        Dim oRow As DataRow = objDataSet.Tables(0).Rows(0)
        oRow("JBillAmt") = objSystemLogic.PSum(New DataView(oGridDS.Tables(0), "JBankID <> 0", "", DataViewRowState.CurrentRows), "JGridAmt")
        Dim oBillDS As DataSet = objClientData.PSelect("VPayCollectGrid", " where JBillID = " & Val(oRow("JID").ToString))
        Return oBillDS IsNot Nothing AndAlso objClientData.PUpdateBillWithDS4(objDataSet, oBillDS, Nothing, oGridDS, False, iOperationID)
    End Function

End Class

''' <summary>费用单（1503）、收入单（1504）。</summary>
Public Class IncomeExpensesBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("费用收入单", "TIncomeExpensesBill", "TIncomeExpensesGrid")
    End Sub

End Class

''' <summary>一费用单（1601）。</summary>
Public Class InOneAccBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("一费用单", "TInOneAccBill", "TInOneAccGrid")
    End Sub

End Class

''' <summary>银行转账单（1506），只有表头。</summary>
Public Class BankTransBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("银行转账单", "TBankTransBill", "")
    End Sub

End Class

''' <summary>交班结算单（1509），只有表头。</summary>
Public Class ClrShiftForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("交班结算", "TShiftClrBill", "")
        iFunctionID = 1509
    End Sub

End Class

''' <summary>结算单（1513、1514、1515）。</summary>
Public Class SettleBill
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("结算单", "TSettleBill", "TSettleRelationGrid")
    End Sub

End Class

''' <summary>储值卡充值（1901）。</summary>
Public Class FillSaveCardValueForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("储值卡充值", "TSaveCardSaleBill", "TSaveCardSaleCollGrid")
    End Sub

End Class

''' <summary>会员卡消费单（1902）。</summary>
Public Class MemCardInOut
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("会员卡消费", "TMemberConsumeBill", "TMemberConsumeGrid")
    End Sub

End Class

''' <summary>会员消费单。</summary>
Public Class MerberConsume
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("会员消费", "TMemberConsumeBill", "TMemberConsumeGrid")
    End Sub

End Class

''' <summary>市场调查单（1950）。</summary>
Public Class MarketRecord
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("市场调查", "TMarketResearchBill", "TMarketResearchGrid")
    End Sub

End Class

''' <summary>核销单（1951）。</summary>
Public Class VerifyBillForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("核销单", "TVerifyBill", "TVerifyGrid")
    End Sub

End Class

''' <summary>业务提成单。</summary>
Public Class SetBusCommission
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("业务提成", "TBusCommissionBill", "TBusCommissionGrid")
    End Sub

End Class

''' <summary>采购、销售计划（31210、31215）；oPurchSalePlanBrowForm 为配对的浏览窗体。</summary>
Public Class PurchSalePlanForm
    Inherits BillEditForm

    Public oPurchSalePlanBrowForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("购销计划", "TPurchSalePlanBill", "TPurchSalePlanGrid")
    End Sub

End Class
