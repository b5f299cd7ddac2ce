' Builds and runs T-SQL batches for report temp tables, and reshapes report data for tree-level
' grouping. The text builders return SQL strings, and the matching Subs pass that text to
' objClientData. Periods are compared as year*100+month integers. The ledger and opening-balance
' builders read and write form-level state (sSqlText, iFirstYM, iLastYM, sOpenSelectCondition), as
' do the level-report routines (oReportDataSet, oTempDataSet, iLevels, sLevelFields, sFields,
' sGroupByName). Each temp table is dropped by name through sysobjects before it is recreated with
' select into.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports ClientShare.SysParamDA
Imports ClientShare
Imports ClientDataManage
Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm


#Region " 定义变量 "
#End Region

    '表格部分
#Region "    PGeneralLedgerSqlText 总账句子,每个月的开期余额为上月的结余"
    ''' <summary>
    ''' Builds one batch for the ledger. It first copies history rows and then current rows into
    ''' sTmpTableName. It then selects, per group, the opening balance of the earliest month in
    ''' range, the in and out sums, and the closing balance at iEndYM. The result is stored in the
    ''' shared sSqlText field.
    ''' </summary>
    Private Function PGeneralLedgerSqlText(ByVal sHistAccTableName As String, ByVal sCurAccTableName As String, ByVal sInfoTableName As String, _
                                           ByVal sGroupByFields As String, ByVal sCondition As String, ByVal sTmpTableName As String, _
                                           ByVal iBeginYM As Integer, ByVal iEndYM As Integer) As String

        '创建统计帐的临时表
        Dim sTmpName As String = Nothing
        Dim sGridDulStFields As String
        Dim amtFields() As String

        ' The first comma-separated field ending in "ID" becomes the key column. For example,
        ' "JClassName,JGoodsID" gives JGoodsID. It is used to join to sInfoTableName.JID and to
        ' correlate the balance subqueries.
        amtFields = Split(sGroupByFields, ",")

        For Each sFieldName As String In amtFields   '取得返回产品分类的分类名
            If sFieldName Like "*ID" Then
                sTmpName = sFieldName
                Exit For
            End If
        Next

        '产品
        sSqlText = " if exists(select * from sysobjects where name='" & _
                   sTmpTableName & _
                   "') drop table " & _
                   sTmpTableName
        ' Both the history and current account tables must expose these columns. The insert relies
        ' on the order matching the table created by select into.
        sGridDulStFields = "JYear,JMonth," & sTmpName & ",JOpenAmt,JCurrentInAmt,JCurrentOutAmt,JEndAmt"
        ' sCondition is appended after the join clause unchanged, so it has to be empty or begin
        ' with its own where clause.
        sSqlText &= " select " & sGridDulStFields & " into " & sTmpTableName & " from " & _
                    sHistAccTableName & _
                    " left outer join " & _
                    sInfoTableName & " on " & _
                    sInfoTableName & ".JID = " & _
                    sHistAccTableName & "." & _
                    sTmpName & _
                    sCondition
        sSqlText &= " insert " & _
                    sTmpTableName & _
                    " select " & _
                    sGridDulStFields & " from " & _
                    sCurAccTableName & _
                    " left outer join " & _
                    sInfoTableName & " on " & _
                    sInfoTableName & ".JID = " & _
                    sCurAccTableName & "." & _
                    sTmpName & _
                    sCondition
        sSqlText &= " select " & sGroupByFields & ",JOpenAmt = " & _
                    "isnull((select JOpenAmt"

        ' Correlated subquery on the key column. With iBeginYM=202403, iEndYM=202406 and rows only
        ' for 202404–202406, min gives 202404, so JOpenAmt comes from April. If no month falls in
        ' range, isnull yields 0.0.
        sSqlText &= " from " & _
                   sTmpTableName & _
                   " where JYear * 100 + JMonth = " & _
                   "(select min(JYear * 100 + JMonth) from " & _
                   sTmpTableName & _
                   " where (JYear * 100 + JMonth between " & _
                   iBeginYM.ToString & " and " & _
                   iEndYM.ToString & ") and " & _
                   sTmpName & " = TGeneralTable." & sTmpName & ")  and " & _
                   sTmpName & " = TGeneralTable." & sTmpName & "),0.0)," & _
                   "JCurrentInAmt,JCurrentOutAmt,JEndAmt = " & _
                   "isnull((select JEndAmt"

        ' Closing balance comes only from the exact iEndYM row. If that month has no row for the
        ' key, it is 0.0.
        sSqlText &= " from " & _
                   sTmpTableName & _
                   " where JYear * 100 + JMonth = " & _
                   iEndYM.ToString & " and " & _
                   sTmpName & " = TGeneralTable." & sTmpName & "),0.0) "
        ' The derived table TGeneralTable sums in/out over every row in the temp table after
        ' joining the info table, so sGroupByFields may name info-table columns. The outer query
        ' orders by those same fields.
        sSqlText &= "from (select " & _
                    sGroupByFields & _
                    ",JCurrentInAmt = " & _
                    "sum(JCurrentInAmt)," & _
                    "JCurrentOutAmt = " & _
                    "sum(JCurrentOutAmt) from " & _
                    sTmpTableName & _
                    " left outer join " & _
                    sInfoTableName & " on " & _
                    sInfoTableName & ".JID = " & _
                    sTmpTableName & "." & _
                    sTmpName & _
                    " group by " & _
                    sGroupByFields & _
                    ") as TGeneralTable " & _
                    "order by " & sGroupByFields
        Return sSqlText

    End Function
