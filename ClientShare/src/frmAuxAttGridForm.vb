''' <summary>
''' 一个货品的辅助属性分布：行为属性1（如颜色），列为属性2（如尺码），格中为数量（oAuxAttRecordDataSet：
''' JGoodsID、JAuxAttID1、JAuxAttID2、JAuxQty）。iAllowEdit 为 -1 时只读。
''' </summary>
Public Class frmAuxAttGridForm
    Inherits ImeForm

    Public iAllowEdit As Integer
    Public oAuxAttRecordDataSet As DataSet
    Public oCurGoodsRow As DataRow
    Private grdAuxAtt As New DataGridView

    Public Sub New()
        MyBase.New()
        Text = "辅助属性分布"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(600, 360)
        grdAuxAtt.Dock = DockStyle.Fill
        grdAuxAtt.AllowUserToAddRows = False
        grdAuxAtt.AllowUserToDeleteRows = False
        Controls.Add(grdAuxAtt)
    End Sub

    Private Sub frmAuxAttGridForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim iGoodsID As Integer = CInt(oCurGoodsRow("JGoodsID"))
        If oCurGoodsRow.Table.Columns.Contains("JGoodsName") Then Text = "辅助属性分布 - " & oCurGoodsRow("JGoodsName").ToString
        Dim oRecords() As DataRow = oAuxAttRecordDataSet.Tables(0).Select("JGoodsID = " & iGoodsID, "JAuxAttID1,JAuxAttID2")
        Dim oNames As DataTable = PGetNames(oRecords)
        Dim oTable As New DataTable
        oTable.Columns.Add(ClientPara.sColor, GetType(String))
        Dim oRowIndex As New Dictionary(Of Integer, DataRow)
        For Each oRecord As DataRow In oRecords
            Dim iAtt1 As Integer = CInt(oRecord("JAuxAttID1"))
            Dim sAtt2 As String = PName(oNames, CInt(oRecord("JAuxAttID2")))
            If Not oTable.Columns.Contains(sAtt2) Then oTable.Columns.Add(sAtt2, GetType(Decimal))
            If Not oRowIndex.ContainsKey(iAtt1) Then
                oRowIndex(iAtt1) = oTable.NewRow
                oRowIndex(iAtt1)(0) = PName(oNames, iAtt1)
                oTable.Rows.Add(oRowIndex(iAtt1))
            End If
            oRowIndex(iAtt1)(sAtt2) = IIf(IsDBNull(oRowIndex(iAtt1)(sAtt2)), 0D, oRowIndex(iAtt1)(sAtt2)) + CDec(oRecord("JAuxQty"))
        Next
        grdAuxAtt.DataSource = oTable
        grdAuxAtt.ReadOnly = iAllowEdit = -1
    End Sub

    Private Function PGetNames(ByVal oRecords() As DataRow) As DataTable
        Dim oIDs As New List(Of String) From {"0"}
        For Each oRecord As DataRow In oRecords
            oIDs.Add(CInt(oRecord("JAuxAttID1")).ToString)
            oIDs.Add(CInt(oRecord("JAuxAttID2")).ToString)
        Next
        Return UISupportForm.objClientData.PSelectByFields("TGoodsAuxAtt", "JID,JClassName", " where JID in (" & String.Join(",", oIDs.Distinct) & ")").Tables(0)
    End Function

    Private Function PName(ByVal oNames As DataTable, ByVal iID As Integer) As String
        Dim oRows() As DataRow = oNames.Select("JID = " & iID)
        Return IIf(oRows.Length > 0, oRows(0)("JClassName").ToString, IIf(iID = 0, "-", iID.ToString))
    End Function

End Class
