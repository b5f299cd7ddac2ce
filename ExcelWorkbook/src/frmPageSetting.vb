''' <summary>
''' Print settings of the template (打印设置): rows per page, blank rows, overprint, and by version the
''' print format and large-unit quantities (60) or the serial number (30, 90), the options Sheet1 keeps
''' in the workbook's properties. The values are copied back only when bOK is True.
''' </summary>
Public Class frmPageSetting

    Public iPrintCount As Integer
    Public bPrintNull As Boolean
    Public iFormatID As Integer
    Public iProduct As Integer
    Public iVer As Integer
    Public bDraft As Boolean
    Public bMultiUnit As Boolean
    Public sLanguage As String = "CN"
    Public bOK As Boolean

    Private Sub frmPageSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bOK = False
        nudPrintCount.Value = Math.Min(Math.Max(iPrintCount, 0), nudPrintCount.Maximum)
        chkPrintNull.Checked = bPrintNull
        chkDraft.Checked = bDraft
        nudFormat.Value = Math.Min(Math.Max(iFormatID, 0), nudFormat.Maximum)
        chkMultiUnit.Checked = bMultiUnit
        chkProduct.Checked = iProduct <> 0
        ' Only the options that Sheet1 stores for this version are shown.
        lblFormat.Visible = (iVer = 60)
        nudFormat.Visible = (iVer = 60)
        chkMultiUnit.Visible = (iVer = 60)
        chkProduct.Visible = (iVer = 30 Or iVer = 90)
        PConvertLanguage()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        iPrintCount = nudPrintCount.Value
        bPrintNull = chkPrintNull.Checked
        bDraft = chkDraft.Checked
        iFormatID = nudFormat.Value
        bMultiUnit = chkMultiUnit.Checked
        iProduct = IIf(chkProduct.Checked, 1, 0)
        bOK = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub PConvertLanguage()
        Select Case sLanguage
            Case "CN"
            Case "TC"
                For Each oCtrl As Control In New Control() {Me, lblPrintCount, chkPrintNull, chkDraft, lblFormat, chkMultiUnit, chkProduct, btnOK, btnCancel}
                    oCtrl.Text = StrConv(oCtrl.Text, VbStrConv.TraditionalChinese)
                Next
            Case Else
                Me.Text = "print setting"
                lblPrintCount.Text = "rows per page"
                chkPrintNull.Text = "print blank rows"
                chkDraft.Text = "overprint"
                lblFormat.Text = "print format"
                chkMultiUnit.Text = "print large-unit quantity"
                chkProduct.Text = "print serial number"
                btnOK.Text = "Ok"
                btnCancel.Text = "Cancel"
        End Select
    End Sub
End Class
