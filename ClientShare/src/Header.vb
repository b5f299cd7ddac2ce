''' <summary>报表列头：由表体（TBodyCol）得到列标题与列序，表格列头居中。</summary>
Public Class Header

    ''' <summary>按表体的字段顺序排列报表列，并以 JCustomName（空时 JSystemName）作列标题。</summary>
    Public Sub PGetHeaderFromBody(ByVal oBodyDS As DataSet, ByVal oReportDS As DataSet)
        Dim oTable As DataTable = oReportDS.Tables(0)
        Dim iOrdinal As Integer = 0
        For Each oRow As DataRow In oBodyDS.Tables(0).Rows
            Dim sField As String = oRow("JFieldName").ToString
            If oTable.Columns.Contains(sField) Then
                Dim sCaption As String = oRow("JCustomName").ToString
                If sCaption = "" AndAlso oBodyDS.Tables(0).Columns.Contains("JSystemName") Then sCaption = oRow("JSystemName").ToString
                If sCaption <> "" Then oTable.Columns(sField).Caption = sCaption
                oTable.Columns(sField).SetOrdinal(iOrdinal)
                iOrdinal += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' 表格列头由英文字段名换成数据列的中文标题并居中；iLevel 为报表的表头层数：表格留出 iLevel 行列头，
    ''' 每行先写上列标题，调用者再在下面的行写分项（如 PChangeAccFormat 在第 1 行写"数量"、"金额"）。
    ''' </summary>
    Public Sub PHeaderCenterEtoC(ByVal oGrid As C1FlexGrid, ByVal iLevel As Integer, ByVal iColCount As Integer)
        Dim oTable As DataTable = TryCast(PGetTable(oGrid.DataSource), DataTable)
        If iLevel > 0 Then oGrid.Rows.Fixed = iLevel
        For i As Integer = oGrid.Cols.Fixed To Math.Min(oGrid.Cols.Count - 1, iColCount + oGrid.Cols.Fixed - 1)
            If oTable IsNot Nothing AndAlso oTable.Columns.Contains(oGrid.Cols(i).Name) Then oGrid.Cols(i).Caption = oTable.Columns(oGrid.Cols(i).Name).Caption
            For r As Integer = 1 To oGrid.Rows.Fixed - 1
                oGrid(r, i) = oGrid.Cols(i).Caption
            Next
            oGrid.Cols(i).TextAlignFixed = TextAlignEnum.CenterCenter
        Next
    End Sub

    Private Function PGetTable(ByVal oSource As Object) As Object
        If TypeOf oSource Is DataSet Then
            If CType(oSource, DataSet).Tables.Count > 0 Then Return CType(oSource, DataSet).Tables(0)
        ElseIf TypeOf oSource Is DataView Then
            Return CType(oSource, DataView).Table
        End If
        Return oSource
    End Function

End Class
