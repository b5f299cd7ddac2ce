' Checks barcodes and goods codes for uniqueness before goods, multi-unit and manual
' auxiliary-code rows are saved, and fills in default per-department rows for user functions, bill
' numbers and yearly account bill numbers. It also marks a user's unread messages as read and
' removes goods that a department may not use from a product list. The methods share the partial
' class's fields: objConnection, objDataAdapter, objRow, sVTableName, sCondition, iVID and the
' version, barcode-method, color-size and year settings. The Fill-based methods must set
' sVTableName and sCondition before calling PBuildCommand, because the adapter's query is built
' from them. The private checks query through PSelectWithTrans or PSelectDS and never open the
' connection themselves.
Imports SystemShare


Partial Public Class TransData
    Inherits TransBasic
    Implements ITransData
#Region "private Function"
    ''' <summary>
    ''' Returns a three element array that stays empty when there is no clash or when PBuildString
    ''' fails; an exception during the checks is passed on. sErr(0) is 60754 for a clash in TMultiUnit and 60755
    ''' for a clash in TGoods, and sErr(1) holds the goods code that already uses the barcode.
    ''' </summary>
    Public Function PChkGoodsCodeMultiUnique(ByVal myGoodsDS As DataSet, ByVal myMultiDS As DataSet, ByVal iDALPara() As Integer) As String() Implements SystemShare.ITransData.PChkGoodsCodeMultiUnique
        ' VB array bounds are inclusive, so this gives three slots; only indexes 0 and 1 are ever
        ' written, and the integer codes are stored as their string text.
        Dim sErr(2) As String
        Dim ds As DataSet
        Dim dsGoodsNo As DataSet
        Dim drArr() As DataRow
        Dim sbarcode As String
        Dim i As Integer, j As Integer
        Dim Ex As Exception

        ' Returning here happens before the connection is opened, so the Finally block that closes
        ' it is never entered.
        If PBuildString(iDALPara) < 0 Then Return sErr
        objConnection.Open()
        Try
            If Not myGoodsDS Is Nothing Then
                ' Select with no filter returns every row, but only the first goods row is checked
                ' below.
                drArr = myGoodsDS.Tables(0).Select
                If drArr.Length > 0 Then
                    ' Appending "" turns a DBNull barcode into an empty string, so rows without a
                    ' barcode are skipped instead of throwing.
                    sbarcode = drArr(0)("JBarCode") & ""
                    If Not sbarcode = String.Empty Then
                        ' A null JID means the goods row is new, so any stored use of the barcode
                        ' counts as a clash; for a saved row the queries below exclude the row's
                        ' own records.
                        If IsDBNull(drArr(0)("JID")) Then
                            ' TMultiUnit is checked before TGoods and the first match returns. For
                            ' example, if barcode 123 is found in TMultiUnit with JGoodsID 5, the
                            ' code of goods 5 is read and the result is 60754 plus that code.
                            ds = PSelectWithTrans("select JGoodsID from TMultiUnit Where JBarCode ='" + sbarcode.Replace("'", "''") + "'")
                            If ds.Tables(0).Rows.Count > 0 Then
                                ' Rows(0) assumes the owning goods row exists; if it does not, the
                                ' exception is rethrown after the connection closes.
                                dsGoodsNo = PSelectWithConNoTrans("select JGoodsCode from TGoods where JID=" & ds.Tables(0).Rows(0).Item("JGoodsID"))
                                sErr(0) = 60754
                                sErr(1) = dsGoodsNo.Tables(0).Rows(0).Item("JGoodsCode")
                                Return sErr
                            Else
                                ds = PSelectWithTrans("select JGoodsCode from TGoods where JBarCode='" + sbarcode.Replace("'", "''") + "'")
                                If ds.Tables(0).Rows.Count > 0 Then
                                    sErr(0) = 60755
                                    sErr(1) = ds.Tables(0).Rows(0).Item("JGoodsCode")
                                    Return sErr
                                End If
                            End If
                        Else
                            ' Multi-unit rows that belong to this same goods are excluded, so the
                            ' goods' own units do not count as a clash with its main barcode.
                            ds = PSelectWithConNoTrans("Select JGoodsID from TMultiUnit where JBarCode='" + sbarcode.Replace("'", "''") + "'and JGoodsID<>" & Convert.ToInt64(drArr(0)("JID")))
                            If ds.Tables(0).Rows.Count > 0 Then
                                dsGoodsNo = PSelectWithConNoTrans("select JGoodsCode from TGoods where JID=" & ds.Tables(0).Rows(0).Item("JGoodsID"))
                                sErr(0) = 60754
                                sErr(1) = dsGoodsNo.Tables(0).Rows(0).Item("JGoodsCode")
                                Return sErr
                            Else
                                ' Compares against every other goods row; the row itself is
                                ' excluded by its JID.
                                ds = PSelectWithConNoTrans("Select JGoodsCode from TGoods where JBarCode='" + sbarcode.Replace("'", "''") + "'and JID <>" & Convert.ToInt64(drArr(0)("JID")))
                                If ds.Tables(0).Rows.Count > 0 Then
                                    sErr(0) = 60755
                                    sErr(1) = ds.Tables(0).Rows(0).Item("JGoodsCode")
                                    Return sErr
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Each unit row is checked in order, and the first clash found ends the whole method.
            ' A clash in the goods check above means these rows are never examined.
            If Not myMultiDS Is Nothing Then
                drArr = myMultiDS.Tables(0).Select
                If drArr.Length > 0 Then
                    For i = 0 To drArr.Length - 1
                        sbarcode = drArr(i)("JBarCode") & ""
                        If Not sbarcode = String.Empty Then
                            If IsDBNull(drArr(i)("JID")) Then
                                ds = PSelectWithTrans("select JGoodsID from TMultiUnit Where JBarCode ='" + sbarcode.Replace("'", "''") + "'")
                                If ds.Tables(0).Rows.Count > 0 Then
                                    dsGoodsNo = PSelectWithConNoTrans("select JGoodsCode from TGoods where JID=" & ds.Tables(0).Rows(0).Item("JGoodsID"))
                                    sErr(0) = 60754
                                    sErr(1) = dsGoodsNo.Tables(0).Rows(0).Item("JGoodsCode")
                                    Return sErr
                                Else
                                    ds = PSelectWithTrans("select JGoodsCode from TGoods where JBarCode='" + sbarcode.Replace("'", "''") + "'")
                                    If ds.Tables(0).Rows.Count > 0 Then
                                        sErr(0) = 60755
                                        sErr(1) = ds.Tables(0).Rows(0).Item("JGoodsCode")
                                        Return sErr
                                    End If
                                End If
                            Else
                                ' For a saved unit row only that unit's own record is excluded, so
                                ' another unit of the same goods with the barcode still counts as
                                ' a clash.
                                ds = PSelectWithConNoTrans("Select JGoodsID from TMultiUnit where JBarCode='" + sbarcode.Replace("'", "''") + "'and JID<>" & Convert.ToInt64(drArr(i)("JID")))
                                If ds.Tables(0).Rows.Count > 0 Then
                                    dsGoodsNo = PSelectWithConNoTrans("select JGoodsCode from TGoods where JID=" & ds.Tables(0).Rows(0).Item("JGoodsID"))
                                    sErr(0) = 60754
                                    sErr(1) = dsGoodsNo.Tables(0).Rows(0).Item("JGoodsCode")
                                    Return sErr
                                Else
                                    ' Excludes the goods that owns this unit, so a unit may share
                                    ' its barcode with its own goods row.
                                    ds = PSelectWithConNoTrans("Select JGoodsCode from TGoods where JBarCode='" + sbarcode.Replace("'", "''") + "'and JID<>" & Convert.ToInt64(drArr(i)("JGoodsID")))
                                    If ds.Tables(0).Rows.Count > 0 Then
                                        sErr(0) = 60755
                                        sErr(1) = ds.Tables(0).Rows(0).Item("JGoodsCode")
                                        Return sErr
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If

        Catch Ex
            ' Throw without an argument rethrows the original exception with its stack trace. The
            ' Finally block closes the connection on every path out of the Try, including the
            ' early Returns.
            Throw
        Finally
            objConnection.Close()

        End Try
        ' Reached only when no clash was found, so every slot is still Nothing.
        Return sErr
    End Function
    ''' <summary>
    ''' Returns False when the first TGoods row's goods code or barcode collides; any other table
    ''' name, a Nothing DataSet or a version outside the 6x range leaves True. For example, iVerID
    ''' 63 gives Int(6.3) = 6, so the checks run, while 70 gives 7 and skips them. A DBNull code
    ''' cannot be converted to String and throws.
    ''' </summary>
    Private Function PChkGoodsCodeUnique(ByVal myDS As DataSet) As Boolean
        Dim ds As DataSet
        Dim sGoodsCode As String
        Dim bReturnValue As Boolean = True
        Dim dVersion1, dVersion2 As Double

        If Not myDS Is Nothing Then
            If myDS.Tables(0).TableName = "TGoods" Then
                sGoodsCode = ""

                sGoodsCode = myDS.Tables(0).Rows(0).Item("JGoodsCode")
                If Not sGoodsCode = "" Then
                    dVersion1 = Int(iVerID / 10)
                    If dVersion1 = 6 Then
                        ' The goods code must not equal any stored barcode, and it must not look
                        ' like a generated or manual auxiliary code. iBarCodeMethodID 0 selects
                        ' the color-size split; any other value selects the manual table.
                        ds = PSelectWithTrans("select JID from TGoods Where JBarCode ='" + sGoodsCode.Replace("'", "''") + "'")
                        If ds.Tables(0).Rows.Count > 0 Then
                            bReturnValue = False
                            ' Exit Function returns the current bReturnValue, which is False here,
                            ' so the barcode checks are skipped.
                            Exit Function
                        Else
                            If iBarCodeMethodID = 0 Then
                                bReturnValue = PChkCodeRepeatByColorSize(sGoodsCode)
                            Else
                                bReturnValue = PChkCodeRepeatByColorSizeInput(sGoodsCode)
                            End If
                            ' When the goods-code checks pass, the barcode checks below still run,
                            ' and their result replaces this one.
                            If Not bReturnValue Then
                                Exit Function
                            End If
                        End If
                    End If
                End If


                ' The barcode must not equal any goods code. One stored row with the same barcode
                ' is tolerated, so a goods row that is already saved does not fail against itself;
                ' two or more matches fail.
                sGoodsCode = myDS.Tables(0).Rows(0).Item("JBarCode")
                If Not sGoodsCode = "" Then
                    dVersion2 = Int(iVerID / 10)
                    If dVersion2 = 6 Then
                        ds = PSelectWithTrans("select JID from TGoods Where JGoodsCode ='" + sGoodsCode.Replace("'", "''") + "'")
                        If ds.Tables(0).Rows.Count > 0 Then
                            bReturnValue = False
                        Else
                            ds = PSelectWithTrans("select JID from TGoods Where JBarCode ='" + sGoodsCode.Replace("'", "''") + "'")
                            If ds.Tables(0).Rows.Count > 1 Then
                                bReturnValue = False
                            Else
                                If iBarCodeMethodID = 0 Then
                                    bReturnValue = PChkCodeRepeatByColorSize(sGoodsCode)
                                Else
                                    bReturnValue = PChkCodeRepeatByColorSizeInput(sGoodsCode)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Splits the code into a goods number followed by a color part of iColorID characters and a
    ''' size part of iSizeID characters. For example, with 2 and 3, "AB12RD040" gives goods "AB12",
    ''' color "RD" and size "040". It returns False when that goods exists and the parts are valid
    ''' attribute codes of its classes.
    ''' </summary>
    Private Function PChkCodeRepeatByColorSize(ByVal sGoodsCode As String) As Boolean
        Dim bReturnValue As Boolean = True ' True 唯一，可以添加

        Dim iColSize As Integer = iColorID + iSizeID
        Dim iClassID1 As Integer
        Dim sGoodsNo As String
        Dim sColorID As String
        ' The all-zero color and size strings stand for a missing attribute when the goods has
        ' only one auxiliary class; iColorID 2 gives "00".
        Dim sBlankColor As String = StrDup(iColorID, "0")
        Dim sSearchStr As String
        Dim sSizeID As String
        Dim sBlankSize As String = StrDup(iSizeID, "0")
        Dim sOutPutName As String
        Dim ds1, dsG As DataSet
        Dim tmpDR As DataRow
        Dim sTmpStr, sTmpColor, sTmpSize As String
        Dim iLen, iAuxClassID1, iAuxClassID2 As Integer

        sTmpStr = Trim(sGoodsCode)
        iLen = sTmpStr.Length
        ' A code no longer than the color and size parts together cannot contain a goods number,
        ' so it is accepted.
        If iLen <= iColSize Then
            bReturnValue = True
        Else
            sGoodsNo = Left(sTmpStr, iLen - iColSize)
            sTmpColor = Mid(sTmpStr, iLen - iColSize + 1, iColorID)
            sTmpSize = Right(sTmpStr, iSizeID)

            ' Only goods that have at least one auxiliary class can produce color-size codes, so
            ' only those are looked up.
            sSearchStr = " Where JGoodsCode = '" + sGoodsNo.Replace("'", "''") + "' and (JAuxClassID1 > 0 or JAuxClassID2 > 0)"
            dsG = PSelectDS("TGoods", sSearchStr)
            If dsG.Tables(0).Rows.Count > 0 Then
                tmpDR = dsG.Tables(0).Rows(0)
                iAuxClassID1 = tmpDR.Item("JAuxClassID1")
                iAuxClassID2 = tmpDR.Item("JAuxClassID2")
                ' With both classes set, the color and the size must each be a valid attribute of
                ' their own class for the code to count as a repeat.
                If iAuxClassID1 > 0 And iAuxClassID2 > 0 Then

                    sSearchStr = " Where JAuxAttCode = '" + sTmpColor.Replace("'", "''") + "' and JClassID = " & iAuxClassID1
                    ds1 = PSelectDS("VAuxRelation", sSearchStr)

                    sSearchStr = " Where JAuxAttCode = '" + sTmpSize.Replace("'", "''") + "' and JClassID = " & iAuxClassID2
                    dsG = PSelectDS("VAuxRelation", sSearchStr)

                    If ds1.Tables(0).Rows.Count > 0 And dsG.Tables(0).Rows.Count > 0 Then
                        ' The returned codes are compared again in VB, so a row the database
                        ' matched under its own comparison rules only counts if the strings are
                        ' also equal under VB comparison.
                        If ds1.Tables(0).Rows(0).Item("JAuxAttCode") = sTmpColor And dsG.Tables(0).Rows(0).Item("JAuxAttCode") = sTmpSize Then
                            bReturnValue = False
                            Exit Function
                        End If
                    End If
                End If

                ' With only a color class, the size part must be all zeros. For example, iSizeID 3
                ' needs "000".
                If iAuxClassID1 > 0 And iAuxClassID2 = 0 Then
                    sSearchStr = " Where JAuxAttCode = '" + sTmpColor.Replace("'", "''") + "' and JClassID = " & iAuxClassID1
                    ds1 = PSelectDS("VAuxRelation", sSearchStr)
                    If ds1.Tables(0).Rows.Count > 0 Then
                        If ds1.Tables(0).Rows(0).Item("JAuxAttCode") = sTmpColor And sTmpSize = sBlankSize Then
                            bReturnValue = False
                            Exit Function
                        End If
                    End If
                End If
                ' With only a size class, the color part must be all zeros.
                If iAuxClassID2 > 0 And iAuxClassID1 = 0 Then
                    sSearchStr = " Where JAuxAttCode = '" + sTmpSize.Replace("'", "''") + "' and JClassID = " & iAuxClassID2
                    ds1 = PSelectDS("VAuxRelation", sSearchStr)
                    If ds1.Tables(0).Rows.Count > 0 Then
                        If ds1.Tables(0).Rows(0).Item("JAuxAttCode") = sTmpSize And sTmpColor = sBlankColor Then
                            bReturnValue = False
                        Else
                        End If
                    Else
                    End If
                Else
                End If
            Else
            End If
        End If
        Return bReturnValue
    End Function
    ''' <summary>
    ''' In the manual barcode method, any TAuxRelationManual row with this exact JAuxCode makes the
    ''' code a repeat. A Nothing result leaves True.
    ''' </summary>
    Private Function PChkCodeRepeatByColorSizeInput(ByVal sGoodsCode As String) As Boolean
        Dim bReturnValue As Boolean = True ' True 唯一，可以添加
        Dim sGoodsNo As String
        Dim ds1 As DataSet
        Dim sTmpStr As String
        Dim sSearchStr As String

        sTmpStr = Trim(sGoodsCode)

        sSearchStr = " Where JAuxCode = '" + Replace(sGoodsCode, "'", "''") + "'"
        ds1 = PSelectDS("TAuxRelationManual", sSearchStr)
        If Not ds1 Is Nothing Then
            If ds1.Tables(0).Rows.Count > 0 Then
                bReturnValue = False
            End If
        End If
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Fails when any JAuxCode in the incoming manual auxiliary rows equals a stored goods code or
    ''' barcode. The column values are read into a single string, and an empty string skips both
    ''' queries and returns True.
    ''' </summary>
    Private Function PChkBarCodeAttToGoodsCode(ByVal myDS As DataSet) As Boolean
        Dim ds As DataSet
        Dim sGoodsCode As String
        Dim bReturnValue As Boolean = True

        If Not myDS Is Nothing Then
            If myDS.Tables(0).TableName = "TAuxRelationManual" Then
                sGoodsCode = ""

                sGoodsCode = oSystemLogic.PSetStrDataColValToArray(myDS.Tables(0), "JAuxCode")
                If Not sGoodsCode = "" Then
                    ' The string is appended directly after "in" with no space, so the query only
                    ' works when it begins with the opening parenthesis of a value list.
                    ds = PSelectWithTrans("select JID from TGoods Where JGoodsCode in" + sGoodsCode)
                    If ds.Tables(0).Rows.Count > 0 Then
                        bReturnValue = False
                    Else
                        ds = PSelectWithTrans("select JID from TGoods Where JBarCode in" + sGoodsCode)
                        If ds.Tables(0).Rows.Count > 0 Then
                            bReturnValue = False
                        Else
                        End If
                    End If
                Else
                End If
            Else
            End If
        Else
        End If
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Does the same check as the manual auxiliary-code check, but for the barcodes of incoming
    ''' TMultiUnit rows. Any match against a stored goods code or barcode returns False.
    ''' </summary>
    Private Function PChkMulteUnitBarCodeUnique(ByVal myDS As DataSet) As Boolean
        Dim ds As DataSet
        Dim sGoodsCode As String
        Dim bReturnValue As Boolean = True

        If Not myDS Is Nothing Then
            If myDS.Tables(0).TableName = "TMultiUnit" Then
                sGoodsCode = ""

                sGoodsCode = oSystemLogic.PSetStrDataColValToArray(myDS.Tables(0), "JBarCode")
                If Not sGoodsCode = "" Then
                    ds = PSelectWithTrans("select JID from TGoods Where JGoodsCode in" + sGoodsCode)
                    If ds.Tables(0).Rows.Count > 0 Then
                        bReturnValue = False
                    Else
                        ds = PSelectWithTrans("select JID from TGoods Where JBarCode in" + sGoodsCode)
                        If ds.Tables(0).Rows.Count > 0 Then
                            bReturnValue = False
                        Else
                        End If
                    End If
                Else
                End If
            Else
            End If
        Else
        End If
        Return bReturnValue
    End Function
    ''' <summary>
    ''' sVTableName is not set here, so the caller must set it first. A row for user 1 and
    ''' department iVID is inserted only when none exists, so repeated calls do not duplicate it.
    ''' </summary>
    Private Sub PUpdateDeptUserFunc()
        Dim myDS As New DataSet

        ' sCondition becomes the WHERE clause of the adapter command that PBuildCommand builds.
        sCondition = " Where JUserID =1 and JDeptID = " & iVID
        PBuildCommand(True)
        objDataAdapter.Fill(myDS, sVTableName)
        If myDS.Tables(0).Rows.Count = 0 Then
            objRow = oSystemLogic.PInsertRows(myDS)
            objRow("JDeptID") = iVID
            objRow("JUserID") = 1 ' Admin

            Me.PUpdateByBuildCommand(myDS)
        End If

    End Sub
    ''' <summary>
    ''' Runs only when department iVID has no TBillNumber rows. It then loads every TBillInfo row
    ''' and hands that DataSet to PUpdateByBuildCommand.
    ''' </summary>
    Private Sub PUpdateDeptBillNum()
        Dim oBillInfoDS As DataSet
        Dim myDS As New DataSet
        'Inser 所有Bill类别with Dept else do nothing
        sVTableName = "TBillNumber"
        sCondition = " Where JDeptID =" & iVID
        PBuildCommand(True)
        objDataAdapter.Fill(myDS, sVTableName)
        If myDS.Tables(0).Rows.Count = 0 Then
            oBillInfoDS = New DataSet
            ' sVTableName and sCondition stay set to TBillInfo and an empty condition after this
            ' method, which affects the next PBuildCommand call.
            sVTableName = "TBillInfo"
            sCondition = ""
            PBuildCommand(True)
            objDataAdapter.Fill(oBillInfoDS, sVTableName)
            PUpdateByBuildCommand(oBillInfoDS)
        End If
    End Sub
    ''' <summary>
    ''' A Nothing table does nothing. Otherwise a copy is saved, so the caller's table is not
    ''' changed.
    ''' </summary>
    Private Sub PUpdateDeptPara(ByVal UpTable As DataTable, ByVal iDepID As Integer)
        Dim NewTable As DataTable
        Dim UpDS As DataSet
        Dim UpDR As DataRow

        If UpTable Is Nothing Then
        Else
            ' A DataTable can belong to only one DataSet, and adding the caller's own table would
            ' throw if it already has one, so the copy is added instead.
            NewTable = UpTable.Copy
            UpDS = New DataSet
            UpDS.Tables.Add(NewTable)

            For Each UpDR In UpDS.Tables(0).Rows
                ' Only rows with no department receive iDepID; rows that already have a department
                ' keep it.
                If UpDR("JDeptID") Is DBNull.Value Then
                    UpDR("JDeptID") = iDepID
                End If
            Next
            Me.PUpdateByBuildCommand(UpDS)
        End If
    End Sub
    ''' <summary>
    ''' For each department with JDeptType above 0 and each TAccBillClass, adds month rows when that
    ''' department and class pair has no TAccBillNumber rows. It adds rows for months 1 to 12 of
    ''' iCurrYear and of the next year, so each missing pair gets 24 rows. For example, 3
    ''' departments with 2 missing classes each give 144 rows.
    ''' </summary>
    Private Sub PUpdateDeptAccBillNum()
        Dim i As Integer
        Dim BillDR As DataRow
        Dim DeptDR As DataRow
        Dim UpDS As DataSet
        Dim AccBillNumDS As DataSet
        Dim GroupDS As DataSet
        Dim BillInfoDS As DataSet
        Dim SelDR() As DataRow
        Dim BillDRS() As DataRow

        ' The sysobjects catalog lookup makes the method exit quietly when the TAccBillNumber
        ' table does not exist.
        AccBillNumDS = Me.PSelectWithTrans("select * from sysobjects where name='TAccBillNumber'")
        If AccBillNumDS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        GroupDS = Me.PSelectWithTrans("select JDeptID,JBillInfoID from TAccBillNumber Group By JDeptID,JBillInfoID")
        BillInfoDS = Me.PSelectWithTrans("select JID from TAccBillClass")
        UpDS = Me.PSelectWithTrans("select JID from TDepartment Where JDeptType >0")
        ' top 0 returns no rows but does return the table's schema, so new rows can be built with
        ' the right columns.
        AccBillNumDS = Me.PSelectWithTrans("select top 0 * from TAccBillNumber")

        For Each DeptDR In UpDS.Tables(0).Rows
            For Each BillDR In BillInfoDS.Tables(0).Rows
                SelDR = GroupDS.Tables(0).Select("JDeptID =" & DeptDR("JID") & " and JBillInfoID =" & BillDR("JID"))
                If SelDR.Length = 0 Then
                    ' Also looks at rows added earlier in this run, so the same pair is never
                    ' added twice.
                    BillDRS = AccBillNumDS.Tables(0).Select("JDeptID =" & DeptDR("JID") & " and JBillInfoID =" & BillDR("JID"))
                    If BillDRS.Length = 0 Then
                        For i = 1 To 12
                            objRow = oSystemLogic.PInsertRows(AccBillNumDS)
                            objRow("JDeptID") = DeptDR("JID")
                            objRow("JBillInfoID") = BillDR("JID")
                            objRow("JBillLastNO") = 0
                            objRow("JMonthNO") = i
                            objRow("JYear") = iCurrYear

                            objRow = oSystemLogic.PInsertRows(AccBillNumDS)
                            objRow("JDeptID") = DeptDR("JID")
                            objRow("JBillInfoID") = BillDR("JID")
                            objRow("JBillLastNO") = 0
                            objRow("JMonthNO") = i
                            objRow("JYear") = iCurrYear + 1
                        Next
                    End If
                End If
            Next
        Next
        If AccBillNumDS.Tables(0).Rows.Count > 0 Then
            iUpdateType = 9
            ' The query result is renamed so that PUpdateByBuildCommand works against
            ' TAccBillNumber.
            AccBillNumDS.Tables(0).TableName = "TAccBillNumber"
            Me.PUpdateByBuildCommand(AccBillNumDS)
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Loads the user's messages whose JReadID is 0, sets each to 1 and saves them, then returns
    ''' the same DataSet. The caller therefore receives the messages already marked as read.
    ''' </summary>
    Public Function PClientChkMsg(ByVal iDALPara() As Integer, ByVal iUserID As Integer) As DataSet Implements SystemShare.ITransData.PClientChkMsg
        Dim ChkDS As DataSet
        Dim ChkDR As DataRow

        ChkDS = PSelectIntoDataset1("TInformText", " Where JReadID =0 and JUserID = " & iUserID, iDALPara, False)
        ' A failed load returns Nothing, and nothing is updated.
        If ChkDS Is Nothing Then
            Return ChkDS
        End If
        If ChkDS.Tables(0).Rows.Count > 0 Then
            For Each ChkDR In ChkDS.Tables(0).Rows
                ChkDR("JReadID") = 1
            Next
            PUpdate(ChkDS, iDALPara, 0)
        End If
        Return ChkDS

    End Function
    ''' <summary>
    ''' Only when iDeptGoods is 1, removes product rows whose goods has JShareUse 1 and no
    ''' TDeptGoods row for iDeptID. Goods without that flag are always kept.
    ''' </summary>
    Private Sub PDeleteRowByDeptGoods(ByRef oProductDS As DataSet, ByVal iDeptID As Integer, ByVal iDeptGoods As Integer)
        Dim iproductdr As DataRow
        'Delete Goods which the useful isn't dept
        If iDeptGoods = 1 Then
            If Not oProductDS Is Nothing Then
                If oProductDS.Tables.Count > 0 Then
                    If oProductDS.Tables(0).Rows.Count > 0 Then
                        Try
                            objConnection.Open()
                            For Each iproductdr In oProductDS.Tables(0).Rows
                                ' Rows(0) assumes each product's goods row exists.
                                If PSelectDS("TGoods", " where JID=" & Convert.ToInt64(iproductdr("JGoodsID"))).Tables(0).Rows(0)("JShareUse") = 1 Then
                                    If PSelectDS("TDeptGoods", " where JGoodsID = " & Convert.ToInt64(iproductdr("JGoodsID")) & " and JDeptID=" & iDeptID).Tables(0).Rows.Count = 0 Then
                                        iproductdr.Delete()
                                    End If
                                End If
                            Next
                            ' AcceptChanges removes the rows marked for deletion from the DataSet,
                            ' so they disappear from the in-memory list only. If an exception
                            ' occurs, it is swallowed, this call is skipped, and rows already
                            ' marked stay in the Deleted state.
                            oProductDS.AcceptChanges()
                        Catch ex As Exception

                        Finally
                            objConnection.Close()
                        End Try
                    End If
                End If
            End If
        End If

    End Sub
End Class
