' Saves document data sets, imported basic data and imported multi-unit barcodes through the
' shared connection and transaction fields. Each public method follows the same order:
' PBuildString first, with a negative result returned at once; then open objConnection and begin
' objTrans; then run every save inside a Try; then commit. Any exception rolls back the work and
' returns an error code. The saves go through PUpdateByBuildCommand for data sets and through
' PUpdateByCmd with sCmdText for raw SQL, and both write in the current objTrans. The private
' helpers read shared fields such as iVID and sVTableName, so a public method must set them before
' it calls a helper.
Imports SystemShare

Partial Public Class TransData
    Inherits DataAccess.TransBasic
    Implements SystemShare.ITransData
#Region "Private Sub：更新TAuxTMultiUnit"
    ''' <summary>
    ''' Builds a unit conversion string from the multi-unit rows and writes it, with the largest
    ''' rate, to the TAuxMultiUnit row for goods iVID. It must run inside an open objTrans. iVID
    ''' must already hold the goods ID. In PUpdate4 this call comes after UpDataSet1 has been saved.
    ''' </summary>
    Private Sub PUpdateTAuxTMultiUnit(ByVal sJUnit As String, ByVal oTMultiUnitDS As DataSet)
        Dim dRate As Decimal = 1
        Dim dUnitCount As Decimal
        Dim sJMultiUnit As String = ""
        Dim oTAuxMultiUnit As DataSet
        Dim oNewRow As DataRow
        If oTMultiUnitDS.Tables(0).Rows.Count > 0 Then
            ' Sorting by JTransRate descending puts the largest rate first, so every unit count
            ' computed below is relative to it.
            Dim oTMultiUnitRows() As DataRow = oTMultiUnitDS.Tables(0).Select("", " JTransRate desc")
            If oTMultiUnitRows.Length > 0 Then
                dRate = oTMultiUnitRows(0).Item("JTransRate")
                For Each oRow As DataRow In oTMultiUnitRows
                    ' Rounds to one decimal place, so a rate that does not divide evenly gives a
                    ' fraction: 12/5 gives 2.4.
                    dUnitCount = Math.Round(dRate / oRow.Item("JTransRate"), 1)
                    sJMultiUnit &= dUnitCount & oRow.Item("JUnit") & "="
                Next
            End If
        End If
        ' With no multi-unit rows, dRate stays 1 and the string is just "1" followed by the base
        ' unit.
        sJMultiUnit &= dRate & sJUnit

        '更新TAuxTMultiUnit表
        oTAuxMultiUnit = PSelectWithTrans("Select * from TAuxMultiUnit where JGoodsID =" & iVID, True)
        oTAuxMultiUnit.Tables(0).TableName = "TAuxMultiUnit"

        If Not oTAuxMultiUnit Is Nothing Then
            ' One row per goods ID: the first existing row is overwritten, and a new row is added
            ' only when none exists.
            If oTAuxMultiUnit.Tables(0).Rows.Count > 0 Then
                oTAuxMultiUnit.Tables(0).Rows(0).Item("JTransRate") = dRate
                oTAuxMultiUnit.Tables(0).Rows(0).Item("JMultiUnit") = sJMultiUnit
            Else
                oNewRow = oTAuxMultiUnit.Tables(0).NewRow
                oNewRow.Item("JGoodsID") = iVID
                oNewRow.Item("JTransRate") = dRate
                oNewRow.Item("JMultiUnit") = sJMultiUnit
                oTAuxMultiUnit.Tables(0).Rows.Add(oNewRow)
            End If
            PUpdateByBuildCommand(oTAuxMultiUnit)
        End If
    End Sub
#End Region

#Region "Public Function PUpdate4：单据数据存盘操作操，带多事务"
    ''' <summary>
    ''' Saves up to five data sets in one transaction. Only the result of saving UpDataSet1 is
    ''' returned on success. On any exception the whole save rolls back and the method returns
    ''' -25005, which is also stored in iDBID.
    ''' </summary>
    Public Function PUpdate4(ByVal UpDataSet1 As System.Data.DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal iDALPara() As Integer, Optional ByVal UpDataSet5 As DataSet = Nothing) As Integer Implements SystemShare.ITransData.PUpdate4
        Dim ErrorBack As Integer = PBuildString(iDALPara)
        If ErrorBack < 0 Then
            Return ErrorBack
        End If

        objConnection.Open()
        objTrans = objConnection.BeginTransaction

        Dim ExpErr As Exception

        Try
            ErrorBack = PUpdateByBuildCommand(UpDataSet1)
            ' Only the first of UpDataSet2 and UpDataSet3 whose first table is named TMultiUnit
            ' drives the auxiliary update. The base unit always comes from the first row of
            ' UpDataSet1.
            If Not (UpDataSet2 Is Nothing OrElse UpDataSet2.Tables(0).TableName <> "TMultiUnit") Then
                '特殊处理 TMultiUnit 保存时，要同时更新货品档案的 计量单位和TAuxTMultiUnit表中的内容
                PUpdateTAuxTMultiUnit(UpDataSet1.Tables(0).Rows(0).Item("JUnit"), UpDataSet2)
            ElseIf Not (UpDataSet3 Is Nothing OrElse UpDataSet3.Tables(0).TableName <> "TMultiUnit") Then
                '特殊处理 TMultiUnit 保存时，要同时更新货品档案的 计量单位和TAuxTMultiUnit表中的内容
                PUpdateTAuxTMultiUnit(UpDataSet1.Tables(0).Rows(0).Item("JUnit"), UpDataSet3)
            End If
            ' UpDataSet2 is saved with no Nothing check, unlike sets 3 to 5.
            PUpdateByBuildCommand(UpDataSet2)
            If Not UpDataSet3 Is Nothing Then
                PUpdateByBuildCommand(UpDataSet3)
            End If
            If Not UpDataSet4 Is Nothing Then
                PUpdateByBuildCommand(UpDataSet4)
            End If
            If Not UpDataSet5 Is Nothing Then
                PUpdateByBuildCommand(UpDataSet5)
            End If
            ' Commit happens only after every set has saved. A failure in any later set also
            ' undoes UpDataSet1.
            objTrans.Commit()
        Catch ExpErr
            objTrans.Rollback()
            iDBID = -25005
            ErrorBack = iDBID
        Finally
            objConnection.Close()
        End Try
        Return ErrorBack
    End Function
