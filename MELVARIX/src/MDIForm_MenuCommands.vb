' Opens the screens behind the main window's menu commands and runs the message panel. Most
' launchers call objClientData.PChkPower with a function ID and then UISupportForm.GetInstance,
' and only then create the form, name it after the function ID and show it, usually as an MDI
' child; a failed permission check shows message 60091 through objmsg. PMsgInfrom and PShowRecMsg
' share the MsgExchangeForm singleton and lay it out inside oBackForm, using
' oBackForm.bMsgFormShow, iAddMsgPnl and bChangeUser as shared state. The bwSendMsg worker polls
' for incoming text off the UI thread and hands it to PShowRecMsg through Invoke.
Imports ClientDataManage.ClientPara
Imports ClientDataManage.BasicClientData

Imports SystemShare.TimeDA
Imports System.Windows.Forms
Imports BasicEdit
Imports BasicEdit.BasicForm
Imports SystemShare
Imports ClientShare
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm



    '判断是否添加MSG面板

#Region "各界面加载"
    ''' <summary>
    ''' Shared launcher pattern: the permission check comes first, and the form is only built when
    ''' GetInstance returns True. The Integer function ID becomes the form's Name as text, so 30052
    ''' becomes "30052".
    ''' </summary>
    Private Sub mnuSaveCardFillValue(ByVal iFuncID As Integer)
        Dim FillSaveCardValueForm As FillSaveCardValueForm
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            '判断是否已经已经在主窗体中打开了，如果已经打开则返回 
            If UISupportForm.GetInstance(iFuncID) = True Then
                FillSaveCardValueForm = New FillSaveCardValueForm
                FillSaveCardValueForm.Name = iFuncID
                FillSaveCardValueForm.MdiParent = Me
                FillSaveCardValueForm.iFunctionID = iFuncID
                FillSaveCardValueForm.iOperationID = CommonMethod.EnumOprNo.iQuery

                FillSaveCardValueForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub mnuMemCardInOut(ByVal iFuncID As Integer)
        Dim SaveCardInOutForm As MemCardInOut
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            '判断是否已经已经在主窗体中打开了，如果已经打开则返回 
            If UISupportForm.GetInstance(iFuncID) = True Then
                SaveCardInOutForm = New MemCardInOut
                SaveCardInOutForm.Name = iFuncID
                SaveCardInOutForm.MdiParent = Me
                SaveCardInOutForm.iFunctionID = iFuncID
                SaveCardInOutForm.iOperationID = CommonMethod.EnumOprNo.iQuery

                SaveCardInOutForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Sets the same properties as the two launchers above, only with iOperationID assigned before
    ''' iFunctionID.
    ''' </summary>
    Private Sub mnuWarningInform(ByVal iFuncID As Integer)
        Dim SaveCardInOutForm As WarningInform
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            '判断是否已经已经在主窗体中打开了，如果已经打开则返回
            If UISupportForm.GetInstance(iFuncID) = True Then
                SaveCardInOutForm = New WarningInform
                SaveCardInOutForm.Name = iFuncID
                SaveCardInOutForm.MdiParent = Me
                SaveCardInOutForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                SaveCardInOutForm.iFunctionID = iFuncID

                SaveCardInOutForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the launchers above, this leaves iOperationID at whatever default GoodsClassDiscForm
    ''' gives it.
    ''' </summary>
    Private Sub mnuGoodsSortDisc(ByVal iFuncID As Integer)
        Dim objForm As GoodsClassDiscForm
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then

            '判断是否已经已经在主窗体中打开了，如果已经打开则返回

            If UISupportForm.GetInstance(iFuncID) = True Then
                objForm = New GoodsClassDiscForm
                objForm.Name = iFuncID
                objForm.MdiParent = Me
                objForm.iFunctionID = iFuncID

                objForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' The open check goes to UserManage.UIUser, not UISupportForm. The form opens modally through
    ''' ShowDialog with no MDI parent, and iRecJID is set to the logged-in user's ID.
    ''' </summary>
    Private Sub PReplacePassWord(ByVal iFuncID As Integer)
        Dim objForm As UserManage.UserCreateForm
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then

            '判断是否已经已经在主窗体中打开了，如果已经打开则返回

            If UserManage.UIUser.GetInstance(iFuncID) = True Then
                objForm = New UserManage.UserCreateForm
                objForm.Name = iFuncID
                objForm.iFunctionID = iFuncID
                objForm.iRecJID = ClientDataManage.ClientPara.iUserID
                objForm.ShowDialog()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Modal and hidden from the taskbar; iSeleID is fixed at 0.
    ''' </summary>
    Private Sub PAboutSoft()
        Dim objForm As AboutSoftWare
        objForm = New AboutSoftWare
        objForm.ShowInTaskbar = False
        objForm.iSeleID = 0
        objForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Passes a fixed web address to Process.Start, which opens it with the system's default
    ''' handler.
    ''' </summary>
    Private Sub PQuestionSearch()
        Process.Start("http://www.support.example/Services.aspx?ID=1303")
    End Sub

    ''' <summary>
    ''' Loads the message panel and fits it into oBackForm. The input box, send button and user list
    ''' are enabled only when iSendInformID is nonzero.
    ''' </summary>
    Public Sub PMsgInfrom()
        Dim iWidth As Integer
        Dim iHeight As Integer
        oMsgExchangeForm = MsgExchangeForm.getMyInstance
        If ClientDataManage.ClientPara.iSendInformID = 0 Then
            oMsgExchangeForm.rtxInput.Enabled = False
            oMsgExchangeForm.btnPSend.Enabled = False
            oMsgExchangeForm.cmbJUserID.Enabled = False
        Else
            oMsgExchangeForm.rtxInput.Enabled = True
            oMsgExchangeForm.btnPSend.Enabled = True
            oMsgExchangeForm.cmbJUserID.Enabled = True
        End If
        oMsgExchangeForm.PLoad()
        oBackForm.oMsgExchangeForm = oMsgExchangeForm

        iWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        iHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Both screen sizes must pass: on a 1024×768 screen the right panel gets 0.33 of
        ' pnl0BasicFill, so 330 for a width of 1000, while an 800×600 screen fails both tests and
        ' gets 0.34, so 340.
        If iWidth > 800 And iHeight > 600 Then '分辨率1024*768
            oBackForm.pnl3TopRightRight.Width = CInt(oBackForm.pnl0BasicFill.Width * 0.33)
        Else
            oBackForm.pnl3TopRightRight.Width = CInt(oBackForm.pnl0BasicFill.Width * 0.34)
        End If
        oBackForm.Splitter1.Visible = True
        oBackForm.Splitter3.Visible = True
        oBackForm.bMsgFormShow = True


        ' iAddMsgPnl makes sure pnl0Basic is moved into pnl4MsgContaner and the display cleared
        ' only on the first call; later calls just rerun the splitter handler to redo the layout.
        If iAddMsgPnl < 1 Then
            oBackForm.pnl4MsgContaner.Controls.Add(oMsgExchangeForm.pnl0Basic)
            oMsgExchangeForm.rtxDisplay.Clear()
            iAddMsgPnl = iAddMsgPnl + 1
        Else
            oBackForm.Splitter1_SplitterMoved(Nothing, Nothing)
        End If
    End Sub

    Private Sub PQueryProductCode(ByVal iFuncID As Integer)
        Dim objForm As BasicEdit.ProductCodeQueryForm
        ' The permission check passes 35060 as the operation number instead of EnumOprNo.iQuery.
        If objClientData.PChkPower(iFuncID, 35060) Then

            '判断是否已经已经在主窗体中打开了，如果已经打开则返回

            If UISupportForm.GetInstance(iFuncID) = True Then
                objForm = New BasicEdit.ProductCodeQueryForm
                objForm.Name = iFuncID
                objForm.MdiParent = Me
                objForm.iFunctionID = iFuncID
                objForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Refuses with message 60128 while any instance is counted by UISupportForm or UIUser.
    ''' Otherwise it writes a daily-book entry with type 2, clears bFirstEnter and runs MDIForm_Load
    ''' again.
    ''' </summary>
    Private Sub PReplaceInput(ByVal iFuncID As Integer)
        Dim objForm As UserManage.UIUser

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objForm = New UserManage.UIUser
            '判断是否已经已经在主窗体中打开了，如果已经打开则返回
            If UISupportForm.PFindInstance() > 0 Or UserManage.UIUser.PFindInstance() > 0 Then
                objmsg.PMsgIDFromXml(60128)
                Exit Sub
            End If

            objClientData.PWriteDailyBook(2, ClientDataManage.ClientPara.iDeptID, ClientDataManage.ClientPara.iUserID)

            bFirstEnter = False
            MDIForm_Load(Nothing, Nothing)


        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' The function ID 30052 is fixed here rather than passed in, and no iFunctionID is set on the
    ''' form.
    ''' </summary>
    Private Sub PMemberGradeSystem()
        Dim objForm As BasicEdit.IntegralGradeForm
        If objClientData.PChkPower(30052, CommonMethod.EnumOprNo.iQuery) Then

            '判断是否已经已经在主窗体中打开了，如果已经打开则返回
            If UISupportForm.GetInstance(30052) = True Then
                objForm = New BasicEdit.IntegralGradeForm
                objForm.Name = 30052
                objForm.MdiParent = Me
                objForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same fixed-ID pattern as PMemberGradeSystem, using 20040.
    ''' </summary>
    Private Sub PBarCodePrint()
        Dim objForm As BasicEdit.BarCodePrintForm
        If objClientData.PChkPower(20040, CommonMethod.EnumOprNo.iQuery) Then

            '判断是否已经已经在主窗体中打开了，如果已经打开则返回
            If UISupportForm.GetInstance(20040) = True Then
                objForm = New BasicEdit.BarCodePrintForm
                objForm.Name = 20040
                objForm.MdiParent = Me
                objForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PShowInvoiceRegForm(ByVal iFuncID As Integer)
        Dim objForm As BasicEdit.InvoiceRegBillform
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then

            '判断是否已经已经在主窗体中打开了，如果已经打开则返回

            If UISupportForm.GetInstance(iFuncID) = True Then
                objForm = New BasicEdit.InvoiceRegBillform

                objForm.Name = iFuncID
                objForm.iFunctionID = iFuncID
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery

                objForm.MdiParent = Me
                objForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Only user ID 1 may run this; anyone else gets message 60621. Any exception ends in message
    ''' 60025.
    ''' </summary>
    Private Sub PDeleteNowMonth()
        Dim sSql As String
        Dim sBillId As String
        Dim sHist As String
        Try
            If ClientDataManage.ClientPara.iUserID = 1 Then

                If objmsg.PMsgAskIDFromXmlBybtn2(60620) Then

                    ' Both subqueries select rows of iCurYear whose month is iCurMonth or later,
                    ' so with iCurMonth 5 they cover months 5 through 12.
                    sBillId = "select JID from TPosBill where year(JBillDate)=" + ClientDataManage.ClientPara.iCurYear.ToString + "  and  month(JBillDate)>= " + ClientDataManage.ClientPara.iCurMonth.ToString
                    sHist = " select JBillID from TPosBillHist where year(JBillDate)= " + ClientDataManage.ClientPara.iCurYear.ToString + " and month(JBillDate)>=" + ClientDataManage.ClientPara.iCurMonth.ToString
                    ' Detail rows in TPosGrid and TPosCollectGrid are deleted before TPosBill, and
                    ' the Hist tables follow the same order. If a bill were removed first, its ID
                    ' would drop out of the subquery and its detail rows would stay behind. All
                    ' six statements go to the server as one batch.
                    sSql = " delete from TPosGrid where JBillID in   ( " & sBillId & " )  delete from TPosCollectGrid where JBillID in   ( " & sBillId & " )  delete  from TPosBill where year(JBillDate)=  " + ClientDataManage.ClientPara.iCurYear.ToString + " and  month(JBillDate)>=" + ClientDataManage.ClientPara.iCurMonth.ToString + _
                           " delete from TPosCollectGridHist where JBillID in  ( " & sHist & " )  delete from TPosGridHist where JBillID in  ( " & sHist & " )  delete from TPosBillHist where year(JBillDate)=  " + ClientDataManage.ClientPara.iCurYear.ToString + " and  month(JBillDate)>=" + ClientDataManage.ClientPara.iCurMonth.ToString
                    objClientData.PRunSelectCmdNoReturn(sSql)
                    objmsg.PMsgIDFromXml(60023)
                End If

            Else
                objmsg.PMsgIDFromXml(60621)
            End If
        Catch ex As Exception
            objmsg.PMsgIDFromXml(60025)
        End Try
    End Sub
