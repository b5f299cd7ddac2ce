' Prepares bill datasets for saving and hands them to objTransBill, turning its integer results
' into messages and return values. PUpdateBill runs the core path: it validates the header set,
' filters the detail set with PReBuildDS (or PReBuildDSForInOneAccBill), recomputes header totals
' with PSumGridAmt, validates the details and then calls the transaction layer. A negative result
' is a message ID to show, and a positive one becomes iVID. The other public methods wrap one
' transaction call each, using the same wait cursor, status text and exception message pattern.
' Option Strict Off lets formatted strings and late-bound row items convert implicitly.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports SystemShare.SystemPara
Imports SystemShare.ClassFunc
Imports SystemShare.SysMessagesClass

Partial Public Class ClientData
    Inherits ClientDataManage.BasicClientData

#Region "针对列数据处理"

    ''' <summary>
    ''' Chooses a row filter from the detail table name and replaces myDataSet with the result of
    ''' PSelectFromDS for that filter. It returns False when no current rows remain, unless
    ''' iBillType is in the exempt list. PUpdateBill calls it without a bill type, so iBillType is 0
    ''' there and an empty grid always fails.
    ''' </summary>
    Private Function PReBuildDS(ByRef myDataSet As DataSet, Optional ByVal iBillType As Integer = 0) As Boolean
        Dim iRow As Integer
        Dim s As String
        Dim sChecking As String = ""
        Dim myRowColumn As SystemShare.SysRowColumn
        Dim bl As Boolean = True
        iRow = 0
        ' The first character of the table name is dropped, so "TOrderGrid" and "VOrderGrid" both
        ' select the "OrderGrid" case.
        s = Mid(myDataSet.Tables(0).TableName, 2)
        Select Case s
            Case "100Add1Grid", "SecondPromoleGrid"
                sChecking = "JGoodsID <> 0"
            Case "FixAssetDept", "FixAssetChangeDeptGrid"
                sChecking = " JDeptID <> 0 "
            Case "AdjGrid", "StockIOGrid", "ConstructionGrid", "Contractgrid", "Quotationgrid"
                ' This uses floating division, so only an iVerID of exactly 60 gives 6; for
                ' example, 61 gives 6.1 and takes the stricter filter.
                If SystemShare.SystemPara.iVerID / 10 = 6 Then      '批发版
                    sChecking = "JGoodsID <> 0"
                Else
                    ' Outside that edition, a row must also have a nonzero quantity to be kept.
                    sChecking = "JGoodsID <> 0 and JGridQty <> 0"
                End If
            Case "OrderGrid"
                ' Bill type 1313 relaxes the filter the same way as the wholesale edition and
                ' accepts rows with zero quantity.
                If SystemShare.SystemPara.iVerID / 10 = 6 Or iBillType = 1313 Then  '批发版或者订单单为订购材料单
                    sChecking = "JGoodsID <> 0"
                Else
                    sChecking = "JGoodsID <> 0 and JGridQty <> 0"
                End If

            Case "StockAcc", "InventTableGrid", "StockQtyAnalyse", "LoanConsAcc", _
                "GoodsPrice", "PurchSalePlanGrid", _
                "SupClientGoodsPrice", "PosAdjGrid"
                sChecking = "JGoodsID <> 0"
            Case "PayCollectAcc"
                sChecking = "JClassCode <> ''or JSupClientCode<> ''"
            Case "PayCollectGrid"
                sChecking = "JBillCode<> ''"
            Case "IncomeExpensesGrid"
                sChecking = "JClassCode<> ''"
            Case "GoodsAux"
                sChecking = "JAuxCode<> ''"
            Case "StockIOGridAux", "InventTableGridAux"
                sChecking = "JAuxQty <> 0"
            Case "MultiUnit"
                sChecking = "JBarCode<> ''"
            Case "PerSalePresentBill"
                sChecking = "JID <> 0 and JGoodsID <> 0"
            ' Select Case string matching is case-sensitive under the default binary comparison,
            ' so "QuotationGrid" and "ContractGrid" reach this case. "ConstructionGrid" is caught
            ' by the earlier case.
            Case "PerSalePresentGrid", "Construction", "ConstructionGrid", _
                 "QuotationGrid", "ContractGrid"
                sChecking = "JGoodsID <> 0"
            Case "AccGrid"
                sChecking = "JAccID <> 0"
            Case "InvoiceGrid"
                sChecking = "JGridAmt<>0 or JNoTaxAmt<>0 or JTaxAmt<>0"
            Case "ProductCodeReplaceGrid"
                sChecking = "JGoodsID <> 0 "
            Case "RepairGrid"
                sChecking = "JGoodsID <> 0 "
            Case "GoodsRelation"
                sChecking = "JGoodsID <> 0 "
            ' These grids skip filtering and emptiness checks entirely and are accepted as they
            ' are.
            Case "ShiftRecordGrid", "SettleRelationGrid", "SettleJointSaleGrid"
                Return bl
        End Select
        ' A table name that matches no case leaves sChecking empty, and that empty filter is still
        ' passed on.
        Dim myRow As DataRow()
        myRowColumn = New SystemShare.SysRowColumn
        myDataSet = myRowColumn.PSelectFromDS(myDataSet, sChecking, True)
        ' Only current rows are counted, so rows already marked deleted do not make the grid count
        ' as non-empty.
        myRow = myDataSet.Tables(0).Select("", "", DataViewRowState.CurrentRows)
        ' An empty grid is rejected except for bill types 1313, 1308, 1309, 1311, 1312, 1217,
        ' 1501, 1502, 1507 and 1508.
        If myRow.Length = 0 Then
            '所设置的单据类型不报
            If iBillType <> 1313 Then
                bl = False '表中没有可用记录
            End If
            '或者非添加单据类型
            Select Case iBillType
                Case 1308, 1309, 1311, 1312, 1217
                    bl = True
            End Select

            If iBillType = 1501 Or _
            iBillType = 1502 Or _
            iBillType = 1507 Or _
            iBillType = 1508 _
            Then
                bl = True
            End If
        End If

        Return bl

    End Function

    ''' <summary>
    ''' Marks rows as deleted through PSetArrayRowToDel instead of removing them. Tables not listed
    ''' here are left untouched.
    ''' </summary>
    Private Sub PDelDSByZeroLine(ByRef myDataSet As DataSet)
        Dim s As String
        Dim sChecking As String
        s = Mid(myDataSet.Tables(0).TableName, 2)
        Select Case s
            Case "StockIOGridAux", "OrderGridAux", "ContractGridAux"
                sChecking = "JAuxQty = 0"
            Case "InventTableGridAux"
                sChecking = "JStockQty = 0 and JAuxQty = 0"
            Case "PayCollectGoodsGrid"
                sChecking = "JPurSaleUseID = 0"
            Case "PayCollectAccGrid"
                sChecking = "JBankID = 0"
            Case "PreCollect"
                sChecking = "JPreCollectAmt = 0"
            Case "ProductCode"
                sChecking = "JGoodsID = 0"
            Case "ReturnContractGrid"
                sChecking = "JReturnMethodType = 0"
            Case "ReturnContractBenchGrid"
                ' For example, a row with JBeginAmt 100 and JEndAmt 80 is removed, and so is any
                ' row whose JEndAmt is 0 or less.
                sChecking = "JEndAmt <= 0 or JEndAmt < JBeginAmt"
            Case Else
                Exit Sub
        End Select
        Dim myRow As DataRow()
        myRow = myDataSet.Tables(0).Select(sChecking)
        objSystemLogic.PSetArrayRowToDel(myRow)
    End Sub

