''' <summary>
''' Supplies the POS client with goods, prices, users, cards and parameters, and keeps sale records
''' in a local Access store through objAccess. Most lookups try the server first through
''' objQueryData, objTransBasic or objTransData. When that call fails, returns Nothing or is
''' skipped, they fall back to cached tables in ClientPara.oPosDataDS or in a basic-data DataSet the
''' caller passes in. Many methods pass their arguments to parameterless helper Subs through private
''' fields such as sTableName, sSelectCondition, sCode and RetDataSet, and they reset bThreadSucceed
''' and bNetErr afterwards, so these calls must not overlap. A goods scan runs through
''' PSelectPOSGoods, then PNetPosGoods or PGetChooseDs/PChkBarCode, then PSelectPosGoodsFromLocal
''' and one of the PGetGoodsRecord variants, then PGoodsPrice and at most one pricing rule. The
''' upload methods read pending local rows, send them in one batch, and on success delete exactly
''' those rows in one local transaction.
''' </summary>
Public Class PosClientData
    Inherits BasicClientData
    ''' <summary>
    ''' Binary package file kept next to the executable. PGetAllDataForPOS writes the downloaded
    ''' bytes here unchanged, and PReadPosData reads them back when the POS has to start without the
    ''' server.
    ''' </summary>
    Private sBasicDataPath As String = System.Windows.Forms.Application.StartupPath & "\PBasicData.dat"
    Private sEleTiecketPath As String = System.Windows.Forms.Application.StartupPath & "\PEleTicket.xml"
    Private oRowColumn As New SystemShare.SysRowColumn
    ''' <summary>
    ''' Used to filter and order the cached offline tables when a server read of parameters or users
    ''' did not produce data.
    ''' </summary>
    Private osysRowColumn As New SystemShare.SysRowColumn
    ''' <summary>
    ''' These three fields carry the table, field list and condition from PSelectByFieldsNotTry and
    ''' PSelectWithoutCut into PNetSelectByFields and PNetSelect, which take no parameters.
    ''' </summary>
    Public sTableName As String
    Private sSelectCondition As String
    Private strFields As String
    ''' <summary>
    ''' Context of the current lookup, set by the PSelectPOSGoods family and read by the server and
    ''' local pricing calls. iCurSupClientID is also the client id that PChkBarCode passes on when
    ''' it resolves a single candidate.
    ''' </summary>
    Public iCurDeptID As Integer
    Public iCurStockID As Integer
    Public iCurMerCardID As Integer
    Public iCurSupClientID As Integer

    ''' <summary>
    ''' Shared result slot that almost every lookup clears and then refills, so a caller must take
    ''' its result before starting the next lookup.
    ''' </summary>
    Private RetDataSet As DataSet
    ''' <summary>
    ''' Return code from the server. The upload methods treat any value of zero or more as success,
    ''' and PSelectPOSGoods hands some nonzero codes back to its caller.
    ''' </summary>
    Private iRetID As Integer
    ''' <summary>
    ''' Copies of the pending local sale bill, grid and collect rows read by
    ''' PSavePosRecordToNetAndDeleLocal. Their JIDs decide which local rows get deleted after a
    ''' successful upload.
    ''' </summary>
    Private oPosBillDataSet As DataSet
    Private oPosGridDataSet As DataSet
    Private oPosCollectDataSet As DataSet
    ''' <summary>
    ''' Pending shift-record rows read and uploaded by PSavePosShiftRecordByXml.
    ''' </summary>
    Private oShiftRecordBillDS As DataSet
    Private oShiftRecordGridDS As DataSet
    ''' <summary>
    ''' Pending stored-value bill rows read and uploaded by PSavePosMemberCardRecordByXml.
    ''' </summary>
    Private oSaveBillDS As DataSet
    Private oSaveCollectGridDS As DataSet

    Private oDsPosGridSchma As New DataSet
    ''' <summary>
    ''' Goods code being looked up. PNetPosGoods, PSelectPOSGoodsbyProductCode and
    ''' PGetGoodsRecord_Aux read it from this field instead of from a parameter.
    ''' </summary>
    Private sCode As String
    ''' <summary>
    ''' Manual price. When above zero, PSelectPosGoodsFromLocal writes it as the line price with
    ''' JPriceAttID 12 and skips every promotion rule. It is also passed to the server lookups.
    ''' </summary>
    Public dPrice As Decimal
    ''' <summary>
    ''' Line quantity written into the found row. PPerSalePresent overwrites it with the summed
    ''' quantity of the goods, and PAddSuitList uses its sign to decide whether component quantities
    ''' are negated.
    ''' </summary>
    Public dQty As Decimal
    Private iCurHandleID As Integer
    ''' <summary>
    ''' When False, the parameter and user loaders skip the server and go straight to the cache.
    ''' PGetPosParaDS sets it to False after an exception, which affects later calls.
    ''' </summary>
    Public bIsConnect As Boolean = True
    Public bSaleStock As Boolean = False

    ''' <summary>
    ''' Explicit goods and unit ids. When iJGoodsID is nonzero, the lookups search by id instead of
    ''' by the typed code and the chooser step is skipped. PChkBarCode sets iJGoodsID briefly and
    ''' then resets it to 0.
    ''' </summary>
    Public iJGoodsID, iJMultiUnitID As Integer
    ''' <summary>
    ''' Set to 1 when PPerSalePresent added present lines. It is cleared to 0 by every local lookup
    ''' and by the chooser path, and it is passed to the server lookup.
    ''' </summary>
    Public iGiveOne As Integer

    Protected objAccess As AccessOperate = New AccessOperate()

    ''' <summary>
    ''' Writes the pending changes of UpDataSet to the local store, optionally into the named table,
    ''' and turns any exception into False.
    ''' </summary>
    Public Function PUpdateXml(ByVal UpDataSet As DataSet, Optional ByVal sTableName As String = "") As Boolean
        Try
            If objAccess.PUpdate(UpDataSet, sTableName) = True Then
                PUpdateXml = True
            Else
                PUpdateXml = False
            End If
        Catch ex As Exception
            PUpdateXml = False
        End Try
    End Function
    ''' <summary>
    ''' Replaces the row ids of a downloaded table with a sequence before storing it locally. Each
    ''' incoming row is copied by ItemArray, so its columns must be in the same order as the local
    ''' table, and it then gets JID 1, 2, 3 and so on. Example: three rows arrive and are stored
    ''' with JIDs 1, 2 and 3. The only caller empties the local table first, so this numbering
    ''' cannot clash with rows already there.
    ''' </summary>
    Private Function PUpdateXmlAndAddID(ByVal UpDataTable As DataTable) As Boolean
        Dim i As Integer
        Dim oRow, oRowAccess As DataRow
        Dim dsLocal As New DataSet

        ' The JID=-66 filter is used to get a DataSet with the local table's columns. Any rows it
        ' does match stay in dsLocal and are written back together with the new ones.
        dsLocal = PSelectIntoDS(UpDataTable.TableName, "*", " where JID=-66")

        For Each oRow In UpDataTable.Rows
            i += 1
            oRowAccess = dsLocal.Tables(0).NewRow
            oRowAccess.ItemArray = oRow.ItemArray
            oRowAccess("JID") = i
            dsLocal.Tables(0).Rows.Add(oRowAccess)
        Next
        Try
            If objAccess.PUpdate(dsLocal) = True Then
                PUpdateXmlAndAddID = True
            Else
                PUpdateXmlAndAddID = False
            End If
        Catch ex As Exception
            PUpdateXmlAndAddID = False
        End Try
    End Function


    ''' <summary>
    ''' Reads from the local Access store and returns Nothing on any exception. Several callers go
    ''' straight to Tables(0) on the result.
    ''' </summary>
    Public Function PSelectIntoDS(ByVal sTableName As String, ByVal sField As String, ByVal sCon As String) As DataSet
        Dim ds As New DataSet
        Try
            ds = objAccess.PSelectIntoDS(sTableName, sField, sCon)
        Catch ex As Exception
            ds = Nothing
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Loads the three last-sale tables in one call. Each query fills the table of the same index
    ''' in strTableName, so the two arrays must stay in step.
    ''' </summary>
    Public Function PReadLastRecord() As DataSet
        Dim ds As New DataSet
        Dim strTableName(2) As String
        Dim strCon(2) As String
        Try
            strTableName(0) = "TLastBill"
            strTableName(1) = "TLastGrid"
            strTableName(2) = "TLastCollectGrid"
            strCon(0) = "select * from TLastBill"
            strCon(1) = "select * from TLastGrid"
            strCon(2) = "select * from TLastCollectGrid"
            ds = objAccess.PSelectByArrayQueryText(strTableName, strCon)
        Catch ex As Exception
            ds = Nothing
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Reads a specific earlier sale from the server, identified by year, month, bill code and
    ''' machine, and returns Nothing on any failure.
    ''' </summary>
    Public Function PReadLastRecordFromSQL(ByVal iYear As Integer, ByVal iMonth As Integer, _
                                           ByVal iBillCode As Integer, ByVal iMachineID As Integer) As DataSet
        Try
            Return objQueryData.PGetLastRecordByPos(iYear, iMonth, iBillCode, iMachineID, iDALPara)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    '利用事务更新access 库
    Public Function PUpdateAccessWithTrans(ByVal oDSBillCopy As DataSet, ByVal oDSGridCopy As DataSet, ByVal oDSCollectCopy As DataSet, ByVal oShiftDS As DataSet) As Boolean
        Dim sErrMsg As String = String.Empty
        PUpdateAccessWithTrans = objAccess.PUpdatePOSDataSet5(oDSBillCopy, oDSGridCopy, oDSCollectCopy, oShiftDS, sErrMsg)
        If Len(sErrMsg) > 0 Then
            objSystemLogic.PWriteErrorString(sErrMsg)
        End If
    End Function
    ''' <summary>
    ''' Replaces the local last-sale snapshot. It renames the first table of each DataSet the caller
    ''' passed in, clears the three local tables, and then writes the new rows. If a delete fails,
    ''' the function exits returning False, and any tables already cleared stay empty.
    ''' </summary>
    Public Function PUpdateXmlLastRecord(ByVal UpDataSet As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet) As Boolean
        ' The renaming happens before the Try and changes the caller's DataSets, so a missing
        ' table throws to the caller instead of returning False.
        UpDataSet.Tables(0).TableName = "TLastBill"
        UpDataSet2.Tables(0).TableName = "TLastGrid"
        UpDataSet3.Tables(0).TableName = "TLastCollectGrid"
        Try

            If Not objAccess.PRunSqlCmd("delete from TLastBill") Then
                Exit Function
            End If

            If Not objAccess.PRunSqlCmd("delete from TLastGrid") Then
                Exit Function
            End If

            If Not objAccess.PRunSqlCmd("delete from TLastCollectGrid") Then
                Exit Function
            End If

            ' PUpdate3 writes all three DataSets together. The table names set above decide which
            ' local tables receive the rows.
            If objAccess.PUpdate3(UpDataSet, UpDataSet2, UpDataSet3) = True Then
                PUpdateXmlLastRecord = True
            Else
                PUpdateXmlLastRecord = False
            End If
        Catch ex As Exception
            PUpdateXmlLastRecord = False
        End Try

    End Function
    ''' <summary>
    ''' Appends the three DataSets to the local store without clearing anything first, unlike
    ''' PUpdateXmlLastRecord. Exceptions return False.
    ''' </summary>
    Public Function PInsertXmlPosRecord(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet) As Boolean

        Try
            If objAccess.PUpdate3(UpDataSet1, UpDataSet2, UpDataSet3) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes two DataSets in one PUpdate2 call. Exceptions return False.
    ''' </summary>
    Public Function PUpdateMemberCardDs2(ByVal UpDataSet1 As DataSet, ByVal UpDateSet2 As DataSet) As Boolean

        Try
            If objAccess.PUpdate2(UpDataSet1, UpDateSet2) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Turns an SQL-style condition into a DataTable.Select filter by removing every lowercase
    ''' "where", then returns the JID of the first matching row. It returns 0, the default, when
    ''' nothing matches and -1 on an exception. Example: " where JCode='A'" becomes "  JCode='A'".
    ''' </summary>
    Private Function PSelectToIDFromDS(ByVal oDataSet As DataSet, ByVal sVTableName As String, ByVal sVSelectCondition As String) As Integer
        Dim oRow As DataRow
        Dim oFindRowArry() As DataRow

        Try
            sVSelectCondition = Replace(sVSelectCondition, "where", "")
            oFindRowArry = oDataSet.Tables(sVTableName).Select(sVSelectCondition)
            If oFindRowArry.Length > 0 Then
                oRow = oFindRowArry(0)
                PSelectToIDFromDS = oRow("JID")
            End If
        Catch ex As Exception
            PSelectToIDFromDS = -1
        End Try
    End Function
    ''' <summary>
    ''' Asks the server for its current time with a GetDate query. Any failure leaves RetDataSet as
    ''' Nothing, and the local clock is used instead.
    ''' </summary>
    Public Function PGetServerSysTimeWithoutCut() As DateTime
        RetDataSet = Nothing
        Try
            RetDataSet = PDecompressDataSet(objTransBasic.PRunSelectCmd("Select GetDate() as JNowDate", iDALPara, True))
        Catch ex As Exception

        End Try
        If RetDataSet Is Nothing Then
            PGetServerSysTimeWithoutCut = Now()
        Else
            PGetServerSysTimeWithoutCut = RetDataSet.Tables(0).Rows(0)("JNowDate")
        End If

    End Function

    ''' <summary>
    ''' Loads the system parameters and passes them to PAccPara. The server is used unless the POS
    ''' is offline. A Nothing result shows message 60033 and falls back to the cached TSystemPara
    ''' table. PAccPara still receives Nothing when the cache has no such table.
    ''' </summary>
    Public Sub PGetSystemParaDS()
        Dim sSelCon As String = ""
        Dim bRet As Boolean
        Dim oSystemParaDS As DataSet = Nothing
        Try
            ' Exit Try leaves bRet False, so the offline branch below loads the cached copy.
            If bIsConnect = False Then
                Exit Try
            End If
            oSystemParaDS = PSelectWithoutCut("TSystemPara", sSelCon)
            If oSystemParaDS Is Nothing Then
                bRet = False
                objMsg.PMsgIDFromXml(60033)
            Else
                bRet = True
            End If
        Catch ex As Exception
            bRet = False
        End Try

        If bRet = False Then
            If Not ClientPara.oPosDataDS Is Nothing Then
                If ClientPara.oPosDataDS.Tables.Contains("TSystemPara") Then
                    oSystemParaDS = New DataSet
                    ' Merging copies the cached table into a new DataSet, so later filtering does
                    ' not work on ClientPara.oPosDataDS itself.
                    oSystemParaDS.Merge(ClientPara.oPosDataDS.Tables("TSystemPara"))
                    oSystemParaDS = osysRowColumn.PSelectDsByOrderCon(oSystemParaDS, "", "")
                End If
            End If
        End If
        PAccPara(oSystemParaDS)
    End Sub
    ''' <summary>
    ''' Copies its arguments into fields and calls PNetSelectByFields directly when iSeconds is
    ''' above zero; the value is only compared with zero. It returns Nothing when the call was
    ''' skipped or failed, and callers use that Nothing as the signal to search locally. Both status
    ''' flags are reset before returning.
    ''' </summary>
    Public Function PSelectByFieldsNotTry(ByVal sVTableName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iSeconds As Integer) As DataSet
        RetDataSet = Nothing
        sTableName = sVTableName
        strFields = sFields
        sSelectCondition = sVSelectCondition
        If iSeconds > 0 Then
            PNetSelectByFields()
        End If
        bThreadSucceed = False
        bNetErr = False
        PSelectByFieldsNotTry = RetDataSet
    End Function
    ''' <summary>
    ''' Runs the server field query for PSelectByFieldsNotTry. On success it sets bThreadSucceed; on
    ''' an exception it sets bNetErr and leaves RetDataSet as Nothing.
    ''' </summary>
    Private Sub PNetSelectByFields()
        Try
            RetDataSet = PDecompressDataSet(objQueryData.PSelectByFields(sTableName, strFields, sSelectCondition, iDALPara, True))
            bThreadSucceed = True
        Catch ex As Exception
            bNetErr = True
        End Try
    End Sub
    ''' <summary>
    ''' Finds a login user by code. Single quotes are doubled first, so "ab'c" becomes "ab''c"
    ''' inside the SQL literal. The server query restricts the identity to 6 or 7 and requires
    ''' JNoUse 0. When the server gives nothing, the cached VUserAndGroup rows are filtered by
    ''' JUserCode alone.
    ''' </summary>
    Public Function PGetLoginUserDS(ByVal sUserCode As String) As DataSet
        Dim bRet As Boolean
        Dim oUserDS As DataSet = Nothing
        sUserCode = Replace(sUserCode, "'", "''")
        Dim sSelCon As String = " where (JIdentityID = 6 or  JIdentityID = 7) and JUserCode = '" & sUserCode & "' and JNoUse =0"
        If bIsConnect = True Then
            Try
                oUserDS = PSelectWithoutCut("VUserAndGroup", sSelCon)
                If oUserDS Is Nothing Then
                    bRet = False
                Else
                    bRet = True
                End If
            Catch ex As Exception
                bRet = False
            End Try
        End If
        If bRet = False Then
            If Not ClientPara.oPosDataDS Is Nothing Then
                If ClientPara.oPosDataDS.Tables.Contains("VUserAndGroup") Then
                    oUserDS = New DataSet
                    oUserDS.Merge(ClientPara.oPosDataDS.Tables("VUserAndGroup"))
                    sSelCon = "JUserCode = '" & sUserCode & "'"
                    oUserDS = osysRowColumn.PSelectDsByOrderCon(oUserDS, sSelCon, "")
                End If
            End If
        End If
        PGetLoginUserDS = oUserDS
    End Function

    ''' <summary>
    ''' Loads the POS parameters for one machine. An exception marks the client offline through
    ''' bIsConnect. The fallback reuses the same condition with "where" removed, so " where
    ''' JMachineID = 3" becomes a Select filter on JMachineID = 3.
    ''' </summary>
    Public Function PGetPosParaDS(ByVal iMachineID As Integer) As DataSet
        Dim bRet As Boolean
        Dim oPara As DataSet = Nothing

        Dim sSelCon As String = " where JMachineID = " & iMachineID
        Try
            If bIsConnect = True Then
                oPara = PSelectWithoutCut("TPosPara", sSelCon)
            End If
            If oPara Is Nothing Then
                bRet = False
            Else
                bRet = True
            End If
        Catch ex As Exception
            bRet = False
            bIsConnect = False
        End Try

        If bRet = False Then
            If Not ClientPara.oPosDataDS Is Nothing Then
                If ClientPara.oPosDataDS.Tables.Contains("TPosPara") Then
                    oPara = New DataSet
                    oPara.Merge(ClientPara.oPosDataDS.Tables("TPosPara"))
                    oPara = osysRowColumn.PSelectDsByOrderCon(oPara, Replace(sSelCon, "where", ""), "")
                End If
            End If
        End If
        PGetPosParaDS = oPara
    End Function

    ''' <summary>
    ''' Uploads every pending local sale and then deletes what was uploaded. The three local tables
    ''' are read in one call, and the grid is read from TPosGrid but named VPosGrid for the batch
    ''' update. With no pending bills the upload is skipped, iRetID stays 0, and the result is True
    ''' with nothing deleted. When the upload fails, message 60634 is shown unless bTips is True.
    ''' </summary>
    Public Function PSavePosRecordToNetAndDeleLocal(Optional ByVal bTips As Boolean = False) As Boolean
        iRetID = 0
        Dim bRet As Boolean = False
        Dim oDSTemp As DataSet
        Dim strTableName(2) As String
        Dim strCon(2) As String
        strTableName(0) = "TPosBill"
        strTableName(1) = "VPosGrid"
        strTableName(2) = "TPosCollectGrid"

        strCon(0) = "Select * from TPosBill"
        strCon(1) = "Select * from TPosGrid"
        strCon(2) = "Select * from TPosCollectGrid"
        oDSTemp = objAccess.PSelectByArrayQueryText(strTableName, strCon)
        oPosBillDataSet = New DataSet
        oPosGridDataSet = New DataSet
        oPosCollectDataSet = New DataSet

        ' Each table is merged into its own DataSet because PBatchUpdatePOSBill takes the bill,
        ' grid and collect data as separate DataSets.
        oPosBillDataSet.Merge(oDSTemp.Tables("TPosBill"))
        oPosGridDataSet.Merge(oDSTemp.Tables("VPosGrid"))
        oPosCollectDataSet.Merge(oDSTemp.Tables("TPosCollectGrid"))

        Try
            If oPosBillDataSet.Tables(0).Rows.Count > 0 Then
                iRetID = objTransData.PBatchUpdatePOSBill(oPosBillDataSet, oPosGridDataSet, oPosCollectDataSet, iDALPara)
            End If
        Catch ex As Exception
            iRetID = -1
        End Try
        ' Any value of zero or more is success. The second Case compares iRetID with itself, so it
        ' catches every other, negative, value.
        Select Case iRetID
            Case Is >= 0
                PSavePosRecordToNetAndDeleLocal = True
                bRet = True
            Case iRetID
                PSavePosRecordToNetAndDeleLocal = False
                bRet = False
                If bTips = False Then
                    objMsg.PMsgIDFromXml(60634)
                End If
        End Select
        If bRet Then
            If oPosBillDataSet.Tables(0).Rows.Count > 0 Then
                Dim strSqlCmds(2) As String
                Dim sBillID As String = ""
                ' Builds the IN list from the JIDs read at the start. Only the uploaded bills and
                ' their grid and collect rows, matched by JBillID, are deleted, so rows written
                ' locally after that read are kept.
                sBillID = SystemShare.SystemLogic.PColToIStr(oPosBillDataSet.Tables(0), "JID")
                Dim sCondition As String = ""
                If sBillID <> "" Then
                    sCondition = " Where JID in " & sBillID
                End If
                strSqlCmds(0) = "delete from TPosBill " & sCondition
                If sBillID <> "" Then
                    sCondition = " Where JBillID in " & sBillID
                End If
                strSqlCmds(1) = "delete from TPosGrid " & sCondition
                strSqlCmds(2) = "delete from TPosCollectGrid " & sCondition
                ' The three deletes run in one local transaction, and its result becomes the
                ' method's result.
                PSavePosRecordToNetAndDeleLocal = objAccess.PRunSqlCmdByTrans(strSqlCmds)
            End If
        End If
    End Function
    ''' <summary>
    ''' Uploads shift records whose JShiftStateID is 2, together with their grid rows, then deletes
    ''' those rows locally in one transaction. Return code -25228 shows message 60187 and kills the
    ''' first process named ClientPara.sProcessName. Any exception is swallowed and the function
    ''' returns False.
    ''' </summary>
    Public Function PSavePosShiftRecordByXml() As Boolean
        iRetID = -1
        Dim bRet As Boolean = False
        Dim strSqlCmds(2) As String
        Dim strIDs As String
        Try
            oShiftRecordBillDS = PSelectIntoDS("TShiftRecordBill", "*", " where JShiftStateID=2")
            oShiftRecordGridDS = PSelectIntoDS("TShiftRecordGrid", "*", " where JBillID in (select JID from TShiftRecordBill where JShiftStateID=2)")

            ' The grid table is named VShiftRecordGrid only for the duration of the batch call and
            ' is renamed back afterwards, so the copy keeps its local name.
            oShiftRecordGridDS.Tables(0).TableName = "VShiftRecordGrid"

            iRetID = objTransData.PBatchUpdateShiftRecord(oShiftRecordBillDS, oShiftRecordGridDS, iDALPara)

            oShiftRecordGridDS.Tables(0).TableName = "TShiftRecordGrid"

            Select Case iRetID
                Case Is >= 0
                    If oShiftRecordBillDS.Tables(0).Rows.Count > 0 Then
                        ' Bills are deleted by their JIDs and grid rows by their JBillIDs. A table
                        ' with no rows leaves its command slot empty.
                        strIDs = objSystemLogic.PConDataColValToArray(oShiftRecordBillDS.Tables(0), "JID")
                        strSqlCmds(0) = "delete from TShiftRecordBill where JID in" & strIDs
                    End If
                    If oShiftRecordGridDS.Tables(0).Rows.Count > 0 Then
                        strIDs = objSystemLogic.PConDataColValToArray(oShiftRecordGridDS.Tables(0), "JBillID")
                        strSqlCmds(1) = "delete from TShiftRecordGrid where JBillID in" & strIDs
                    End If
                    bRet = objAccess.PRunSqlCmdByTrans(strSqlCmds)

                Case -25228
                    objMsg.PMsgIDFromXml(60187)
                    System.Diagnostics.Process.GetProcessesByName(ClientPara.sProcessName)(0).Kill()
            End Select

            Return bRet
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same upload-then-delete pattern as the shift upload, but it takes every row of TSaveBill and
    ''' TSaveCollectGrid and also sends them through PBatchUpdateShiftRecord. -25228 is handled the
    ''' same way, and exceptions return False.
    ''' </summary>
    Public Function PSavePosMemberCardRecordByXml() As Boolean
        iRetID = -1
        Dim bRet As Boolean = False
        Dim strSqlCmds(2) As String
        Dim strIDs As String
        Try
            oSaveBillDS = PSelectIntoDS("TSaveBill", " * ", " ")
            oSaveCollectGridDS = PSelectIntoDS("TSaveCollectGrid", " * ", " ")

            ' As with the shift grid, the collect table carries the V-prefixed name only during
            ' the server call.
            oSaveCollectGridDS.Tables(0).TableName = "VSaveCollectGrid"

            iRetID = objTransData.PBatchUpdateShiftRecord(oSaveBillDS, oSaveCollectGridDS, iDALPara)

            oSaveCollectGridDS.Tables(0).TableName = "TSaveCollectGrid"

            Select Case iRetID
                Case Is >= 0
                    If oSaveBillDS.Tables(0).Rows.Count > 0 Then
                        strIDs = objSystemLogic.PConDataColValToArray(oSaveBillDS.Tables(0), "JID")
                        strSqlCmds(0) = "delete from TSaveBill where JID in" & strIDs
                    End If
                    If oSaveCollectGridDS.Tables(0).Rows.Count > 0 Then
                        strIDs = objSystemLogic.PConDataColValToArray(oSaveCollectGridDS.Tables(0), "JBillID")
                        strSqlCmds(1) = "delete from TSaveCollectGrid where JBillID in" & strIDs
                    End If
                    bRet = objAccess.PRunSqlCmdByTrans(strSqlCmds)

                Case -25228
                    objMsg.PMsgIDFromXml(60187)
                    System.Diagnostics.Process.GetProcessesByName(ClientPara.sProcessName)(0).Kill()
            End Select
            Return bRet
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Whole-table counterpart of PSelectByFieldsNotTry. It calls PNetSelect only when iSeconds is
    ''' above zero and returns Nothing when the call was skipped or failed, which the PHasRecord
    ''' family uses to decide on a local search.
    ''' </summary>
    Public Function PSelectWithoutCut(ByVal sVTableName As String, ByVal sVSelectCondition As String, ByVal iSeconds As Integer) As DataSet
        RetDataSet = Nothing
        sTableName = sVTableName
        sSelectCondition = sVSelectCondition
        If iSeconds > 0 Then
            PNetSelect()
        End If
        bThreadSucceed = False
        bNetErr = False
        PSelectWithoutCut = RetDataSet
    End Function
    ''' <summary>
    ''' Server read for PSelectWithoutCut. An exception sets bNetErr and leaves RetDataSet as
    ''' Nothing.
    ''' </summary>
    Private Sub PNetSelect()
        Try
            RetDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sTableName, sSelectCondition, iDALPara, True))
            bThreadSucceed = True
        Catch ex As Exception
            bNetErr = True
        End Try
    End Sub
    ''' <summary>
    ''' Overload without a switch and without a Try, so server exceptions reach the caller.
    ''' PGetSystemParaDS, PGetLoginUserDS and PGetPosParaDS each wrap it in their own Try.
    ''' </summary>
    Public Function PSelectWithoutCut(ByVal sVTableName As String, ByVal sVSelectCondition As String) As DataSet
        RetDataSet = Nothing
        RetDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sVTableName, sVSelectCondition, iDALPara, True))
        PSelectWithoutCut = RetDataSet
    End Function
    ''' <summary>
    ''' Field-list server query that returns Nothing on any exception. PAddSuitList uses it for the
    ''' one-key suit lookup.
    ''' </summary>
    Public Function PSelectByFields1(ByVal sVTableName As String, ByVal sFields As String, ByVal sVSelectCondition As String) As DataSet
        RetDataSet = Nothing
        Try
            RetDataSet = PDecompressDataSet(objQueryData.PSelectByFields(sVTableName, sFields, sVSelectCondition, iDALPara, True))

        Catch ex As Exception

            RetDataSet = Nothing
        End Try
        Return RetDataSet
    End Function
    ''' <summary>
    ''' Doubles single quotes so a code can sit inside a quoted DataTable.Select literal. Example:
    ''' a'b is written as 'a''b'.
    ''' </summary>
    Private Shared Function PQuoteFilterValue(ByVal sValue As String) As String
        Return Replace(sValue, "'", "''")
    End Function
    ''' <summary>
    ''' Looks up goods by exact JGoodsCode for the EC path. The result row has the grid schema, the
    ''' base unit and JPriceAttID 7. When department pricing is on and there is no department price
    ''' row, the goods is treated as not found.
    ''' </summary>
    Private Function PGetGoodsRecordByEC(ByRef oTempDataSet As DataSet, ByVal sGoodsCode As String) As DataRow
        Dim iPGoodsID As Integer
        Dim oGoodsMainRow As DataRow
        Dim sSelCon As String
        Dim oGoodsRow(0) As DataRow
        Dim bPriceExist As Boolean
        ' NewRow only gives a detached row with the grid columns. Callers copy its ItemArray into
        ' their own table.
        oGoodsMainRow = objSystemLogic.PBiuldVPosGridDS.Tables(0).NewRow
        Dim iMultiUnitID As Integer

        iMultiUnitID = 0

        sSelCon = "JGoodsCode = '" & PQuoteFilterValue(sGoodsCode) & "'"
        oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            iPGoodsID = oGoodsRow(0)("JID")
            PRecGoodsDetail(oGoodsMainRow, oGoodsRow, iMultiUnitID)
            oGoodsMainRow("JPriceAttID") = 7
        Else
            oGoodsMainRow = Nothing : Exit Function
        End If
        ' PGoodsPrice returns True only when a department price row exists; otherwise the TGoods
        ' price stays on the row.
        bPriceExist = PGoodsPrice(oTempDataSet, oGoodsMainRow)
        If ClientPara.iUseDeptPrice > 0 And bPriceExist = False Then
            oGoodsMainRow = Nothing
        End If
        Return oGoodsMainRow
    End Function
    ''' <summary>
    ''' Resolves a scanned code that may be a goods code followed by color and size parts whose
    ''' widths are ClientPara.iColorBitID and ClientPara.iSizeBitID. The steps are tried in order:
    ''' the explicit id, an exact name, then the code shortened by both parts, by the color width
    ''' only, and by the size width only. Example: widths 2 and 2 and code G1000342 give base G100,
    ''' color 03 and size 42. If the attributes cannot be resolved, the whole code is retried as
    ''' plain goods with no aux classes.
    ''' </summary>
    Private Function PGetGoodsRecord_Aux(ByRef oTempDataSet As DataSet, ByVal sGoodsCode As String) As DataRow
        Dim iPGoodsID, iPUseAuxID, iPAux1Class, iPAux2Class As Integer
        Dim oGoodsMainRow As DataRow
        Dim sSelCon As String
        Dim oGoodsRow() As DataRow = Nothing
        Dim bPriceExist As Boolean
        Dim aryGoodsCode(2) As String
        Dim sMoreCodeAux, sSizeCode As String
        Dim iAuxCodeBit As Integer
        aryGoodsCode(0) = ""
        sSelCon = ""
        sMoreCodeAux = ""
        sSizeCode = ""
        iAuxCodeBit = ClientPara.iColorBitID + ClientPara.iSizeBitID
        Dim iGoodsCodeBit, iColorCodeBit, iSizeCodeBit As Integer
        iGoodsCodeBit = sGoodsCode.Length

        oGoodsMainRow = objSystemLogic.PBiuldVPosGridDS.Tables(0).NewRow

        If iGoodsCodeBit > iAuxCodeBit Then
            ' The prefixes are cut from the field sCode while the length comes from sGoodsCode, so
            ' both must hold the same code for the split to line up.
            aryGoodsCode(0) = Microsoft.VisualBasic.Left(sCode, iGoodsCodeBit - iAuxCodeBit)
        Else
            aryGoodsCode(0) = ""
        End If
        If iGoodsCodeBit > ClientPara.iColorBitID Then
            sMoreCodeAux = Microsoft.VisualBasic.Left(sCode, iGoodsCodeBit - ClientPara.iColorBitID)
        End If
        If iGoodsCodeBit > ClientPara.iSizeBitID Then
            sSizeCode = Microsoft.VisualBasic.Left(sCode, iGoodsCodeBit - ClientPara.iSizeBitID)
        End If


        ' An explicit id or a name match jumps straight to pricing. Such rows keep the zero aux
        ' attributes set by PRecGoodsDetail.
        If iJGoodsID > 0 Then

            sSelCon = "JID = " & iJGoodsID
            oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

            If oGoodsRow.Length > 0 Then
                iPGoodsID = oGoodsRow(0)("JID")
                iPAux1Class = oGoodsRow(0)("JAuxClassID1")
                iPAux2Class = oGoodsRow(0)("JAuxClassID2")
                ' iPUseAuxID is passed ByRef, and PRecGoodsDetail may write the source row's
                ' JMultiUnitID back into it.
                PRecGoodsDetail(oGoodsMainRow, oGoodsRow, iPUseAuxID)


                iColorCodeBit = aryGoodsCode(0).Length

                iSizeCodeBit = ClientPara.iSizeBitID

                GoTo pricecheck
            End If

        ElseIf iJGoodsID = 0 Then
            sSelCon = "JGoodsName = '" & PQuoteFilterValue(sGoodsCode) & "'"
            oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

            If oGoodsRow.Length > 0 Then
                iPGoodsID = oGoodsRow(0)("JID")
                iPAux1Class = oGoodsRow(0)("JAuxClassID1")
                iPAux2Class = oGoodsRow(0)("JAuxClassID2")
                PRecGoodsDetail(oGoodsMainRow, oGoodsRow, iPUseAuxID)

                iColorCodeBit = aryGoodsCode(0).Length

                iSizeCodeBit = ClientPara.iSizeBitID

                GoTo pricecheck
            End If
        End If
        If aryGoodsCode(0) <> "" Then

            sSelCon = "JGoodsCode = '" & PQuoteFilterValue(aryGoodsCode(0)) & "'"
            oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

            If oGoodsRow.Length > 0 Then
                ' After a base-code match, the color part starts right after the base code and the
                ' size part is the last iSizeBitID characters.
                iColorCodeBit = aryGoodsCode(0).Length

                iSizeCodeBit = ClientPara.iSizeBitID

                GoTo aucode
            End If
        End If


        If sMoreCodeAux <> "" Then

            sSelCon = "JGoodsCode = '" & PQuoteFilterValue(sMoreCodeAux) & "'"
            oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

            If oGoodsRow.Length > 0 Then

                ' After a match with only the color width removed, the remaining tail is all read
                ' as color and no size part is assumed. Example: G1000342 matched on G10003 reads
                ' 42 as the color code.
                iColorCodeBit = sMoreCodeAux.Length

                iSizeCodeBit = 0

                GoTo aucode
            End If
        End If


        If sSizeCode <> "" Then

            sSelCon = "JGoodsCode = '" & PQuoteFilterValue(sSizeCode) & "'"
            oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

            If oGoodsRow.Length > 0 Then

                ' A match on the size-trimmed code leaves both widths at 0, so the color slice
                ' below starts at 0 and runs to the end of the code.
                GoTo aucode
            End If
        End If

aucode:
        If Not oGoodsRow Is Nothing Then
            If oGoodsRow.Length > 0 Then
                iPGoodsID = oGoodsRow(0)("JID")
                iPAux1Class = oGoodsRow(0)("JAuxClassID1")
                iPAux2Class = oGoodsRow(0)("JAuxClassID2")
                PRecGoodsDetail(oGoodsMainRow, oGoodsRow, iPUseAuxID)

                If iPAux1Class > 0 Or iPAux2Class > 0 Then
                    If iPAux1Class > 0 Then
                        ' Example: code G1000342 with color start 4 and size width 2 gives
                        ' Substring(4, 8-2-4), which is 03.
                        aryGoodsCode(1) = sCode.Substring(iColorCodeBit, iGoodsCodeBit - iSizeCodeBit - iColorCodeBit)
                        ' The color code must exist in VAuxRelation for the goods' first aux class
                        ' with JFunctionID 30020. If it does not, iPGoodsID is set to 0, which
                        ' triggers the plain-goods retry below.
                        sSelCon = "JAuxAttCode = '" & PQuoteFilterValue(aryGoodsCode(1)) & "' and JClassID = " & iPAux1Class & " and JFunctionID = 30020"
                        oGoodsRow = oTempDataSet.Tables("VAuxRelation").Select(sSelCon)
                        If oGoodsRow.Length > 0 Then
                            oGoodsMainRow("JAuxAttID1") = oGoodsRow(0)("JAuxAttID")
                            oGoodsMainRow("JAuxAttName1") = oGoodsRow(0)("JAuxAttName")
                        Else
                            iPGoodsID = 0
                        End If
                    End If
                    If iPAux2Class > 0 Then
                        ' The size code is always the rightmost iSizeBitID characters and is
                        ' matched against the second aux class with JFunctionID 30040.
                        aryGoodsCode(2) = Microsoft.VisualBasic.Right(sCode, ClientPara.iSizeBitID)
                        sSelCon = "JAuxAttCode = '" & PQuoteFilterValue(aryGoodsCode(2)) & "' and JClassID = " & iPAux2Class & " and JFunctionID = 30040"
                        oGoodsRow = oTempDataSet.Tables("VAuxRelation").Select(sSelCon)
                        If oGoodsRow.Length > 0 Then
                            oGoodsMainRow("JAuxAttID2") = oGoodsRow(0)("JAuxAttID")
                            oGoodsMainRow("JAuxAttName2") = oGoodsRow(0)("JAuxAttName")
                        Else
                            iPGoodsID = 0
                        End If
                    End If
                End If
            End If
        End If

        If iPGoodsID = 0 Then
            ' Retry for goods without aux classes, matching the full code against either the code
            ' or the barcode. PRecGoodsDetail resets any aux attributes found earlier.
            sSelCon = "(JGoodsCode = '" & PQuoteFilterValue(sGoodsCode) & "' or JBarCode = '" & PQuoteFilterValue(sGoodsCode) & "') and JAuxClassID1=0 and JAuxClassID2=0"
            oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
            If oGoodsRow.Length > 0 Then
                PRecGoodsDetail(oGoodsMainRow, oGoodsRow, iPUseAuxID)
            Else
                oGoodsMainRow = Nothing
            End If
        End If

pricecheck:
        ' Shared ending of every path. When department pricing is on and there is no department
        ' price row, the row is dropped, as in the other lookups.
        If oGoodsMainRow Is Nothing = False Then
            bPriceExist = PGoodsPrice(oTempDataSet, oGoodsMainRow)
            If ClientPara.iUseDeptPrice > 0 And bPriceExist = False Then
                oGoodsMainRow = Nothing
            End If
        End If

        Return oGoodsMainRow

    End Function
    '辅助属性按自定义代码查询
    Private Function PGetGoodsRecord_Aux_Manual(ByRef oTempDataSet As DataSet, ByVal sGoodsCode As String) As DataRow
        Dim iPGoodsID As Integer
        Dim oGoodsMainRow As DataRow
        Dim sSelCon As String
        Dim oAuxRelationRow(), oGoodsRow() As DataRow
        oGoodsMainRow = objSystemLogic.PBiuldVPosGridDS.Tables(0).NewRow

        sSelCon = "JAuxCode = '" & PQuoteFilterValue(sGoodsCode) & "'"
        oAuxRelationRow = oTempDataSet.Tables("VAuxRelationManual").Select(sSelCon)
        If oAuxRelationRow.Length > 0 Then
            iPGoodsID = oAuxRelationRow(0)("JGoodsID")
            oGoodsMainRow("JAuxAttID1") = oAuxRelationRow(0)("JAuxAttID1")
            oGoodsMainRow("JAuxAttName1") = oAuxRelationRow(0)("JAuxAttName1")
            oGoodsMainRow("JAuxAttID2") = oAuxRelationRow(0)("JAuxAttID2")
            oGoodsMainRow("JAuxAttName2") = oAuxRelationRow(0)("JAuxAttName2")
        Else
            oGoodsMainRow("JAuxAttID1") = 0
            oGoodsMainRow("JAuxAttName1") = ""
            oGoodsMainRow("JAuxAttID2") = 0
            oGoodsMainRow("JAuxAttName2") = ""
        End If

        ' An explicit goods id takes precedence over the goods found by the manual code, but
        ' attributes already copied from a manual match stay on the row.
        If iJGoodsID > 0 Then
            sSelCon = "JID=" & iJGoodsID
        Else
            If iPGoodsID > 0 Then
                ' A manual code only resolves to goods whose JUseAuxID is above zero.
                sSelCon = "JID = " & iPGoodsID.ToString & " and JUseAuxID > 0"
            Else
                sSelCon = "(JGoodsCode = '" & PQuoteFilterValue(sGoodsCode) & "' or JBarCode = '" & PQuoteFilterValue(sGoodsCode) & "') and JUseAuxID = 0"
            End If
        End If

        oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

        If oGoodsRow.Length > 0 Then
            oGoodsMainRow("JGoodsID") = oGoodsRow(0)("JID")
            oGoodsMainRow("JGoodsCode") = oGoodsRow(0)("JGoodsCode")
            oGoodsMainRow("JGoodsName") = oGoodsRow(0)("JGoodsName")
            oGoodsMainRow("JClassID") = oGoodsRow(0)("JClassID")
            oGoodsMainRow("JModel") = oGoodsRow(0)("JModel")
            oGoodsMainRow("JUnit") = oGoodsRow(0)("JUnit")
            oGoodsMainRow("JPriceAttID") = oGoodsRow(0)("JPriceAttID")
            oGoodsMainRow("JMultiUnitID") = 0
            oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
            oGoodsMainRow("JPointSalePrice") = oGoodsRow(0)("JPointSalePrice")
            oGoodsMainRow("JTaxRate") = oGoodsRow(0)("JTaxRate")
            If oGoodsMainRow.Table.Columns.Contains("JChangePrice") And oGoodsRow(0).Table.Columns.Contains("JChangePrice") Then
                oGoodsMainRow("JChangePrice") = oGoodsRow(0)("JChangePrice")
            End If
            If oGoodsMainRow.Table.Columns.Contains("JRetailDiscRate") And oGoodsRow(0).Table.Columns.Contains("JRetailDiscRate") Then
                oGoodsMainRow("JRetailDiscRate") = oGoodsRow(0)("JRetailDiscRate")
            End If
        Else
            oGoodsMainRow = Nothing
        End If

        If oGoodsMainRow Is Nothing = False Then
            Dim bPriceExist As Boolean
            bPriceExist = PGoodsPrice(oTempDataSet, oGoodsMainRow)
            If ClientPara.iUseDeptPrice > 0 And bPriceExist = False Then
                oGoodsMainRow = Nothing
            End If
        End If

        Return oGoodsMainRow

    End Function


    ''' <summary>
    ''' Builds a row for a known goods id and unit, used for present lines. Unit 0 takes the TGoods
    ''' unit and price. A nonzero unit must exist in TMultiUnit for that goods, or the result is
    ''' Nothing. JPriceAttID starts at 0, and the department price is applied even when it is
    ''' missing, without dropping the row.
    ''' </summary>
    Private Function PGetGoodsRecord(ByRef oTempDataSet As DataSet, ByVal iGoodsID As Integer, ByVal iMultiUnitID As Integer) As DataRow
        Dim oGoodsMainRow As DataRow
        Dim sSelCon As String
        Dim oGoodsRow() As DataRow
        oGoodsMainRow = objSystemLogic.PBiuldVPosGridDS.Tables(0).NewRow
        oGoodsMainRow("JGoodsID") = iGoodsID
        oGoodsMainRow("JMultiUnitID") = iMultiUnitID

        sSelCon = "JID = " & iGoodsID.ToString
        oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            oGoodsMainRow("JGoodsCode") = oGoodsRow(0)("JGoodsCode")
            oGoodsMainRow("JGoodsName") = oGoodsRow(0)("JGoodsName")
            oGoodsMainRow("JModel") = oGoodsRow(0)("JModel")
            oGoodsMainRow("JAuxAttID1") = 0
            oGoodsMainRow("JAuxAttID2") = 0
            oGoodsMainRow("JAuxAttName1") = ""
            oGoodsMainRow("JAuxAttName2") = ""
            oGoodsMainRow("JPriceAttID") = 0
            oGoodsMainRow("JTaxRate") = oGoodsRow(0)("JTaxRate")
            If iMultiUnitID = 0 Then
                oGoodsMainRow("JUnit") = oGoodsRow(0)("JUnit")
                oGoodsMainRow("JPointSalePrice") = oGoodsRow(0)("JPointSalePrice")
                oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
            End If
        Else
            oGoodsMainRow = Nothing
        End If
        If oGoodsMainRow Is Nothing = False Then
            If iMultiUnitID > 0 Then
                sSelCon = "JGoodsID = " & iGoodsID.ToString & " and JID = " & iMultiUnitID.ToString
                oGoodsRow = oTempDataSet.Tables("TMultiUnit").Select(sSelCon)
                If oGoodsRow.Length > 0 Then
                    oGoodsMainRow("JPointSalePrice") = oGoodsRow(0)("JPointSalePrice")
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
                    oGoodsMainRow("JUnit") = oGoodsRow(0)("JUnit")
                Else
                    oGoodsMainRow = Nothing
                End If
            End If
        End If
        If oGoodsMainRow Is Nothing = False Then
            Call PGoodsPrice(oTempDataSet, oGoodsMainRow)
        End If

        Return oGoodsMainRow

    End Function
    ''' <summary>
    ''' General lookup by code. For versions whose iVerID divided by 10 and floored is 4, 5, 7, 8 or
    ''' 11 (iVerID 45 gives 4), it first tries TMultiUnit so that a unit barcode selects that unit
    ''' and its price. TGoods is then searched by the unit's goods id, by the explicit id, or by
    ''' code, barcode, pinyin code or name.
    ''' </summary>
    Public Function PGetGoodsRecord(ByRef oTempDataSet As DataSet, ByVal sGoodsCode As String) As DataRow
        Dim iPGoodsID As Integer
        Dim iPMultiUnitID As Integer
        Dim oGoodsMainRow As DataRow
        Dim sSelCon As String
        Dim oGoodsRow() As DataRow
        Dim bPriceExist As Boolean
        oGoodsMainRow = objSystemLogic.PBiuldVPosGridDS.Tables(0).NewRow
        objSystemLogic.PClearRows(oGoodsMainRow, 0)
        Select Case Int(SystemShare.SystemPara.iVerID / 10)
            Case 4, 5, 7, 8, 11
                If iJGoodsID = 0 Then
                    sSelCon = "JBarCode = '" & PQuoteFilterValue(sGoodsCode) & "'"
                Else
                    ' With an explicit goods id, the unit is picked by iJMultiUnitID instead of by
                    ' barcode.
                    sSelCon = "JID = '" & iJMultiUnitID & "'"
                End If
                oGoodsRow = oTempDataSet.Tables("TMultiUnit").Select(sSelCon)
                If oGoodsRow.Length > 0 Then
                    iPGoodsID = oGoodsRow(0)("JGoodsID")
                    iPMultiUnitID = oGoodsRow(0)("JID")
                    oGoodsMainRow("JUnit") = oGoodsRow(0)("JUnit")
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
                    oGoodsMainRow("JPointSalePrice") = oGoodsRow(0)("JPointSalePrice")
                    oGoodsMainRow("JTransRate") = oGoodsRow(0)("JTransRate")
                End If
        End Select

        If iPGoodsID = 0 Then
            If iJGoodsID = 0 Then
                Dim sFilterCode As String = PQuoteFilterValue(sGoodsCode)
                ' With ClientPara.iFaintly set to 1 the search is a contains match, so "12" also
                ' finds "A123". Only the first matching row is used.
                If ClientPara.iFaintly = 1 Then
                    sSelCon = "(JGoodsCode like '%" & _
                                sFilterCode & "%' or JBarCode like '%" & sFilterCode & "%' or JPYCode like'%" & sFilterCode & _
                                "%' or JGoodsName like'%" & sFilterCode & "%')" '模糊查询
                Else
                    sSelCon = "(JGoodsCode = '" & _
                                       sFilterCode & "' or JBarCode = '" & sFilterCode & "' or JPYCode ='" & sFilterCode & _
                                       "' or JGoodsName ='" & sFilterCode & "')" '精确查询
                End If

            Else
                sSelCon = "JID = " & iJGoodsID
            End If
        Else
            sSelCon = "JID = " & iPGoodsID
        End If
        oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            ' iPMultiUnitID is nonzero after a unit match, so PRecGoodsDetail does not overwrite
            ' the unit price set above with the base price.
            Call PRecGoodsDetail(oGoodsMainRow, oGoodsRow, iPMultiUnitID)
        Else
            oGoodsMainRow = Nothing
        End If
        If Not oGoodsMainRow Is Nothing Then
            bPriceExist = PGoodsPrice(oTempDataSet, oGoodsMainRow)
            If ClientPara.iUseDeptPrice > 0 And bPriceExist = False Then
                oGoodsMainRow = Nothing
            End If
        End If
        Return oGoodsMainRow
    End Function
    ''' <summary>
    ''' Returns the goods' JClassID, or 0 when the id is not in TGoods.
    ''' </summary>
    Private Function PGetGoodsClass(ByRef oTempDataSet As DataSet, ByVal iGoodsID As Integer) As Integer
        Dim iGoodsClassID As Integer
        Dim sSelCon As String
        Dim oGoodsRow() As DataRow
        sSelCon = "JID = " & iGoodsID.ToString
        oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            iGoodsClassID = oGoodsRow(0)("JClassID")
        End If
        Return iGoodsClassID
    End Function
    ''' <summary>
    ''' Applies the department price row for the row's goods and unit to the grid, point and
    ''' temporary prices. It returns True when such a row exists and the default False otherwise,
    ''' which the lookups use for the department-price rule.
    ''' </summary>
    Private Function PGoodsPrice(ByRef oTempDataSet As DataSet, ByRef oGoodsMainRow As DataRow) As Boolean
        Dim sSelCon As String
        Dim iGoodsID, iMultiUnitID As Integer
        iGoodsID = oGoodsMainRow("JGoodsID")
        iMultiUnitID = oGoodsMainRow("JMultiUnitID")
        sSelCon = "JGoodsID = " & iGoodsID & " and JMultiUnitID = " & iMultiUnitID
        Dim oGoodsRow() As DataRow
        oGoodsRow = oTempDataSet.Tables("TGoodsPrice").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
            oGoodsMainRow("JPointSalePrice") = oGoodsRow(0)("JPointSalePrice")
            oGoodsMainRow("JTempPrice") = oGoodsRow(0)("JPointSalePrice")
            If oGoodsMainRow.Table.Columns.Contains("JRetailDiscRate") And oGoodsRow(0).Table.Columns.Contains("JRetailDiscRate") Then
                oGoodsMainRow("JRetailDiscRate") = oGoodsRow(0)("JRetailDiscRate")
            End If
            Return (True)
        End If
    End Function
    ''' <summary>
    ''' Buy-N-get-presents rule. It sums JGridQty over every row of the goods into dQty and picks
    ''' the first active rule whose threshold does not exceed that sum. The rule price is written on
    ''' the main row with JPriceAttID 5. Each present is added once per full threshold, with
    ''' JPriceAttID 6. It returns True once a rule applies, even if no present goods is found.
    ''' </summary>
    Public Function PPerSalePresent(ByRef oTempDataSet As DataSet, ByRef oDataTable As DataTable) As Boolean
        Dim oGoodsRowTmp() As DataRow
        Dim oGoodsRow, oFileDRow As DataRow

        Dim sSelCon As String
        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim dtNow As DateTime
        Dim iCurGiveRate As Integer
        oGoodsRow = oDataTable.Rows(0)
        iSelGoodsID = oGoodsRow("JGoodsID")
        iSelGoodsMulUnitID = oGoodsRow("JMultiUnitID")
        dtNow = Now()

        ' The sum covers every line of the goods already in oDataTable, not just the first row,
        ' and the result replaces the dQty field.
        dQty = oDataTable.Compute("sum(JGridQty)", "JGoodsID=" & iSelGoodsID)

        sSelCon = "JGoodsID = " & iSelGoodsID.ToString & " and JMultiUnitID = " & _
                        iSelGoodsMulUnitID.ToString & " and JGridQty < = " & dQty.ToString & _
                        " and JBeginDate < = '" & dtNow & "' and JEndDate > = '" & dtNow & "'"
        oGoodsRowTmp = oTempDataSet.Tables("TPerSalePresentBill").Select(sSelCon)

        If oGoodsRowTmp.Length > 0 Then
            ' A zero threshold ends the rule with False, before the division below.
            If oGoodsRowTmp(0)("JGridQty") = 0 Then
                Exit Function
            End If
            ' Int floors the ratio. Example: threshold 3 and total 7 give 2, so a present with
            ' JPresentQty 1 is added with quantity 2.
            iCurGiveRate = Int(dQty / oGoodsRowTmp(0)("JGridQty"))

            oGoodsRow("JGridPrice") = oGoodsRowTmp(0)("JGridPrice")
            oGoodsRow("JPriceAttID") = 5
            sSelCon = "JBillID = " & oGoodsRowTmp(0)("JID")
            oGoodsRowTmp = oTempDataSet.Tables("TPerSalePresentGrid").Select(sSelCon)
            Dim oDRTmp As DataRow
            Dim oPresentGoodsRow As DataRow
            For Each oDRTmp In oGoodsRowTmp
                oFileDRow = oDataTable.NewRow
                oPresentGoodsRow = PGetGoodsRecord(oTempDataSet, oDRTmp("JGoodsID"), oDRTmp("JMultiUnitID"))
                If oPresentGoodsRow Is Nothing = False Then
                    oFileDRow.ItemArray = oPresentGoodsRow.ItemArray
                    oFileDRow("JGridPrice") = 0
                    oFileDRow("JGridQty") = oDRTmp("JPresentQty") * iCurGiveRate
                    ' This second assignment wins, so each present line carries JPresentPrice.
                    oFileDRow("JGridPrice") = oDRTmp("JPresentPrice")
                    oFileDRow("JPriceAttID") = 6
                    oDataTable.Rows.Add(oFileDRow)
                End If
            Next
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Timed promotion for the first row of the table. A periodic rule (JIsPeriod 1) compares
    ''' HH:mm:ss strings; because they are zero-padded 24-hour times, text order matches clock
    ''' order, so 10:15:30 lies between 09:00:00 and 11:00:00. Other rules compare full date-times.
    ''' Both bounds are strict, and rules are sorted by JDeptID descending, so the highest
    ''' department id wins.
    ''' </summary>
    Private Function PPromoSale(ByRef oTempDataSet As DataSet, ByRef oDataTable As DataTable) As Boolean

        Dim oGoodsRow() As DataRow
        Dim oGoodsRowTmp As DataRow
        Dim sSelCon As String
        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim dtNow As DateTime
        Dim sPeriodDay As String

        oGoodsRowTmp = oDataTable.Rows(0)
        iSelGoodsID = oGoodsRowTmp("JGoodsID")
        iSelGoodsMulUnitID = oGoodsRowTmp("JMultiUnitID")
        dtNow = Now()
        Dim sNowTime As String
        sNowTime = dtNow.ToString("HH:mm:ss")

        sSelCon = "JGoodsID = " & iSelGoodsID & " and JMultiUnitID = " & iSelGoodsMulUnitID & _
         " and ((JIsPeriod = 1 and JBeginTimeDisp < '" & sNowTime & "' and JEndTimeDisp > '" & sNowTime & "')" & _
         " or (JIsPeriod = 0 and JBeginTimeDisp < '" & dtNow & "' and JEndTimeDisp > '" & dtNow & "'))"
        oGoodsRow = oTempDataSet.Tables("TPromoSale").Select(sSelCon, "JDeptID desc")
        If oGoodsRow.Length > 0 Then
            sPeriodDay = oGoodsRow(0)("JPeriodDay")
            ' A JPeriodDay starting with W or M must contain today's week or month token from
            ' PGetTodayStr, or no promotion applies. Any other first letter, Q included, adds no
            ' check.
            Select Case sPeriodDay.Chars(0)
                Case "W"
                    If sPeriodDay.IndexOf(SystemShare.SystemLogic.PGetTodayStr("W")) < 0 Then
                        Return (False)
                    End If
                Case "M"
                    If sPeriodDay.IndexOf(SystemShare.SystemLogic.PGetTodayStr("M")) < 0 Then
                        Return (False)
                    End If
                Case "Q"
            End Select


            ' The promotion price replaces the grid price, and JPriceAttID 2 marks it, which later
            ' rules look at.
            oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPromoSalePrice")
            oGoodsRowTmp("JPriceAttID") = 2
            Return (True)
        End If
    End Function
    ''' <summary>
    ''' Row overload used by the EC lookup. It is the same as the table version, but it also sets
    ''' JTempPrice and takes the first match without sorting by department.
    ''' </summary>
    Private Function PPromoSale(ByRef oTempDataSet As DataSet, ByRef oGoodsMainRow As DataRow) As Boolean
        Dim oGoodsRow() As DataRow
        Dim sSelCon As String
        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim dtNow As DateTime
        Dim sPeriodDay As String
        iSelGoodsID = oGoodsMainRow("JGoodsID")
        iSelGoodsMulUnitID = oGoodsMainRow("JMultiUnitID")
        dtNow = Now()
        Dim sNowTime As String
        sNowTime = dtNow.ToString("HH:mm:ss")

        sSelCon = "JGoodsID = " & iSelGoodsID & " and JMultiUnitID = " & iSelGoodsMulUnitID & _
        " and ((JIsPeriod = 1 and JBeginTimeDisp < '" & sNowTime & "' and JEndTimeDisp > '" & sNowTime & "')" & _
        " or (JIsPeriod = 0 and JBeginTimeDisp < '" & dtNow & "' and JEndTimeDisp > '" & dtNow & "'))"

        oGoodsRow = oTempDataSet.Tables("TPromoSale").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            sPeriodDay = oGoodsRow(0)("JPeriodDay")
            Select Case sPeriodDay.Chars(0)
                Case "W"
                    If sPeriodDay.IndexOf(SystemShare.SystemLogic.PGetTodayStr("W")) < 0 Then
                        Return (False)
                    End If
                Case "M"
                    If sPeriodDay.IndexOf(SystemShare.SystemLogic.PGetTodayStr("M")) < 0 Then
                        Return (False)
                    End If
                Case "Q"
            End Select
            oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPromoSalePrice")
            oGoodsMainRow("JTempPrice") = oGoodsRow(0)("JPromoSalePrice")

            oGoodsMainRow("JPriceAttID") = 2
            Return (True)
        End If
    End Function
    ''' <summary>
    ''' Class discount for the first row. It multiplies the current grid price by JDiscRate and
    ''' marks JPriceAttID 10. Example: 20 with a rate of 0.9 becomes 18. It returns True only when
    ''' the rule has JMemberJoin False, which ends the pricing chain; otherwise the card discount
    ''' can still apply on top.
    ''' </summary>
    Private Function PLocalGoodsClassDisc(ByRef oTempDataSet As DataSet, ByRef oDataTable As DataTable, ByVal iGoodsClassID As Integer) As Boolean
        Dim oGoodsRow() As DataRow
        Dim oGoodsRowTmp As DataRow
        Dim sSelCon As String

        Dim dtNow As DateTime
        oGoodsRowTmp = oDataTable.Rows(0)

        dtNow = Now()

        ' Both bounds are compared with today's date at midnight, so a rule whose end date is
        ' today still applies.
        sSelCon = " JClassID = " & iGoodsClassID.ToString & " and JBeginDate <='" & dtNow.Date.ToString & "' and JEndDate >='" & dtNow.Date.ToString & "'"
        oGoodsRow = oTempDataSet.Tables("TGoodsClassDisc").Select(sSelCon, "JDeptID desc")
        If oGoodsRow.Length > 0 Then
            oGoodsRowTmp("JGridPrice") = oGoodsRowTmp("JGridPrice") * oGoodsRow(0)("JDiscRate")
            oGoodsRowTmp("JPriceAttID") = 10

            If oGoodsRow(0)("JMemberJoin") = False Then
                Return (True)
            End If

        End If
    End Function
    ''' <summary>
    ''' Row overload used by the EC lookup. It reads the class from the row and also copies the
    ''' discounted price into JTempPrice.
    ''' </summary>
    Private Function PLocalGoodsClassDisc(ByRef oTempDataSet As DataSet, ByRef oGoodsMainRow As DataRow) As Boolean
        Dim oGoodsRow() As DataRow
        Dim sSelCon As String
        Dim dtNow As DateTime
        Dim iGoodsClassID As Integer
        dtNow = Now()
        iGoodsClassID = oGoodsMainRow("JClassID")
        sSelCon = " JClassID = " & iGoodsClassID.ToString & " and JBeginDate <='" & dtNow.Date.ToString & "' and JEndDate >='" & dtNow.Date.ToString & "'"
        oGoodsRow = oTempDataSet.Tables("TGoodsClassDisc").Select(sSelCon, "JDeptID desc")
        If oGoodsRow.Length > 0 Then
            oGoodsMainRow("JGridPrice") = oGoodsMainRow("JGridPrice") * oGoodsRow(0)("JDiscRate")
            oGoodsMainRow("JTempPrice") = oGoodsMainRow("JGridPrice")
            oGoodsMainRow("JPriceAttID") = 10
            If oGoodsRow(0)("JMemberJoin") = False Then
                Return (True)
            End If
        End If
    End Function
    ''' <summary>
    ''' Member card pricing for the first row. The card must exist with JNoUse 0. JDiscID chooses a
    ''' fixed price column (cases 1 and 3 to 8), a rate on the point price (case 0), or a rate from
    ''' yearly spending tiers (case 2). Prices come from the department price row, or else from
    ''' TGoods or TMultiUnit depending on the unit. It returns True whenever such a price row
    ''' exists, even for JDiscID values not listed.
    ''' </summary>
    Private Function PMemberCard(ByRef oTempDataSet As DataSet, ByRef oDataTable As DataTable, ByVal iMemberCareID As Integer) As Boolean
        Dim dDiscRate As Decimal
        Dim oGoodsRow() As DataRow
        Dim oGoodsRowTmp As DataRow
        Dim sSelCon As String
        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim iDiscID As Integer

        oGoodsRowTmp = oDataTable.Rows(0)
        iSelGoodsID = oGoodsRowTmp("JGoodsID")
        iSelGoodsMulUnitID = oGoodsRowTmp("JMultiUnitID")
        sSelCon = " JID = " & iMemberCareID & " And JNoUse = 0"

        oGoodsRow = oTempDataSet.Tables("VMemberCard").Select(sSelCon)
        If oGoodsRow.Length = 0 Then Exit Function
        dDiscRate = oGoodsRow(0)("JDiscRate")
        iDiscID = oGoodsRow(0)("JDiscID")

        ' If the class discount already applied and the card uses JDiscID 1, the class-discounted
        ' price is kept.
        If oGoodsRowTmp("JPriceAttID") = 10 And iDiscID = 1 Then '当前商品是会员参加折扣商品，并且是单品折扣，则不使用vipdiscrate的折扣
            Exit Function
        End If

        sSelCon = "JGoodsID = " & iSelGoodsID & " and JMultiUnitID = " & iSelGoodsMulUnitID

        oGoodsRow = oTempDataSet.Tables("TGoodsPrice").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            Select Case iDiscID
                Case 1
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale3Price")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 3
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 4
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JWholesalePrice")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 5
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale4Price")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 6
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale5Price")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 7
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale6Price")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 8
                    oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale7Price")
                    oGoodsRowTmp("JPriceAttID") = 3
                Case 0
                    ' A class-discounted price is discounted again and keeps JPriceAttID 10.
                    ' Example: 18 with a card rate of 0.95 gives 17.1. Otherwise the point price
                    ' is discounted and marked 4.
                    If oGoodsRowTmp("JPriceAttID") = 10 Then
                        oGoodsRowTmp("JGridPrice") = oGoodsRowTmp("JGridPrice") * dDiscRate

                    Else
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dDiscRate
                        oGoodsRowTmp("JPriceAttID") = 4
                    End If

                Case 2 '积分自定折扣
                    Dim dVipLevelRate As Decimal = 1.0
                    Dim odrs0() As DataRow
                    ' Yearly spending comes from the cached balance table and counts as 0 when the
                    ' card has no row.
                    odrs0 = ClientPara.oPosDataDS.Tables("CMembercardIntegralBalance").Select("JMemberCardID =" & iMemberCareID)
                    Dim dConsumeAmt As Decimal
                    If odrs0.Length > 0 Then
                        dConsumeAmt = odrs0(0)("JYearCustomAmt")
                    End If
                    Dim ordrs() As DataRow
                    ' Takes the tier with the largest JTotalConsumeAmt strictly below the
                    ' spending. Example: tiers at 1000 (0.95) and 5000 (0.9) and spending of 5000
                    ' still give 0.95. If no tier qualifies, the rate stays 1.0.
                    ordrs = ClientPara.oPosDataDS.Tables("TMemCardConsumeDisc").Select("JTotalConsumeAmt <" & dConsumeAmt, " JTotalConsumeAmt desc")
                    If ordrs.Length > 0 Then

                        dVipLevelRate = ordrs(0)("JDiscount")

                    End If

                    If oGoodsRowTmp("JPriceAttID") = 10 Then
                        oGoodsRowTmp("JGridPrice") = oGoodsRowTmp("JGridPrice") * dVipLevelRate

                    Else
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dVipLevelRate

                        oGoodsRowTmp("JPriceAttID") = 4
                    End If

            End Select
            Return (True)
        Else
            ' Without a department price row, unit 0 prices from TGoods and any other unit from
            ' its TMultiUnit row.
            If iSelGoodsMulUnitID = 0 Then
                sSelCon = " JID = " & iSelGoodsID
                oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
            Else
                sSelCon = " JGoodsID = " & iSelGoodsID & " and JID = " & iSelGoodsMulUnitID
                oGoodsRow = oTempDataSet.Tables("TMultiUnit").Select(sSelCon)
            End If

            If oGoodsRow.Length > 0 Then
                Select Case iDiscID
                    Case 1
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale3Price")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 3
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 4
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JWholesalePrice")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 5
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale4Price")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 6
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale5Price")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 7
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale6Price")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 8
                        oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JSale7Price")
                        oGoodsRowTmp("JPriceAttID") = 3
                    Case 0
                        If oGoodsRowTmp("JPriceAttID") = 10 Then
                            oGoodsRowTmp("JGridPrice") = oGoodsRowTmp("JGridPrice") * dDiscRate
                        Else
                            oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dDiscRate
                            oGoodsRowTmp("JPriceAttID") = 4
                        End If

                    Case 2
                        Dim dVipLevelRate As Decimal = 1.0
                        Dim odrs0() As DataRow
                        odrs0 = ClientPara.oPosDataDS.Tables("CMembercardIntegralBalance").Select("JMemberCardID =" & iMemberCareID)
                        Dim dConsumeAmt As Decimal
                        If odrs0.Length > 0 Then
                            dConsumeAmt = odrs0(0)("JYearCustomAmt")
                        End If
                        Dim ordrs() As DataRow
                        ordrs = ClientPara.oPosDataDS.Tables("TMemCardConsumeDisc").Select("JTotalConsumeAmt <" & dConsumeAmt, " JTotalConsumeAmt desc")
                        If ordrs.Length > 0 Then

                            dVipLevelRate = ordrs(0)("JDiscount")

                        End If

                        If oGoodsRowTmp("JPriceAttID") = 10 Then
                            oGoodsRowTmp("JGridPrice") = oGoodsRowTmp("JGridPrice") * dVipLevelRate

                        Else
                            oGoodsRowTmp("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dVipLevelRate

                            oGoodsRowTmp("JPriceAttID") = 4
                        End If

                End Select
                Return (True)
            End If
        End If
    End Function
    ''' <summary>
    ''' Row overload used by the EC lookup, with the same branches and return rules as the table
    ''' version.
    ''' </summary>
    Private Function PMemberCard(ByRef oTempDataSet As DataSet, ByRef oGoodsMainRow As DataRow, ByVal iMemberCareID As Integer) As Boolean
        Dim dDiscRate As Decimal
        Dim oGoodsRow() As DataRow
        Dim sSelCon As String
        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim iDiscID As Integer

        iSelGoodsID = oGoodsMainRow("JGoodsID")
        iSelGoodsMulUnitID = oGoodsMainRow("JMultiUnitID")
        sSelCon = " JID = " & iMemberCareID & " And JNoUse = 0"

        oGoodsRow = oTempDataSet.Tables("VMemberCard").Select(sSelCon)
        If oGoodsRow.Length = 0 Then Exit Function
        dDiscRate = oGoodsRow(0)("JDiscRate")
        iDiscID = oGoodsRow(0)("JDiscID")

        If oGoodsMainRow("JPriceAttID") = 10 And iDiscID = 1 Then '当前商品是会员参加折扣商品，并且是单品折扣，则不使用vipdiscrate的折扣
            Exit Function
        End If

        sSelCon = "JGoodsID = " & iSelGoodsID & " and JMultiUnitID = " & iSelGoodsMulUnitID

        oGoodsRow = oTempDataSet.Tables("TGoodsPrice").Select(sSelCon)
        If oGoodsRow.Length > 0 Then
            Select Case iDiscID
                Case 1
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale3Price")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 3
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 4
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JWholesalePrice")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 5
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale4Price")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 6
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale5Price")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 7
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale6Price")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 8
                    oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale7Price")
                    oGoodsMainRow("JPriceAttID") = 3
                Case 0
                    If oGoodsMainRow("JPriceAttID") = 10 Then
                        oGoodsMainRow("JGridPrice") = oGoodsMainRow("JGridPrice") * dDiscRate
                    Else
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dDiscRate
                        oGoodsMainRow("JPriceAttID") = 4
                    End If

                ' The spending tiers are read from ClientPara.oPosDataDS, not from oTempDataSet.
                Case 2 '积分自定折扣
                    Dim dVipLevelRate As Decimal = 1.0
                    Dim odrs0() As DataRow
                    odrs0 = ClientPara.oPosDataDS.Tables("CMembercardIntegralBalance").Select("JMemberCardID =" & iMemberCareID)
                    Dim dConsumeAmt As Decimal
                    If odrs0.Length > 0 Then
                        dConsumeAmt = odrs0(0)("JYearCustomAmt")
                    End If
                    Dim ordrs() As DataRow
                    ordrs = ClientPara.oPosDataDS.Tables("TMemCardConsumeDisc").Select("JTotalConsumeAmt <" & dConsumeAmt, " JTotalConsumeAmt desc")
                    If ordrs.Length > 0 Then
                        dVipLevelRate = ordrs(0)("JDiscount")
                    End If

                    If oGoodsMainRow("JPriceAttID") = 10 Then
                        oGoodsMainRow("JGridPrice") = oGoodsMainRow("JGridPrice") * dVipLevelRate
                    Else
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dVipLevelRate
                        oGoodsMainRow("JPriceAttID") = 4
                    End If

            End Select
            Return (True)
        Else
            If iSelGoodsMulUnitID = 0 Then
                sSelCon = " JID = " & iSelGoodsID
                oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)
            Else
                sSelCon = " JGoodsID = " & iSelGoodsID & " and JID = " & iSelGoodsMulUnitID
                oGoodsRow = oTempDataSet.Tables("TMultiUnit").Select(sSelCon)
            End If

            If oGoodsRow.Length > 0 Then
                Select Case iDiscID
                    Case 1
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale3Price")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 3
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 4
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JWholesalePrice")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 5
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale4Price")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 6
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale5Price")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 7
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale6Price")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 8
                        oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JSale7Price")
                        oGoodsMainRow("JPriceAttID") = 3
                    Case 0
                        If oGoodsMainRow("JPriceAttID") = 10 Then
                            oGoodsMainRow("JGridPrice") = oGoodsMainRow("JGridPrice") * dDiscRate
                        Else
                            oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dDiscRate
                            oGoodsMainRow("JPriceAttID") = 4
                        End If

                    Case 2
                        Dim dVipLevelRate As Decimal = 1.0
                        Dim odrs0() As DataRow
                        odrs0 = ClientPara.oPosDataDS.Tables("CMembercardIntegralBalance").Select("JMemberCardID =" & iMemberCareID)
                        Dim dConsumeAmt As Decimal
                        If odrs0.Length > 0 Then
                            dConsumeAmt = odrs0(0)("JYearCustomAmt")
                        End If
                        Dim ordrs() As DataRow
                        ordrs = ClientPara.oPosDataDS.Tables("TMemCardConsumeDisc").Select("JTotalConsumeAmt <" & dConsumeAmt, " JTotalConsumeAmt desc")
                        If ordrs.Length > 0 Then
                            dVipLevelRate = ordrs(0)("JDiscount")
                        End If

                        If oGoodsMainRow("JPriceAttID") = 10 Then
                            oGoodsMainRow("JGridPrice") = oGoodsMainRow("JGridPrice") * dVipLevelRate
                        Else
                            oGoodsMainRow("JGridPrice") = oGoodsRow(0)("JPointSalePrice") * dVipLevelRate
                            oGoodsMainRow("JPriceAttID") = 4
                        End If

                End Select
                Return (True)
            End If
        End If
    End Function
    ''' <summary>
    ''' Client-specific price for the first row. It reads the whole local TSupClientGoodsPrice table
    ''' on each call and puts JDefaultPrice into the point and grid prices for the matching goods,
    ''' unit and client. JPriceAttID is left unchanged, and no return value is set, so it returns
    ''' False.
    ''' </summary>
    Private Function PLocalClientPrice(ByRef oDataTable As DataTable, ByVal iSupClientID As Integer) As Boolean

        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim oDS As DataSet
        Dim oGoodsRow As DataRow
        oGoodsRow = oDataTable.Rows(0)
        iSelGoodsID = oGoodsRow("JGoodsID")
        iSelGoodsMulUnitID = oGoodsRow("JMultiUnitID")
        oDS = PSelectIntoDS("TSupClientGoodsPrice", "*", "")
        Dim oRows() As DataRow
        If Not oDS Is Nothing Then
            If oDS.Tables(0).Rows.Count > 0 Then
                oRows = oDS.Tables(0).Select("JGoodsID =" & iSelGoodsID & " and JMultiUnitID =" & iSelGoodsMulUnitID & " and JSupClientID =" & iSupClientID)
                If oRows.Length > 0 Then
                    oGoodsRow("JPointSalePrice") = oRows(0)("JDefaultPrice")
                    oGoodsRow("JGridPrice") = oRows(0)("JDefaultPrice")
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Row overload used by the EC lookup, with the same behavior as the table version.
    ''' </summary>
    Private Function PLocalClientPrice(ByRef oGoodsMainRow As DataRow, ByVal iSupClientID As Integer) As Boolean

        Dim iSelGoodsID, iSelGoodsMulUnitID As Integer
        Dim oDS As DataSet
        Dim oRows() As DataRow
        iSelGoodsID = oGoodsMainRow("JGoodsID")
        iSelGoodsMulUnitID = oGoodsMainRow("JMultiUnitID")
        oDS = PSelectIntoDS("TSupClientGoodsPrice", "*", "")

        If Not oDS Is Nothing Then
            If oDS.Tables(0).Rows.Count > 0 Then
                oRows = oDS.Tables(0).Select("JGoodsID =" & iSelGoodsID & " and JMultiUnitID =" & iSelGoodsMulUnitID & " and JSupClientID =" & iSupClientID)
                If oRows.Length > 0 Then
                    oGoodsMainRow("JPointSalePrice") = oRows(0)("JDefaultPrice")
                    oGoodsMainRow("JGridPrice") = oRows(0)("JDefaultPrice")
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Collects every candidate for a scanned code: one row per TMultiUnit barcode match, plus each
    ''' TGoods row matching code, barcode, pinyin code or name, exactly or by contains when
    ''' ClientPara.iFaintly is 1. It returns True when there is more than one candidate, so the
    ''' caller shows a choice. For iVerID 60 a single candidate is priced right away. Otherwise it
    ''' returns False and the caller continues with the single lookup.
    ''' </summary>
    Private Function PChkBarCode(ByVal oTempDataSet As DataSet, ByRef oRetDataSet As DataSet, ByVal sGoodsCode As String, Optional ByVal bOneKey As Boolean = False) As Boolean
        Dim sSelCon As String
        Dim oGoodsRow() As DataRow
        Dim oMultiUnitRow, oNewGoodsRow As DataRow
        Dim oGoodsRowTemp() As DataRow
        Dim aryGoodCode(8) As String
        PChkBarCode = False
        Dim sFilterCode As String = PQuoteFilterValue(sGoodsCode)

        sSelCon = "JBarCode = '" & sFilterCode & "'"
        oGoodsRow = Nothing
        oGoodsRow = oTempDataSet.Tables("TMultiUnit").Select(sSelCon)
        If Not oGoodsRow Is Nothing Then
            ' Each unit match is listed with the unit's own barcode, price and conversion rate, so
            ' the candidate list can offer the same goods in several units.
            For Each oMultiUnitRow In oGoodsRow
                oGoodsRowTemp = oTempDataSet.Tables("TGoods").Select("JID=" & oMultiUnitRow("JGoodsID"))
                If oGoodsRowTemp.Length > 0 Then
                    oNewGoodsRow = oRetDataSet.Tables(0).NewRow
                    Call objSystemLogic.PClearRows(oNewGoodsRow, 0)
                    oNewGoodsRow("JGoodsCode") = oGoodsRowTemp(0)("JGoodsCode")
                    oNewGoodsRow("JGoodsName") = oGoodsRowTemp(0)("JGoodsName")
                    oNewGoodsRow("JModel") = oGoodsRowTemp(0)("JModel")
                    oNewGoodsRow("JPlace") = oGoodsRowTemp(0)("JPlace")
                    oNewGoodsRow("JUnit") = oMultiUnitRow("JUnit")
                    oNewGoodsRow("JBarCode") = oMultiUnitRow("JBarCode")
                    oNewGoodsRow("JMultiUnitID") = oMultiUnitRow("JID")
                    oNewGoodsRow("JGoodsID") = oMultiUnitRow("JGoodsID")
                    oNewGoodsRow("JPointSalePrice") = oMultiUnitRow("JPointSalePrice")
                    oNewGoodsRow("JTransRate") = oMultiUnitRow("JTransRate")
                    oRetDataSet.Tables(0).Rows.Add(oNewGoodsRow)
                End If
            Next
        End If
        If ClientPara.iFaintly = 1 Then
            aryGoodCode(0) = "(JGoodsCode like '%" & _
                            sFilterCode & "%' or JBarCode like '%" & sFilterCode & "%' or JPYCode like'%" & sFilterCode & _
                            "%' or JGoodsName like '%" & sFilterCode & "%')" '模糊查询
        Else
            aryGoodCode(0) = "(JGoodsCode = '" & _
            sFilterCode & "' or JBarCode = '" & sFilterCode & "' or JPYCode ='" & sFilterCode & _
            "' or JGoodsName = '" & sFilterCode & "')" '精确查询
        End If
        sSelCon = aryGoodCode(0)

        oGoodsRow = oTempDataSet.Tables("TGoods").Select(sSelCon)

        If Not oGoodsRow Is Nothing Then
            For Each oRow As DataRow In oGoodsRow
                oNewGoodsRow = oRetDataSet.Tables(0).NewRow

                Call objSystemLogic.PClearRows(oNewGoodsRow, 0)


                oNewGoodsRow("JGoodsID") = oRow("JID")
                oNewGoodsRow("JGoodsCode") = oRow("JGoodsCode")
                oNewGoodsRow("JGoodsName") = oRow("JGoodsName")
                oNewGoodsRow("JModel") = oRow("JModel")
                oNewGoodsRow("JUnit") = oRow("JUnit")
                oNewGoodsRow("JBarCode") = oRow("JBarCode")

                If oNewGoodsRow.Table.Columns.Contains("JGoodsAttribute") And oRow.Table.Columns.Contains("JGoodsAttribute") Then
                    oNewGoodsRow("JGoodsAttribute") = oRow("JGoodsAttribute")
                End If
                If oNewGoodsRow.Table.Columns.Contains("JMultiUnitID") And oRow.Table.Columns.Contains("JMultiUnitID") Then
                    ' When the goods table has no unit or conversion columns, the base unit with a
                    ' rate of 1 is assumed.
                    oNewGoodsRow("JMultiUnitID") = oRow("JMultiUnitID")
                Else
                    oNewGoodsRow("JMultiUnitID") = 0
                End If
                If oNewGoodsRow.Table.Columns.Contains("JTransRate") And oRow.Table.Columns.Contains("JTransRate") Then
                    oNewGoodsRow("JTransRate") = oRow("JTransRate")

                Else
                    oNewGoodsRow("JTransRate") = 1

                End If
                If oNewGoodsRow.Table.Columns.Contains("JSuitID") And oRow.Table.Columns.Contains("JMainProductsMark") Then

                    ' Goods whose JMainProductsMark is 12 get JSuitID set to their own JID.
                    ' PSelectPosGoodsFromLocal uses that equality to expand the components.
                    If oRow("JMainProductsMark") = 12 Then
                        oNewGoodsRow("JSuitID") = oRow("JID")

                    End If

                End If

                oNewGoodsRow("JPointSalePrice") = oRow("JPointSalePrice")
                oNewGoodsRow("JPlace") = oRow("JPlace")
                oRetDataSet.Tables(0).Rows.Add(oNewGoodsRow)
            Next

        End If
        If oRetDataSet.Tables(0).Rows.Count > 1 Then
            PChkBarCode = True
        ElseIf oRetDataSet.Tables(0).Rows.Count = 1 And SystemShare.SystemPara.iVerID = 60 Then
            ' iJGoodsID is set so the lookup searches by that id, and it is reset to 0 afterwards
            ' so later scans search by code again. oRetDataSet is replaced by the priced result.
            iJGoodsID = oRetDataSet.Tables(0).Rows(0)("JGoodsID")
            sGoodsCode = oRetDataSet.Tables(0).Rows(0)("JGoodsCode")
            oRetDataSet = PSelectPosGoodsFromLocal(oTempDataSet, sGoodsCode, iCurMerCardID, iCurSupClientID, bOneKey, ClientPara.bAutoAuxCode)
            iJGoodsID = 0
            PChkBarCode = True
        End If
    End Function
    ''' <summary>
    ''' Local single-goods lookup. It chooses the lookup by version and one-key mode, copies the
    ''' found row into a new DataSet with the grid schema, sets the quantity, expands suits, and
    ''' applies at most one pricing rule. Exit Function returns Nothing when nothing is found,
    ''' because oDataSet is only a local.
    ''' </summary>
    Private Function PSelectPosGoodsFromLocal(ByRef oTempDataSet As DataSet, ByVal sGoodsCode As String, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal bOneKey As Boolean, ByVal bAutoAuxCode As Boolean) As DataSet
        Dim iGoodsClass As Integer
        Dim iGoodsID As Integer
        Dim oDataSet As DataSet
        Dim oGoodsRow As DataRow
        Dim oFindRow As DataRow
        Dim oGoodsRowArry() As DataRow
        oDataSet = objSystemLogic.PBiuldVPosGridDS.Clone
        oGoodsRow = oDataSet.Tables(0).NewRow
        Call objSystemLogic.PClearRows(oGoodsRow, 0)
        Select Case Int(SystemShare.SystemPara.iVerID / 10)
            ' Only versions whose iVerID divided by 10 is 6 use the aux lookups, and only with
            ' one-key entry. bAutoAuxCode chooses between code splitting and manual aux codes.
            Case 6
                If bOneKey Then
                    If bAutoAuxCode Then
                        oFindRow = PGetGoodsRecord_Aux(oTempDataSet, sGoodsCode)
                    Else
                        oFindRow = PGetGoodsRecord_Aux_Manual(oTempDataSet, sGoodsCode)
                    End If
                Else
                    oFindRow = PGetGoodsRecord(oTempDataSet, sGoodsCode)
                End If
            Case Else
                oFindRow = PGetGoodsRecord(oTempDataSet, sGoodsCode)
        End Select
        iGiveOne = 0
        If oFindRow Is Nothing Then
            oDataSet = Nothing : Exit Function
        Else
            oGoodsRow.ItemArray = oFindRow.ItemArray
            oGoodsRow("JGridQty") = dQty
            ' For iVerID 60, quantity is set to 0 when the goods uses aux attributes that this
            ' lookup has not resolved, so the line is not counted before they are chosen. Without
            ' one-key entry the aux lookups never ran, so any aux goods gets quantity 0.
            If SystemShare.SystemPara.iVerID = 60 Then
                iGoodsID = oGoodsRow("JGoodsID")
                oGoodsRowArry = oTempDataSet.Tables("TGoods").Select("JID=" & iGoodsID.ToString)
                If bOneKey = False Then
                    If oGoodsRowArry.Length > 0 Then
                        If bAutoAuxCode Then
                            If oGoodsRowArry(0)("JAuxClassID1") > 0 Or oGoodsRowArry(0)("JAuxClassID2") > 0 Then
                                oGoodsRow("JGridQty") = 0
                            End If
                        Else
                            If oGoodsRowArry(0)("JUseAuxID") > 0 Then
                                oGoodsRow("JGridQty") = 0
                            End If
                        End If
                    End If
                Else
                    If bOneKey = True Then
                        If oGoodsRowArry.Length > 0 Then
                            If bAutoAuxCode Then
                                If (oGoodsRowArry(0)("JAuxClassID1") > 0 Or oGoodsRowArry(0)("JAuxClassID2") > 0) _
                                    And oGoodsRow("JAuxattid1") = 0 And oGoodsRow("JAuxattid2") = 0 Then
                                    oGoodsRow("JGridQty") = 0
                                End If
                            Else
                                If oGoodsRowArry(0)("JUseAuxID") > 0 And oGoodsRow("JAuxattid1") = 0 And oGoodsRow("JAuxattid2") = 0 Then
                                    oGoodsRow("JGridQty") = 0
                                End If
                            End If
                        End If
                    End If
                End If


            End If

            ' The row must be added to the table before the rules run, because they work on
            ' Rows(0) and PPerSalePresent sums and appends rows in this table.
            oDataSet.Tables(0).Rows.Add(oGoodsRow)
            iGoodsClass = PGetGoodsClass(oTempDataSet, oGoodsRow("JGoodsID"))

            ' A suit row is recognised by JSuitID equal to its own goods id, as set in
            ' PRecGoodsDetail or PChkBarCode.
            If oGoodsRow("JSuitID") > 0 And oGoodsRow("JSuitID") = oGoodsRow("JGoodsID") Then
                PAddSuitList(oDataSet, oGoodsRow, bOneKey, oTempDataSet)
            End If
            If dPrice > 0 Then
                oGoodsRow("JGridPrice") = dPrice
                oGoodsRow("JPriceAttID") = 12
            Else
                ' A row whose JPriceAttID came from the goods record as 1 keeps its price, and
                ' none of the rules below are applied.
                If oGoodsRow("JPriceAttID") = 1 Then
                    Return oDataSet
                End If
                ' The first rule that returns True ends the chain: presents, then promotion, then
                ' class discount, then card (skipped for iVerID 10), then client price. Example:
                ' an item on promotion with a card gets only the promotion price.
                If PPerSalePresent(oTempDataSet, oDataSet.Tables(0)) Then
                    iGiveOne = 1
                ElseIf PPromoSale(oTempDataSet, oDataSet.Tables(0)) Then
                ElseIf PLocalGoodsClassDisc(oTempDataSet, oDataSet.Tables(0), iGoodsClass) Then
                ElseIf iMerCardID > 0 AndAlso Not SystemShare.SystemPara.iVerID = 10 Then
                    PMemberCard(oTempDataSet, oDataSet.Tables(0), iMerCardID)
                ElseIf ClientPara.iUseClientPrice = 1 And iSupClientID > 0 Then
                    PLocalClientPrice(oDataSet.Tables(0), iSupClientID)
                End If
            End If
        End If
        Return oDataSet
    End Function
    ''' <summary>
    ''' Appends the default components of a suit after the suit row. One-key entry first asks the
    ''' server for VGoodsSuitList rows with JDefaultID 1; a Nothing result falls back to the local
    ''' copy of that view. Components get zero prices and the suit's JSuitID, and a negative dQty
    ''' negates their quantities. No return value is set.
    ''' </summary>
    Private Function PAddSuitList(ByRef oDS As DataSet, ByVal oTemRow As DataRow, ByVal bOneKey As Boolean, ByVal oTempDataSet As DataSet) As Boolean
        Dim iRowCount As Integer
        If oDS Is Nothing Then
            iRowCount = 0
        Else
            If oDS.Tables(0).Rows.Count > 0 Then
                iRowCount = 1
            Else
                iRowCount = 0
            End If
        End If
        If iRowCount Then
            Dim oSuitDs As DataSet = Nothing
            Dim oSuitRow As DataRow
            Dim oRow As DataRow
            If bOneKey Then
                ' An empty but non-Nothing server result is used as is, so no local components are
                ' added.
                oSuitDs = PSelectByFields1("VGoodsSuitList", " * ", " where JDefaultID=1 and JSuitID=" & oTemRow("JGoodsID"))
            End If
            If oSuitDs Is Nothing Then
                oSuitDs = New DataSet
                oSuitDs.Merge(oTempDataSet.Tables("VGoodsSuitList").Clone)
                oSuitDs.Merge(oTempDataSet.Tables("VGoodsSuitList").Select(" JDefaultID=1 and JSuitID=" & oTemRow("JGoodsID")))
            End If
            If Not oSuitDs Is Nothing AndAlso oSuitDs.Tables(0).Rows.Count Then
                For Each oSuitRow In oSuitDs.Tables(0).Rows
                    oRow = oDS.Tables(0).NewRow
                    objSystemLogic.PClearRows(oRow, 0)
                    objSystemLogic.PGoodsRowToRowByUnit(oRow, oSuitRow, 1)
                    If dQty < 0 Then
                        oRow("JGridQty") = -oRow("JGridQty")
                    End If
                    oRow("JGridPrice") = 0
                    oRow("JPointSalePrice") = 0
                    oRow("JSuitID") = oSuitRow("JSuitID")

                    oDS.Tables(0).Rows.Add(oRow)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the goods master fields of the first selected row into a grid row and resets both aux
    ''' attributes. Base-unit prices are set only when iMultiUnit is 0. Optional columns are copied
    ''' only when both tables have them.
    ''' </summary>
    Private Sub PRecGoodsDetail(ByRef oRecDataRow As DataRow, ByRef oSelectDataRow() As DataRow, ByRef iMultiUnit As Integer)

        oRecDataRow("JGoodsID") = oSelectDataRow(0)("JID")
        oRecDataRow("JGoodsCode") = oSelectDataRow(0)("JGoodsCode")
        oRecDataRow("JGoodsName") = oSelectDataRow(0)("JGoodsName")
        oRecDataRow("JClassID") = oSelectDataRow(0)("JClassID")
        oRecDataRow("JModel") = oSelectDataRow(0)("JModel")
        oRecDataRow("JAuxAttID1") = 0
        oRecDataRow("JAuxAttID2") = 0
        oRecDataRow("JAuxAttName1") = ""
        oRecDataRow("JAuxAttName2") = ""
        oRecDataRow("JPriceAttID") = oSelectDataRow(0)("JPriceAttID")
        oRecDataRow("JMultiUnitID") = iMultiUnit
        oRecDataRow("JTaxRate") = oSelectDataRow(0)("JTaxRate")
        If oSelectDataRow(0)("JWeigh") Is Nothing = False Then oRecDataRow("JWeigh") = oSelectDataRow(0)("JWeigh")
        If SystemShare.SystemPara.iVerID = 10 Then oRecDataRow("JMainProductsMark") = oSelectDataRow(0)("JMainProductsMark")
        If oSelectDataRow(0).Table.Columns.Contains("JMainProductsMark") Then
            If oSelectDataRow(0)("JMainProductsMark") = 12 And oRecDataRow.Table.Columns.Contains("JSuitID") Then
                oRecDataRow("JSuitID") = oSelectDataRow(0)("JID")

            End If

        End If
        If oRecDataRow.Table.Columns.Contains("JChangePrice") And oSelectDataRow(0).Table.Columns.Contains("JChangePrice") Then
            oRecDataRow("JChangePrice") = oSelectDataRow(0)("JChangePrice")
        End If
        If oRecDataRow.Table.Columns.Contains("JGoodsAttribute") And oSelectDataRow(0).Table.Columns.Contains("JGoodsAttribute") Then
            oRecDataRow("JGoodsAttribute") = oSelectDataRow(0)("JGoodsAttribute")
        End If
        If oRecDataRow.Table.Columns.Contains("JRetailDiscRate") And oSelectDataRow(0).Table.Columns.Contains("JRetailDiscRate") Then
            oRecDataRow("JRetailDiscRate") = oSelectDataRow(0)("JRetailDiscRate")
        End If
        ' This check uses the caller's unit before it is overwritten below, so a unit price the
        ' caller already set is kept.
        If iMultiUnit = 0 Then
            oRecDataRow("JUnit") = oSelectDataRow(0)("JUnit")
            oRecDataRow("JGridPrice") = oSelectDataRow(0)("JPointSalePrice")
            oRecDataRow("JPointSalePrice") = oSelectDataRow(0)("JPointSalePrice")
            oRecDataRow("JTempPrice") = oSelectDataRow(0)("JPointSalePrice")

        End If
        ' When the source has a JMultiUnitID column, its value replaces the row's unit and is
        ' written back to the caller through the ByRef parameter.
        If oRecDataRow.Table.Columns.Contains("JMultiUnitID") And oSelectDataRow(0).Table.Columns.Contains("JMultiUnitID") Then
            oRecDataRow("JMultiUnitID") = oSelectDataRow(0)("JMultiUnitID")
            iMultiUnit = oSelectDataRow(0)("JMultiUnitID")
        End If
        If oRecDataRow.Table.Columns.Contains("JTransRate") And oSelectDataRow(0).Table.Columns.Contains("JTransRate") Then
            oRecDataRow("JTransRate") = oSelectDataRow(0)("JTransRate")
        End If

    End Sub

    ''' <summary>
    ''' Main goods lookup for a scan. The arguments go into fields for PNetPosGoods. The server is
    ''' asked only when iConnectSeconds is above zero, and never for iVerID 60 without one-key
    ''' entry. A failed or skipped server call is followed by the multi-candidate check and then the
    ''' local lookup. A server result that succeeds is returned even when it is Nothing.
    ''' </summary>
    Public Function PSelectPOSGoods(ByVal oBasicDataDataSet As DataSet, ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal dGoodsQty As Decimal, ByVal bOneKey As Boolean, ByVal iConnectSeconds As Integer, Optional ByVal iStockID As Integer = 0, Optional ByRef iCurRetID As Integer = 0, Optional ByVal bSaleStockQty As Boolean = False) As DataSet
        RetDataSet = Nothing
        sCode = sGoodsCode
        dQty = dGoodsQty
        iCurDeptID = iDeptID
        iCurMerCardID = iMerCardID
        iCurSupClientID = iSupClientID
        iCurStockID = iStockID
        bSaleStock = bSaleStockQty
        iRetID = iCurRetID
        bThreadSucceed = False
        If SystemShare.SystemPara.iVerID = 60 And bOneKey = False Then

            bThreadSucceed = False
        Else
            If iConnectSeconds > 0 Then

                PNetPosGoods(bOneKey)
            End If
        End If

        ' When the server returned no data with code 60605 or 60608, or returned data with any
        ' nonzero code, that code goes back to the caller through iCurRetID and the local search
        ' is skipped.
        If (RetDataSet Is Nothing And (iRetID = 60605 Or iRetID = 60608)) Or (Not RetDataSet Is Nothing And iRetID <> 0) Then
            iCurRetID = iRetID
        ElseIf bThreadSucceed = False Then
            ' PGetChooseDs returns a candidate list when a choice is needed. Otherwise the single
            ' local lookup runs.
            RetDataSet = PGetChooseDs(oBasicDataDataSet, sGoodsCode, bOneKey)
            If RetDataSet Is Nothing Then

                RetDataSet = PSelectPosGoodsFromLocal(oBasicDataDataSet, sGoodsCode, iMerCardID, iSupClientID, bOneKey, ClientPara.bAutoAuxCode)

            End If
        End If


        bThreadSucceed = False
        bNetErr = False

        PSelectPOSGoods = RetDataSet

    End Function
    '判断是否是多条码，有则进入选择窗体，否则取消
    Private Function PGetChooseDs(ByVal oBasicDataDataSet As DataSet, ByVal sGoodsCode As String, Optional ByVal bOneKey As Boolean = False) As DataSet
        If iJGoodsID = 0 Then
            Dim oRetDataSet As DataSet
            oRetDataSet = objSystemLogic.PBiuldVPosGridDS.Clone
            If PChkBarCode(oBasicDataDataSet, oRetDataSet, sGoodsCode, bOneKey) Then
                iGiveOne = 0
                Return oRetDataSet
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up goods by product code. The server version is tried first. Offline, every cached
    ''' VProductCodeStock row whose product code ends with the typed code is looked up by its goods
    ''' code, and each result is tagged with its JProductCode before merging. Example: typed 123
    ''' matches A123 and 123 but not 1234. Without any product-code match, the normal chooser and
    ''' local lookup run.
    ''' </summary>
    Public Function PSelectPOSGoodsbyProductCode(ByVal oBasicDataDataSet As DataSet, ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal dGoodsQty As Decimal, ByVal bOneKey As Boolean, ByVal iConnectSeconds As Integer, ByVal iUploadBillSeconds As Integer, ByVal oDSGrid As DataSet, ByRef iRetID As Integer, ByVal oExistDS As DataSet) As DataSet
        RetDataSet = New DataSet
        Dim oProductCodeStockRows() As DataRow
        Dim oProductCodeStockRow As DataRow
        Dim oGoodsRowDS As DataSet


        sCode = sGoodsCode
        iCurDeptID = iDeptID
        iCurMerCardID = iMerCardID
        iCurSupClientID = iSupClientID

        Dim oP As New DataSet

        Try
            If iConnectSeconds > 0 Then
                '连接服务器取商品

                Try
                    ' iRetID here is the ByRef parameter, which hides the field, so the server's
                    ' return code goes straight back to the caller.
                    oGoodsRowDS = objTransData.PSelectPOSGoodsByVer39(sCode, iCurDeptID, ClientPara.iStockID, iCurMerCardID, iCurSupClientID, dPrice, dQty, _
                                     ClientPara.iUseDeptPrice, ClientPara.iUseClientPrice, iRetID, oExistDS, _
                                    iDALPara, iJGoodsID, iJMultiUnitID, 0)
                    ' A Nothing from the server ends the lookup with no local fallback.
                    If oGoodsRowDS Is Nothing Then Return Nothing
                    oP.Merge(oGoodsRowDS)
                    bThreadSucceed = True


                    If Not oP Is Nothing Then
                        If iJGoodsID = 0 Then
                            If oP.Tables.Count > 0 Then
                                ' More than one server row with no explicit goods id is returned
                                ' unchanged so the caller can offer a choice.
                                If oP.Tables(0).Rows.Count > 1 Then
                                    Return oP
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    '连接服务器取商品失败，取本地商品
                    bNetErr = True
                End Try
            End If

            If bThreadSucceed = False Then

                If iJGoodsID = 0 Then
                    oProductCodeStockRows = ClientPara.oPosDataDS.Tables("VProductCodeStock").Select( _
                       "JProductCode like '%" & PQuoteFilterValue(sCode) & "'")
                Else

                    oProductCodeStockRows = ClientPara.oPosDataDS.Tables("VProductCodeStock").Select("JGoodsID=0")

                End If


                If oProductCodeStockRows.Length > 0 Then
                    '获取对应的商品集,VProductCodeStock中一个货号可能对应多个商品，每个商品对应库存生成一行该表中的数据
                    For Each oProductCodeStockRow In oProductCodeStockRows

                        sCode = oProductCodeStockRow("JGoodsCode")
                        oGoodsRowDS = PSelectPosGoodsFromLocal(oBasicDataDataSet, sCode, iMerCardID, iSupClientID, bOneKey, ClientPara.bAutoAuxCode)
                        If SystemShare.SystemLogic.PDSHasRows(oGoodsRowDS) Then

                            ' The column is added when missing so the product code travels with
                            ' the first row of each result through the merge.
                            If oGoodsRowDS.Tables(0).Columns.Contains("JProductCode") = False Then
                                oGoodsRowDS.Tables(0).Columns.Add("JProductCode", GetType(System.String))
                            End If
                            oGoodsRowDS.Tables(0).Rows(0)("JProductCode") = oProductCodeStockRow("JProductCode")
                        End If
                        oP.Merge(oGoodsRowDS)
                    Next
                Else
                    oGoodsRowDS = PGetChooseDs(oBasicDataDataSet, sGoodsCode, False)
                    If Not oGoodsRowDS Is Nothing Then Return oGoodsRowDS
                    oGoodsRowDS = PSelectPosGoodsFromLocal(oBasicDataDataSet, sGoodsCode, iMerCardID, iSupClientID, bOneKey, ClientPara.bAutoAuxCode)
                    oP.Merge(oGoodsRowDS)
                End If
            End If

            If SystemShare.SystemLogic.PDSHasRows(oDSGrid) Then
                If oP.Tables(0).Columns.Contains("JProductCode") Then
                    RetDataSet.Merge(oP)
                Else
                    RetDataSet.Merge(oP)
                End If
            Else
                RetDataSet.Merge(oP)
            End If

            bThreadSucceed = False
            bNetErr = False
            ' An empty merged result is returned as Nothing, as the other lookups do when nothing
            ' is found.
            If Not SystemShare.SystemLogic.PDSHasRows(RetDataSet) Then
                RetDataSet = Nothing
            End If
        Catch ex As Exception
            ex.ToString()
            RetDataSet = Nothing
        End Try
        Return RetDataSet
    End Function


    ''' <summary>
    ''' Server goods lookup for PSelectPOSGoods. iRetID receives the server's code. For iVerID 60, a
    ''' single result row with a goods id and no aux attributes gets quantity 0: with bAutoAuxCode
    ''' when its aux class ids are also both empty or 0, otherwise when JUseAuxID is above zero.
    ''' bThreadSucceed is set even when the result is Nothing.
    ''' </summary>
    Private Sub PNetPosGoods(ByVal bOneKey As Boolean)
        Dim dMaxMh As Decimal = 0
        Try

            RetDataSet = objTransData.PSelectPOSGoods(sCode, iCurDeptID, iCurMerCardID, iCurSupClientID, dPrice, dQty, ClientPara.iUseDeptPrice, ClientPara.iUseClientPrice, iDALPara, iJGoodsID, iJMultiUnitID, iGiveOne, iCurStockID, iRetID, bSaleStock)
            If SystemShare.SystemPara.iVerID = 60 Then
                If Not RetDataSet Is Nothing Then
                    If RetDataSet.Tables(0).Rows.Count = 1 Then
                        If RetDataSet.Tables(0).Rows(0)("JGoodsID") > 0 Then
                            If (IsDBNull(RetDataSet.Tables(0).Rows(0)("JAuxAttID1")) AndAlso IsDBNull(RetDataSet.Tables(0).Rows(0)("JAuxAttID2"))) OrElse (RetDataSet.Tables(0).Rows(0)("JAuxAttID1") = 0 AndAlso RetDataSet.Tables(0).Rows(0)("JAuxAttID2") = 0) Then
                                If ClientPara.bAutoAuxCode Then
                                    If (IsDBNull(RetDataSet.Tables(0).Rows(0)("JAuxClassID1")) AndAlso IsDBNull(RetDataSet.Tables(0).Rows(0)("JAuxClassID2"))) OrElse (RetDataSet.Tables(0).Rows(0)("JAuxClassID1") = 0 AndAlso RetDataSet.Tables(0).Rows(0)("JAuxClassID2") = 0) Then
                                        RetDataSet.Tables(0).Rows(0)("JGridQty") = 0
                                    End If
                                Else
                                    If RetDataSet.Tables(0).Rows(0)("JUseAuxID") > 0 Then
                                        RetDataSet.Tables(0).Rows(0)("JGridQty") = 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            bThreadSucceed = True
        Catch ex As Exception
            bNetErr = True
        End Try
    End Sub
    ''' <summary>
    ''' Exact-code lookup for the EC path. The server is tried when iConnectSeconds is above zero.
    ''' Locally, promotion comes first, then class discount, then card, then client price. A class
    ''' discount that allows card joining returns False, so the card step can still run on the
    ''' discounted price.
    ''' </summary>
    Public Function PSelectPOSGoodsByEC(ByVal oBasicDataDataSet As DataSet, ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal iConnectSeconds As Integer) As DataSet
        Dim oRowsDerec, oRowsNew As DataRow
        Dim oTableNew As DataTable
        RetDataSet = Nothing
        sCode = sGoodsCode
        iCurDeptID = iDeptID
        iCurMerCardID = iMerCardID
        iCurSupClientID = iSupClientID
        If iConnectSeconds > 0 Then
            PNetPosGoodsByEC()
        End If
        If bThreadSucceed = False Then

            oRowsDerec = PGetGoodsRecordByEC(oBasicDataDataSet, sGoodsCode)
            If Not oRowsDerec Is Nothing Then
                If PPromoSale(oBasicDataDataSet, oRowsDerec) Then
                Else
                    If PLocalGoodsClassDisc(oBasicDataDataSet, oRowsDerec) Then
                    Else
                        If iMerCardID > 0 Then
                            PMemberCard(oBasicDataDataSet, oRowsDerec, iMerCardID)
                        Else
                            If ClientPara.iUseClientPrice = 1 And iCurSupClientID > 0 Then
                                PLocalClientPrice(oRowsDerec, iCurSupClientID)
                            End If
                        End If
                    End If
                End If
                RetDataSet = New DataSet
                ' The found row belongs to the shared grid template, so a cloned table with a copy
                ' of the row is returned, and the caller gets a DataSet it alone holds.
                oTableNew = oRowsDerec.Table.Clone
                oRowsNew = oTableNew.NewRow
                oRowsNew.ItemArray = oRowsDerec.ItemArray
                oTableNew.Rows.Add(oRowsNew)
                RetDataSet.Tables.Add(oTableNew)

            End If
        End If
        bThreadSucceed = False
        bNetErr = False

        PSelectPOSGoodsByEC = RetDataSet

    End Function

    Private Sub PNetPosGoodsByEC()
        Try
            RetDataSet = objTransData.PSelectPOSGoodsByEC(sCode, iCurDeptID, iCurMerCardID, iCurSupClientID, ClientPara.iUseDeptPrice, ClientPara.iUseClientPrice, iDALPara)
            bThreadSucceed = True

        Catch ex As Exception
            bNetErr = True
        End Try
    End Sub
    ''' <summary>
    ''' Finds an active employee by code within one department. A server answer is final even when
    ''' it has no rows. Only a Nothing, meaning the server was skipped or failed, leads to the local
    ''' search, which matches on JEmpCode alone.
    ''' </summary>
    Public Function PSelectEmployee(ByRef oDataTable As DataTable, ByVal sEmpCode As String, ByVal iDeptID As Integer, ByVal iConnectSeconds As Integer) As DataRow
        Dim oRow() As DataRow
        Dim oFineRow As DataRow
        Dim sSelCon As String
        oFineRow = Nothing
        RetDataSet = Nothing
        sEmpCode = Replace(sEmpCode, "'", "''")
        sSelCon = " where JEmpCode = '" & sEmpCode & "' and JDeptID = " & iDeptID & " and JNoUse = 0 "
        RetDataSet = PSelectByFieldsNotTry(" TEmployee ", " JID,JEmpCode,JEmpName ", sSelCon, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then

                oFineRow = RetDataSet.Tables(0).Rows(0)
            End If
        Else
            sSelCon = " JEmpCode = '" & sEmpCode & "' "
            oRow = oDataTable.Select(sSelCon)
            If oRow.Length > 0 Then

                oFineRow = oRow(0)
            End If
        End If
        Return oFineRow
    End Function

    ''' <summary>
    ''' Selects rows where one column equals oColValue, which is concatenated as given, so text
    ''' values must already be quoted. An empty server result is returned as an empty DataSet. The
    ''' local rows are used only when the server gave Nothing.
    ''' </summary>
    Public Function PSelectDSByTable(ByRef oDataTable As DataTable, ByVal sTableName As String, ByVal sColName As String, ByVal oColValue As Object, ByVal iConnectSeconds As Integer) As DataSet
        Dim oRow() As DataRow
        Dim sSelCon As String
        RetDataSet = Nothing
        sSelCon = " where " & sColName & " = " & oColValue
        RetDataSet = PSelectByFieldsNotTry(sTableName, " * ", sSelCon, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then


                Return RetDataSet
            End If
        Else
            sSelCon = sColName & " = " & oColValue
            oRow = oDataTable.Select(sSelCon)
            If oRow.Length > 0 Then
                RetDataSet = New DataSet
                RetDataSet.Merge(oRow)
                Return RetDataSet
            End If
        End If
        Return RetDataSet
    End Function
    ''' <summary>
    ''' The condition must begin with "where" for the server query. The local fallback removes it
    ''' and returns the first matching row.
    ''' </summary>
    Public Function PSelectRowByFields(ByRef oDataTable As DataTable, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iConnectSeconds As Integer) As DataRow
        Dim oRow() As DataRow
        Dim oFineRow As DataRow
        oFineRow = Nothing
        RetDataSet = Nothing
        RetDataSet = PSelectByFieldsNotTry(oDataTable.TableName, sFields, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then

                oFineRow = RetDataSet.Tables(0).Rows(0)
            End If
        Else
            sVSelectCondition = Replace(sVSelectCondition, "where", "")
            oRow = oDataTable.Select(sVSelectCondition)
            If oRow.Length > 0 Then

                oFineRow = oRow(0)
            End If
        End If
        Return oFineRow
    End Function
    ''' <summary>
    ''' Returns the server table, or the passed local table unfiltered when the server gave Nothing.
    ''' </summary>
    Public Function PSelectDTByFields(ByRef oDataTable As DataTable, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iConnectSeconds As Integer) As DataTable
        RetDataSet = Nothing
        RetDataSet = PSelectByFieldsNotTry(oDataTable.TableName, sFields, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            Return RetDataSet.Tables(0)
        Else
            Return oDataTable
        End If

    End Function

    ''' <summary>
    ''' True when matching rows exist. A server answer, empty or not, is final, and the local table
    ''' is checked only when the server gave Nothing and bCheckLocal is True.
    ''' </summary>
    Public Function PHasRecord(ByVal oDataTable As DataTable, ByVal sVSelectCondition As String, ByVal bCheckLocal As Boolean, ByVal iConnectSeconds As Integer) As Boolean
        Dim oRow() As DataRow
        PHasRecord = False
        RetDataSet = Nothing
        RetDataSet = PSelectWithoutCut(oDataTable.TableName, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                PHasRecord = True
            End If
            Exit Function
        End If
        If bCheckLocal Then
            sVSelectCondition = Replace(sVSelectCondition, "where", "")
            oRow = oDataTable.Select(sVSelectCondition)
            If oRow.Length > 0 Then
                PHasRecord = True
            End If
        End If
    End Function
    '针对整单或者单品折扣的处理
    Public Function PHasRecordForDisc(ByVal oDataTable As DataTable, ByVal sVSelectCondition As String, ByVal bCheckLocal As Boolean, ByVal iConnectSeconds As Integer) As Integer
        Dim oRow() As DataRow
        PHasRecordForDisc = -1
        RetDataSet = Nothing
        RetDataSet = PSelectWithoutCut(oDataTable.TableName, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                PHasRecordForDisc = RetDataSet.Tables(0).Rows(0)("JOperationID")
            End If
            Exit Function
        End If
        If bCheckLocal Then
            sVSelectCondition = Replace(sVSelectCondition, "where", "")
            oRow = oDataTable.Select(sVSelectCondition)
            If oRow.Length > 0 Then
                PHasRecordForDisc = oRow(0)("JOperationID")
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the server DataSet when there is one. Otherwise, with bCheckLocal, it returns the
    ''' local matches merged into a new DataSet. It returns Nothing when the server failed and
    ''' bCheckLocal is False.
    ''' </summary>
    Public Function PHasRecordForDisc1(ByVal oDataTable As DataTable, ByVal sVSelectCondition As String, ByVal bCheckLocal As Boolean, ByVal iConnectSeconds As Integer) As DataSet
        Dim oRow() As DataRow
        PHasRecordForDisc1 = Nothing
        RetDataSet = Nothing
        RetDataSet = PSelectWithoutCut(oDataTable.TableName, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            PHasRecordForDisc1 = RetDataSet : Exit Function
        End If
        If bCheckLocal Then
            sVSelectCondition = Replace(sVSelectCondition, "where", "")
            oRow = oDataTable.Select(sVSelectCondition)
            PHasRecordForDisc1 = New DataSet
            PHasRecordForDisc1.Merge(oRow)
        End If
    End Function
    ''' <summary>
    ''' Returns the single-item rate (type 20006) or the whole-bill rate (type 20007) of the first
    ''' match, multiplied by 100. Example: 0.85 gives 85. Nothing found, or any other type, gives -1
    ''' times 100, which is -100.
    ''' </summary>
    Public Function PHasRecordForDisc(ByVal oDataTable As DataTable, ByVal sVSelectCondition As String, ByVal iDisType As Integer, ByVal bCheckLocal As Boolean, ByVal iConnectSeconds As Integer) As Integer
        Dim dDiscRate As Decimal
        Dim oRow() As DataRow
        dDiscRate = -1
        RetDataSet = Nothing
        RetDataSet = PSelectWithoutCut(oDataTable.TableName, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                If iDisType = 20006 Then
                    dDiscRate = RetDataSet.Tables(0).Rows(0)("JSingleDiscRate")
                ElseIf iDisType = 20007 Then
                    dDiscRate = RetDataSet.Tables(0).Rows(0)("JWholeDiscRate")
                End If
            End If
        Else
            If bCheckLocal Then
                sVSelectCondition = Replace(sVSelectCondition, "where", "")
                oRow = oDataTable.Select(sVSelectCondition)
                If oRow.Length > 0 Then
                    If iDisType = 20006 Then
                        dDiscRate = oRow(0)("JSingleDiscRate")
                    ElseIf iDisType = 20007 Then
                        dDiscRate = oRow(0)("JWholeDiscRate")
                    End If
                End If
            End If
        End If
        Return dDiscRate * 100
    End Function
    ''' <summary>
    ''' Checks a combined code-and-password string. For each candidate user, JUserCode followed by
    ''' the result of PGetPassNumber on JPassWord must equal sCodeAndPwd. Example: code U1 and a
    ''' PGetPassNumber result of 99 match U199. It returns the JID of the first such user, or -1.
    ''' </summary>
    Public Function PHasRecordForValidate(ByVal oDataTable As DataTable, ByVal sVSelectCondition As String, ByVal sCodeAndPwd As String, ByVal bCheckLocal As Boolean, ByVal iConnectSeconds As Integer) As Integer
        Dim oRow() As DataRow
        PHasRecordForValidate = -1
        RetDataSet = Nothing
        RetDataSet = PSelectWithoutCut(oDataTable.TableName, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                For Each oSelectRow As DataRow In RetDataSet.Tables(0).Rows
                    If oSelectRow("JUserCode") & SystemShare.sysFunction.PGetPassNumber(oSelectRow("JPassWord")) = sCodeAndPwd Then
                        PHasRecordForValidate = oSelectRow("JID")

                        Exit Function
                    End If

                Next
            End If
        Else
            If bCheckLocal Then
                sVSelectCondition = Replace(sVSelectCondition, "where", "")
                oRow = oDataTable.Select(sVSelectCondition)
                If oRow.Length > 0 Then
                    For Each oSelectRow As DataRow In oRow
                        If oSelectRow("JUserCode") & SystemShare.sysFunction.PGetPassNumber(oSelectRow("JPassWord")) = sCodeAndPwd Then
                            PHasRecordForValidate = oSelectRow("JID")

                            Exit Function
                        End If

                    Next
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same check, but it returns the named field of the matching user. Only JQtyAmtManage is
    ''' handled; any other name returns Nothing.
    ''' </summary>
    Public Function PHasRecordForValidate(ByVal oDataTable As DataTable, ByVal sVSelectCondition As String, ByVal sCodeAndPwd As String, ByVal sRecField As String, ByVal bCheckLocal As Boolean, ByVal iConnectSeconds As Integer) As Object
        Dim oRow() As DataRow
        PHasRecordForValidate = Nothing
        RetDataSet = Nothing
        RetDataSet = PSelectWithoutCut(oDataTable.TableName, sVSelectCondition, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                For Each oSelectRow As DataRow In RetDataSet.Tables(0).Rows
                    If oSelectRow("JUserCode") & SystemShare.sysFunction.PGetPassNumber(oSelectRow("JPassWord")) = sCodeAndPwd Then
                        Select Case sRecField
                            Case "JQtyAmtManage"
                                PHasRecordForValidate = oSelectRow("JQtyAmtManage")

                                Exit Function
                        End Select
                    End If

                Next
            End If
        Else
            If bCheckLocal Then
                sVSelectCondition = Replace(sVSelectCondition, "where", "")
                oRow = oDataTable.Select(sVSelectCondition)
                If oRow.Length > 0 Then
                    For Each oSelectRow As DataRow In oRow
                        If oSelectRow("JUserCode") & SystemShare.sysFunction.PGetPassNumber(oSelectRow("JPassWord")) = sCodeAndPwd Then
                            Select Case sRecField
                                Case "JQtyAmtManage"
                                    PHasRecordForValidate = oSelectRow("JQtyAmtManage")

                                    Exit Function
                            End Select
                        End If

                    Next
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Fetches the pending messages for the current user and joins their JText values, each wrapped
    ''' in CR LF before and after. Example: A and B give CRLF A CRLF CRLF B CRLF. The server is
    ''' called whatever iSeconds is, and an empty string means no messages or a failed call.
    ''' </summary>
    Public Function PClientChkMsgForPOS(ByVal iSeconds As Integer) As String
        Dim i As Integer
        Dim sMsg As String
        Dim oDataSet As DataSet
        Dim sText As String
        RetDataSet = Nothing
        sMsg = ""
        oDataSet = Nothing

        PNetClientChkMsgForPOS()
        oDataSet = RetDataSet
        If Not oDataSet Is Nothing Then
            If oDataSet.Tables(0).Rows.Count > 0 Then
                For i = 0 To oDataSet.Tables(0).Rows.Count - 1
                    sText = oDataSet.Tables(0).Rows(i)("JText")
                    sMsg = sMsg & ChrW(13) & ChrW(10) & sText & ChrW(13) & ChrW(10)
                Next
            End If
        End If
        PClientChkMsgForPOS = sMsg
    End Function
    ''' <summary>
    ''' A failure only sets bNetErr. RetDataSet stays as the caller cleared it.
    ''' </summary>
    Private Sub PNetClientChkMsgForPOS()
        Try
            RetDataSet = objTransData.PClientChkMsg(iDALPara, ClientPara.iUserID)
        Catch ex As Exception
            bNetErr = True

        End Try
    End Sub
    ''' <summary>
    ''' Downloads the compressed basic-data package for this machine and department. With bWriteFile
    ''' the raw bytes are saved to sBasicDataPath before decompressing, so PReadPosData can rebuild
    ''' the same DataSet offline. A failed download returns Nothing.
    ''' </summary>
    Public Function PGetAllDataForPOS(ByVal bWriteFile As Boolean) As DataSet
        Dim bytBasicDataSet As Byte() = Nothing
        Dim oPosDataSet As DataSet = Nothing

        Try
            bytBasicDataSet = objTransSingleInstance.PGetAllDataForPOS(ClientPara.iMachineID, ClientPara.iDeptID, iDALPara, ClientPara.iDeptGoods)

        Catch ex As Exception

        End Try

        If Not bytBasicDataSet Is Nothing Then
            If bWriteFile Then
                PWriteNewBinFile(bytBasicDataSet, sBasicDataPath)
            End If
            oPosDataSet = ClientData.PDecompressPosDataSet(bytBasicDataSet)
        End If

        PGetAllDataForPOS = oPosDataSet
    End Function
    '采用活化xml文件的方式下载数据
    Public Function PGetAllDataForPOSByXml(ByVal bWriteFile As Boolean) As Boolean
        Dim bytBasicDataSet As Byte() = Nothing
        Dim bRet As Boolean = True
        Dim oPosDataSet As DataSet
        Try
            bytBasicDataSet = objTransSingleInstance.PGetAllDataForPOSByXml(ClientPara.iMachineID, ClientPara.iDeptID, iDALPara)
            If Not bytBasicDataSet Is Nothing Then
                oPosDataSet = objSystemLogic.DeCompressObject(bytBasicDataSet)
                If bWriteFile Then '首先更新需要更新的数据
                    If oPosDataSet.Tables.Contains("VAuxGoodsStock") Then
                        oPosDataSet.Tables("VAuxGoodsStock").TableName = "TAuxGoodsStock"
                        If objAccess.PRunSqlCmd("delete from TAuxGoodsStock") Then
                            If Not PUpdateXmlAndAddID(oPosDataSet.Tables("TAuxGoodsStock")) Then bRet = False
                        End If
                    End If

                    If oPosDataSet.Tables.Contains("TSupClientGoodsPrice") Then
                        If objAccess.PRunSqlCmd("delete from TSupClientGoodsPrice") Then
                            If Not PUpdateXmlAndAddID(oPosDataSet.Tables("TSupClientGoodsPrice")) Then bRet = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            bRet = False

        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' Rebuilds the basic-data DataSet from the file saved by PGetAllDataForPOS.
    ''' </summary>
    Public Function PReadPosData() As DataSet
        Dim ods As DataSet
        ods = PReadBinFileToDs(sBasicDataPath)

        PReadPosData = ods
    End Function
    ''' <summary>
    ''' FileMode.Create replaces any existing file, so the file always holds only the last package
    ''' written. Any I/O error returns False.
    ''' </summary>
    Private Function PWriteNewBinFile(ByRef bWritenByte() As Byte, ByVal sFilePath As String) As Boolean
        Try
            Using oFileStreamNew As New System.IO.FileStream(sFilePath, IO.FileMode.Create)
                Using oBinaryWriter As New System.IO.BinaryWriter(oFileStreamNew)

                    oBinaryWriter.Write(bWritenByte)
                    oBinaryWriter.Close()
                    oFileStreamNew.Close()
                End Using
            End Using

            PWriteNewBinFile = True
        Catch ex As Exception
            PWriteNewBinFile = False
        End Try
    End Function
    ''' <summary>
    ''' Tries the package format from PDecompressPosDataSet first. When that throws or gives
    ''' Nothing, the file is reopened and decompressed as a stream by DeCompressStreamToObject. If
    ''' that fails too, an error box is shown and Nothing is returned.
    ''' </summary>
    Private Function PReadBinFileToDs(ByVal sFilePath As String) As DataSet
        Dim ds As DataSet = Nothing
        Try
            Using oFileStreamOld As New System.IO.FileStream(sFilePath, IO.FileMode.Open)
                Using oBinaryReader As New System.IO.BinaryReader(oFileStreamOld)
                    Dim bReadBytes() As Byte = oBinaryReader.ReadBytes(oFileStreamOld.Length)
                    ds = ClientData.PDecompressPosDataSet(bReadBytes)
                    oBinaryReader.Close()
                    oFileStreamOld.Close()
                End Using
            End Using

        Catch ex As Exception
        End Try

        If ds Is Nothing Then
            Try
                Using oFileStreamOld As New System.IO.FileStream(sFilePath, IO.FileMode.Open)
                    ds = objSystemLogic.DeCompressStreamToObject(oFileStreamOld)
                    oFileStreamOld.Close()
                End Using

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.ToString, "解压出错", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If
        Return ds
    End Function

    ''' <summary>
    ''' Finds a stored-value card by code, either an IC card (JCardType 2) or any other type. The
    ''' server also requires JStateID above zero, while the local fallback checks only code and
    ''' type. A card with JPeriodLimitID 1 is rejected when its JEndDate is earlier than yesterday's
    ''' date, so a card that ended yesterday is still accepted.
    ''' </summary>
    Public Function PSelectSaveCard(ByRef oDataTable As DataTable, ByVal sSaveCardCode As String, ByVal bIsIcCard As Boolean, ByVal iConnectSeconds As Integer) As DataRow
        Dim oRow() As DataRow
        Dim oFineRow As DataRow
        Dim sSelCon As String
        oFineRow = Nothing
        RetDataSet = Nothing
        sSaveCardCode = Replace(sSaveCardCode, "'", "''")
        sSelCon = " where JSaveCardCode ='" & sSaveCardCode & "' and JStateID > 0 "
        If bIsIcCard Then
            sSelCon = sSelCon & " and JCardType=2"
        Else
            sSelCon = sSelCon & " and JCardType<>2"
        End If
        RetDataSet = PSelectByFieldsNotTry("VSaveCard", " JID,JSaveCardCode,JSaveCardName,JPassword,JEndAmt,JCardType,JEndDate,JPeriodLimitID", sSelCon, iConnectSeconds)

        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then

                oFineRow = RetDataSet.Tables(0).Rows(0)
            End If
        Else
            sSelCon = " JSaveCardCode ='" & sSaveCardCode & "'"
            If bIsIcCard Then
                sSelCon = sSelCon & " and JCardType=2"
            Else
                sSelCon = sSelCon & " and JCardType<>2"
            End If
            oRow = oDataTable.Select(sSelCon)
            If oRow.Length > 0 Then
                oFineRow = oRow(0)
            End If
        End If
        If Not oFineRow Is Nothing Then
            If oFineRow("JPeriodLimitID") = 1 Then
                If oFineRow("JEndDate") < Now.AddDays(-1).ToLongDateString Then oFineRow = Nothing
            End If
        End If
        Return oFineRow
    End Function
    '重电票据
    Public Function PSelectEleTicket(ByVal sCardCode As String, ByVal iSettlementID As Integer, ByVal iConnectSeconds As Integer) As DataRow
        Dim oFineRow As DataRow = Nothing
        RetDataSet = Nothing
        Dim sSelCon As String
        sCardCode = Replace(sCardCode, "'", "''")
        sSelCon = " where JCardCode ='" & sCardCode & "' and  JEndDate > '" & Now.AddDays(-1).ToLongDateString & _
                  "'  and JID not in (select JSaveCardID from (select * from tposcollectgrid union all select * from tposcollectgridhist) as VPosCollectGridHist where JSettlementID =" & iSettlementID & ")"
        RetDataSet = PSelectByFieldsNotTry("TEleTicket", " * ", sSelCon, iConnectSeconds)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                oFineRow = RetDataSet.Tables(0).Rows(0)
            End If
        End If
        Return oFineRow
    End Function
    ''' <summary>
    ''' Deletes team codes from any day but today by comparing dates as year*10000+month*100+day.
    ''' Month and day are below 100, so different days never give the same number. It returns True
    ''' only when the command succeeds.
    ''' </summary>
    Public Function PClearTeamCode() As Boolean
        Dim sSql As String
        Try
            sSql = "delete from TeamCode where (year(JBillDate)*10000 + month(JBillDate)*100 + day(JBillDate))<> " & _
                        (Now.Year * 10000 + Now.Month * 100 + Now.Day)
            If objAccess.PRunSqlCmd(sSql) Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the minimum price JMinInPrice of a goods, or 0 when none is found. With department
    ''' pricing off, the server query uses the department price row for this unit if the department
    ''' has any row for the goods, and otherwise falls back to TGoods. With department pricing on,
    ''' it reads the department row regardless of unit. Server exceptions are not caught here.
    ''' </summary>
    Public Function PSelectPOSGoodsLowestPrice(ByVal iGoodsID As Integer, ByVal iMulUnitdID As Integer, ByVal iDeptID As Integer, ByVal iConnectSeconds As Integer) As Decimal
        PSelectPOSGoodsLowestPrice = 0.0
        RetDataSet = Nothing
        Dim oGoodsRow() As DataRow

        Dim sSelCon As String
        If ClientPara.iUseDeptPrice = 0 Then '取基本价格
            sSelCon = "if exists (select * from tgoodsprice where jdeptid=" & iDeptID & " and jgoodsid=" & iGoodsID & ") "
            sSelCon = sSelCon & "select JMinInPrice from tgoodsprice where jdeptid=" & iDeptID & " and jgoodsid=" & iGoodsID & " and JMultiUnitID =" & iMulUnitdID & " else " & "select JMinInPrice from tgoods where jid= " & iGoodsID
        Else
            sSelCon = "select JMinInPrice from tgoodsprice where jdeptid=" & iDeptID & " and jgoodsid=" & iGoodsID

        End If
        RetDataSet = objTransBasic.PRunSelectCmd(sSelCon, iDALPara, False)
        If Not RetDataSet Is Nothing Then
            If RetDataSet.Tables(0).Rows.Count > 0 Then
                PSelectPOSGoodsLowestPrice = RetDataSet.Tables(0).Rows(0)("JMinInPrice")

            End If
        Else
            ' The cached fallback matches goods and unit in TGoodsPrice without a department
            ' filter, and goes to TGoods only when department pricing is off.
            sSelCon = "JGoodsID=" & iGoodsID & " and JMultiUnitID =" & iMulUnitdID
            oGoodsRow = ClientPara.oPosDataDS.Tables("TGoodsPrice").Select(sSelCon)
            If oGoodsRow.Length > 0 Then
                PSelectPOSGoodsLowestPrice = oGoodsRow(0)("JMinInPrice")
            End If
            If ClientPara.iUseDeptPrice = 0 Then
                If oGoodsRow.Length = 0 Then
                    sSelCon = " JID =" & iGoodsID
                    oGoodsRow = ClientPara.oPosDataDS.Tables("TGoods").Select(sSelCon)
                    If oGoodsRow.Length > 0 Then
                        PSelectPOSGoodsLowestPrice = oGoodsRow(0)("JMinInPrice")
                    End If
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Shows the wait cursor and a connecting status while the server query runs. The Finally block
    ''' restores the cursor and status even when the query fails, and a failure returns Nothing.
    ''' </summary>
    Public Function PSelectMemIntegral(ByVal sSeleCon As String) As DataSet
        Dim bHasError As Boolean
        Try
            Try
                bHasError = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ClientPara.sStatus = "正在连接到数据库......"
                RetDataSet = objTransPos.PGetMemberIntegralByClient(sSeleCon, iDALPara)
            Catch oExcept As Exception
                bHasError = True
                RetDataSet = Nothing
            End Try
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        Return RetDataSet
    End Function


    ''' <summary>
    ''' Uploads all pending card-sale bills and collect rows in one batch, passing Nothing for the
    ''' third DataSet, then deletes them locally by JID and JBillID in one transaction. Code -25228
    ''' shows message 60187 and kills the process, and exceptions return False.
    ''' </summary>
    Public Function PSaveCardSaleBill() As Boolean

        iRetID = -1
        Dim bRet As Boolean = False
        Dim strSqlCmds(2) As String
        Dim strIDs As String

        Try

            Dim oBillDS, oCollectGridDS As DataSet

            oBillDS = PSelectIntoDS("TSaveCardSaleBill", "*", "")
            oCollectGridDS = PSelectIntoDS("TSaveCardSaleCollGrid", "*", "")

            ' The collect table carries the V-prefixed name only for the batch call, like the
            ' shift and save uploads.
            oCollectGridDS.Tables(0).TableName = "VSaveCardSaleCollGrid"

            iRetID = objTransData.PBatchUpdatePOSBill(oBillDS, oCollectGridDS, Nothing, iDALPara)

            oCollectGridDS.Tables(0).TableName = "TSaveCardSaleCollGrid"

            Select Case iRetID
                Case Is >= 0
                    If oBillDS.Tables(0).Rows.Count > 0 Then
                        strIDs = objSystemLogic.PConDataColValToArray(oBillDS.Tables(0), "JID")
                        strSqlCmds(0) = "delete from TSaveCardSaleBill where JID in" & strIDs
                    End If
                    If oCollectGridDS.Tables(0).Rows.Count > 0 Then
                        strIDs = objSystemLogic.PConDataColValToArray(oCollectGridDS.Tables(0), "JBillID")
                        strSqlCmds(1) = "delete from TSaveCardSaleCollGrid where JBillID in" & strIDs
                    End If
                    bRet = objAccess.PRunSqlCmdByTrans(strSqlCmds)

                Case -25228
                    objMsg.PMsgIDFromXml(60187)
                    System.Diagnostics.Process.GetProcessesByName(ClientPara.sProcessName)(0).Kill()
            End Select

            Return bRet
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs any SQL text on the server with the same cursor and status handling as
    ''' PSelectMemIntegral. It returns Nothing on failure.
    ''' </summary>
    Public Function PRunSelectCmd(ByVal sSqlCreStr As String) As DataSet
        Try
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ClientPara.sStatus = "正在连接到数据库......"
                RetDataSet = PDecompressDataSet(objTransBasic.PRunSelectCmd(sSqlCreStr, iDALPara, True))
            Catch ex As Exception
                RetDataSet = Nothing
            End Try
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        Return RetDataSet
    End Function

End Class
