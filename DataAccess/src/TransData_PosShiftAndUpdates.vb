' Recalculates member points on POS bills and saves shift records, sales-person sets and two- or
' three-table master data, each inside one database transaction. Every public method first calls
' PBuildString with iDALPara and returns its negative result unchanged. It then opens
' objConnection, begins objTrans, runs its updates and commits. On any exception it rolls back,
' stores an error code in iDBID and returns that code, and it closes the connection in Finally.
' The shared fields sCmdText, iUpdateType and sCondition carry state into PUpdateByCmd and
' PUpdateByBuildCommand, so each is set immediately before the call that reads it. The private
' helpers copy the rows matching a filter into a schema clone, so one header and its lines can be
' saved at a time.
Imports SystemShare
Imports System.Data.SqlClient
Imports System.Drawing

Partial Public Class TransData : Inherits TransBasic : Implements SystemShare.ITransData

    ''' <summary>
    ''' Rewrites JIntegralType and JIntegral for every member bill of one month in two passes, first
    ''' TPOSBill/TPOSGrid and then the history tables. Each bill and its lines go through
    ''' PUpdateMemberIntegralToBill, and the results are written back. iYearMonth must be year times
    ''' 100 plus month, the same shape the SQL filter builds from JBillDate.
    ''' </summary>
    Public Function PReCalPOSIntegral(ByVal iYearMonth As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PReCalPOSIntegral
        Dim sCon As String = " where JCustomID >0 and (year(JBillDate) *100+month(JBillDate)) =" & iYearMonth
        Dim iResult As Integer = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        ' When MiddleLayerPara.bPOSBillAcc is set, this returns -25221 before any connection is
        ' opened.
        If MiddleLayerPara.bPOSBillAcc Then Return -25221
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            ' Both queries reuse sCon, so the loaded lines belong to exactly the bills selected
            ' here; each set is read once inside the transaction.
            Dim dsBill As DataSet = PSelectWithTrans("Select JID,JBillDate,JStockID,JCustomID,JIntegralType,JIntegral from TPOSBill " & sCon)
            Dim dsGrid As DataSet = PSelectWithTrans("Select JID,JBillID,JGoodsID,JMultiUnitID,JTransRate,JPriceAttID,JGridAmt,JIntegralType,JIntegral from TPOSGrid Where JBillID in (Select JID from TPOSBill " & sCon & ")")

            For Each objRow As DataRow In dsBill.Tables(0).Rows

                Dim dscomputeBill As New DataSet
                ' Merge into an empty DataSet creates a table holding only this bill's rows, so
                ' the point calculation sees one bill and its own lines.
                dscomputeBill.Merge(dsBill.Tables(0).Select("JID =" & objRow.Item("JID")))
                Dim dscomputeGrid As New DataSet
                dscomputeGrid.Merge(dsGrid.Tables(0).Select("JBillID =" & objRow.Item("JID")))
                Dim dsAccumulateGrid As DataSet = PSelectWithTrans("Select * from TPosCollectGrid where JBillID =" & objRow.Item("JID"))

                ' The values written below are read back from dscomputeBill and dscomputeGrid
                ' after this call.
                PUpdateMemberIntegralToBill(dscomputeBill, dscomputeGrid, dsAccumulateGrid)

                ' Only row 0 of the bill set is written, keyed by its JID.
                sCmdText = "update TPosBill set JIntegralType =" & dscomputeBill.Tables(0).Rows(0).Item("JIntegralType") & ", JIntegral =" & dscomputeBill.Tables(0).Rows(0).Item("JIntegral") & " where JID =" & dscomputeBill.Tables(0).Rows(0).Item("JID")
                Call PUpdateByCmd()
                sCmdText = ""
                For Each objRowGrid As DataRow In dscomputeGrid.Tables(0).Rows
                    ' All line updates are concatenated into one batch, separated by spaces, and
                    ' sent in a single PUpdateByCmd call.
                    sCmdText &= " Update TPosGrid set JIntegralType =" & objRowGrid.Item("JIntegralType") & ",JIntegral=" & objRowGrid.Item("JIntegral") & " where JID =" & objRowGrid.Item("JID")
                Next
                ' A bill with no lines leaves sCmdText empty, so no empty command is sent.
                If Not sCmdText = "" Then
                    Call PUpdateByCmd()
                End If
            Next

            ' History bills carry their own JID plus JBillID, and history lines link through
            ' JBillID. That is why the grid subquery and the lookups below use JBillID, while the
            ' bill update still uses JID.
            dsBill = PSelectWithTrans("Select JID,JBillID,JBillDate,JStockID,JCustomID,JIntegralType,JIntegral from TPOSBillHist " & sCon)
            dsGrid = PSelectWithTrans("Select JID,JBillID,JGoodsID,JMultiUnitID,JTransRate,JPriceAttID,JGridAmt,JIntegralType,JIntegral from TPOSGridHist Where JBillID in (Select JBillID from TPOSBillHist " & sCon & ")")

            For Each objRow As DataRow In dsBill.Tables(0).Rows

                Dim dscomputeBill As New DataSet
                dscomputeBill.Merge(dsBill.Tables(0).Select("JID =" & objRow.Item("JID")))
                Dim dscomputeGrid As New DataSet
                dscomputeGrid.Merge(dsGrid.Tables(0).Select("JBillID =" & objRow.Item("JBillID")))
                Dim dsAccumulateGrid As DataSet = PSelectWithTrans("Select * from TPosCollectGridHist where JBillID =" & objRow.Item("JBillID"))

                PUpdateMemberIntegralToBill(dscomputeBill, dscomputeGrid, dsAccumulateGrid)

                sCmdText = "update TPosBillHist set JIntegralType =" & dscomputeBill.Tables(0).Rows(0).Item("JIntegralType") & ", JIntegral =" & dscomputeBill.Tables(0).Rows(0).Item("JIntegral") & " where JID =" & dscomputeBill.Tables(0).Rows(0).Item("JID")
                Call PUpdateByCmd()
                sCmdText = ""
                For Each objRowGrid As DataRow In dscomputeGrid.Tables(0).Rows
                    sCmdText &= " Update TPosGridHist set JIntegralType =" & objRowGrid.Item("JIntegralType") & ",JIntegral=" & objRowGrid.Item("JIntegral") & " where JID =" & objRowGrid.Item("JID")
                Next
                If Not sCmdText = "" Then
                    Call PUpdateByCmd()
                End If
            Next

            ' Commit happens only after both passes, so a failure in the history pass also undoes
            ' the live-table recalculation.
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            ' Every failure returns -25021, and the exception text is passed to
            ' PSqlExceptionHandle.
            iDBID = -25021
            PReCalPOSIntegral = iDBID
            Call PSqlExceptionHandle(ex.ToString)
            Exit Function
        Finally
            objConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' 批量更新交班记录(包括单头)
    ''' </summary>
    ''' <param name="UpDataSet1">表头</param>
    ''' <param name="UpDataSet2">表体</param>
    Public Function PBatchUpdateShiftRecord(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PBatchUpdateShiftRecord
        ' The PBuildString result doubles as the return value, so a negative code is returned as
        ' is.
        PBatchUpdateShiftRecord = PBuildString(iDALPara)
        If PBatchUpdateShiftRecord < 0 Then
            Exit Function
        End If
        If MiddleLayerPara.bPOSBillAcc Then Return -25221
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            ' On success the result is whatever PUpPosShift returns, which is the last header save
            ' result.
            PBatchUpdateShiftRecord = PUpPosShift(UpDataSet1, UpDataSet2)
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25021
            PBatchUpdateShiftRecord = iDBID
            Call PSqlExceptionHandle(ex.ToString)
            Exit Function
        Finally
            objConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' For each shift header, a copy is saved as a new Added row with JID cleared. A type-1 card's
    ''' totals are then adjusted, and the header's lines and the card are saved. When UpDataSet1 is
    ''' Nothing nothing runs, and the default 0 is returned.
    ''' </summary>
    Private Function PUpPosShift(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet) As Integer
        If Not UpDataSet1 Is Nothing Then
            Dim objRow As DataRow
            Dim iid As Integer
            Dim UpDataSet As DataSet
            Dim UpDataSetHist As DataSet
            Dim dsCard As DataSet = Nothing
            For Each objRow In UpDataSet1.Tables(0).Rows
                iid = objRow.Item("JID")
                ' PSelectDSToAddRow builds fresh rows, so the copy is in Added state whatever the
                ' source row's state was.
                UpDataSet = PSelectDSToAddRow(UpDataSet1, "JID = " & iid, "")
                UpDataSet.Tables(0).Rows(0).Item("JID") = System.DBNull.Value
                PUpPosShift = PUpdateByBuildCommand(UpDataSet)
                If UpDataSet1.Tables(0).Columns.Contains("JCardType") Then
                    ' For card type 1, the shift's JFillTimes is added to JInQty and JBillAmt to
                    ' JInAmt, and then JEndAmt is recomputed. Example: JOpenAmt 100, JInAmt 50 and
                    ' JBillAmt 30 give JInAmt 80 and JEndAmt 180.
                    If objRow.Item("JCardtype") = 1 Then
                        dsCard = PSelectDS("TSaveCard", " where JID=" & objRow.Item("JSaveCardID"))
                        Dim objRowCard As DataRow
                        If Not dsCard Is Nothing Then
                            If dsCard.Tables(0).Rows.Count > 0 Then
                                objRowCard = dsCard.Tables(0).Rows(0)
                                objRowCard.Item("JInQty") = objRowCard.Item("JInQty") + objRow.Item("JFillTimes")
                                objRowCard.Item("JInAmt") = objRowCard.Item("JInAmt") + objRow.Item("JBillAmt")
                                objRowCard.Item("JEndAmt") = objRowCard.Item("JOpenAmt") + objRowCard.Item("JInAmt")
                            End If
                        End If
                    End If
                End If
                If Not UpDataSet2 Is Nothing Then
                    ' Lines are matched by JBillID against the header's JID, read before it was
                    ' cleared.
                    UpDataSetHist = PSelectDSToAddRow(UpDataSet2, "JBillID = " & iid, "")
                    Dim sTab As String = UpDataSetHist.Tables(0).TableName
                    ' Mid from position 2 drops the first character, "V" is prefixed and the
                    ' number 2 is appended as text, so a table named TAbc becomes VAbc2.
                    sTab = "V" & [Mid](sTab, 2, Len(sTab)) & 2
                    UpDataSetHist.Tables(0).TableName = sTab
                    PUpdateByBuildCommand(UpDataSetHist)
                End If
                ' The card changed above is saved after the header and lines, in the same
                ' transaction.
                If Not dsCard Is Nothing Then
                    PUpdateByBuildCommand(dsCard)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Saves each remaining header with its lines, then sends all deleted headers in one final
    ''' batch. The connection is opened before the Try, so an exception from Open or
    ''' BeginTransaction is not handled here.
    ''' </summary>
    Public Function PUpdatePerSalePer(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PUpdatePerSalePer
        Dim iResult As Integer
        iResult = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            Dim iID As Integer
            For Each objRow As DataRow In UpDataSet1.Tables(0).Rows
                ' Deleted rows are skipped here because their current values cannot be read; they
                ' are handled after the loop.
                If objRow.RowState <> DataRowState.Deleted Then
                    iID = objRow.Item("JID")
                    Dim UpDataSet As DataSet
                    ' Merge keeps each row's RowState, so Modified rows stay Modified, unlike the
                    ' Added copies that PSelectDSToAddRow makes.
                    UpDataSet = PSelectDsByOrderCon(UpDataSet1, "JID = " & iID, "")
                    If objRow.RowState = DataRowState.Added Then
                        UpDataSet.Tables(0).Rows(0).Item("JID") = System.DBNull.Value
                    End If
                    PUpdatePerSalePer = PUpdateByBuildCommand(UpDataSet)
                    Dim UpDataSetGrid As DataSet
                    ' Lines are selected with CurrentRows Or Deleted, so removed lines reach the
                    ' save along with added and changed ones.
                    UpDataSetGrid = PSelectDsByOrderConRowState(UpDataSet2, "JBillID = " & iID, "")
                    PUpdateByBuildCommand(UpDataSetGrid)
                End If
            Next
            ' Rows.Count counts deleted rows too, so this block runs whenever the header table has
            ' any row at all.
            If Not UpDataSet1 Is Nothing AndAlso UpDataSet1.Tables.Count > 0 AndAlso UpDataSet1.Tables(0).Rows.Count > 0 Then
                Dim UpDataSet As DataSet
                ' Only rows in Deleted state are picked, and merging them into the clone keeps
                ' that state.
                Dim rows() As DataRow = UpDataSet1.Tables(0).Select("", "", DataViewRowState.Deleted)
                UpDataSet = UpDataSet1.Clone
                UpDataSet.Merge(rows)

                ' iUpdateType and sCondition are shared fields read by PUpdateByBuildCommand. They
                ' stay at these values after this call.
                iUpdateType = 5
                sCondition = ""
                PUpdateByBuildCommand(UpDataSet)
            End If
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25021
            PUpdatePerSalePer = iDBID
            Call PSqlExceptionHandle(ex.ToString)
            Exit Function
        Finally
            objConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes the same value into the named column of every row of the first table, including
    ''' deleted rows would raise, so only non-deleted tables are expected.
    ''' </summary>
    Private Sub PFillDSColumnValue(ByRef oDataSet As DataSet, ByVal sColumnName As String, ByVal oColumnValue As Object)
        Dim i As Integer
        For i = 0 To oDataSet.Tables(0).Rows.Count - 1
            oDataSet.Tables(0).Rows(i).Item(sColumnName) = oColumnValue
        Next i
    End Sub
    ''' <summary>
    ''' Returns a schema clone holding the rows that match sCondition, sorted by sOrderField, with
    ''' their RowState kept; no match gives an empty table.
    ''' </summary>
    Private Function PSelectDsByOrderCon(ByVal oDataSet As DataSet, ByVal sCondition As String, ByVal sOrderField As String) As DataSet
        Dim rows() As DataRow = oDataSet.Tables(0).Select(sCondition, sOrderField)
        Dim UpDataSet As DataSet = oDataSet.Clone
        UpDataSet.Merge(rows)
        Return UpDataSet
    End Function
    ''' <summary>
    ''' Copies each matching row through ItemArray into a new row, so every copy is Added and
    ''' carries no original values.
    ''' </summary>
    Private Function PSelectDSToAddRow(ByVal oDataSet As DataSet, ByVal sCondition As String, ByVal sOrderField As String) As DataSet
        Dim objRow As DataRow
        Dim objtemRowT As DataRow
        Dim rows() As DataRow = oDataSet.Tables(0).Select(sCondition, sOrderField)
        Dim UpDataSet As DataSet = oDataSet.Clone
        For Each objRow In rows
            objtemRowT = UpDataSet.Tables(0).NewRow
            objtemRowT.ItemArray = objRow.ItemArray
            UpDataSet.Tables(0).Rows.Add(objtemRowT)

        Next objRow
        Return UpDataSet
    End Function
    ''' <summary>
    ''' Like PSelectDsByOrderCon, but deleted rows are included so their deletion can be saved.
    ''' </summary>
    Private Function PSelectDsByOrderConRowState(ByVal oDataSet As DataSet, ByVal sCondition As String, ByVal sOrderField As String) As DataSet
        Dim rows() As DataRow = oDataSet.Tables(0).Select(sCondition, sOrderField, DataViewRowState.CurrentRows Or DataViewRowState.Deleted)
        Dim UpDataSet As DataSet = oDataSet.Clone
        UpDataSet.Merge(rows)
        Return UpDataSet
    End Function
    ''更新两个表的方法
    Public Function PUpdate2(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PUpdate2

        ' Saves both DataSets first, then runs table-specific work based on the first table's
        ' name. TGoods gets the code check, the multi-unit update, the barcode check and the photo
        ' export; TUser gets desktop entries copied. Any Throw in these steps rolls back both
        ' saves. Failures return -25005 without calling PSqlExceptionHandle.
        Dim iResult As Integer
        iResult = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            PUpdate2 = PUpdateByBuildCommand(UpDataSet1)
            PUpdateByBuildCommand(UpDataSet2)

            If Not UpDataSet1 Is Nothing Then
                Dim sTableName As String = UpDataSet1.Tables(0).TableName
                Select Case sTableName
                    Case "TGoods"
                        ' The check runs after the save and inside the transaction, and a
                        ' duplicate throws so the catch undoes the save.
                        If PChkGoodsCodeUnique(UpDataSet1) = False Then
                            Throw New Exception("编码重复，数据存盘操作失败。")
                        End If
                        If UpDataSet2.Tables(0).TableName = "TMultiUnit" Then
                            PUpdateTAuxTMultiUnit(UpDataSet1.Tables(0).Rows(0).Item("JUnit"), UpDataSet2)
                        End If
                        ' Int(iVerID / 10) is 6 for iVerID 60 to 69; for example, 63 / 10 = 6.3
                        ' and Int gives 6.
                        If Int(iVerID / 10) = 6 Then
                            If iBarCodeMethodID = 1 Then
                                If UpDataSet2.Tables(0).TableName = "TAuxRelationManual" Then
                                    If Not PChkBarCodeAttToGoodsCode(UpDataSet2) Then
                                        Throw New Exception("编码重复，数据存盘操作失败。")
                                    End If
                                End If
                            End If
                        End If
                        PSaveShopPhoto(UpDataSet1)
                    Case "TUser"
                        ' A DBNull JID in row 0 marks a new user. The command inserts copies of
                        ' JUserID 1's TCustomDeskstop rows with JUserID set to iVID, limited to
                        ' functions that TUserFunc lists for iVID with operation 35010 or 35060.
                        If IsDBNull(UpDataSet1.Tables(0).Rows(0).Item("JID")) Then
                            sCmdText = "insert into TCustomDeskstop select JUserID=" & iVID & ",JCustomType,JFunctionID,JOrderID from TCustomDeskstop "
                            sCmdText &= " where JUserID=1 and JFunctionID in (select DISTINCT JFunctionID from TUserFunc Where JUserID =" & iVID & " and joperationid in (35010,35060))"
                            PUpdateByCmd()
                        End If
                End Select
            End If
            ' Called for every table name; PSetAccountIdentityID acts only when the first table is
            ' TAccount.
            PSetAccountIdentityID(UpDataSet1)
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25005
            PUpdate2 = iDBID
        Finally
            objConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Walks up the JParentID chain from row 0's parent until a parent ID is 0 or less or no row is
    ''' found, and stores the last JID reached in JAncestralID of row iVID. Example: parent 5, whose
    ''' parent is 2, whose parent is 0, gives 2; a row whose own JParentID is 0 stores iVID.
    ''' </summary>
    Private Sub PSetAccountIdentityID(ByVal UpDataSet1 As DataSet)
        Dim iTopAccountID As Integer = 0 '顶层科目ID
        Dim iParentID As Integer = 0 '父科目ID
        If Not UpDataSet1 Is Nothing Then

            If UpDataSet1.Tables(0).TableName = "TAccount" Then
                iParentID = UpDataSet1.Tables(0).Rows(0).Item("JParentID")
                iTopAccountID = iVID
                Do While iParentID > 0
                    Dim ds As DataSet = PSelectWithTrans("Select JID,JParentID From TAccount Where JID =" & iParentID)
                    If ds.Tables(0).Rows.Count > 0 Then
                        iParentID = ds.Tables(0).Rows(0).Item("JParentID")
                        iTopAccountID = ds.Tables(0).Rows(0).Item("JID")
                    Else
                        Exit Do
                    End If
                Loop
                sCmdText = "Update TAccount Set JAncestralID =" & iTopAccountID & " Where JID =" & iVID
                PUpdateByCmd()
            End If
        End If
    End Sub
    ''更新三个表的方法
    Public Function PUpdate3(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PUpdate3
        ' Same pattern as PUpdate2, but the TGoods checks run after the first set is saved and
        ' before sets 2 and 3 are saved. The multi-unit update uses set 2 when its table is
        ' TMultiUnit, and otherwise set 3. Failures return -25005.
        Dim iResult As Integer
        iResult = PBuildString(iDALPara)
        If iResult < 0 Then Return iResult
        objConnection.Open()
        objTrans = objConnection.BeginTransaction()
        Try
            PUpdate3 = PUpdateByBuildCommand(UpDataSet1)
            If Not UpDataSet1 Is Nothing Then
                Dim sTableName As String = UpDataSet1.Tables(0).TableName
                Select Case sTableName
                    Case "TGoods"
                        If PChkGoodsCodeUnique(UpDataSet1) = False Then
                            Throw New Exception("编码重复，数据存盘操作失败。")
                        End If
                        If (Not UpDataSet2 Is Nothing AndAlso UpDataSet2.Tables(0).TableName = "TMultiUnit") Then
                            PUpdateTAuxTMultiUnit(UpDataSet1.Tables(0).Rows(0).Item("JUnit"), UpDataSet2)
                        ElseIf (Not UpDataSet3 Is Nothing AndAlso UpDataSet3.Tables(0).TableName = "TMultiUnit") Then
                            PUpdateTAuxTMultiUnit(UpDataSet1.Tables(0).Rows(0).Item("JUnit"), UpDataSet3)
                        End If
                        If Int(iVerID / 10) = 6 Then
                            If iBarCodeMethodID = 1 Then
                                If UpDataSet2.Tables(0).TableName = "TAuxRelationManual" Then
                                    If Not PChkBarCodeAttToGoodsCode(UpDataSet2) Then
                                        Throw New Exception("编码重复，数据存盘操作失败。")
                                    End If
                                End If
                            End If
                        End If
                        PSaveShopPhoto(UpDataSet1)
                End Select
            End If
            PUpdateByBuildCommand(UpDataSet2)
            PUpdateByBuildCommand(UpDataSet3)

            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25005
            PUpdate3 = iDBID
        Finally
            objConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' 保存门店公司中的门店图片
    ''' </summary>
    ''' <param name="oDS"></param>
    ''' <remarks></remarks>
    Private Sub PSaveShopPhoto(ByVal oDS As DataSet)
        ' Exports each goods photo as a full image at JImagesPath\iVID.jpg and a thumbnail at
        ' JImagesPath\small\iVID.jpg. This runs only when TCompanyInfo row 0 has a non-zero
        ' JImagesUpload. Every row uses the same iVID-based file names, so a later row overwrites
        ' an earlier one's files.
        If oDS.Tables(0).TableName <> "TGoods" Then Exit Sub
        If oDS.Tables(0).Columns.Contains("jphoto") = False Then Exit Sub

        Dim dsCompanyInfo As New DataSet
        dsCompanyInfo = PSelectDS("TCompanyInfo", "")
        If dsCompanyInfo.Tables(0).Rows(0).Item("JImagesUpload") = 0 Then Exit Sub

        ' Select() with no arguments returns the current non-deleted rows, and it is called again
        ' on each iteration.
        For i As Integer = 0 To oDS.Tables(0).Select().Length - 1
            Dim row As DataRow = oDS.Tables(0).Select()(i)
            If row.Item("jphoto") Is DBNull.Value Then Continue For
            Dim stream As New IO.MemoryStream
            Dim Origimage As Image = Nothing
            Dim oarray As Array
            oarray = row.Item("jphoto")
            ' The byte array is copied into the stream, and the position is reset so FromStream
            ' reads from the first byte.
            stream.Write(oarray, 0, oarray.Length)
            stream.Position = 0

            Origimage = System.Drawing.Image.FromStream(stream)
            Dim smallImgage As Image = Origimage
            Dim tempImage As Image = Nothing
            Dim Height As Integer = 0
            Dim Width As Integer = 0
            Dim Path As String
            Try
                Height = smallImgage.Height
                Width = smallImgage.Width
                Dim callb As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf callback)
                Path = dsCompanyInfo.Tables(0).Rows(0).Item("JImagesPath") + "\" + iVID.ToString + ".jpg"
                smallImgage.Save(Path)

                ' The longer side is scaled to 150 and the shorter side proportionally. For
                ' example, 600x300 gives Height 150/(600/300)=75, so 150x75, and 200x400 gives
                ' 75x150. Images of 150 or less on both sides are saved unchanged as the small
                ' copy.
                If smallImgage.Width > 150 OrElse smallImgage.Height > 150 Then
                    '是否为长方形
                    If smallImgage.Width > smallImgage.Height Then
                        Height = 150 / (smallImgage.Width / smallImgage.Height)
                        tempImage = smallImgage.GetThumbnailImage(150, Height, callb, IntPtr.Zero)
                        smallImgage = tempImage
                    Else
                        Width = 150 / (smallImgage.Height / smallImgage.Width)
                        tempImage = smallImgage.GetThumbnailImage(Width, 150, callb, IntPtr.Zero)
                        smallImgage = tempImage
                    End If
                End If
                Path = dsCompanyInfo.Tables(0).Rows(0).Item("JImagesPath") + "\small\" + iVID.ToString + ".jpg"
                smallImgage.Save(Path)
            Catch ex As Exception
            Finally
                ' Any exception from the save steps is swallowed, so that row simply gets no file
                ' and the loop continues; the images and stream are released either way.
                If tempImage IsNot Nothing Then tempImage.Dispose()
                Origimage.Dispose()
                stream.Close()
            End Try

        Next
    End Sub
    'JPG缩略图生成要求，必须含有这个方法，c# 开发的时候要求传递的参数必须是 System.Drawing.Image.GetThumbnailImageAbort;
    '这个是.net 处理 JPG的时候需要的一个回掉函数，用来取消GetThumbnailImage方法产生的进度
    Private Function callback() As Boolean
        ' Always returning False means thumbnail generation is never aborted; GetThumbnailImage
        ' requires this delegate.
        Return False
    End Function

End Class
