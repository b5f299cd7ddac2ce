''' <summary>
''' 按单据类型（TBillInfo.JID，即单据功能号）创建单据窗体；报表、单据跟踪中双击单据时按 JID 打开该单据。
''' </summary>
Public Class UseBillEditClass

    ''' <summary>单据类型对应的单据窗体（功能号已设）。</summary>
    Public Shared Function PNewBillForm(ByVal iBillType As Integer) As BillEditForm
        Dim oForm As BillEditForm
        Select Case iBillType
            Case 1103, 1203, 1205, 1216 : oForm = New MoveBillForm
            Case 1102, 1202, 1108, 1208 : oForm = New MoveOutInBillForm
            Case 1104, 1204 : oForm = New InventBillForm
            Case 1110, 1210 : oForm = New ConstructionBillForm
            Case 1114, 1214 : oForm = New InvoiceRegBillform
            Case 1215 : oForm = New CodeReplaceForm
            Case 1217 : oForm = New RepairBill
            Case 1231 : oForm = New PDACollect
            Case 1307 : oForm = New QuotationBillForm
            Case 1308, 1309, 1311, 1312 : oForm = New ContractBillForm
            Case 1300 To 1399 : oForm = New OrderBillForm
            Case 1401 : oForm = New CostAdjBill
            Case 1403 : oForm = New InventTableForm
            Case 1407 : oForm = New InputInventQtyForm
            Case 1409 : oForm = New PosAdjBill
            Case 1410, 1411, 1412 : oForm = New SalePromotionBill
            Case 1413 : oForm = New ShareBill
            Case 1400 To 1499 : oForm = New AdjBillForm
            Case 1503, 1504 : oForm = New IncomeExpensesBillForm
            Case 1505 : oForm = New BankIOBillForm
            Case 1506 : oForm = New BankTransBillForm
            Case 1509 : oForm = New ClrShiftForm
            Case 1513, 1514, 1515 : oForm = New SettleBill
            Case 1500 To 1599 : oForm = New PayCollectBillForm
            Case 1601 : oForm = New InOneAccBillForm
            Case 1901 : oForm = New FillSaveCardValueForm
            Case 1902 : oForm = New MemCardInOut
            Case 1903 : oForm = New MemberCardReplace
            Case 1950 : oForm = New MarketRecord
            Case 1951 : oForm = New VerifyBillForm
            Case Else : oForm = New PurchSaleBillForm
        End Select
        oForm.iFunctionID = iBillType
        Return oForm
    End Function

    ''' <summary>打开类型 iJBillType、JID 为 iJID 的单据；bAllowEdit 为 False 时只读。</summary>
    Public Sub PUseBillFormFromReport(ByVal iJBillType As Integer, ByVal iJID As Integer, ByVal iShowType As Integer, ByVal iChooseID As Integer, ByVal bAllowEdit As Boolean)
        Dim oForm As BillEditForm = PNewBillForm(iJBillType)
        oForm.iOperationID = 35020
        oForm.iRecJID = iJID
        oForm.iChooseID = iChooseID
        oForm.bReadOnly = Not bAllowEdit
        oForm.ShowDialog()
    End Sub

End Class
