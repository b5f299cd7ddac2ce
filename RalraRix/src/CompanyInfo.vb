' A form that loads one company-information row for an account, shows its fields in text boxes and
' a checkbox, and writes edits back. On load, the row is fetched through oServerData and copied
' into the controls. On confirm, the image path is checked, the controls are copied back into the
' same row, and the shared DataSet is sent back for update. oCpyinfoDS and oCompanyRow are filled
' by the load step, which must run before confirm is used.
Imports SystemShare

Public Class CompanyInfo
    Inherits RalraRix.UISer

    ''' <summary>
    ''' Must be set before the form loads, because the load handler passes it to the query.
    ''' </summary>
    Public iAccountID As Integer
    Private oCompanyRow As DataRow
    Private oCpyinfoDS As DataSet

#Region "Methods"
    Private Sub PInitCompanyRow(ByVal iAccount As Integer)
        oCpyinfoDS = oServerData.PRunSelectCmd("select  * from TCompanyInfo", iAccount)

        ' Only the first row is used; an empty result throws here.
        oCompanyRow = oCpyinfoDS.Tables(0).Rows(0)
        oCpyinfoDS.Tables(0).TableName = "TCompanyInfo"
    End Sub

    Private Sub PSetRowValue()

        oCompanyRow("JCompanyname") = txtCompanyName.Text.Trim
        oCompanyRow("JAddress") = txtAddress.Text.Trim
        oCompanyRow("JPhone") = txtPhone.Text.Trim
        oCompanyRow("JFax") = txtFax.Text.Trim
        oCompanyRow("JQQ") = txtQQ.Text.Trim
        oCompanyRow("JEmail") = txtEmail.Text.Trim
        oCompanyRow("JMSN") = txtMSN.Text.Trim
        oCompanyRow("JImagesPath") = txtImagesPath.Text.Trim
        oCompanyRow("JImagesUpload") = chkUpload.Checked
    End Sub

    Private Sub PSetCompanyControl()
        ' CStr and CBool throw on DBNull, so every column read here must hold a value.
        txtCompanyName.Text = CStr(oCompanyRow("JCompanyname"))
        txtAddress.Text = CStr(oCompanyRow("JAddress"))
        txtPhone.Text = CStr(oCompanyRow("JPhone"))
        txtFax.Text = CStr(oCompanyRow("JFax"))
        txtQQ.Text = CStr(oCompanyRow("JQQ"))
        txtEmail.Text = CStr(oCompanyRow("JEmail"))
        txtMSN.Text = CStr(oCompanyRow("JMSN"))
        txtImagesPath.Text = CStr(oCompanyRow("JImagesPath"))
        chkUpload.Checked = CBool(oCompanyRow("JImagesUpload"))
    End Sub
#End Region

#Region "Events"
    Private Sub btnPCacel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPCacel.Click
        Me.Close()
    End Sub

    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPSure.Click

        ' A bad path stops the save before the row is changed, so nothing is written.
        If PChkImagesPath() = False Then
            oCmnUIServer.PMsgIDFromXml(CStr(60740))
            Exit Sub
        End If

        PSetRowValue()

        ' Any positive count is success. Zero shows the same message as a bad path and keeps the
        ' form open.
        If (oServerData.PUpdateDS(oCpyinfoDS) > 0) Then
            oCmnUIServer.PMsgIDFromXml(CStr(60020))
            Me.Close()
        Else
            oCmnUIServer.PMsgIDFromXml(CStr(60740))
        End If
    End Sub

    Private Sub CompanyInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PInitCompanyRow(iAccountID)
        PSetCompanyControl()
    End Sub
    Private Function PChkImagesPath() As Boolean
        ' An empty path is accepted and needs no folder.
        If txtImagesPath.Text.Trim = "" Then
            Return True
        End If
        If IO.Directory.Exists(txtImagesPath.Text.Trim) = False Then
            Return False
        End If
        ' For an existing folder, a missing "small" subfolder is created, e.g. D:\pics gets
        ' D:\pics\small. This happens during the check, before the save.
        If IO.Directory.Exists(txtImagesPath.Text.Trim & "\small") Then
        Else
            IO.Directory.CreateDirectory(txtImagesPath.Text.Trim & "\small")
        End If
        Return True
    End Function

    Private Sub btnPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPath.Click
        Dim FolderBrowserDialog1 As New FolderBrowserDialog
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The chosen folder is only placed in the box; it is checked on confirm.
            txtImagesPath.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub
#End Region


End Class