#End Region

#Region "    POpenAmtSqlText 获取当前期间期初余额的SQL语句"
    '返回获取所有货品当前期间期初余额的SQL语句
    Private Function POpenAmtSqlText(ByVal sAccName As String, ByVal sOpenFields As String) As String
        Dim sSelectText As String = Nothing
        Dim sHistTableName, sCurTableName As String

        ' For example, sAccName "Goods" gives history table TGoodsHist and current view VCurGoods.
        sHistTableName = "T" & sAccName & "Hist"
        sCurTableName = "VCur" & sAccName
        ' Also refreshes the form's iFirstYM and iLastYM. For example, year 2024 and month 3 give
        ' 202403.
        iFirstYM = CInt(sJYear1) * 100 + CInt(sJMonth1)
        iLastYM = CInt(sJYear2) * 100 + CInt(sJMonth2)
        ' A start period before the current period reads history, and a start period equal to it
        ' reads the current view. A later start period leaves the result Nothing, so callers must
        ' handle that.
        If iFirstYM < iCurrentYear * 100 + iCurrentMonth Then
            sSelectText = "select " & sOpenFields & " from " & sHistTableName & sOpenSelectCondition
        ElseIf iFirstYM = iCurrentYear * 100 + iCurrentMonth Then
            sSelectText = "select " & sOpenFields & " from " & sCurTableName & sOpenSelectCondition
        End If
        Return sSelectText
    End Function