#End Region

    ''' <summary>
    ''' Saves one data set and then runs follow-up steps that depend on the table name in
    ''' sVTableName. The return value is the save result, or -25005 after a rollback. A non-zero
    ''' iOperationID also records a notification for tables whose name ends in Bill.
    ''' </summary>
    Public Function PUpdate(ByVal UpDataSet As DataSet, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer Implements ITransData.PUpdate
        Dim ErrorBack As Integer
        Dim i As Integer
        ErrorBack = PBuildString(iDALPara)
        If ErrorBack < 0 Then
            Return ErrorBack
        End If

        objConnection.Open()
        objTrans = objConnection.BeginTransaction

        Dim ExpErr As Exception

        Try
            ErrorBack = PUpdateByBuildCommand(UpDataSet)
            If Not PChkGoodsCodeUnique(UpDataSet) Then
                Throw New Exception("货品的条码与颜色尺码条码重复，数据存盘操作失败。")
            End If

            '对Tdepartment表的更新要做特殊处理
            If sVTableName = "TDepartment" Then
                ' Sets JIndieDeptID on the department that was just saved, which is the one
                ' identified by iVID.
                PUpdateIndieDeptID(UpDataSet.Tables(0))
                ' Keeps the department ID in i, so the later steps use this value even though
                ' sVTableName is reassigned below.
                i = iVID
                '新增用户自动设置系统编号
                PUpdateDeptBillNum()
                '只要是独立账套要增加期初录入和出入库的权限和科目档案的权限自动分配
                If UpDataSet.Tables(0).Rows(0).Item("JDeptType") > 0 Then
                    ' PUpdateDeptUserFunc is run twice, with sVTableName set to a different table
                    ' each time. After this block sVTableName is left as TUserDeptReport, so the
                    ' TAccBillClass and Bill checks below do not match for department saves that
                    ' reach it.
                    sVTableName = "TUserDeptFunc"
                    PUpdateDeptUserFunc()
                    sVTableName = "TUserDeptReport"
                    PUpdateDeptUserFunc()
                    '更新主账相关
                    If UpDataSet.Tables.Count > 1 Then
                        ' The second table of the data set, when present, carries the main ledger
                        ' parameters for department i.
                        PUpdateDeptPara(UpDataSet.Tables(1), i)
                    End If
                    '更新单据编号 
                    PUpdateDeptAccBillNum()
                    ' Seeds or clears the default account mapping rows according to JDeptType.
                    PUpTAccForBillTransByDeptType(UpDataSet.Tables(0), i)
                End If
            End If

            '科目账套参数的更新也要特殊处理
            If sVTableName = "TAccBillClass" Then
                PUpdateDeptAccBillNum()
            End If

            ' Right of 4 matches any table name ending in Bill, for example TSaleBill. Only the
            ' first row of the first table is passed on.
            If (Right(sVTableName, 4) = "Bill") And iOperationID <> 0 Then
                PUseInform(UpDataSet.Tables(0).Rows(0), iOperationID)    '更新单据通知表
            End If
            objTrans.Commit()
        Catch ExpErr
            objTrans.Rollback()
            iDBID = -25005
            ErrorBack = iDBID
        Finally
            objConnection.Close()
        End Try
        Return ErrorBack
    End Function

    ''' <summary>
    ''' Imports rows whose state is Added into the table chosen by iFunctionID, one row per save,
    ''' all in one transaction. It returns the result of the last row saved, or 1 when no row was
    ''' added, or -25037 on any failure. An iFunctionID not listed leaves oTableDS as Nothing, so
    ''' the first added row raises an error and everything rolls back.
    ''' </summary>
    Public Function PUpdateImportBasicData(ByVal MyUpDataSet As System.Data.DataSet, ByVal iFunctionID As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PUpdateImportBasicData
        Dim ErrorBack As Integer = 1
        Dim iBuildBack As Integer
        Dim objRowForTUser As DataRow = Nothing
        Dim oTableDS As DataSet = Nothing
        Dim oSupClientDS As DataSet = Nothing
        Dim oClientDS As DataSet = Nothing
        Dim oRow As DataRow
        Dim ExpErr As Exception

        iBuildBack = PBuildString(iDALPara)
        If iBuildBack < 0 Then
            Return iBuildBack
        End If

        Dim oSupClientSelDS As DataSet = New DataSet
        Dim oClassDS As DataSet = New DataSet


        Dim oSelSupClientRows() As DataRow, oSelClassRows() As DataRow

        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction
            Select Case iFunctionID
                Case 30900
                    ' Lookup tables that map codes to IDs: suppliers and clients filtered to
                    ' JFunctionID 30800, and categories filtered to JFunctionID 30600.
                    oSupClientSelDS = PSelectWithTrans("select JID,JSupClientCode from TSupClient where JFunctionID=30800")
                    oClassDS = PSelectWithTrans("select JID,JClassCode from TBasicSort where JFunctionID=30600")
                    For Each oRow In MyUpDataSet.Tables(0).Rows
                        If oRow.RowState = DataRowState.Added Then
                            ' Single quotes are doubled so that a code such as O'Neil forms a
                            ' valid DataTable.Select filter. When a code is not found, the row's
                            ' existing ID is left unchanged.
                            If oSupClientSelDS.Tables(0).Select("JSupClientCode ='" & Replace(oRow.Item("JSupClientCode1").ToString, "'", "''") & "'").Length > 0 Then
                                oSelSupClientRows = oSupClientSelDS.Tables(0).Select("JSupClientCode ='" & Replace(oRow.Item("JSupClientCode1").ToString, "'", "''") & "'")
                                oRow.Item("JSupClientID") = oSelSupClientRows(0).Item("JID")
                            End If
                            If oClassDS.Tables(0).Select("JClassCode ='" & Replace(oRow.Item("JClassCode1").ToString, "'", "''") & "'").Length > 0 Then
                                oSelClassRows = oClassDS.Tables(0).Select("JClassCode ='" & Replace(oRow.Item("JClassCode1").ToString, "'", "''") & "'")
                                oRow.Item("JClassID") = oSelClassRows(0).Item("JID")
                            End If
                        End If
                    Next
                    MyUpDataSet.Tables(0).Columns.Remove("JSupClientCode1")
                    MyUpDataSet.Tables(0).Columns.Remove("JClassCode1")
                    oTableDS = MyUpDataSet.Clone
                    oTableDS.Tables(0).TableName = "TGoods"
                Case 30700
                    oTableDS = MyUpDataSet.Clone
                    oTableDS.Tables(0).TableName = "TSupClient"
                    ' Top 0 loads only the schema. PInsertRows then gives one companion row, which
                    ' is cleared and saved again for each imported supplier or client.
                    oClientDS = PSelectWithTrans("Select top 0 * from TClient")
                    oClientDS.Tables(0).TableName = "TClient"
                    objRowForTUser = oSystemLogic.PInsertRows(oClientDS)
                Case 30800
                    oTableDS = MyUpDataSet.Clone
                    oTableDS.Tables(0).TableName = "TSupClient"

                    oSupClientDS = PSelectWithTrans("Select top 0 * from TSupplyDept")
                    oSupClientDS.Tables(0).TableName = "TSupplyDept"
                    objRowForTUser = oSystemLogic.PInsertRows(oSupClientDS)
                Case 31201
                    oTableDS = MyUpDataSet.Clone
                    oTableDS.Tables(0).TableName = "TMemberCard"
                Case 30670
                    oTableDS = MyUpDataSet.Clone
                    oTableDS.Tables(0).TableName = "TSaveCard"
                    '商品分类管理
                Case 30600
                    oTableDS = MyUpDataSet.Clone
                    oTableDS.Tables(0).TableName = "TBasicSort"
            End Select
            ' Each Added row is copied into a cleared clone and saved on its own, so every save
            ' writes exactly one new row.
            For Each oRow In MyUpDataSet.Tables(0).Rows
                If oRow.RowState = DataRowState.Added Then
                    oTableDS.Tables(0).Clear()
                    objRow = oSystemLogic.PInsertRows(oTableDS)
                    oSystemLogic.PClearRows(objRow, 0)
                    ' ItemArray copies values by position, so the clone's column order must match
                    ' the source table's. Cloning MyUpDataSet guarantees this.
                    objRow.ItemArray = oRow.ItemArray
                    ErrorBack = PUpdateByBuildCommand(oTableDS)
                    Select Case iFunctionID
                        Case 30700
                            ' After each imported record, the same companion row is cleared and
                            ' filled again before it is saved. For 30700 that sets JCredDaten to
                            ' the current time; for 30800 it sets JDeptID to 1.
                            oSystemLogic.PClearRows(objRowForTUser, 0)
                            objRowForTUser("JCredDaten") = Now
                            PUpdateByBuildCommand(oClientDS)
                        Case 30800
                            oSystemLogic.PClearRows(objRowForTUser, 0)
                            objRowForTUser("JDeptID") = 1
                            PUpdateByBuildCommand(oSupClientDS)
                    End Select
                End If
            Next

            objTrans.Commit()
        Catch ExpErr
            ' The rollback goes through PRollbackTrans here, unlike the direct objTrans.Rollback
            ' calls in PUpdate and PUpdate4.
            PRollbackTrans()
            ErrorBack = -25037
        Finally
            objConnection.Close()
        End Try
        Return ErrorBack
    End Function

    ''' <summary>
    ''' Imports multi-unit barcodes for goods that already exist and skips bad entries. Unknown
    ''' goods codes are appended to sErrGoodsCode and conflicting barcodes to sErrBarCode, each
    ''' entry followed by "、". The method returns 1 after a successful commit, or -25037 on any
    ''' exception, and in that case none of the rows are kept.
    ''' </summary>
    Public Function PUpdateImportMultiUnitCode(ByVal MyUpDataSet As System.Data.DataSet, ByRef sErrGoodsCode As String, ByRef sErrBarCode As String, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PUpdateImportMultiUnitCode
        Dim ErrorBack As Integer = 0
        Dim iGoodsID As Integer
        ErrorBack = PBuildString(iDALPara)
        If ErrorBack < 0 Then
            Return ErrorBack
        End If
        Dim ExpErr As Exception
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction
            Dim oMultiUnitDS As DataSet
            oMultiUnitDS = PSelectWithTrans("Select top 0 * from TMultiUnit")
            oMultiUnitDS.Tables(0).TableName = "TMultiUnit"
            Dim oSysRowColumn As New SysRowColumn
            Dim oTempDS As DataSet
            Dim objDS As DataSet
            oTempDS = oSysRowColumn.PGroupByDataTable2(MyUpDataSet.Tables(0), "JGoodsCode", "JPointSalePrice")
            For Each oRow As DataRow In oTempDS.Tables(0).Rows
                objDS = PSelectWithTrans("Select top 1 * from TGoods where JGoodsCode ='" & Replace(Trim(oRow.Item("JGoodsCode")), "'", "''") & "'")
                If objDS.Tables(0).Rows.Count = 0 Then
                    sErrGoodsCode &= oRow.Item("JGoodsCode") & "、"
                Else
                    iGoodsID = objDS.Tables(0).Rows(0).Item("JID")
                    ' The clear makes sure the multi-unit buffer holds only rows for the current
                    ' goods before it is saved.
                    oMultiUnitDS.Tables(0).Clear()
                    Dim sFilterArray() As DataRow = MyUpDataSet.Tables(0).Select("JGoodsCode ='" & Replace(oRow.Item("JGoodsCode").ToString, "'", "''") & "'")
                    Dim sBarCode As String
                    Dim sSqlBarCode As String
                    If sFilterArray.Length > 0 Then
                        For i As Integer = 0 To sFilterArray.Length - 1
                            sBarCode = Trim(sFilterArray(i).Item("JBarCode"))
                            sSqlBarCode = Replace(sBarCode, "'", "''")
                            '检查条码既不能和货品的条码重复，也不能和辅助单位条码重复
                            objDS = PSelectWithTrans("select top 1 JID from TGoods Where JGoodsCode ='" & sSqlBarCode & "'")
                            If objDS.Tables(0).Rows.Count > 0 Then
                                sErrBarCode &= sFilterArray(i).Item("JBarCode") & "、"
                                Continue For
                            End If
                            objDS = PSelectWithTrans("select top 1 JID from TGoods Where JBarCode ='" & sSqlBarCode & "'")
                            If objDS.Tables(0).Rows.Count > 0 Then
                                sErrBarCode &= sFilterArray(i).Item("JBarCode") & "、"
                                Continue For
                            End If
                            objDS = PSelectWithTrans("select top 1 JID from TMultiUnit Where JBarCode ='" & sSqlBarCode & "'")
                            If objDS.Tables(0).Rows.Count > 0 Then
                                sErrBarCode &= sFilterArray(i).Item("JBarCode") & "、"
                                Continue For
                            End If
                            objRow = oSystemLogic.PInsertRows(oMultiUnitDS)
                            oSystemLogic.PClearRows(objRow, 0)
                            objRow("JGoodsID") = iGoodsID
                            objRow("JBarCode") = sBarCode
                            ' Val turns text that is not numeric into 0 rather than failing.
                            objRow("JTransRate") = Val(sFilterArray(i).Item("JTransRate"))
                            ' The unit and price columns are optional in the import file and are
                            ' copied only when the source table has them.
                            If MyUpDataSet.Tables(0).Columns.Contains("JUnit") Then
                                objRow("JUnit") = Trim(sFilterArray(i).Item("JUnit"))
                            End If
                            If MyUpDataSet.Tables(0).Columns.Contains("JPointSalePrice") Then
                                objRow("JPointSalePrice") = Val(sFilterArray(i).Item("JPointSalePrice"))
                            End If
                            If MyUpDataSet.Tables(0).Columns.Contains("JSale3Price") Then
                                objRow("JSale3Price") = Val(sFilterArray(i).Item("JSale3Price"))
                            End If
                            If MyUpDataSet.Tables(0).Columns.Contains("JWholesalePrice") Then
                                objRow("JWholesalePrice") = Val(sFilterArray(i).Item("JWholesalePrice"))
                            End If
                        Next
                        If oMultiUnitDS.Tables(0).Rows.Count > 0 Then
                            ' iVID is set to the goods ID before the save, so the save runs with
                            ' the current goods as context.
                            iVID = iGoodsID
                            ErrorBack = PUpdateByBuildCommand(oMultiUnitDS)
                        End If
                    End If
                End If
            Next
            ' Success is reported as 1 whatever the individual saves returned. Skipped entries are
            ' reported only through the two ByRef strings.
            ErrorBack = 1
            ' The stored procedure runs once after all goods have been processed, inside the same
            ' transaction.
            sCmdText = "Exec CExecGoodsAndMultiUnit"
            PUpdateByCmd()
            objTrans.Commit()
        Catch ExpErr
            PRollbackTrans()
            ErrorBack = -25037
        Finally
            objConnection.Close()
        End Try
        Return ErrorBack
    End Function

    ''' <summary>
    ''' Sets JIndieDeptID for department iVID. Types 1, 20 and 30 point to themselves. Types 0 and 2
    ''' take the nearest ancestor whose type is neither 0 nor 2. Other types are left unchanged.
    ''' </summary>
    Private Sub PUpdateIndieDeptID(ByVal UpDT As DataTable)
        Dim iDeptType As Integer = UpDT.Rows(0).Item("JDeptType")
        Select Case iDeptType
            Case 1, 20, 30
                '当独立账套自己建立新账套时独立账套ID=账套ID
                sCmdText = "Update TDepartment Set JIndieDeptID =" & iVID & " Where JID =" & iVID
                PUpdateByCmd()
            Case 0, 2
                Dim iIndieDeptID As Integer
                Dim ParentID As Integer = UpDT.Rows(0).Item("JParentID")
                Dim objDS As DataSet
                ' Example: department 9 of type 2 has parent 5, which is of type 2 with parent 3,
                ' and department 3 is of type 1. The loop reads 5, then reads 3, stops, and stores
                ' 3.
                While iDeptType = 2 Or iDeptType = 0
                    objDS = PSelectWithTrans("Select JID,JParentID,JDeptType From TDepartment Where JID =" & ParentID)
                    If objDS.Tables(0).Rows.Count > 0 Then
                        iDeptType = objDS.Tables(0).Rows(0).Item("JDeptType")
                        ParentID = objDS.Tables(0).Rows(0).Item("JParentID")
                        iIndieDeptID = objDS.Tables(0).Rows(0).Item("JID")
                    Else
                        ' If a parent is missing, the walk stops at the last department found. If
                        ' the very first lookup fails, 0 is written.
                        Exit While
                    End If
                End While
                sCmdText = "Update TDepartment Set JIndieDeptID =" & iIndieDeptID & " Where JID =" & iVID
                PUpdateByCmd()
        End Select

    End Sub

    ''' <summary>
    ''' Makes sure independent departments have the default bill-to-account mapping rows, and
    ''' removes them for type 2.
    ''' </summary>
    Private Sub PUpTAccForBillTransByDeptType(ByVal UpDT As DataTable, ByVal iDeptID As Integer)
        Dim iDeptType As Integer = UpDT.Rows(0).Item("JDeptType")
        Dim objDS As DataSet = PSelectWithTrans("Select top 1 JID From TAccForBillTrans Where JDeptID =" & iDeptID.ToString)
        Select Case iDeptType
            Case 1, 20, 30
                ' Seeding happens only when the department has no mapping rows yet, so a second
                ' save adds no duplicates. All 16 rows are sent in a single command batch, each
                ' with JAccID 0.
                If objDS.Tables(0).Rows.Count = 0 Then
                    sCmdText = "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",217101,'应交税金--进项税',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",217103,'应交税金--销项税',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",113101,'应收账款科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",212101,'应付账款科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",110402,'盘盈对方科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",120402,'盘亏对方科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",140102,'成本调价对方科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",140402,'采购调价对方科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",150101,'付款返利科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",150201,'收款返利科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",140602,'委托代销调价对方科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",111002,'组装人工对方科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",121001,'组装拆卸差价科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",110101,'未付进货费用科目',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",110601,'内部应付帐款',0) " & _
                                    "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) values(" & iDeptID.ToString & ",120601,'内部应收帐款',0) "
                    PUpdateByCmd()
                End If
            Case 2
                If objDS.Tables(0).Rows.Count > 0 Then
                    ' The delete filters on iVID, while the existence check above used iDeptID. In
                    ' PUpdate both hold the same department ID.
                    sCmdText = "Delete TAccForBillTrans where JDeptID =" & iVID.ToString
                    PUpdateByCmd()
                End If
        End Select
    End Sub


    '会员清零
    Public Function PClearMemberIntegral(ByVal sDeptID As String, ByVal iDALPara() As Integer) As Boolean Implements SystemShare.ITransData.PClearMemberIntegral

        ' Clears the member card quantities of one department and reports success as a Boolean
        ' instead of an error code. A failure in PBuildString also returns False.
        Dim ErrorBack As Integer = 0
        Dim bback As Boolean = False
        Dim lDeptID As Long
        ErrorBack = PBuildString(iDALPara)
        If ErrorBack < 0 Then
            Return False
        End If
        Dim ExpErr As Exception
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            ' The parse runs inside the Try, so text that is not numeric throws, rolls back the
            ' empty transaction and returns False. Only the parsed number goes into the SQL.
            If Not Long.TryParse(sDeptID, lDeptID) Then
                Throw New ArgumentException("sDeptID")
            End If
            ' Every card in the department has its opening, in, out and ending quantities set to 0
            ' in a single statement.
            sCmdText = " update tmembercard set JOpenQty=0,JCurrentInQty=0,JCurrentOutQty=0,JEndQty=0 where JDeptID=" & lDeptID.ToString
            PUpdateByCmd()
            objTrans.Commit()
            bback = True
        Catch ExpErr
            PRollbackTrans()
            bback = False
        Finally
            objConnection.Close()
        End Try
        Return bback
    End Function


End Class