#End Region


#Region "处理单据保存中的数据"


    ''' <summary>
    ''' Picks the detail column that must be non-blank from JOperType in the first header row: 0 to
    ''' 3 use JAccCode and 4 uses JClassCode. Because myDataSet2 is ByRef, the caller's variable
    ''' afterwards points at the filtered dataset.
    ''' </summary>
    Private Sub PReBuildDSForInOneAccBill(ByVal myDataSet1 As DataSet, ByRef myDataSet2 As DataSet)
        Dim sChecking As String = ""
        Dim myRowColumn As SystemShare.SysRowColumn
        Select Case Convert.ToInt32(myDataSet1.Tables(0).Rows(0).Item("JOperType"))
            Case 0, 1, 2, 3 '一费用发票
                sChecking = "JAccCode"
            Case 4 '一费用费用开支类型单
                sChecking = "JClassCode"
        End Select
        myRowColumn = New SystemShare.SysRowColumn
        myDataSet2 = myRowColumn.PSelectFromDS(myDataSet2, sChecking & "<> ''", True)
    End Sub

    ''' <summary>
    ''' Writes header totals derived from the detail rows of the current default view. Each Format
    ''' call rounds to two decimals and returns a string that is implicitly converted back to
    ''' Decimal. For example, a sum of 1234.567 is stored as 1234.57.
    ''' </summary>
    Private Sub PSumGridAmt(ByRef UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet) '自动計算主體和表格的單據金額
        Dim decClrAmt As Decimal, decDiscAmt As Decimal, decExpensesAmt As Decimal
        Select Case UpDataSet1.Tables(0).TableName
            Case "TPayCollectBill"
                If UpDataSet1.Tables(0).Columns.Contains("JBillAmt") Then
                    ' When there are no detail rows, the existing header amounts are kept
                    ' unchanged.
                    If UpDataSet2.Tables(0).Rows.Count > 0 Then
                        decClrAmt = Format(oSystemLogic.PSum(UpDataSet2.Tables(0).DefaultView, "JCurClrAmt"), "##,##0.00")
                        decDiscAmt = Format(oSystemLogic.PSum(UpDataSet2.Tables(0).DefaultView, "JCurDiscAmt"), "##,##0.00")
                        decExpensesAmt = Format(oSystemLogic.PSum(UpDataSet2.Tables(0).DefaultView, "JCurExpensesAmt"), "##,##0.00")
                        UpDataSet1.Tables(0).Rows(0).Item("JClrAmt") = decClrAmt
                        UpDataSet1.Tables(0).Rows(0).Item("JDiscAmt") = decDiscAmt
                        UpDataSet1.Tables(0).Rows(0).Item("JExpensesAmt") = decExpensesAmt
                        ' The bill amount is the total of the three parts; for example, 100.00
                        ' cleared, 5.00 discount and 2.00 expenses give 107.00.
                        UpDataSet1.Tables(0).Rows(0).Item("JBillAmt") = decClrAmt + decDiscAmt + decExpensesAmt
                    End If
                End If
            ' These bills keep whatever header amounts they already carry.
            Case "TInventTableBill", "TShiftRecordBill", "TSettleBill", "TInvoiceBill", "TSaveBill"
                Exit Sub  '不用自动计算单据金额
            Case "TConstructionBill"
                If UpDataSet1.Tables(0).Columns.Contains("JBillAmt") Then
                    decClrAmt = Format(oSystemLogic.PSum(UpDataSet2.Tables(0).DefaultView, "JGridAmt"), "##,##0.00")
                    ' Construction bills add the header's own JOtherAmt to the summed grid amount,
                    ' for example 500.00 plus 30.00 gives 530.00.
                    UpDataSet1.Tables(0).Rows(0).Item("JBillAmt") = decClrAmt + UpDataSet1.Tables(0).Rows(0).Item("JOtherAmt")
                End If
            Case Else
                If UpDataSet1.Tables(0).Columns.Contains("JBillAmt") Then
                    decClrAmt = Format(oSystemLogic.PSum(UpDataSet2.Tables(0).DefaultView, "JGridAmt"), "##,##0.00")
                    UpDataSet1.Tables(0).Rows(0).Item("JBillAmt") = decClrAmt

                    '录入费用单的时候，单据金额按照金额分摊
                    If UpDataSet1.Tables(0).Columns.Contains("JBillType") Then
                        ' This runs after JBillAmt has been set from JGridAmt and passes the
                        ' header JExpensesAmt and the detail view to PCalcuExpensesBy1101.
                        If UpDataSet1.Tables(0).Rows(0).Item("JBillType") = 1101 Then
                            PCalcuExpensesBy1101(UpDataSet1.Tables(0).Rows(0).Item("JBillType"), UpDataSet1.Tables(0).Rows(0).Item("JExpensesAmt"), UpDataSet2.Tables(0).DefaultView)
                        End If
                        If UpDataSet1.Tables(0).Rows(0).Item("JBillType") = 1413 Then
                            ' For bill type 1413, the grid-amount total is overwritten by the sum
                            ' of JSharedFeeAmt.
                            UpDataSet1.Tables(0).Rows(0).Item("JBillAmt") = Format(oSystemLogic.PSum(UpDataSet2.Tables(0).DefaultView, "JSharedFeeAmt"), "##,##0.00")
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' For each non-deleted row in UpDataSet1 whose goods pass PJudgeExistGoodsAtt, this sums
    ''' JAuxQty from the UpDataSet2 rows with the same goods and a JGridOrderID equal to the row's
    ''' JOrderID. It writes that sum into JGridQty and recomputes JGridAmt according to iFuncID.
    ''' </summary>
    Private Sub PSumThirdDSDataToSecondDS(ByRef UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iFuncID As Integer) '对100-1数量汇总到表头
        Dim myRow As DataRow
        If Not UpDataSet2 Is Nothing Then
            If UpDataSet2.Tables(0).Rows.Count > 0 _
                    AndAlso UpDataSet2.Tables(0).Columns.Contains("JGoodsID") Then
                Dim sGoodsID As String
                Dim decNum As Decimal
                sGoodsID = objSystemLogic.PConDataColValToArray(UpDataSet2.Tables(0), "JGoodsID")
                ' If no JGoodsID values could be collected from the auxiliary table, no parent row
                ' is touched.
                If sGoodsID <> "" Then
                    For Each myRow In UpDataSet1.Tables(0).Rows
                        If myRow.RowState <> DataRowState.Deleted Then
                            Dim bl As Boolean = PJudgeExistGoodsAtt(myRow.Item("JGoodsID"), "(" & CStr(myRow.Item("JGoodsID")) & ")")
                            If bl Then
                                decNum = objSystemLogic.PSumByCondition(UpDataSet2, "JGridOrderID=" & myRow.Item("JOrderID") & " and JGoodsID =" & CStr(myRow.Item("JGoodsID")), "JAuxQty")
                                ' The amount is recalculated only on this branch, so rows whose
                                ' quantity already matches keep their current JGridAmt.
                                If myRow.Item("JGridQty") <> decNum Then '只在数量不等的时修改
                                    myRow.Item("JGridQty") = decNum
                                    Select Case iFuncID
                                        Case 1401, 1402, 1404, 1405, 1406 '进货类
                                            ' Purchase-type amounts use the price difference; for
                                            ' example, 10 × (5.00 − 4.50) = 5.00.
                                            myRow("JGridAmt") = Format(myRow("JGridQty") * (myRow("JGridPrice") - myRow("JOldPrice")), "##,##0.00")
                                        Case 1202, 1102, 1103, 1203, 1104, 1204, 1205, 1108, 1208 '1208零售加工                '出货类
                                            ' Outgoing-type amounts ignore discount; for example,
                                            ' 10 × 5.00 = 50.00.
                                            myRow("JGridAmt") = Format(myRow("JGridQty") * myRow("JGridPrice"), "##,##0.00")
                                        ' For 1403, the quantity is updated but JGridAmt is left
                                        ' as it was.
                                        Case 1403 '委托入库单据
                                        Case Else
                                            ' Other functions apply the discount rate; for
                                            ' example, 10 × 5.00 × 0.9 = 45.00.
                                            myRow("JGridAmt") = Format(myRow("JGridQty") * myRow("JGridPrice") * myRow("JDiscRate"), "##,##0.00")
                                    End Select
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If

    End Sub

#End Region

#Region "单据保存"

    ''' <summary>
    ''' Returns True on success or when the transaction layer returns 0. On every failure path it
    ''' returns False before or instead of storing iVID. Any filtering done inside this method
    ''' replaces the local UpDataSet2, so later checks and the save see only the kept rows.
    ''' </summary>
    Public Function PUpdateBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, _
                 ByVal bModify As Boolean, Optional ByVal iOperationID As Integer = 0) As Boolean
        '修改时，bModify=true;iVID是单据记录ID,UpDataSet1是主体,UpDataSet2是分体
        Dim iRet As Integer, iCreate As Integer, iRetCreate As Integer
        Dim bError As Boolean, i As Integer
        Dim bl As Boolean = True
        If UpDataSet1.Tables(0).Columns.Contains("JBillCode") Then
            '防止联网用户占用流水账号号
            If UpDataSet1.Tables(0).Rows(0).Item("JBillCode") <> "" Then
                ' The last six characters of a non-blank JBillCode are taken as the requested
                ' serial number; for example, "AB000123" gives 123. It is compared later with the
                ' number the save returns.
                iCreate = CInt(Right(UpDataSet1.Tables(0).Rows(0).Item("JBillCode"), 6))
            End If
        End If
        If Not PUpdateChk(UpDataSet1, oSchDataset) Then
            '在UpDateChk中除了判断记录是否语法正确外,还对主体数据集中的数据进行了处理,如：对字符串前后的空格去掉.
            bl = False
            Return bl
        End If
        ' Saving cards and save-collection grids skip detail filtering and total recalculation.
        Select Case UpDataSet2.Tables(0).TableName
            Case "TSaveCard", "TSaveCollectGrid"
            Case Else
                If UpDataSet2.Tables(0).TableName = "VInOneAccGrid" Then '针对一费用单据单独执行函数PReBuildDSForInOneAccBill
                    PReBuildDSForInOneAccBill(UpDataSet1, UpDataSet2)
                Else
                    If Not PReBuildDS(UpDataSet2) Then
                        bl = False
                        ' Message 60019 is shown when the grid has no usable rows.
                        objMsg.PMsgIDFromXml(60019)
                        Return bl
                    End If
                End If
                PSumGridAmt(UpDataSet1, UpDataSet2)
        End Select
        ' Details are validated only after filtering and totalling, so removed empty rows cannot
        ' fail the check.
        If Not PUpdateChk(UpDataSet2, oSchDataset2) Then
            bl = False
            Return bl
        End If
        ' The Finally block restores the cursor and the status text even when the Catch block
        ' returns False.
        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            iRet = objTransBill.PUpdateBill(UpDataSet1, UpDataSet2, bModify, iRetCreate, iDALPara, iOperationID)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        ' A negative result is a message ID; a positive one is the saved record's ID. A zero
        ' result leaves iVID and sRetBillCode unchanged and still returns True.
        If iRet < 0 Then
            objMsg.PMsgIDFromXml(iRet)
            bl = False
            Return bl
        ElseIf iRet > 0 Then
            iVID = iRet
            sRetBillCode = CStr(iRetCreate)  '返回单据流水号
            ' A null header JID marks a new bill. A serial mismatch shows message 60055, but the
            ' method still returns True.
            If UpDataSet1.Tables(0).Rows(0).Item("JID") Is DBNull.Value Then
                If iRetCreate <> iCreate And Not bModify Then
                    '如果返回单据流水号no与申请号不一致用户不进行保存。
                    objMsg.PMsgIDFromXml(60055)
                End If
            End If
        End If
        bl = True
        Return bl
    End Function

    ''' <summary>
    ''' Sends the grid rows, the bill date, the supplier/client ID and the current user to the
    ''' transaction layer. Any non-negative result is success, and a negative one is shown as a
    ''' message ID.
    ''' </summary>
    Public Function PToPurchOrderBill(ByVal sBillDate As String, ByVal oGridDS As DataSet, ByVal iSupclientID As Integer) As Boolean
        Dim iRet As Integer
        Dim bError As Boolean, i As Integer
        Dim sRetBillCode As String
        Dim bl As Boolean = True

        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            iRet = objTransBill.PToPurchOrderBill(ClientPara.iUserID, sBillDate, oGridDS, iSupclientID, iDALPara)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If iRet < 0 Then
            objMsg.PMsgIDFromXml(iRet)
            bl = False
            Return bl
        Else
            bl = True
            Return bl
        End If
    End Function

    ''' <summary>
    ''' Uses the same pattern as PToPurchOrderBill for a single bill ID. Only a negative transaction
    ''' result is treated as failure.
    ''' </summary>
    Public Function PToInnerSaleBill(ByVal sBillID As String) As Boolean
        Dim iRet As Integer
        Dim bError As Boolean, i As Integer
        Dim sRetBillCode As String
        Dim bl As Boolean = True

        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            iRet = objTransBill.PToInnerSaleBill(ClientPara.iUserID, sBillID, iDALPara)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If iRet < 0 Then
            objMsg.PMsgIDFromXml(iRet)
            bl = False
            Return bl
        Else
            bl = True
            Return bl
        End If
    End Function


#End Region

#Region "自动生成补货单"

    ''' <summary>
    ''' Asks for confirmation first, and cancelling returns True so it is not reported as an error.
    ''' The checkbox state from the prompt is passed to the transaction layer. The transaction
    ''' result is the number of bills generated, which is shown to the user.
    ''' </summary>
    Public Function PAutobuildRepairBill() As Boolean
        Dim iRet As Integer
        Dim bError As Boolean
        Dim sRetBillCode As String
        Dim bl As Boolean = False
        Dim bChkrID As Boolean = False
        Dim myForm As New SystemShare.PromptForm
        Dim newForm As SystemShare.PromptForm
        Dim bl1 As Boolean = True


        myForm.sExplain = "系统将根据各机构现库存低于下限时自动补货，是否继续执行？"
        myForm.ShowDialog()
        If myForm.bOK Then
            bChkrID = myForm.bChkrID
        Else
            Return bl1
        End If
        Try
            bError = False
            ' The status form stays visible for the whole transaction call and is closed in
            ' Finally, whether the call succeeds or throws.
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在自动补货......", Nothing)
            Cursor.Current = Cursors.WaitCursor
            iRet = objTransBill.PAutobuildRepairBill(ClientPara.iUserID, iDALPara, bChkrID)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
            oStatusForm.Close()
        End Try
        If iRet < 0 Then
            objMsg.PMsgIDFromXml(iRet)
            bl1 = False
            Return bl1
        Else
            bl1 = True
            '弹出补货单张数
            objMsg.PMsgAutoBuildBillCount(iRet, "补货单")
        End If
        Return bl1
    End Function

#End Region

End Class