#End Region

    ''' <summary>
    ''' Same period choice as the other overload, but left-joins sBasicTableName on its JID against
    ''' sRelaFieldName, so sOpenFields can use basic-table columns.
    ''' </summary>
    Private Function POpenAmtSqlText(ByVal sAccName As String, ByVal sOpenFields As String, ByVal sBasicTableName As String, ByVal sRelaFieldName As String) As String
        Dim sSelectText As String = Nothing
        Dim sHistTableName, sCurTableName As String

        sHistTableName = "T" & sAccName & "Hist"
        sCurTableName = "VCur" & sAccName
        iFirstYM = CInt(sJYear1) * 100 + CInt(sJMonth1)
        iLastYM = CInt(sJYear2) * 100 + CInt(sJMonth2)
        If iFirstYM < iCurrentYear * 100 + iCurrentMonth Then
            sSelectText = "select " & sOpenFields & " from " & sHistTableName & " left outer join " & sBasicTableName & " on " & sBasicTableName + ".JID=" & sHistTableName + "." & sRelaFieldName & sOpenSelectCondition
        ElseIf iFirstYM = iCurrentYear * 100 + iCurrentMonth Then
            sSelectText = "select " & sOpenFields & " from " & sCurTableName & " left outer join " & sBasicTableName & " on " & sBasicTableName + ".JID=" & sCurTableName + "." & sRelaFieldName & sOpenSelectCondition
        End If
        Return sSelectText
    End Function

    ''' <summary>
    ''' Returns a drop-if-exists plus select * into batch, so the copy is rebuilt from the source's
    ''' current rows each call.
    ''' </summary>
    Private Function PCopyTableSqlText(ByVal sCopyTableName As String, ByVal sSourceTableName As String) As String
        Dim sFields As String
        sFields = " * "
        PCopyTableSqlText = " if exists(select * from sysobjects where name='" & sCopyTableName & "') drop table " & sCopyTableName
        PCopyTableSqlText &= " select " & sFields & " into " & sCopyTableName & " from " & sSourceTableName

    End Function

    Private Sub PCopyTable(ByVal sCopyTableName As String, ByVal sSourceTableName As String)
        Dim sSqlTxt As String = PCopyTableSqlText(sCopyTableName, sSourceTableName)
        objClientData.PRunSelectCmd(sSqlTxt)
    End Sub

    ''' <summary>
    ''' The first table listed creates the merged table, so its column types define it. Each later
    ''' table is appended by insert using the same field list. For example, "TA,TB,TC" gives select
    ''' into from TA, then inserts from TB and TC.
    ''' </summary>
    Private Function PMergerTableSqlText(ByVal sMergerTableName As String, ByVal sFieldNames As String, ByVal sSourceTableNames As String) As String
        Dim i As Integer
        Dim sTableNames() As String
        sTableNames = Split(sSourceTableNames, ",")
        PMergerTableSqlText = " if exists(select * from sysobjects where name='" & sMergerTableName & "') drop table " & sMergerTableName
        PMergerTableSqlText &= " select " & sFieldNames & " into " & sMergerTableName & " from " & sTableNames(0)
        For i = 1 To sTableNames.Length - 1
            PMergerTableSqlText &= " insert " & sMergerTableName & " select " & sFieldNames & " from " & sTableNames(i)
        Next
    End Function
    ''' <summary>
    ''' The same condition text follows every source table, so it must be valid for each of them.
    ''' </summary>
    Private Function PMergerTableSqlText(ByVal sMergerTableName As String, ByVal sFieldNames As String, ByVal sSourceTableNames As String, ByVal sCondition As String) As String
        Dim i As Integer
        Dim sTableNames() As String
        sTableNames = Split(sSourceTableNames, ",")
        PMergerTableSqlText = " if exists(select * from sysobjects where name='" & sMergerTableName & "') drop table " & sMergerTableName
        PMergerTableSqlText &= " select " & sFieldNames & " into " & sMergerTableName & " from " & sTableNames(0) & " " & sCondition
        For i = 1 To sTableNames.Length - 1
            PMergerTableSqlText &= " insert " & sMergerTableName & " select " & sFieldNames & " from " & sTableNames(i) & " " & sCondition
        Next
    End Function

    Private Sub PMergerTable(ByVal sMergerTableName As String, ByVal sFieldNames As String, ByVal sSourceTableNames As String)
        Dim sSqlText As String = PMergerTableSqlText(sMergerTableName, sFieldNames, sSourceTableNames)
        objClientData.PRunSelectCmd(sSqlText)
    End Sub
    Private Sub PMergerTable(ByVal sMergerTableName As String, ByVal sFieldNames As String, ByVal sSourceTableNames As String, ByVal sCondition As String)
        Dim sSqlText As String = PMergerTableSqlText(sMergerTableName, sFieldNames, sSourceTableNames, sCondition)
        objClientData.PRunSelectCmd(sSqlText)
    End Sub
    ''' <summary>
    ''' Sorting moves rows, so the total rows and row colouring are rebuilt afterwards.
    ''' </summary>
    Private Sub grdList_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles grdList.AfterSort
        PSetUpGeneralTotal()
        PSetRowColor()
    End Sub
#Region "    PDropTable 删除临时表"
    ''' <summary>
    ''' Dropping only when the name exists in sysobjects lets this be called whether or not the
    ''' table was created.
    ''' </summary>
    Private Sub PDropTable(ByVal sTableName As String)
        Dim strSql As String = " if exists(select * from sysobjects where name='" & _
            sTableName & _
            "') drop table " & _
            sTableName
        objClientData.PRunSelectCmdNoReturn(strSql)
    End Sub
#End Region

    ''' <summary>
    ''' Builds a department tree table and the grouped sales rows. It then writes each row's
    ''' department-level names beside it, trims level columns no row uses, and computes the
    ''' percentage before removing zero rows.
    ''' </summary>
    Private Sub PSaleLevelCountReport()
        Dim i As Integer     '计数
        Dim iMaxLevel As Integer = 0 '最大层
        Dim oTempColumn As DataColumn
        Dim oTempRow As DataRow
        Dim oTempRows() As DataRow
        Dim oOtherDataSet As DataSet
        Dim oDeptTreeTable As DataTable

        oTempDataSet = objClientData.PSelectByFields("TDepartment", "JID,JDeptName=JClassName,JParentID", " where JDeptType>0")

        ' Every column of the tree table except JDeptID is treated as a level column, which is why
        ' iLevels subtracts one.
        oDeptTreeTable = oTreeRelation.PTreeTable(oTempDataSet.Tables(0), "JDeptName", iJDeptID)

        iLevels = oDeptTreeTable.Columns.Count - 1

        sLevelFields = ""
        For Each oTempColumn In oDeptTreeTable.Columns
            If oTempColumn.ColumnName <> "JDeptID" Then sLevelFields &= "," & oTempColumn.ColumnName
        Next
        ' Mid from position 2 drops the leading comma added in the loop.
        sLevelFields = Mid(sLevelFields, 2)

        If sGroupByID = "JGoodsID" Then
            ' Mid strips the trailing "ID", so JGoodsID yields JGoodsCode and JGoodsName.
            sFields = " " + Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + sGroupByID + "," + Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Name,JModel,JUnit,JDeptID," & _
            "sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt,sum(JCostAmt) as JCostAmt,sum(JGPAmt) as JGPAmt,JSingleGPPercent"
        ElseIf sGroupByID = "JSupplierID" Then
            sFields = " " + Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + sGroupByID + "," + Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Name,JDeptID,JSupplyType," & _
            "sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt,sum(JCostAmt) as JCostAmt,sum(JGPAmt) as JGPAmt,JSingleGPPercent"
        ElseIf sGroupByID = "JDeptID" Then
            sFields = " " + sGroupByID + ",sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt,sum(JCostAmt) as JCostAmt,sum(JGPAmt) as JGPAmt,JSingleGPPercent"
        Else
            sFields = " " + Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + sGroupByID + "," + Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Name,JDeptID," & _
            "sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt,sum(JCostAmt) as JCostAmt,sum(JGPAmt) as JGPAmt,JSingleGPPercent"
        End If
        ' Replace matches the parenthesised names, so only the summed columns change. The aliases
        ' stay JSaleQty/JSaleAmt, and later code reads the same column names.
        If iPurchSaleAim = 200 Then
            sFields = Replace(sFields, "(JSaleQty)", "(JGridQty)")
            sFields = Replace(sFields, "(JSaleAmt)", "(JGridAmt)")
        End If
        ' Prefixes the shared field in place, so its value after this call already contains "group
        ' by".
        sGroupByName = " group by " & sGroupByName

        oReportDataSet = objClientData.PSelectByFields(sVTableName, sFields, sGroupByName)

        oOtherDataSet = New DataSet
        ' The tree copy takes the report table's name so Merge adds the report columns and rows
        ' into that one table.
        oOtherDataSet.Tables.Add(oDeptTreeTable.Copy)
        oOtherDataSet.Tables(0).TableName = oReportDataSet.Tables(0).TableName
        ' JDeptID is removed from the tree rows, so after merging they have a null JDeptID. The
        ' "JDeptID>0" filter then keeps only report rows, sorted by the level fields.
        oOtherDataSet.Tables(0).Columns.Remove("JDeptID")
        oOtherDataSet.Merge(oReportDataSet)
        oReportDataSet = oOtherDataSet.Clone
        oReportDataSet.Merge(oOtherDataSet.Tables(0).Select("JDeptID>0", sLevelFields))
        For Each oTempRow In oReportDataSet.Tables(0).Rows
            ' Copies each non-null level name from the matching tree row and counts them in i.
            ' iMaxLevel ends as the deepest level any report row reaches.
            oTempRows = oDeptTreeTable.Select("JDeptID=" + oTempRow("JDeptID").ToString)
            If oTempRows.Length > 0 Then
                For Each oTempColumn In oDeptTreeTable.Columns
                    If oTempColumn.ColumnName <> "JDeptID" Then
                        If Not IsDBNull(oTempRows(0).Item(oTempColumn)) Then
                            oTempRow(oTempColumn.ColumnName) = oTempRows(0).Item(oTempColumn)
                            i = i + 1
                        End If
                    End If
                Next
            End If
            If iMaxLevel < i Then iMaxLevel = i
            i = 0
        Next
        '删除多余的部门列
        For i = iMaxLevel + 1 To iLevels
            ' For example, with iLevels 5 and iMaxLevel 3, JDeptName_4 and JDeptName_5 are
            ' removed.
            oReportDataSet.Tables(0).Columns.Remove("JDeptName_" + i.ToString)
        Next
        iLevels = iMaxLevel
        '求商品销售成本率
        oRowColumn.PGetRowPercent(oReportDataSet, "JGPAmt", "JSaleAmt", "JSingleGPPercent")
        ' The removal covers every row index from 0 to the last.
        PRemoveZeroFromDataSet(oReportDataSet, 0, oReportDataSet.Tables(0).Rows.Count - 1)
    End Sub

