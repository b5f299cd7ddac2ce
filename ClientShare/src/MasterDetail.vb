''' <summary>
''' 主从表格：主表格当前行变化时，从表格只显示 ChildCol 等于主行 ParentCol 值的明细行。
''' </summary>
Public Class MasterDetail

    Private WithEvents oMasterGrid As C1FlexGrid
    Private oDetailGrid As C1FlexGrid
    Public iFunID As Integer
    Public ParentCol As DataColumn
    Public ChildCol As DataColumn
    Public MasterDataTable As DataTable
    Public DetailDataTable As DataTable
    Private bLinked As Boolean

    Public Sub New(ByVal oMaster As C1FlexGrid, ByVal oDetail As C1FlexGrid)
        oMasterGrid = oMaster
        oDetailGrid = oDetail
    End Sub

    ''' <summary>开始联动，并显示当前主行的明细。</summary>
    Public Sub PMasterDetailGird()
        bLinked = True
        PShowDetail()
    End Sub

    ''' <summary>停止联动。</summary>
    Public Sub PRemoveEvent()
        bLinked = False
    End Sub

    Private Sub oMasterGrid_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles oMasterGrid.AfterRowColChange
        If bLinked Then PShowDetail()
    End Sub

    Private Sub PShowDetail()
        Dim oView As New DataView(DetailDataTable)
        Dim iRow As Integer = oMasterGrid.Row
        Dim oValue As Object = Nothing
        If iRow >= oMasterGrid.Rows.Fixed AndAlso iRow < oMasterGrid.Rows.Count Then oValue = oMasterGrid.Rows(iRow)(ParentCol.ColumnName)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then
            oView.RowFilter = "1 = 0"
        ElseIf TypeOf oValue Is String Then
            oView.RowFilter = ChildCol.ColumnName & " = '" & CStr(oValue).Replace("'", "''") & "'"
        Else
            oView.RowFilter = ChildCol.ColumnName & " = " & Convert.ToString(oValue, Globalization.CultureInfo.InvariantCulture)
        End If
        oDetailGrid.DataSource = oView
    End Sub

End Class
