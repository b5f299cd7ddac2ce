' Client-side wrappers that ask for confirmation, show busy feedback, and pass bill generation,
' bill saving and deletion requests to server-side objects (objTransBill, objTransOnlyBill,
' objDeleLogic), then turn their integer results into messages. Most methods follow one pattern: a
' confirmation prompt, then a Try block that sets the wait cursor and either a status form or
' ClientPara.sStatus, then the remote call, then a Finally that restores both. An exception is
' shown and yields False, and a negative return value is treated as a message ID. The save methods
' validate the header dataset, rebuild the detail datasets and total them into the header,
' validate the detail, and only then send all datasets together. Successful saves store the bill
' ID in iVID and the returned code in sRetBillCode for callers to read afterwards.
Partial Public Class ClientData
    Inherits BasicClientData

    Public Function PAutobuildRepairBillByOrderBill(ByVal oGridDS As DataSet, ByVal dBillDate As Date) As Boolean
        Dim iReturnID As Integer
        ' The result is preset to True, so declining the confirmation exits with True rather than
        ' False; only an exception or a negative server result returns False.
        PAutobuildRepairBillByOrderBill = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60609) = False Then
            Exit Function
        End If

        Dim bError As Boolean
        Try
            bError = False
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在自动生成补货单......")
            Cursor.Current = Cursors.WaitCursor
            ' The grid rows, current user, bill date and iDALPara go to the server in one call; a
            ' non-negative result is a count passed to the summary message, and a negative one is
            ' a message ID.
            iReturnID = (objTransBill.PAutoSaleOrderBillToRepairBill(oGridDS, ClientPara.iUserID, dBillDate, iDALPara))
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ' Runs even when the server call throws, so the status form created inside the same
            ' Try never stays open.
            oStatusForm.Close()
        End Try
        If bError Then
            Return False
        End If

        ' A negative ID is shown through the message table; zero or more is treated as success.
        If iReturnID < 0 Then
            objMsg.PMsgIDFromXml(iReturnID)
            Return False
        End If

        Call objMsg.PMsgAutoBuildBillCount2(iReturnID, "补货单")

        Return True
    End Function

    Public Function PSaleToOrderBill(ByVal iJDeptID As Integer, ByVal iJStockID As Integer, ByVal dBuildDate As Date, ByVal oBuildDS As DataSet) As Boolean
        Dim iReturnID As Integer
        Dim oStrBillCodes As String = ""
        Dim bReturn As Boolean = True
        ' Unlike the repair-bill generator above, declining here returns False.
        If objMsg.PMsgAskIDFromXmlBybtn2(60888) = False Then
            Return False
        End If

        Dim bError As Boolean
        Try
            bError = False
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在自动生成采购订单......")
            Cursor.Current = Cursors.WaitCursor
            iReturnID = objTransBill.PSaleToOrderBill(ClientPara.iUserID, iJDeptID, iJStockID, dBuildDate, oBuildDS, iDALPara)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            oStatusForm.Close()
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgIDFromXml(iReturnID)
            bReturn = False
        Else
            bReturn = True
            objMsg.PMsgString("生成成功!")
        End If

        Return bReturn
    End Function

    Public Function PGroupRepairBillToParentRepairBill(ByVal oGridDS As DataSet, ByVal dBillDate As Date, ByVal iDeptID As Integer, ByVal iParentDeptID As Integer, ByVal iFuncID As Integer) As Boolean
        Dim iReturnID As Integer
        Dim oStrBillCodes As String = ""
        Dim bReturn As Boolean = True

        ' The confirmation prompt depends on the function: iFuncID 20045 selects a different
        ' message ID, and every other iFuncID uses the default one.
        Dim iMsgID As Integer = 60793
        If iFuncID = 20045 Then
            iMsgID = 60798
        End If

        If objMsg.PMsgAskIDFromXmlBybtn2(iMsgID) = False Then
            Return False
        End If

        Dim bError As Boolean
        Try
            bError = False
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在自动生成上级补货单......")
            Cursor.Current = Cursors.WaitCursor
            ' oStrBillCodes starts empty and is passed to the server call along with iFuncID; on
            ' success the summary message receives this string rather than the numeric result.
            iReturnID = objTransBill.PGroupRepairBillToParentRepairBill(oGridDS, ClientPara.iUserID, dBillDate, iDeptID, iParentDeptID, oStrBillCodes, iFuncID, iDALPara)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            oStatusForm.Close()
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgIDFromXml(iReturnID)
            bReturn = False
        Else
            bReturn = True
            Call objMsg.PMsgAutoBuildBillCount2(oStrBillCodes, "补货单")
        End If

        Return bReturn
    End Function

    Public Function PAutobuildAllotBill() As Boolean
        Dim iReturnID As Integer
        ' Preset to True, so declining the prompt returns True.
        PAutobuildAllotBill = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60265) = False Then
            Exit Function
        End If

        Dim bError As Boolean
        Try
            bError = False
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在自动配货......")
            Cursor.Current = Cursors.WaitCursor
            ' Only the user and iDALPara are sent, so what gets allotted is decided entirely by
            ' the server call; a non-negative result is a bill count.
            iReturnID = (objTransBill.PAutobuildAllotBill(ClientPara.iUserID, iDALPara))
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            oStatusForm.Close()
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgIDFromXml(iReturnID)
            Return False
        End If

        ' Uses PMsgAutoBuildBillCount, not the ...2 variant used by the repair-bill methods.
        Call objMsg.PMsgAutoBuildBillCount(iReturnID, "配货准备单")

        Return True
    End Function

    Public Function PAutoBuildPurchOrderBill() As Boolean
        Dim iReturnID As Integer
        PAutoBuildPurchOrderBill = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60266) = False Then
            Exit Function
        End If

        Dim bError As Boolean
        Try
            bError = False
            oStatusForm = New SystemShare.StatusForm
            oStatusForm.Show("系统正在自动订货......")
            Cursor.Current = Cursors.WaitCursor
            ' Unlike the other generators, no grid data is supplied; an empty string and the
            ' constant 2 are passed with the user ID.
            iReturnID = (objTransBill.PToPurchOrderBill(ClientPara.iUserID, "", 2, iDALPara))
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            oStatusForm.Close()
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgIDFromXml(iReturnID)
            Return False
        End If

        Call objMsg.PMsgAutoBuildBillCount(iReturnID, "采购订单")

        Return True
    End Function

    ''' <summary>
    ''' Saves a single-dataset bill: it validates the dataset against oSchDataset, then sends it
    ''' through objTransOnlyBill, which returns the saved record ID or a negative message ID.
    ''' </summary>
    Public Function PUpdateOnlyBill(ByVal UpDataSet1 As DataSet) As Boolean
        Dim iReturnID As Integer

        '先检查待更新的数据是否合法，合法将继续操作，非法则返回出错信息，程序继续
        If PUpdateChk(UpDataSet1, oSchDataset) = False Then
            Return False
        End If

        Dim bError As Boolean

        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ' Saves report progress through status text instead of a status form; Finally resets
            ' it whether or not the call throws.
            ClientPara.sStatus = "正在连接到数据库......"
            iReturnID = objTransOnlyBill.PUpdateOnlyBill(UpDataSet1, iDALPara)
        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgIDFromXml(iReturnID)
            Return False
        Else
            ' A zero result counts as success but leaves iVID unchanged, so callers still see the
            ' ID from an earlier operation.
            If iReturnID > 0 Then
                iVID = iReturnID
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Saves a header/detail bill in a fixed order: validate the header, rebuild the detail for the
    ''' bill type, roll detail totals into the header, validate the detail, then send all three
    ''' datasets. PSumGridAmt must run before the second check and the server call, or the header
    ''' totals saved would not reflect the rows sent.
    ''' </summary>
    Public Function PUpdateBillWithCode(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal bModify As Boolean, Optional ByVal iOperationID As Integer = 0) As Boolean
        Dim iReturnID, iReDefCodeID As Integer
        Dim sMsg As String
        Dim iInitialCode As Integer
        sMsg = ""
        PUpdateBillWithCode = True
        ' Captured before any processing: the last six characters of JBillCode converted to
        ' Integer, e.g. a code ending "000123" gives 123. The header must have a first row whose
        ' code ends in digits, or this line raises outside the Try.
        iInitialCode = Right(UpDataSet1.Tables(0).Rows(0).Item("JBillCode"), 6)
        '先检查待更新的数据是否合法，合法将继续操作，非法则返回出错信息，程序继续
        If PUpdateChk(UpDataSet1, oSchDataset) = False Then
            Return False
        End If

        '重新构建三个数据集
        Call PReBuildDS(UpDataSet2, UpDataSet1.Tables(0).Rows(0).Item("JBillType"))

        '将第二第三数据集的对应字段值累加给第一数据集的对应字段
        Call PSumGridAmt(UpDataSet1, UpDataSet2)

        '再次检查待更新的第二数据集是否合法，合法将继续操作，非法则返回出错信息，程序继续
        If PUpdateChk(UpDataSet2, oSchDataset2) = False Then
            Return False
        End If

        Dim bError As Boolean
        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            '更新数据库中的数据
            iReturnID = objTransBill.PUpdateBillWithCode(UpDataSet1, UpDataSet2, UpDataSet3, bModify, iReDefCodeID, sMsg, iDALPara, iOperationID)

        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            ' On failure, the text for the message ID is joined with whatever detail the server
            ' put in sMsg.
            objMsg.PMsgString(objMsg.PReadMsgXml(iReturnID) + sMsg)
            Return False
        Else
            iVID = iReturnID
            sRetBillCode = CStr(iReDefCodeID)
            ' A null JID means the bill was new. If the returned code differs from the one
            ' captured at the start (e.g. 123 captured, 124 returned) and this is not a
            ' modification, message 60055 is shown; the save still returns True.
            If UpDataSet1.Tables(0).Rows(0).Item("JID") Is System.DBNull.Value Then
                If iReDefCodeID <> iInitialCode And bModify = False Then
                    objMsg.PMsgIDFromXml(60055)
                End If
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same save order as PUpdateBillWithCode, with an extra stage: zero lines are pruned from the
    ''' auxiliary dataset and it is rolled into the detail before the detail is totalled into the
    ''' header.
    ''' </summary>
    Public Function PUpdateBillWithAux(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal bModify As Boolean) As Boolean
        Dim iReturnID, iReDefCodeID As Integer
        Dim sMsg As String
        Dim iInitialCode As Integer
        sMsg = ""
        PUpdateBillWithAux = True
        iInitialCode = Right(UpDataSet1.Tables(0).Rows(0).Item("JBillCode"), 6)
        '先检查待更新的数据是否合法，合法将继续操作，非法则返回出错信息，程序继续
        If PUpdateChk(UpDataSet1, oSchDataset) = False Then
            Return False
        End If

        '重新构建三个数据集
        Call PReBuildDS(UpDataSet2, UpDataSet1.Tables(0).Rows(0).Item("JBillType"))

        ' If the auxiliary dataset is Nothing or empty, pruning is skipped; only a populated one
        ' goes through PDelDSByZeroLine.
        If Not UpDataSet3 Is Nothing Then
            If UpDataSet3.Tables(0).Rows.Count > 0 Then
                Call PDelDSByZeroLine(UpDataSet3)
            End If
        End If

        ' The header table name decides how auxiliary amounts reach the detail: TPayCollectBill
        ' recomputes per-row amounts, the settle and save tables skip the step, and every other
        ' table uses the generic roll-up by bill type.
        Select Case UpDataSet1.Tables(0).TableName
            Case "TPayCollectBill"
                '将第二第三数据集的对应字段值累加给第一数据集的对应字段
                Call PSumCurAmtByPayCollBill(UpDataSet2, UpDataSet3)
            Case "TSettleBill", "TSaveCard", "TSaveBill"
            Case Else
                '将第二第三数据集的对应字段值累加给第一数据集的对应字段
                Call PSumThirdDSDataToSecondDS(UpDataSet2, UpDataSet3, UpDataSet1.Tables(0).Rows(0).Item("JBillType"))
        End Select

        '将第二数据集的对应字段值累加给第一数据集的对应字段
        Call PSumGridAmt(UpDataSet1, UpDataSet2)

        '再次检查待更新的第二数据集是否合法，合法将继续操作，非法则返回出错信息，程序继续
        If PUpdateChk(UpDataSet2, oSchDataset2) = False Then
            Return False
        End If

        Dim bError As Boolean
        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            '更新数据库中的数据
            iReturnID = objTransBill.PUpdateBillWithAux(UpDataSet1, UpDataSet2, UpDataSet3, bModify, iReDefCodeID, iDALPara)

        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgString(objMsg.PReadMsgXml(iReturnID) + sMsg)
            Return False
        Else
            iVID = iReturnID
            sRetBillCode = CStr(iReDefCodeID)
            If UpDataSet1.Tables(0).Rows(0).Item("JID") Is System.DBNull.Value Then
                If iReDefCodeID <> iInitialCode And bModify = False Then
                    objMsg.PMsgIDFromXml(60055)
                End If
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Four-dataset variant with header, detail, auxiliary and a fourth dataset. It adds
    ''' version-specific pruning of detail rows, plus table-name exceptions to the rebuild, roll-up
    ''' and detail-check steps.
    ''' </summary>
    Public Function PUpdateBillWithDS4(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal bModify As Boolean, Optional ByVal iOperationID As Integer = 0) As Boolean
        Dim iReturnID, iReDefCodeID As Integer
        Dim sMsg As String
        Dim iInitialCode As Integer
        sMsg = ""
        PUpdateBillWithDS4 = True
        iInitialCode = Right(UpDataSet1.Tables(0).Rows(0).Item("JBillCode"), 6)
        '先检查待更新的数据是否合法，合法将继续操作，非法则返回出错信息，程序继续
        If PUpdateChk(UpDataSet1, oSchDataset) = False Then
            Return False
        End If

        '重新构建三个数据集
        If PReBuildDS(UpDataSet2, UpDataSet1.Tables(0).Rows(0).Item("JBillType")) = False Then
            Select Case UpDataSet2.Tables(0).TableName
                Case "VPayCollectGrid"

                Case Else
                    PUpdateBillWithDS4 = False
                    objMsg.PMsgIDFromXml(60019) '请输入明细信息
                    Return PUpdateBillWithDS4
            End Select

        End If
        ' Zero lines are pruned from the auxiliary and fourth datasets before any totals are
        ' taken, so those lines add nothing to the amounts.
        If Not UpDataSet3 Is Nothing Then
            If UpDataSet3.Tables(0).Rows.Count > 0 Then
                PDelDSByZeroLine(UpDataSet3)
            End If
        End If
        If Not UpDataSet4 Is Nothing Then
            If UpDataSet4.Tables(0).Rows.Count > 0 Then
                PDelDSByZeroLine(UpDataSet4)
            End If
        End If

        ' The extra pruning and empty-detail check apply only when SystemPara.iVerID is 60 and
        ' both the detail and auxiliary datasets are present.
        If SystemShare.SystemPara.iVerID = 60 Then
            If Not UpDataSet2 Is Nothing And Not UpDataSet3 Is Nothing Then
                '删除数量为0的空行：根据数量删除第二明细中的空行,这个地方为何需要删除，那是因为明细DS3不允许空行输入多个货品
                Dim sType As String = Mid(UpDataSet3.Tables(0).TableName, 2)
                Select Case sType
                    Case "StockIOGridAux", "OrderGridAux", "ContractGridAux", "InventTableGridAux"
                        If UpDataSet2.Tables(0).Columns.Contains("JGridQty") Then
                            Dim od() As DataRow
                            Dim dr As DataRow
                            ' A detail row with a goods ID but zero quantity is dropped only when
                            ' no auxiliary row has the same goods ID. Example: a detail row with
                            ' JGoodsID 15 and JGridQty 0 is deleted if the auxiliary table has no
                            ' JGoodsID=15 row, and stays if it has one.
                            For Each dr In UpDataSet2.Tables(0).Select("JGoodsID <> 0 and JGridQty=0")
                                od = UpDataSet3.Tables(0).Select("JGoodsID=" & dr.Item("JGoodsID"))
                                If od.Length = 0 Then
                                    ' Deleting inside this loop is allowed because Select returned
                                    ' a separate array, not the live row collection.
                                    dr.Delete()
                                End If

                            Next
                        End If
                End Select

                Select Case sType
                    Case "ReturnContractJoinGrid", "ReturnContractGrid", "ReturnContractBrandGrid", "PayCollectGoodsGrid"

                    Case Else
                        ' CurrentRows excludes rows just deleted, so a detail whose lines were all
                        ' pruned or removed is rejected with 60019, except for the four auxiliary
                        ' types listed above.
                        If UpDataSet2.Tables(0).Select("", "", DataViewRowState.CurrentRows).Length = 0 Then
                            PUpdateBillWithDS4 = False
                            objMsg.PMsgIDFromXml(60019) '请输入明细信息
                            Return PUpdateBillWithDS4
                        End If
                End Select

            End If
        End If

        If Not UpDataSet3 Is Nothing Then
            If UpDataSet3.Tables.Count > 0 Then
                ' Here the full table names, including the leading V, are compared; the three
                ' return-contract grids skip the roll-up entirely.
                Select Case UpDataSet3.Tables(0).TableName
                    Case "VReturnContractGrid", "VReturnContractJoinGrid", "VReturnContractBrandGrid"

                    Case Else
                        ' TPayCollectBill headers recompute per-row amounts from the auxiliary
                        ' lines; all other headers use the generic roll-up by bill type.
                        If UpDataSet1.Tables(0).TableName = "TPayCollectBill" Then
                            PSumCurAmtByPayCollBill(UpDataSet2, UpDataSet3)
                        Else
                            Call PSumThirdDSDataToSecondDS(UpDataSet2, UpDataSet3, UpDataSet1.Tables(0).Rows(0).Item("JBillType"))
                        End If
                End Select
            End If
        End If

        '将第二数据集的对应字段值累加给第一数据集的对应字段
        Call PSumGridAmt(UpDataSet1, UpDataSet2)
        ' The detail check is skipped for VContractGrid details and for JBillType 1313; every
        ' other combination is validated against oSchDataset2 before saving.
        If UpDataSet2.Tables(0).TableName <> "VContractGrid" Then
            If UpDataSet1.Tables(0).Rows(0).Item("JBillType") <> 1313 Then
                '再次检查待更新的第二数据集是否合法，合法将继续操作，非法则返回出错信息，程序继续
                If PUpdateChk(UpDataSet2, oSchDataset2) = False Then
                    Return False
                End If
            End If
        End If


        Dim bError As Boolean
        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            '更新数据库中的数据
            iReturnID = objTransBill.PUpdateBillWithDS4(UpDataSet1, UpDataSet2, UpDataSet3, UpDataSet4, bModify, iReDefCodeID, sMsg, iDALPara, iOperationID)

        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If bError Then
            Return False
        End If

        If iReturnID < 0 Then
            objMsg.PMsgString(objMsg.PReadMsgXml(iReturnID) + sMsg)
            Return False
        Else
            iVID = iReturnID
            sRetBillCode = CStr(iReDefCodeID)
            If UpDataSet1.Tables(0).Rows(0).Item("JID") Is System.DBNull.Value Then
                If iReDefCodeID <> iInitialCode And bModify = False Then
                    objMsg.PMsgIDFromXml(60055)
                End If
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' For one detail row, sums column sColName over the auxiliary rows whose JPurSaleUseID and
    ''' JPurSaleUseType match the row's JUseID and JUseBillType, then writes the total into the
    ''' same-named column of the row. Any exception is swallowed and leaves the row unchanged.
    ''' </summary>
    Public Sub PCalculateCurAmtByThirdDS(ByVal myDS3 As DataSet, ByVal myRow As DataRow, ByVal sColName As String)
        Dim dr() As DataRow
        Dim dv As DataView
        Try
            If Not myDS3 Is Nothing Then
                If myDS3.Tables.Count > 0 Then
                    dr = myDS3.Tables(0).Select("JPurSaleUseID =" & CStr(myRow.Item("JUseID")) & " and JPurSaleUseType =" & CStr(myRow.Item("JUseBillType")))
                    If dr.Length > 0 Then
                        ' The DataView repeats the filter with CurrentRows so that rows marked
                        ' Deleted are left out of the sum.
                        dv = New DataView(myDS3.Tables(0), "JPurSaleUseID =" & CStr(myRow.Item("JUseID")) & " and JPurSaleUseType =" & CStr(myRow.Item("JUseBillType")), Nothing, DataViewRowState.CurrentRows)
                        If dv.Count > 0 Then
                            ' The total is stored as text with thousands separators and two
                            ' decimals, e.g. 1234.5 becomes "1,234.50"; when no rows match, the
                            ' row keeps its previous value.
                            myRow.Item(sColName) = Format(oSystemLogic.PSum(dv, sColName), "##,##0.00")
                        End If
                    End If
                End If
            End If
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes JCurClrAmt and JCurDiscAmt for every non-deleted detail row from the auxiliary
    ''' dataset; an exception ends the loop without a message.
    ''' </summary>
    Private Sub PSumCurAmtByPayCollBill(ByVal myDS2 As DataSet, ByVal myDS3 As DataSet)
        Dim myRow As DataRow
        Try
            For Each myRow In myDS2.Tables(0).Rows
                ' Deleted rows are skipped because reading their current field values raises an
                ' exception.
                If myRow.RowState <> DataRowState.Deleted Then
                    Call PCalculateCurAmtByThirdDS(myDS3, myRow, "JCurClrAmt")
                    Call PCalculateCurAmtByThirdDS(myDS3, myRow, "JCurDiscAmt")
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes rows of sTablename matching sDeleteCondition through objDeleLogic and reports the
    ''' outcome; the result is whatever PDelete returned, or False if it threw. No confirmation is
    ''' asked, unlike PDelete below.
    ''' </summary>
    Public Function PDelByCondition(ByVal sTablename As String, ByVal sDeleteCondition As String) As Boolean
        Dim bError As Boolean
        Dim bOK As Boolean
        PDelByCondition = True
        Try
            bOK = True
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            PDelByCondition = objDeleLogic.PDelete(sTablename, sDeleteCondition, iDALPara)
        Catch Ex As Exception
            bError = True
            PDelByCondition = False
            bOK = False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        ' The message depends only on the Boolean result, so an exception also shows the failure
        ' message, without the exception text.
        If PDelByCondition Then
            objMsg.PMsgIDFromXml(60023) ' "删除数据成功"
        Else
            objMsg.PMsgIDFromXml(60025) ' "删除数据失败"
        End If

    End Function

    ''' <summary>
    ''' Same delete as PDelByCondition but shows no message; an exception just yields False.
    ''' </summary>
    Public Function PDelByConditionNoMsn(ByVal sTablename As String, ByVal sDeleteCondition As String) As Boolean
        Dim bError As Boolean
        Dim bOK As Boolean
        PDelByConditionNoMsn = True
        Try
            bOK = True
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            PDelByConditionNoMsn = objDeleLogic.PDelete(sTablename, sDeleteCondition, iDALPara)
        Catch Ex As Exception
            bError = True
            PDelByConditionNoMsn = False
            bOK = False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

    End Function

    ''' <summary>
    ''' Deletes one record by ID after confirmation through PDeleWithChk, passing the function ID,
    ''' key field name and table along with the ID.
    ''' </summary>
    Public Function PDelete(ByVal iFuncID As Integer, ByVal sField As String, ByVal sTablename As String, ByVal iDeleID As Integer) As Boolean
        Dim bError As Boolean
        Dim iReturnID As Integer

        ' iVID is set before the prompt, so it holds iDeleID even if the user declines.
        iVID = iDeleID
        PDelete = True
        If objMsg.PMsgAskIDFromXmlBybtn2(60241) = False Then
            Return False
        End If
        Try

            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            '更新数据库中的数据
            iReturnID = objDeleLogic.PDeleWithChk(iFuncID, sField, sTablename, iVID, iDALPara)

        Catch ex As Exception
            bError = True
            objMsg.PMsgString(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If bError Then
            Return False
        End If

        ' Zero or more is success and keeps the preset True; a negative value is shown as a
        ' message ID and returns False.
        If iReturnID >= 0 Then
            objMsg.PMsgIDFromXml(60023) ' "删除数据成功"
        Else
            objMsg.PMsgIDFromXml(iReturnID)
            Return False
        End If

    End Function

End Class
