''' <summary>
''' 数据集行列处理：按条件/排序取行、列汇总、分组汇总、月初月末日期。
''' </summary>
Public Class SysRowColumn

    ''' <summary>按条件和排序字段取第一个表的行，返回同结构的数据集（行状态保持）</summary>
    Public Function PSelectDsByOrderCon(ByVal oDataSet As DataSet, ByVal sCondition As String, ByVal sOrderField As String) As DataSet
        Dim UpDataSet As DataSet = oDataSet.Clone
        UpDataSet.Merge(oDataSet.Tables(0).Select(sCondition, sOrderField))
        Return UpDataSet
    End Function

    ''' <summary>按条件取第一个表的行；bWithDeleted 为 True 时连同已删除的行一起取出，以便存盘时删除</summary>
    Public Function PSelectFromDS(ByVal oDataSet As DataSet, ByVal sCondition As String, Optional ByVal bWithDeleted As Boolean = False) As DataSet
        Dim UpDataSet As DataSet = oDataSet.Clone
        UpDataSet.Merge(oDataSet.Tables(0).Select(sCondition, "", IIf(bWithDeleted, DataViewRowState.CurrentRows Or DataViewRowState.Deleted, DataViewRowState.CurrentRows)))
        Return UpDataSet
    End Function

    ''' <summary>单列合计，空值按 0 计</summary>
    Public Function PSingleColumnSum(ByVal oDataTable As DataTable, ByVal sColumnName As String) As Decimal
        Dim oSum As Object = oDataTable.Compute("Sum(" & sColumnName & ")", "")
        If IsDBNull(oSum) Then Return 0
        Return CDec(oSum)
    End Function

    ''' <summary>期末列 = 期初列 + 收入列 - 发出列，空值按 0 计</summary>
    Public Sub PGetEndAmtColumn(ByRef oDataSet As DataSet, ByVal sOpenCol As String, ByVal sInCol As String, ByVal sOutCol As String, ByVal sEndCol As String)
        For Each oRow As DataRow In oDataSet.Tables(0).Rows
            oRow(sEndCol) = Val(oRow(sOpenCol).ToString) + Val(oRow(sInCol).ToString) - Val(oRow(sOutCol).ToString)
        Next
    End Sub

    ''' <summary>按分组字段（逗号分隔）分组，汇总字段（逗号分隔）数值列求和，非数值列取首行值</summary>
    Public Function PGroupByDataTable2(ByVal oDataTable As DataTable, ByVal sGroupByFields As String, ByVal sSumFields As String) As DataSet
        Dim sGroups() As String = sGroupByFields.Replace(" ", "").Split(","c)
        Dim sSums() As String = sSumFields.Replace(" ", "").Split(","c)
        Dim oResult As New DataTable(oDataTable.TableName)
        For Each sCol As String In sGroups.Concat(sSums)
            oResult.Columns.Add(sCol, oDataTable.Columns(sCol).DataType)
        Next
        Dim oKeys As New Dictionary(Of String, DataRow)
        For Each oRow As DataRow In oDataTable.Rows
            If oRow.RowState = DataRowState.Deleted Then Continue For
            Dim sKey As String = String.Join(Chr(1), sGroups.Select(Function(s) oRow(s).ToString))
            Dim oNew As DataRow = Nothing
            If Not oKeys.TryGetValue(sKey, oNew) Then
                oNew = oResult.NewRow
                For Each sCol As String In sGroups.Concat(sSums)
                    oNew(sCol) = oRow(sCol)
                Next
                oResult.Rows.Add(oNew)
                oKeys.Add(sKey, oNew)
            Else
                For Each sCol As String In sSums
                    If Not IsDBNull(oRow(sCol)) AndAlso Type.GetTypeCode(oResult.Columns(sCol).DataType) >= TypeCode.SByte AndAlso Type.GetTypeCode(oResult.Columns(sCol).DataType) <= TypeCode.Decimal Then
                        oNew(sCol) = IIf(IsDBNull(oNew(sCol)), 0, oNew(sCol)) + oRow(sCol)
                    End If
                Next
            End If
        Next
        Dim oDs As New DataSet
        oDs.Tables.Add(oResult)
        Return oDs
    End Function

    ''' <summary>某年某月的第一天，sFormat 为空时格式为 yyyy-MM-dd</summary>
    Public Function PFirstDateInMonth(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal sFormat As String) As String
        Return Format(DateSerial(iYear, iMonth, 1), IIf(sFormat = "", "yyyy-MM-dd", sFormat))
    End Function

    ''' <summary>从某年某月起 iMonths 个月的最后一天（iMonths = 1 即本月末），sFormat 为空时格式为 yyyy-MM-dd</summary>
    Public Function PLastDateInMonth(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iMonths As Integer, ByVal sFormat As String) As String
        Return Format(DateSerial(iYear, iMonth + iMonths, 0), IIf(sFormat = "", "yyyy-MM-dd", sFormat))
    End Function
End Class