#Region "    PLevelReportByClassGoods 根据商品分类层次查询"
    Private Function PLevelReportByClassGoods(ByVal sAddOrderFields As String) As Integer
        ' Adds a row with JID 0 as a root for goods without a class, ahead of the TBasicSort
        ' classes. The level count from PLevelReport is kept in iLevels.
        oTempDataSet = objClientData.PRunSelectCmd("select JID=0,JClassName='无分类' ,JParentID=0 union all select JID,JClassName,JParentID from  TBasicSort where JFunctionID=30600")
        iLevels = oTreeRelation.PLevelReport(oReportDataSet, oTempDataSet.Tables(0), "JClassID", "JClassName", iJClassID, sAddOrderFields)
    End Function
#End Region

    Private Function PLevelReportByDept(ByVal sAddOrderFields As String) As Integer
        ' Uses the same department filter and JDeptName alias as PSaleLevelCountReport. The level
        ' count is kept in iLevels.
        oTempDataSet = objClientData.PSelectByFields("TDepartment", "JID,JDeptName=JClassName,JParentID", " where JDeptType>0")
        iLevels = oTreeRelation.PLevelReport(oReportDataSet, oTempDataSet.Tables(0), "JDeptID", "JDeptName", iJDeptID, sAddOrderFields)
    End Function

End Class
