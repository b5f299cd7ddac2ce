''' <summary>维修单（1217）：iType 为收款方式（1 现收），iUseTypeID 为业务类型，新单写入表头。</summary>
Public Class RepairBill
    Inherits BillEditForm

    Public iType As Integer
    Public iUseTypeID As Integer

    Public Sub New()
        MyBase.New()
        PSetTables("维修单", "TRepairBill", "TRepairGrid")
    End Sub

    Protected Overrides Sub PLoadRecord()
        oNewValues("JType") = iType
        oNewValues("JUseTypeID") = iUseTypeID
        MyBase.PLoadRecord()
    End Sub

End Class

''' <summary>PDA 采集单（1231）：主窗体只登记功能号并显示，故功能号与窗体名在此给出。</summary>
Public Class PDACollect
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("PDA采集单", "TStockIOBill", "TStockIOGrid")
        iFunctionID = 1231
        Name = "1231"
    End Sub

End Class

''' <summary>
''' 银行存取款单（1505），只有表头。报表兑现时（bReportUse）以 dSumAmt 为金额，
''' objReportDS 为被兑现的储值单，其单号记入备注。
''' </summary>
Public Class BankIOBillForm
    Inherits BillEditForm

    Public bReportUse As Boolean
    Public dSumAmt As Decimal
    Public objReportDS As DataSet

    Public Sub New()
        MyBase.New()
        PSetTables("银行存取款单", "TBankIOBill", "")
    End Sub

    Protected Overrides Sub PLoadRecord()
        MyBase.PLoadRecord()
        If Not bReportUse OrElse iOperationID = 35020 OrElse objDataSet Is Nothing Then Exit Sub
        Dim oRow As DataRow = objDataSet.Tables(0).Rows(0)
        If oRow.Table.Columns.Contains("JBillAmt") Then oRow("JBillAmt") = dSumAmt
        If oRow.Table.Columns.Contains("JMemo") AndAlso objReportDS IsNot Nothing Then
            Dim sCodes As String = ""
            For Each oSaveRow As DataRow In objReportDS.Tables(0).Rows
                sCodes &= oSaveRow("JBillCode").ToString & " "
            Next
            oRow("JMemo") = sCodes.Trim
        End If
    End Sub

End Class

''' <summary>会员卡换卡单（1903），只有表头；审核经 PCheckMemberCardReplace 换卡。</summary>
Public Class MemberCardReplace
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("会员卡换卡", "TMemberCardReplace", "")
        tbbPChkBill.Visible = True
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PChkBill" Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
        ElseIf objDataSet IsNot Nothing AndAlso Not IsDBNull(objDataSet.Tables(0).Rows(0)("JID")) Then
            objClientData.PCheckMemberCardReplace(CInt(objDataSet.Tables(0).Rows(0)("JID")))
            PLoadRecord()
        End If
    End Sub

End Class

''' <summary>每天每人销售与提成（31204、31207）：经 PUpdatePerSalePer 保存。</summary>
Public Class PerSalePerPresentForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("每天每人销售与提成", "TPerSalePresentBill", "TPerSalePresentGrid")
    End Sub

    Protected Overrides Function PSave() As Boolean
        BindingContext(objDataSet.Tables(0)).EndCurrentEdit()
        Return objClientData.PUpdatePerSalePer(objDataSet, oGridDS)
    End Function

End Class

''' <summary>会员积分兑奖（31203）：在会员卡浏览中选中的卡（iRecJID）开一张兑奖单。</summary>
Public Class RealizePrizeForm
    Inherits BillEditForm

    Public oRealizePrizeForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("积分兑奖", "TIntegralRealizeBill", "TIntegralRealizeGrid")
    End Sub

    Protected Overrides Sub PLoadRecord()
        If iOperationID = 35020 AndAlso oRealizePrizeForm IsNot Nothing Then
            oNewValues("JMemCardID") = iRecJID
            iOperationID = 35010
        End If
        If iFunctionID = 0 Then iFunctionID = 31203
        MyBase.PLoadRecord()
    End Sub

End Class

''' <summary>
''' 储值卡发放（30680、30690、30333）：储值卡销售单，明细为所发的卡（TSaveCard）。
''' 在储值卡浏览中（oSaveCardBrowForm）打开时编辑一张卡。
''' </summary>
Public Class SaveCardPutOutForm
    Inherits BillEditForm

    Public oSaveCardBrowForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("储值卡发放", "TSaveCardSaleBill", "TSaveCardSaleCollGrid")
    End Sub

    Protected Overrides Sub PLoadRecord()
        If oSaveCardBrowForm IsNot Nothing Then
            PSetTables("储值卡", "TSaveCard", "")
            bBill = False
        End If
        MyBase.PLoadRecord()
    End Sub

End Class
