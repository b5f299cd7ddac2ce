''' <summary>报表页面设置：纸张、横向、边距（毫米），存于 TPageSetup（JReportID = iReportJID，边距单位 0.1 毫米）。</summary>
Public Class PageSetupForm
    Inherits ImeForm

    Public oPrintDocument As New PrintDocument
    Public iReportJID As Integer
    Private oPageSetupDS As DataSet
    Private cmbJPaperName As New ComboBox
    Private chkJLandscape As New CheckBox
    Private nudMargins(3) As NumericUpDown
    Private ReadOnly sMarginFields() As String = {"JMarginLeft", "JMarginRight", "JMarginTop", "JMarginBottom"}

    Public Sub New()
        MyBase.New()
        Text = "页面设置"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 230)
        PAddLabel("纸张：", 12)
        cmbJPaperName.DropDownStyle = ComboBoxStyle.DropDownList
        cmbJPaperName.SetBounds(100, 10, 180, 20)
        Controls.Add(cmbJPaperName)
        chkJLandscape.Text = "横向"
        chkJLandscape.SetBounds(100, 38, 100, 20)
        Controls.Add(chkJLandscape)
        Dim sNames() As String = {"左边距(毫米)：", "右边距(毫米)：", "上边距(毫米)：", "下边距(毫米)："}
        For i As Integer = 0 To 3
            PAddLabel(sNames(i), 66 + i * 28)
            nudMargins(i) = New NumericUpDown With {.DecimalPlaces = 1, .Maximum = 100}
            nudMargins(i).SetBounds(100, 64 + i * 28, 80, 20)
            Controls.Add(nudMargins(i))
        Next
        Dim btnPSure As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
        btnPSure.SetBounds(110, 190, 80, 26)
        AddHandler btnPSure.Click, AddressOf btnPSure_Click
        Dim btnPCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        btnPCancel.SetBounds(200, 190, 80, 26)
        Controls.AddRange(New Control() {btnPSure, btnPCancel})
        AcceptButton = btnPSure
        CancelButton = btnPCancel
    End Sub

    Private Sub PAddLabel(ByVal sText As String, ByVal iTop As Integer)
        Dim oLabel As New Label With {.Text = sText, .TextAlign = ContentAlignment.MiddleRight}
        oLabel.SetBounds(4, iTop, 94, 20)
        Controls.Add(oLabel)
    End Sub

    Private Sub PageSetupForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        For Each oPaper As PaperSize In oPrintDocument.PrinterSettings.PaperSizes
            cmbJPaperName.Items.Add(oPaper.PaperName)
        Next
        oPageSetupDS = UISupportForm.objClientData.PSelect("TPageSetup", " Where JReportID = " & iReportJID)
        If oPageSetupDS.Tables(0).Rows.Count = 0 Then
            Dim oNewRow As DataRow = oPageSetupDS.Tables(0).NewRow
            oNewRow("JReportID") = iReportJID
            oNewRow("JPaperName") = "A4"
            oNewRow("JLandscape") = 0
            For Each sField As String In sMarginFields
                oNewRow(sField) = 150
            Next
            oPageSetupDS.Tables(0).Rows.Add(oNewRow)
        End If
        Dim oRow As DataRow = oPageSetupDS.Tables(0).Rows(0)
        cmbJPaperName.SelectedItem = oRow("JPaperName").ToString
        chkJLandscape.Checked = CBool(oRow("JLandscape"))
        For i As Integer = 0 To 3
            nudMargins(i).Value = Math.Min(100D, CDec(oRow(sMarginFields(i))) / 10D)
        Next
    End Sub

    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim oRow As DataRow = oPageSetupDS.Tables(0).Rows(0)
        If cmbJPaperName.SelectedItem IsNot Nothing Then oRow("JPaperName") = cmbJPaperName.SelectedItem.ToString
        oRow("JLandscape") = IIf(chkJLandscape.Checked, 1, 0)
        For i As Integer = 0 To 3
            oRow(sMarginFields(i)) = CInt(nudMargins(i).Value * 10)
        Next
        UISupportForm.objClientData.PUpdate(oPageSetupDS)
    End Sub

End Class
