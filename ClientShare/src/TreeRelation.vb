''' <summary>
''' 按 JID、JParentID 组成的树（科目、分类、部门）求下级 ID 串与层次。顶级节点 JParentID 为 0，层次从 1 起。
''' </summary>
Public Class TreeRelation

    ''' <summary>节点所在层次（顶级为 1）。</summary>
    Private Function PLevelOf(ByVal oTable As DataTable, ByVal iID As Integer) As Integer
        Dim iLevel As Integer = 0
        Dim oRows() As DataRow = oTable.Select("JID = " & iID)
        Do While oRows.Length > 0 AndAlso iLevel < 100
            iLevel += 1
            oRows = oTable.Select("JID = " & Val(oRows(0)("JParentID").ToString) & " and JID <> " & oRows(0)("JID").ToString)
        Loop
        Return iLevel
    End Function

    ''' <summary>iID（为 0 时为全树）及其全部下级，层次在 iMinLevel..iMaxLevel（0 为不限）之间的 ID。</summary>
    Private Sub PCollect(ByVal oTable As DataTable, ByVal iID As Integer, ByVal iLevel As Integer, ByVal iMinLevel As Integer, ByVal iMaxLevel As Integer, ByVal oIDs As List(Of String))
        If iID <> 0 AndAlso iLevel >= iMinLevel AndAlso (iMaxLevel <= 0 OrElse iLevel <= iMaxLevel) Then oIDs.Add(iID.ToString)
        If iMaxLevel > 0 AndAlso iLevel >= iMaxLevel Then Exit Sub
        For Each oRow As DataRow In oTable.Select("JParentID = " & iID & " and JID <> " & iID)
            PCollect(oTable, CInt(oRow("JID")), iLevel + 1, iMinLevel, iMaxLevel, oIDs)
        Next
    End Sub

    ''' <summary>iID 及其下级到第 iLevel 层（0 为全部）的 ID，逗号分隔，如 "5,8,9"；没有时为 "0"。</summary>
    Public Function PTreeID(ByVal oTable As DataTable, ByVal iID As Integer, ByVal iLevel As Integer) As String
        Dim oIDs As New List(Of String)
        PCollect(oTable, iID, IIf(iID = 0, 0, PLevelOf(oTable, iID)), 0, iLevel, oIDs)
        Return IIf(oIDs.Count = 0, "0", String.Join(",", oIDs))
    End Function

    ''' <summary>iID 及其下级中层次在 iMinLevel..iMaxLevel 之间的 ID，逗号分隔；没有时为 "0"。</summary>
    Public Function PGetAccIDbyLevel(ByVal oTable As DataTable, ByVal iID As Integer, ByVal iMinLevel As Integer, ByVal iMaxLevel As Integer) As String
        Dim oIDs As New List(Of String)
        PCollect(oTable, iID, IIf(iID = 0, 0, PLevelOf(oTable, iID)), iMinLevel, iMaxLevel, oIDs)
        Return IIf(oIDs.Count = 0, "0", String.Join(",", oIDs))
    End Function

    ''' <summary>
    ''' 层次表：iID（0 为全树）下每个节点一行，列 sNameField1..n 为自顶向下各层名称，末列为节点 ID
    ''' （名为 sNameField 中 Name 换成 ID，如 JDeptName → JDeptID）。
    ''' </summary>
    Public Function PTreeTable(ByVal oTable As DataTable, ByVal sNameField As String, ByVal iID As Integer) As DataTable
        Dim sIDField As String = sNameField.Replace("Name", "ID")
        Dim oResult As New DataTable(oTable.TableName)
        Dim oPaths As New List(Of List(Of String))
        Dim oIDs As New List(Of String)
        PCollect(oTable, iID, IIf(iID = 0, 0, PLevelOf(oTable, iID)), 0, 0, oIDs)
        Dim iLevels As Integer = 0
        For Each sID As String In oIDs
            Dim oPath As New List(Of String)
            Dim oRows() As DataRow = oTable.Select("JID = " & sID)
            Do While oRows.Length > 0 AndAlso oPath.Count < 100
                oPath.Insert(0, oRows(0)(sNameField).ToString)
                oRows = oTable.Select("JID = " & Val(oRows(0)("JParentID").ToString) & " and JID <> " & oRows(0)("JID").ToString)
            Loop
            oPaths.Add(oPath)
            iLevels = Math.Max(iLevels, oPath.Count)
        Next
        For i As Integer = 1 To iLevels
            oResult.Columns.Add(sNameField & i, GetType(String))
        Next
        oResult.Columns.Add(sIDField, GetType(Integer))
        For i As Integer = 0 To oIDs.Count - 1
            Dim oRow As DataRow = oResult.NewRow
            For j As Integer = 0 To oPaths(i).Count - 1
                oRow(j) = oPaths(i)(j)
            Next
            oRow(sIDField) = CInt(oIDs(i))
            oResult.Rows.Add(oRow)
        Next
        Return oResult
    End Function

    ''' <summary>
    ''' 报表第一个表按 sIDField 加上各层名称列（sNameField1..n），只留 iID 下的行，按各层名称与 sAddOrderFields 排序；返回用到的层数。
    ''' </summary>
    Public Function PLevelReport(ByVal oDS As DataSet, ByVal oTable As DataTable, ByVal sIDField As String, ByVal sNameField As String, ByVal iID As Integer, Optional ByVal sAddOrderFields As String = "") As Integer
        Dim oTree As DataTable = PTreeTable(oTable, sNameField, iID)
        Dim sTreeID As String = sNameField.Replace("Name", "ID")
        Dim oReport As DataTable = oDS.Tables(0)
        Dim iLevels As Integer = 0
        Dim sOrder As String = ""
        For i As Integer = 1 To oTree.Columns.Count - 1
            If Not oReport.Columns.Contains(sNameField & i) Then oReport.Columns.Add(sNameField & i, GetType(String))
            sOrder &= "," & sNameField & i
        Next
        For Each oRow As DataRow In oReport.Select()
            Dim oTreeRows() As DataRow = oTree.Select(sTreeID & " = " & Val(oRow(sIDField).ToString))
            If oTreeRows.Length = 0 Then
                oReport.Rows.Remove(oRow)
            Else
                For i As Integer = 1 To oTree.Columns.Count - 1
                    oRow(sNameField & i) = oTreeRows(0)(i - 1)
                    If Not IsDBNull(oTreeRows(0)(i - 1)) Then iLevels = Math.Max(iLevels, i)
                Next
            End If
        Next
        If sAddOrderFields <> "" Then sOrder &= "," & sAddOrderFields.Trim(","c)
        Dim oSorted As DataTable = oReport.Clone
        For Each oRow As DataRow In oReport.Select("", Mid(sOrder, 2))
            oSorted.ImportRow(oRow)
        Next
        oReport.Rows.Clear()
        oReport.Merge(oSorted)
        Return iLevels
    End Function

End Class
