''' <summary>
''' 报表数据集与表格的行、列处理：表体（TBodyCol：JFieldName/JCustomName/JColumnWidth…）与报表列对应、
''' 合计与小计行、分组汇总、列格式。
''' </summary>
Public Class RowColumn

    Private Const SUM_TEXT As String = "合计"
    Private Const SUBSUM_TEXT As String = "小计"

#Region " 表体行 "
    ''' <summary>表体中的通用行 JCode/JName 改为报表中实际的编码列、名称列（第一个以 Code/Name 结尾的列）。</summary>
    Public Sub PAddBodyRowWithCodeName(ByVal oBodyDS As DataSet, ByVal oReportDS As DataSet)
        Dim sCode As String = PFirstColumnLike(oReportDS, "J*Code")
        Dim sName As String = PFirstColumnLike(oReportDS, "J*Name")
        For Each oRow As DataRow In oBodyDS.Tables(0).Rows
            If oRow.RowState = DataRowState.Deleted Then Continue For
            If oRow("JFieldName").ToString = "JCode" AndAlso sCode <> "" Then oRow("JFieldName") = sCode
            If oRow("JFieldName").ToString = "JName" AndAlso sName <> "" Then oRow("JFieldName") = sName
        Next
    End Sub

    ''' <summary>报表中表体没有的数量、金额列（名中含 Qty/Amt，如 JStockQty_1），按字段名为其前缀的表体行补一行；没有这样的行的列不补。</summary>
    Public Sub PAddBodyRowWithQtyAmt(ByVal oBodyDS As DataSet, ByVal oReportDS As DataSet)
        For Each oCol As DataColumn In oReportDS.Tables(0).Columns
            If (oCol.ColumnName Like "*Qty*" OrElse oCol.ColumnName Like "*Amt*") Then PAddBodyRow(oBodyDS.Tables(0), oCol)
        Next
    End Sub

    ''' <summary>先对应编码、名称列，再补数量、金额列。</summary>
    Public Sub PAddBodyRowWithQtyAmt2(ByVal oBodyDS As DataSet, ByVal oReportDS As DataSet)
        PAddBodyRowWithCodeName(oBodyDS, oReportDS)
        PAddBodyRowWithQtyAmt(oBodyDS, oReportDS)
    End Sub

    ''' <summary>报表中以某表体字段名开头的列（如 JAuxAmt → JAuxAmt1、JAuxAmt2）各补一行表体。</summary>
    Public Sub PAddBodyWithLikeName(ByVal oBodyDS As DataSet, ByVal oReportDS As DataSet)
        For Each oCol As DataColumn In oReportDS.Tables(0).Columns
            For Each oRow As DataRow In oBodyDS.Tables(0).Select()
                Dim sField As String = oRow("JFieldName").ToString
                If sField <> "" AndAlso oCol.ColumnName <> sField AndAlso oCol.ColumnName.StartsWith(sField) Then
                    PAddBodyRow(oBodyDS.Tables(0), oCol)
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub PAddBodyRow(ByVal oBody As DataTable, ByVal oCol As DataColumn)
        If oBody.Rows.Count = 0 OrElse oBody.Select("JFieldName = '" & oCol.ColumnName.Replace("'", "''") & "'").Length > 0 Then Exit Sub
        Dim oTemplate As DataRow = Nothing
        For Each oRow As DataRow In oBody.Select()
            If oRow("JFieldName").ToString <> "" AndAlso oCol.ColumnName.StartsWith(oRow("JFieldName").ToString) Then oTemplate = oRow
        Next
        If oTemplate Is Nothing Then Exit Sub
        Dim oNew As DataRow = oBody.NewRow
        PRowToRow(oTemplate, oNew, 0)
        oNew("JFieldName") = oCol.ColumnName
        If oBody.Columns.Contains("JCustomName") Then oNew("JCustomName") = oCol.Caption
        If oBody.Columns.Contains("JSystemName") Then oNew("JSystemName") = oCol.Caption
        oBody.Rows.Add(oNew)
    End Sub

    ''' <summary>删除第一个表中 sField 列等于 sValue 的行。</summary>
    Public Sub PRemoveRow(ByVal oDS As DataSet, ByVal sField As String, ByVal sValue As String)
        For Each oRow As DataRow In oDS.Tables(0).Select(sField & " = '" & sValue.Replace("'", "''") & "'")
            oDS.Tables(0).Rows.Remove(oRow)
        Next
    End Sub
#End Region

#Region " 表格列 "
    ''' <summary>按表体设置表格列宽与标题。</summary>
    Public Sub PCorrectColumnWidth(ByVal oBodyDS As DataSet, ByVal oGrid As C1FlexGrid)
        For Each oRow As DataRow In oBodyDS.Tables(0).Rows
            Dim sField As String = oRow("JFieldName").ToString
            If oGrid.Cols.Contains(sField) Then
                Dim sCaption As String = If(oBodyDS.Tables(0).Columns.Contains("JCustomName"), oRow("JCustomName").ToString, "")
                If sCaption = "" AndAlso oBodyDS.Tables(0).Columns.Contains("JSystemName") Then sCaption = oRow("JSystemName").ToString
                If sCaption <> "" Then PSetCaption(oGrid, oGrid.Cols(sField).Index, sCaption)
                ' JCoustomWith holds the width in pixels (AccountSet's step sets it by column kind); JColumnWidth serves where it is 0
                Dim iWidth As Integer = CInt(Val(If(oBodyDS.Tables(0).Columns.Contains("JCoustomWith"), oRow("JCoustomWith").ToString, "")))
                If iWidth <= 0 AndAlso oBodyDS.Tables(0).Columns.Contains("JColumnWidth") Then iWidth = CInt(Val(oRow("JColumnWidth").ToString))
                If iWidth > 0 Then oGrid.Cols(sField).Width = iWidth
            End If
        Next
    End Sub

    ''' <summary>列标题换成 sCaption：各表头行中仍是原标题的格子一并换掉（下层的分项不动）。</summary>
    Private Sub PSetCaption(ByVal oGrid As C1FlexGrid, ByVal iCol As Integer, ByVal sCaption As String)
        For r As Integer = 1 To oGrid.Rows.Fixed - 1
            If CStr(oGrid(r, iCol)) = oGrid.Cols(iCol).Caption Then oGrid(r, iCol) = sCaption
        Next
        oGrid.Cols(iCol).Caption = sCaption
    End Sub

    ''' <summary>同 PCorrectColumnWidth，另外隐藏表体中没有的列。</summary>
    Public Sub PCorrectColumnWidth2(ByVal oBodyDS As DataSet, ByVal oGrid As C1FlexGrid)
        For i As Integer = oGrid.Cols.Fixed To oGrid.Cols.Count - 1
            oGrid.Cols(i).Visible = oBodyDS.Tables(0).Select("JFieldName = '" & oGrid.Cols(i).Name & "'").Length > 0
        Next
        PCorrectColumnWidth(oBodyDS, oGrid)
    End Sub

    ''' <summary>同 PCorrectColumnWidth2，但数量、金额列始终显示。</summary>
    Public Sub PCorrectColumnWidthWithQtyAmt(ByVal oBodyDS As DataSet, ByVal oGrid As C1FlexGrid)
        PCorrectColumnWidth2(oBodyDS, oGrid)
        For i As Integer = oGrid.Cols.Fixed To oGrid.Cols.Count - 1
            If oGrid.Cols(i).Name Like "*Qty*" OrElse oGrid.Cols(i).Name Like "*Amt*" Then oGrid.Cols(i).Visible = True
        Next
    End Sub

    ''' <summary>显示表体（JIsPrint=1）中列出的列。</summary>
    Public Sub PShowPrintColumn(ByVal oBody As DataTable, ByVal oGrid As C1FlexGrid)
        PSetColumnVisible(oBody, oGrid, True)
    End Sub

    ''' <summary>隐藏表体（JIsPrint=0）中列出的列。</summary>
    Public Sub PHideNoPrintColumn(ByVal oBody As DataTable, ByVal oGrid As C1FlexGrid)
        PSetColumnVisible(oBody, oGrid, False)
    End Sub

    Private Sub PSetColumnVisible(ByVal oBody As DataTable, ByVal oGrid As C1FlexGrid, ByVal bVisible As Boolean)
        For Each oRow As DataRow In oBody.Rows
            If oGrid.Cols.Contains(oRow("JFieldName").ToString) Then oGrid.Cols(oRow("JFieldName").ToString).Visible = bVisible
        Next
    End Sub

    ''' <summary>按列名设置格式：含 Qty 的用数量格式，含 Price 的用单价格式，含 Amt 的用金额格式。</summary>
    Public Sub PQtyPriceAmtFormat(ByVal oGrid As C1FlexGrid, ByVal sQtyFormat As String, ByVal sPriceFormat As String, ByVal sAmtFormat As String)
        For i As Integer = oGrid.Cols.Fixed To oGrid.Cols.Count - 1
            Dim sName As String = oGrid.Cols(i).Name
            If sName Like "*Qty*" Then
                oGrid.Cols(i).Format = sQtyFormat
            ElseIf sName Like "*Price*" Then
                oGrid.Cols(i).Format = sPriceFormat
            ElseIf sName Like "*Amt*" Then
                oGrid.Cols(i).Format = sAmtFormat
            End If
        Next
    End Sub

    Public Sub PPercentFormat(ByVal oGrid As C1FlexGrid, ByVal sPercentFormat As String)
        For i As Integer = oGrid.Cols.Fixed To oGrid.Cols.Count - 1
            If oGrid.Cols(i).Name Like "*Percent*" Then oGrid.Cols(i).Format = sPercentFormat
        Next
    End Sub

    ''' <summary>表格列标题写回数据表列的 Caption（输出时用）。</summary>
    Public Sub PGetDTCaptionFromFG(ByVal oTable As DataTable, ByVal oGrid As C1FlexGrid)
        For i As Integer = oGrid.Cols.Fixed To oGrid.Cols.Count - 1
            If oTable.Columns.Contains(oGrid.Cols(i).Name) Then oTable.Columns(oGrid.Cols(i).Name).Caption = oGrid.Cols(i).Caption
        Next
    End Sub

    ''' <summary>冻结到当前列；当前列已是冻结边界时取消冻结。</summary>
    Public Sub PFreezingFGCells(ByVal oGrid As C1FlexGrid)
        Dim iFrozen As Integer = Math.Max(0, oGrid.Col - oGrid.Cols.Fixed + 1)
        Dim oCols As Object = oGrid.Cols
        oCols.Frozen = IIf(oCols.Frozen = iFrozen, 0, iFrozen)
    End Sub

    ''' <summary>报表中名称符合 sLike（如 "*ID"）的列名，逗号分隔。</summary>
    Public Function PGetLikeColName(ByVal oDS As DataSet, ByVal sLike As String) As String
        Dim sNames As String = ""
        For Each oCol As DataColumn In oDS.Tables(0).Columns
            If oCol.ColumnName Like sLike Then sNames &= IIf(sNames = "", "", ",") & oCol.ColumnName
        Next
        Return sNames
    End Function

    Private Function PFirstColumnLike(ByVal oDS As DataSet, ByVal sLike As String) As String
        Dim sNames() As String = PGetLikeColName(oDS, sLike).Split(","c)
        Return sNames(0)
    End Function
#End Region

#Region " 合计、小计 "
    ''' <summary>要合计的列：数值列，但不是 ID、单价、比率列。</summary>
    Private Function PIsSumColumn(ByVal oCol As DataColumn) As Boolean
        Select Case Type.GetTypeCode(oCol.DataType)
            Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                Return Not (oCol.ColumnName Like "*ID" OrElse oCol.ColumnName Like "*Price*" OrElse oCol.ColumnName Like "*Percent*" OrElse oCol.ColumnName Like "*Rate*")
        End Select
        Return False
    End Function

    Private Function PRound(ByVal dValue As Decimal, ByVal oCol As DataColumn, ByVal sQtyFormat As String, ByVal sAmtFormat As String) As Decimal
        Dim sFormat As String = IIf(oCol.ColumnName Like "*Qty*", sQtyFormat, sAmtFormat)
        If sFormat Is Nothing OrElse sFormat = "" Then Return dValue
        Return CDec(Format(dValue, sFormat))
    End Function

    ''' <summary>在末尾加合计行：sCaptionField 为“合计”，各数值列求和。</summary>
    Public Sub PColumnSum(ByVal oDS As DataSet, ByVal sCaptionField As String, ByVal sQtyFormat As String, ByVal sAmtFormat As String)
        Dim oTable As DataTable = oDS.Tables(0)
        Dim oSumRow As DataRow = oTable.NewRow
        For Each oCol As DataColumn In oTable.Columns
            If PIsSumColumn(oCol) Then oSumRow(oCol) = PRound(PSingleColumnSum(oDS, oCol.ColumnName, sQtyFormat, sAmtFormat), oCol, sQtyFormat, sAmtFormat)
        Next
        oSumRow(sCaptionField) = SUM_TEXT
        oTable.Rows.Add(oSumRow)
    End Sub

    ''' <summary>第一个表中一列的和（空值不计）。</summary>
    Public Function PSingleColumnSum(ByVal oDS As DataSet, ByVal sField As String, ByVal sQtyFormat As String, ByVal sAmtFormat As String) As Decimal
        Dim dSum As Decimal = 0
        For Each oRow As DataRow In oDS.Tables(0).Rows
            If oRow.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(oRow(sField)) Then dSum += CDec(oRow(sField))
        Next
        Return dSum
    End Function

    ''' <summary>余额列：从第一行的余额起，逐行 余额 = 上行余额 + 借方 - 贷方。</summary>
    Public Sub PGetBalanceAmtColumn(ByVal oDS As DataSet, ByVal sDebField As String, ByVal sCreField As String, ByVal sBalanceField As String)
        Dim oRows As DataRowCollection = oDS.Tables(0).Rows
        For i As Integer = 1 To oRows.Count - 1
            oRows(i)(sBalanceField) = PNum(oRows(i - 1)(sBalanceField)) + PNum(oRows(i)(sDebField)) - PNum(oRows(i)(sCreField))
        Next
    End Sub

    Private Function PNum(ByVal oValue As Object) As Decimal
        If IsDBNull(oValue) OrElse oValue Is Nothing Then Return 0
        Return CDec(oValue)
    End Function

    ''' <summary>
    ''' 返回新的数据集：自第 iStartRow 行起，同一日期（不计时间）的行之后插入一行小计（sCaptionField 为“小计”，日期为空）；
    ''' 日期为空的行（期初、合计）原样保留。
    ''' </summary>
    Public Function PInsertRowByDate(ByVal oDS As DataSet, ByVal sDateField As String, ByVal sCaptionField As String, ByVal iStartRow As Integer) As DataSet
        Dim oNewDS As DataSet = oDS.Clone
        Dim oTable As DataTable = oNewDS.Tables(0)
        Dim oSource As DataTable = oDS.Tables(0)
        Dim oLastDate As Object = Nothing
        For i As Integer = 0 To oSource.Rows.Count - 1
            Dim oDate As Object = oSource.Rows(i)(sDateField)
            Dim bDated As Boolean = i >= iStartRow AndAlso Not IsDBNull(oDate)
            If oLastDate IsNot Nothing AndAlso (Not bDated OrElse CDate(oDate).Date <> CDate(oLastDate).Date) Then
                PAddSubSumRow(oTable, sCaptionField)
                oLastDate = Nothing
            End If
            oTable.ImportRow(oSource.Rows(i))
            If bDated Then oLastDate = oDate
        Next
        If oLastDate IsNot Nothing Then PAddSubSumRow(oTable, sCaptionField)
        Return oNewDS
    End Function

    Private Sub PAddSubSumRow(ByVal oTable As DataTable, ByVal sCaptionField As String)
        Dim oRow As DataRow = oTable.NewRow
        oRow(sCaptionField) = SUBSUM_TEXT
        oTable.Rows.Add(oRow)
    End Sub

    ''' <summary>把 PInsertRowByDate 插入的小计行（日期为空）填上其上方同日各行 sSumField 之和。</summary>
    Public Sub PSubSumByDate(ByVal oDS As DataSet, ByVal sDateField As String, ByVal sSumField As String, ByVal sQtyFormat As String, ByVal sAmtFormat As String, ByVal iStartRow As Integer)
        Dim oTable As DataTable = oDS.Tables(0)
        Dim dSum As Decimal = 0
        Dim iCount As Integer = 0
        For i As Integer = iStartRow To oTable.Rows.Count - 1
            If IsDBNull(oTable.Rows(i)(sDateField)) Then
                If iCount > 0 Then oTable.Rows(i)(sSumField) = PRound(dSum, oTable.Columns(sSumField), sQtyFormat, sAmtFormat)
                dSum = 0
                iCount = 0
            Else
                dSum += PNum(oTable.Rows(i)(sSumField))
                iCount += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' 从 iBeginYM 到 iEndYM（年*100+月）每月一段：该月各行之后加一行小计，第一个文字列写“yyyy年MM月小计”，数值列求和；没有数据的月也加。
    ''' </summary>
    Public Sub PAddAllMonthsRowSubSum(ByVal oDS As DataSet, ByVal sDateField As String, ByVal iBeginYM As Integer, ByVal iEndYM As Integer, ByVal sQtyFormat As String, ByVal sAmtFormat As String)
        Dim oSource As DataTable = oDS.Tables(0).Copy
        Dim oTable As DataTable = oDS.Tables(0)
        Dim sTextField As String = ""
        For Each oCol As DataColumn In oTable.Columns
            If oCol.DataType Is GetType(String) Then sTextField = oCol.ColumnName : Exit For
        Next
        oTable.Rows.Clear()
        Dim iYM As Integer = iBeginYM
        Do While iYM <= iEndYM
            Dim oSumRow As DataRow = oTable.NewRow
            For Each oRow As DataRow In oSource.Rows
                If Not IsDBNull(oRow(sDateField)) AndAlso CDate(oRow(sDateField)).Year * 100 + CDate(oRow(sDateField)).Month = iYM Then
                    oTable.ImportRow(oRow)
                    For Each oCol As DataColumn In oTable.Columns
                        If PIsSumColumn(oCol) Then oSumRow(oCol) = PNum(oSumRow(oCol)) + PNum(oRow(oCol.ColumnName))
                    Next
                End If
            Next
            For Each oCol As DataColumn In oTable.Columns
                If PIsSumColumn(oCol) Then oSumRow(oCol) = PRound(PNum(oSumRow(oCol)), oCol, sQtyFormat, sAmtFormat)
            Next
            If sTextField <> "" Then oSumRow(sTextField) = (iYM \ 100).ToString & "年" & (iYM Mod 100).ToString("00") & "月" & SUBSUM_TEXT
            oTable.Rows.Add(oSumRow)
            iYM = IIf(iYM Mod 100 = 12, (iYM \ 100 + 1) * 100 + 1, iYM + 1)
        Loop
    End Sub
#End Region

#Region " 列值、分组 "
    ''' <summary>日期时间列去掉时间部分（DataSet 的各表或单个 DataTable）。</summary>
    Public Sub PChangeDateTimeToDate(ByVal oData As Object)
        Dim oTables As New List(Of DataTable)
        If TypeOf oData Is DataSet Then
            oTables.AddRange(CType(oData, DataSet).Tables.Cast(Of DataTable))
        Else
            oTables.Add(CType(oData, DataTable))
        End If
        For Each oTable As DataTable In oTables
            For Each oCol As DataColumn In oTable.Columns
                If oCol.DataType Is GetType(Date) Then
                    For Each oRow As DataRow In oTable.Rows
                        If Not IsDBNull(oRow(oCol)) Then oRow(oCol) = CDate(oRow(oCol)).Date
                    Next
                End If
            Next
        Next
    End Sub

    Public Sub PFillDTColumnValue(ByVal oTable As DataTable, ByVal sField As String, ByVal oValue As Object)
        For Each oRow As DataRow In oTable.Rows
            oRow(sField) = oValue
        Next
    End Sub

    ''' <summary>同名列的值从 oFromRow 复制到 oToRow（自第 iStartCol 列起）。</summary>
    Public Sub PRowToRow(ByVal oFromRow As DataRow, ByVal oToRow As DataRow, Optional ByVal iStartCol As Integer = 0)
        For i As Integer = iStartCol To oFromRow.Table.Columns.Count - 1
            Dim sName As String = oFromRow.Table.Columns(i).ColumnName
            If oToRow.Table.Columns.Contains(sName) AndAlso Not oToRow.Table.Columns(sName).ReadOnly Then oToRow(sName) = oFromRow(i)
        Next
    End Sub

    ''' <summary>单价 = 金额 / 数量（数量为 0 时不改）。</summary>
    Public Sub PGetPrice(ByVal oTable As DataTable, ByVal sQtyField As String, ByVal sAmtField As String, ByVal sPriceField As String)
        For Each oRow As DataRow In oTable.Rows
            If PNum(oRow(sQtyField)) <> 0 Then oRow(sPriceField) = PNum(oRow(sAmtField)) / PNum(oRow(sQtyField))
        Next
    End Sub

    ''' <summary>比率 = 分子 / 分母（分母为 0 时为 0）。</summary>
    Public Sub PGetRowPercent(ByVal oDS As DataSet, ByVal sNumField As String, ByVal sDenField As String, ByVal sPercentField As String)
        For Each oRow As DataRow In oDS.Tables(0).Rows
            oRow(sPercentField) = IIf(PNum(oRow(sDenField)) = 0, 0D, PNum(oRow(sNumField)) / IIf(PNum(oRow(sDenField)) = 0, 1D, PNum(oRow(sDenField))))
        Next
    End Sub

    ''' <summary>按 sField 排好序的行中，每个值取第一行。</summary>
    Public Function PGetUniqueValueBySingleCol(ByVal oRows() As DataRow, ByVal sField As String) As DataRow()
        Dim oUnique As New List(Of DataRow)
        For Each oRow As DataRow In oRows
            If oUnique.Count = 0 OrElse Not oUnique(oUnique.Count - 1)(sField).Equals(oRow(sField)) Then oUnique.Add(oRow)
        Next
        Return oUnique.ToArray
    End Function

    ''' <summary>分类及其全部下级的 ID，如 "21,22,23"（表含 JID、JParentID）。</summary>
    Public Function PGetChildSortID(ByVal oTable As DataTable, ByVal iParentID As Integer) As String
        Return New TreeRelation().PTreeID(oTable, iParentID, 0)
    End Function

    ''' <summary>按 sGroupFields（逗号分隔）分组，对 sSumField 求和；其余列取各组第一行的值（如按 JUserCode 分组时的 JUserName）。</summary>
    Public Function PGroupByDataTable1(ByVal oTable As DataTable, ByVal sGroupFields As String, ByVal sSumField As String) As DataTable
        Return PGroupByDataTable2(oTable, sGroupFields, sSumField, "", "", "", True)
    End Function

    ''' <summary>
    ''' 先按 sFilter 过滤，再按 sGroupFields 分组，对 sSumFields（逗号分隔）各列求和；结果按分组列排序。
    ''' 给出 sWeightField、sAvgField 时，另加 sAvgField 列为以 sWeightField 加权的平均值（如按金额加权的税率）。
    ''' </summary>
    Public Function PGroupByDataTable2(ByVal oTable As DataTable, ByVal sGroupFields As String, ByVal sSumFields As String, Optional ByVal sFilter As String = "", Optional ByVal sWeightField As String = "", Optional ByVal sAvgField As String = "", Optional ByVal bOtherColumns As Boolean = False) As DataTable
        Dim sGroups() As String = sGroupFields.Split(","c).Select(Function(s) s.Trim).ToArray
        Dim sSums() As String = sSumFields.Split(","c).Select(Function(s) s.Trim).Where(Function(s) s <> "").ToArray
        Dim oResult As New DataTable(oTable.TableName)
        For Each sName As String In sGroups.Concat(sSums)
            oResult.Columns.Add(sName, oTable.Columns(sName).DataType)
        Next
        If bOtherColumns Then
            For Each oCol As DataColumn In oTable.Columns
                If Not oResult.Columns.Contains(oCol.ColumnName) Then oResult.Columns.Add(oCol.ColumnName, oCol.DataType)
            Next
        End If
        Dim bAvg As Boolean = sAvgField <> "" AndAlso sWeightField <> ""
        If bAvg AndAlso Not oResult.Columns.Contains(sAvgField) Then oResult.Columns.Add(sAvgField, GetType(Decimal))
        Dim oIndex As New Dictionary(Of String, DataRow)
        Dim oWeighted As New Dictionary(Of DataRow, Decimal())
        For Each oRow As DataRow In oTable.Select(sFilter, sGroupFields)
            Dim sKey As String = String.Join(ChrW(1), sGroups.Select(Function(s) oRow(s).ToString))
            Dim oSumRow As DataRow = Nothing
            If Not oIndex.TryGetValue(sKey, oSumRow) Then
                oSumRow = oResult.NewRow
                For Each oCol As DataColumn In oResult.Columns
                    If oTable.Columns.Contains(oCol.ColumnName) Then oSumRow(oCol) = oRow(oCol.ColumnName)
                Next
                For Each sName As String In sSums
                    oSumRow(sName) = 0
                Next
                oResult.Rows.Add(oSumRow)
                oIndex.Add(sKey, oSumRow)
                oWeighted.Add(oSumRow, New Decimal() {0, 0})
            End If
            For Each sName As String In sSums
                oSumRow(sName) = PNum(oSumRow(sName)) + PNum(oRow(sName))
            Next
            If bAvg Then
                oWeighted(oSumRow)(0) += PNum(oRow(sWeightField)) * PNum(oRow(sAvgField))
                oWeighted(oSumRow)(1) += PNum(oRow(sWeightField))
            End If
        Next
        If bAvg Then
            For Each oPair As KeyValuePair(Of DataRow, Decimal()) In oWeighted
                If oPair.Value(1) <> 0 Then oPair.Key(sAvgField) = oPair.Value(0) / oPair.Value(1) Else oPair.Key(sAvgField) = 0D
            Next
        End If
        Return oResult
    End Function

    ''' <summary>
    ''' 按分类树汇总：iClassID 的每个直接下级（为 0 时为各顶级分类）一行，JClassID/JClassCode/JClassName 取该分类，
    ''' 数值列为其全部下级（含本身）各行之和。oClassTable 含 JID、JClassCode、JClassName、JParentID。
    ''' </summary>
    Public Function PGroupByDataTable(ByVal oTable As DataTable, ByVal sClassField As String, ByVal oClassTable As DataTable, ByVal iClassID As Integer) As DataSet
        Dim oTree As New TreeRelation
        Dim oResult As DataTable = oTable.Clone
        For Each oCol As DataColumn In oResult.Columns
            oCol.ReadOnly = False
        Next
        For Each sName As String In New String() {"JClassCode", "JClassName"}
            If Not oResult.Columns.Contains(sName) Then oResult.Columns.Add(sName, GetType(String))
        Next
        For Each oClass As DataRow In oClassTable.Select("JParentID = " & iClassID, "JClassCode")
            Dim sIDs As String = oTree.PTreeID(oClassTable, CInt(oClass("JID")), 0)
            Dim oRows() As DataRow = oTable.Select(sClassField & " in (" & sIDs & ")")
            If oRows.Length = 0 Then Continue For
            Dim oSumRow As DataRow = oResult.NewRow
            For Each oCol As DataColumn In oTable.Columns
                If PIsSumColumn(oCol) Then oSumRow(oCol.ColumnName) = oRows.Sum(Function(r) PNum(r(oCol)))
            Next
            oSumRow(sClassField) = oClass("JID")
            oSumRow("JClassCode") = oClass("JClassCode")
            oSumRow("JClassName") = oClass("JClassName")
            oResult.Rows.Add(oSumRow)
        Next
        Dim oDS As New DataSet
        oDS.Tables.Add(oResult)
        Return oDS
    End Function
#End Region

End Class
