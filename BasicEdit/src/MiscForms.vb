Imports System.IO

''' <summary>
''' Excel 单据打印样式（80109）：列出功能 iFunctionID 在服务器上的样式（PGetExcelStyleList），
''' 新增把选中的 .xls 文件上传（PUploadExcelStyle），保存把选中的样式下载到本机（PDownloadExcelStyle）。
''' </summary>
Public Class frmExcelStyle
    Inherits UISupportForm

    Public bStandard As Boolean
    Private lstStyle As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        MyBase.New()
        Text = "Excel单据样式"
        Controls.Add(lstStyle)
        Controls.SetChildIndex(lstStyle, 0)
        BasicGridForm.PShowButtons(tlbUISupport, "PAdding", "PSave", "PSeek", "PExit")
    End Sub

    Private Sub frmExcelStyle_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        PLoadList()
    End Sub

    Private Sub PLoadList()
        lstStyle.Items.Clear()
        Dim oFiles() As ExcelStyleFile = objClientData.PGetExcelStyleList(iFunctionID)
        If oFiles Is Nothing Then Exit Sub
        For Each oFile As ExcelStyleFile In oFiles
            lstStyle.Items.Add(oFile.FileName)
        Next
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PAdding"
                Dim oOpen As New OpenFileDialog With {.Filter = "Excel (*.xls)|*.xls"}
                If oOpen.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim oStyle As New ExcelStyle
                oStyle.Name = Path.GetFileName(oOpen.FileName)
                oStyle.File = File.ReadAllBytes(oOpen.FileName)
                If objClientData.PUploadExcelStyle(New ExcelStyle() {oStyle}) Then PLoadList()
            Case "PSave"
                If lstStyle.SelectedItem Is Nothing Then Exit Sub
                Dim oFolder As New FolderBrowserDialog
                If oFolder.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim oStyles() As ExcelStyle = objClientData.PDownloadExcelStyle(New String() {CStr(lstStyle.SelectedItem)})
                If oStyles Is Nothing Then Exit Sub
                For Each oStyle As ExcelStyle In oStyles
                    File.WriteAllBytes(Path.Combine(oFolder.SelectedPath, oStyle.Name), oStyle.File)
                Next
            Case "PSeek"
                PLoadList()
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

End Class

''' <summary>发送电子邮件（80107）：单一实例（getMyInstance），经用户填写的 SMTP 服务器发送。</summary>
Public Class SendMailForm
    Inherits UISupportForm

    Private Shared oMyInstance As SendMailForm
    Private txtSmtp As New TextBox
    Private txtFrom As New TextBox
    Private txtTo As New TextBox
    Private txtSubject As New TextBox
    Private txtBody As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}

    Public Shared Function getMyInstance() As SendMailForm
        If oMyInstance Is Nothing OrElse oMyInstance.IsDisposed Then oMyInstance = New SendMailForm
        Return oMyInstance
    End Function

    Public Sub New()
        MyBase.New()
        Text = "发送邮件"
        Dim pnlHead As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 64}
        For Each oPair As Object() In New Object()() {New Object() {"SMTP服务器", txtSmtp}, New Object() {"发件人", txtFrom}, _
                                                      New Object() {"收件人", txtTo}, New Object() {"主题", txtSubject}}
            pnlHead.Controls.Add(New Label With {.Text = CStr(oPair(0)), .Width = 80, .TextAlign = ContentAlignment.MiddleRight})
            CType(oPair(1), TextBox).Width = 200
            pnlHead.Controls.Add(CType(oPair(1), TextBox))
        Next
        Controls.Add(pnlHead)
        Controls.SetChildIndex(pnlHead, 0)
        Controls.Add(txtBody)
        Controls.SetChildIndex(txtBody, 0)
        BasicGridForm.PShowButtons(tlbUISupport, "PEmail", "PExit")
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PEmail" Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
            Exit Sub
        End If
        Try
            Dim oClient As New System.Net.Mail.SmtpClient(txtSmtp.Text.Trim)
            oClient.Send(txtFrom.Text.Trim, txtTo.Text.Trim, txtSubject.Text, txtBody.Text)
            objMsg.PMsgIDFromXml(60020)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

End Class

''' <summary>软件图标设计：选一张图片作为客户端标志（程序目录下的 clientlogo.bmp）。</summary>
Public Class SoftWareImageForm
    Inherits ImeForm

    Private picLogo As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
    Private ReadOnly sLogoFile As String = Path.Combine(Application.StartupPath, "clientlogo.bmp")

    Public Sub New()
        MyBase.New()
        Text = "软件图标"
        ClientSize = New Size(360, 260)
        Dim btnPChoose As New Button With {.Text = "选择图片...", .Dock = DockStyle.Bottom}
        AddHandler btnPChoose.Click, AddressOf btnPChoose_Click
        Controls.Add(picLogo)
        Controls.Add(btnPChoose)
        If File.Exists(sLogoFile) Then picLogo.Image = New Bitmap(New MemoryStream(File.ReadAllBytes(sLogoFile)))
    End Sub

    Private Sub btnPChoose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim oOpen As New OpenFileDialog With {.Filter = "图片|*.bmp;*.jpg;*.gif;*.png"}
        If oOpen.ShowDialog() <> DialogResult.OK Then Exit Sub
        File.Copy(oOpen.FileName, sLogoFile, True)
        picLogo.Image = New Bitmap(New MemoryStream(File.ReadAllBytes(sLogoFile)))
    End Sub

End Class