#End Region


#Region "BackForm窗体中将BackForm的dock属性设置为Fill"
    '在BackForm窗体中将BackForm的dock属性设置为Fill
    Private Sub closeChild(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        ' Runs on every MdiChildActivate, so oBackForm is set back to fill the client area each
        ' time a child gains focus.
        oBackForm.Dock = DockStyle.Fill
    End Sub
#End Region

#Region "pos入库调整"
    Public Sub POpenPosAdjBillForm(ByVal iFunID As Integer)
        ' A negative iJStateID blocks the form before any permission check, showing message 60132.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim objForm As New BasicEdit.PosAdjBill
                objForm.Name = iFunID
                objForm.MdiParent = Me
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objForm.iFunctionID = iFunID

                objForm.Show()

            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Permission is checked against 30625, but the form receives 35020 as iFunID. It opens modally
    ''' with no GetInstance check.
    ''' </summary>
    Private Sub PShowGoodsRealize()
        Dim Form As BasicEdit.IntegralCash
        If objClientData.PChkPower(30625, CommonMethod.EnumOprNo.iQuery) Then
            Form = New BasicEdit.IntegralCash

            Form.ShowInTaskbar = False
            Form.iFunID = 35020
            Form.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' When bStart is set, the program at sFileName is started once the main window has closed.
    ''' </summary>
    Private Sub MDIForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If bStart Then
            Process.Start(sFileName)
        End If
    End Sub

    Private Sub bwSendMsg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSendMsg.DoWork
        Dim sText As String
        If ClientDataManage.BasicClientData.sHttpAdress <> "127.0.0.1" Then
            Control.CheckForIllegalCrossThreadCalls = False '不检查跨线程
            If ClientDataManage.ClientPara.iUserID > 0 Then
                sText = objClientData.PClientChkMsg(ClientDataManage.ClientPara.iUserID)
                If sText <> "" Then
                    ' Invoke moves the display to the UI thread and waits for PShowRecMsg to
                    ' finish before the bell plays.
                    Me.Invoke(New ShowRecMsgHandler(AddressOf PShowRecMsg), sText)

                    Dim SoundFile As String
                    Dim i As Integer
                    Try
                        SoundFile = System.Windows.Forms.Application.StartupPath + "\BELL.WAV"

                        ' The bell file in the startup folder plays twice. Errors are swallowed,
                        ' so a missing sound file never stops the worker.
                        For i = 0 To 1
                            Call PlaySound(SoundFile, 0, SND_FILENAME)
                        Next
                    Catch ex As Exception
                    End Try

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared entry point that writes a daily-book entry with type 1 for the current department and
    ''' user.
    ''' </summary>
    Public Shared Sub PWriteDaily()
        objClientData.PWriteDailyBook(1, ClientDataManage.ClientPara.iDeptID, ClientDataManage.ClientPara.iUserID)
    End Sub

    Private Delegate Sub ShowRecMsgHandler(ByVal sText As String)

    ''' <summary>
    ''' Called on the UI thread through Invoke. It repeats PMsgInfrom's enabling rule but does not
    ''' add pnl0Basic to the container.
    ''' </summary>
    Private Sub PShowRecMsg(ByVal sText As String)
        oMsgExchangeForm = MsgExchangeForm.getMyInstance
        If ClientDataManage.ClientPara.iSendInformID = 0 Then
            oMsgExchangeForm.rtxInput.Enabled = False
            oMsgExchangeForm.btnPSend.Enabled = False
            oMsgExchangeForm.cmbJUserID.Enabled = False
        Else
            oMsgExchangeForm.rtxInput.Enabled = True
            oMsgExchangeForm.btnPSend.Enabled = True
            oMsgExchangeForm.cmbJUserID.Enabled = True
        End If
        oMsgExchangeForm.sText = sText
        ' bChangeUser is passed once and then cleared, so only the first message shown after it is
        ' set sees True.
        oMsgExchangeForm.PDisplayRecMsg(bChangeUser)
        If Not oBackForm.bMsgFormShow Then
            ' Sizes against pnl2Fill at 0.35, not against pnl0BasicFill as PMsgInfrom does, and
            ' only when the panel is not already showing.
            oBackForm.pnl3TopRightRight.Width = CInt(oBackForm.pnl2Fill.Width * 0.35)
            oBackForm.Splitter1.Visible = True
            oBackForm.Splitter3.Visible = True
            oBackForm.bMsgFormShow = True

            oBackForm.Splitter1_SplitterMoved(Nothing, Nothing)
        End If

        bChangeUser = False
    End Sub

    Private Sub bwSendMsg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSendMsg.RunWorkerCompleted
    End Sub

    ''' <summary>
    ''' No MdiParent is set, so this form opens as a separate top-level window rather than inside
    ''' the MDI frame.
    ''' </summary>
    Private Sub PSetBusCommission(ByVal iFunID As Integer)
        Dim Form As BasicEdit.SetBusCommission
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then

            If UISupportForm.GetInstance(iFunID) = True Then
                Form = New BasicEdit.SetBusCommission
                Form.Name = iFunID
                Form.iFunctionID = iFunID
                Form.iOperationID = CommonMethod.EnumOprNo.iQuery
                Form.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
End Class
