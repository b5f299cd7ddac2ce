Option Explicit On 

Imports System.Data.SqlClient
Imports System.Environment
Imports Microsoft.VisualBasic

''' <summary>
''' A settings form for a SQL Server connection, kept in one row of an XML file next to the
''' application. Load reads that row into the controls and labels them in one of three languages
''' picked by iLangeuage. The radio handler writes the authentication choice back into the same row.
''' The test button copies the text boxes into it, saves the file, and only then asks DataAccess to
''' open a connection to the master database. It closes the form on success and stays open on
''' failure.
''' </summary>
Public Class frmTestSQL

    ''' <summary>
    ''' Used only by the test button, which calls it after the XML file has been saved.
    ''' </summary>
    Dim oDataAcces As New DataAccess()
    Dim objDataset As New DataSet
    ''' <summary>
    ''' Set by Load to the first row of the first table. The test button and the radio handler both
    ''' use it, so neither works before Load has run.
    ''' </summary>
    Dim objrow As DataRow
    Dim sFilePath As String = Application.StartupPath & "\SAdminCon.xml"
    ''' <summary>
    ''' Must be set before the form is shown. 0 and 2 use fixed label text, 1 uses the converted
    ''' text, and any other value keeps the designer text.
    ''' </summary>
    Public iLangeuage As Integer

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ReadSchema reads the schema stored in the file, which the test button writes back with
        ' WriteSchema.
        objDataset.ReadXml(sFilePath, XmlReadMode.ReadSchema)
        objrow = objDataset.Tables(0).Rows(0)
        ' The server box starts with the local host name, not the stored JServer value.
        txtJServer.Text = System.Net.Dns.GetHostName
        ' JTallaZoPara2 holds the authentication mode: 0 selects SQL Server login, and any other
        ' value selects Windows login with empty fields.
        If objrow("JTallaZoPara2") = 0 Then
            rdbSQL.Checked = True
            ' The user and password are set after the radio button, so they replace anything its
            ' CheckedChanged handler may have written.
            txtJLogUser.Text = objrow("JLogUser")
            txtJLogPw.Text = SystemShare.sysFunction.PGetPassNumber(objrow("JLogPw"))
        Else
            rdbWindows.Checked = True
            txtJLogUser.Text = ""
            txtJLogPw.Text = ""
        End If
        Select Case iLangeuage
            Case 0
                lblJServer.Text = "SQL服务器名称(或IP)："
                Label1.Text = "连接使用："
                rdbWindows.Text = "Windows身份验证"
                rdbSQL.Text = "SQL Server身份验证"
                lblJLogUser.Text = "登录名："
                lblJLogPw.Text = "密码："
                btnPSure.Text = "测试"
                btnPCancel.Text = "取消"
                Me.Text = "SQL测试"
            Case 1
                ' StrConv with locale 2052 turns the simplified Chinese text of case 0 into
                ' traditional characters.
                lblJServer.Text = StrConv("SQL服务器名称(或IP)：", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                Label1.Text = StrConv("连接使用:", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                rdbWindows.Text = StrConv("Windows身份验证", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                rdbSQL.Text = StrConv("SQL Server身份验证", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                lblJLogUser.Text = StrConv("登录名：", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                lblJLogPw.Text = StrConv("密码：", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                btnPSure.Text = StrConv("测试", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                btnPCancel.Text = StrConv("取消", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                Me.Text = StrConv("SQL测试", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
            Case 2
                lblJServer.Text = "Sql Server Name(Or Ip):"
                Label1.Text = "Connection Type:"
                rdbWindows.Text = "Windows Validate"
                rdbSQL.Text = "Sql Server Validate"
                lblJLogUser.Text = "Name:"
                lblJLogPw.Text = "PassWord:"
                btnPSure.Text = "Test"
                btnPCancel.Text = "Cancel"
                Me.Text = "SQL Test"

        End Select

    End Sub

    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rectangle1 As New Rectangle(0, 0, 0, 0)
        ' Painting is skipped while the client area is the zero rectangle, such as when the form
        ' is minimized.
        If Me.ClientRectangle <> rectangle1 Then
            Dim brush1 As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                             Color.FromArgb(252, 252, 254), _
                             Color.FromArgb(236, 233, 216), _
                             45)
            e.Graphics.FillRectangle(brush1, Me.ClientRectangle)
            brush1.Dispose()
        End If

    End Sub

    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        ' All three fields are overwritten from the boxes, and the password goes through
        ' PSetPassNumber, the counterpart of the PGetPassNumber call in Load.
        objrow("JServer") = txtJServer.Text
        objrow("JLogUser") = txtJLogUser.Text
        objrow("JLogPw") = SystemShare.sysFunction.PSetPassNumber(txtJLogPw.Text)
        ' The file is saved before the test, so DataAccess can read the new values. A failed test
        ' still leaves them saved.
        objDataset.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
        If oDataAcces.PTestConnection("Master") = True Then
            Dim strResult As String = ""
            Dim strtip As String = ""
            Select Case iLangeuage
                Case 0
                    strResult = "测试成功！"
                    strtip = "提示"
                Case 1
                    strResult = StrConv("测试成功！", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                    strtip = StrConv("提示", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                Case 2
                    strResult = "Test successful!"
                    strtip = "Tip"
            End Select
            MessageBox.Show(strResult, strtip, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Only a successful test closes the form. On failure the user can correct the fields
            ' and try again.
            Me.Close()
        Else
            Dim strResult As String = ""
            Dim strtip As String = ""
            Select Case iLangeuage
                Case 0
                    strResult = "测试失败，请检查输入内容是否正确！"
                    strtip = "提示"
                Case 1
                    strResult = StrConv("测试失败，请检查输入内容是否正确！", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                    strtip = StrConv("提示", Microsoft.VisualBasic.VbStrConv.TraditionalChinese, 2052)
                Case 2
                    strResult = "Test failed! Please check the parameter setting!"
                    strtip = "Tip"
            End Select
            MessageBox.Show(strResult, strtip, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub rdbWindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWindows.CheckedChanged
        If rdbWindows.Checked Then
            ' The mode is written straight into the row. It reaches the file only when the test
            ' button saves it.
            objrow("JTallaZoPara2") = 1
            pnlSQL.Enabled = False
            txtJLogUser.Text = ""
            txtJLogPw.Text = ""
        Else
            objrow("JTallaZoPara2") = 0
            ' Switching to SQL login fills in sa as the user name but leaves the password box as
            ' it was.
            txtJLogUser.Text = "sa"
            pnlSQL.Enabled = True
        End If
    End Sub


End Class
