Imports ClientDataManage
Imports SystemShare
Imports ClientShare
Imports C1.Win.C1FlexGrid

Partial Public Class frmPosInterfaceForm
    Inherits TortaNo.frmEventSupport

    Private iMsgSeconds As Integer     '距上次查信息通知的秒数
    Private sMsgText As String = ""    '收到的信息通知

#Region "状态栏、仓库、班次"
    ''' <summary>状态栏第 iPanel 格按其文字加宽，再加 iAdd 像素。</summary>
    Private Sub PSize(ByVal iPanel As Integer, ByVal iAdd As Integer)
        Dim oPanel As StatusBarPanel = stbPos.Panels(iPanel)
        oPanel.Width = TextRenderer.MeasureText(oPanel.Text, stbPos.Font).Width + iAdd
    End Sub

    ''' <summary>当前仓库名称，显示在状态栏。</summary>
    Private Sub PGetStockName()
        sCurStockName = cmbJStock.Text
        stp3.Text = sCurStockName
    End Sub

    ''' <summary>
    ''' 本机有无未交班的班次（本机库 TShiftRecordBill，JShiftStateID 1 当班、2 已交班）：
    ''' 没有为 2（请先上班）；是本操作员的为 1；是别的收款员的为 3（须他先下班）。
    ''' </summary>
    Private Sub PIsStillOnDuty()
        iIsOnDuty = 2
        Dim ods As DataSet = objPosClientData.PSelectIntoDS("TShiftRecordBill", "*", " where JShiftStateID=1 and JMachineID=" & iLoginMachineID)
        If SystemLogic.PDSHasRows(ods) Then
            sLastOnDutyCode = ods.Tables(0).Rows(0)("JShiftCode")
            iIsOnDuty = IIf(ods.Tables(0).Rows(0)("JInputrID") = iUserID, 1, 3)
        End If
    End Sub

    ''' <summary>上班：本机库记一条当班记录（上班编号为操作员代码与上班时间）。</summary>
    Private Sub mnuOnDuty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOnDuty.Click
        Dim ods As DataSet = objPosClientData.PSelectIntoDS("TShiftRecordBill", "*", " where JID=-1")
        If ods Is Nothing Then
            objmsg.PMsgIDFromXml(25003)
            Exit Sub
        End If
        Dim oRow As DataRow = ods.Tables(0).NewRow
        objSystemLogic.PClearRows(oRow, 0)
        oRow("JInputrID") = iUserID
        oRow("JMachineID") = iLoginMachineID
        oRow("JShiftCode") = ClientPara.sUserCode & "-" & Format(Now, "yyyyMMddHHmm")
        oRow("JBeginTime") = Now
        oRow("JShiftStateID") = 1
        ods.Tables(0).Rows.Add(oRow)
        If objPosClientData.PUpdateXml(ods, "TShiftRecordBill") Then
            sLastOnDutyCode = oRow("JShiftCode")
            iIsOnDuty = 1
            mnuOnDuty.Enabled = False
            mnuOutDuty.Enabled = True
        Else
            objmsg.PMsgIDFromXml(25003)
        End If
    End Sub

    ''' <summary>交班：结束本操作员的当班记录，并把交班记录上传服务器。</summary>
    Private Sub mnuOutDuty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOutDuty.Click
        Dim ods As DataSet = objPosClientData.PSelectIntoDS("TShiftRecordBill", "*", " where JShiftStateID=1 and JMachineID=" & iLoginMachineID & " and JInputrID=" & iUserID)
        If Not SystemLogic.PDSHasRows(ods) Then
            objmsg.PMsgIDFromXml(60564)
            Exit Sub
        End If
        ods.Tables(0).Rows(0)("JEndTime") = Now
        ods.Tables(0).Rows(0)("JShiftStateID") = 2
        If objPosClientData.PUpdateXml(ods, "TShiftRecordBill") Then
            objPosClientData.PSavePosShiftRecordByXml()
            iIsOnDuty = 2
            mnuOnDuty.Enabled = True
            mnuOutDuty.Enabled = False
        Else
            objmsg.PMsgIDFromXml(25003)
        End If
    End Sub
#End Region

#Region "单据网格、关闭"
    ''' <summary>
    ''' 编辑单元格前：只有已录入货品的行可改（可改的列由 PSetFlexGridCol 放开：营业员、支付方式、卡号）。
    ''' Load 以 Nothing 调用时没有要查的单元格。
    ''' </summary>
    Private Sub FlgBill_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles FlgBill.BeforeEdit
        If e Is Nothing Then Exit Sub
        If bIsFormLoad OrElse e.Row < FlgBill.Rows.Fixed OrElse e.Row - FlgBill.Rows.Fixed >= oDSGrid.Tables(sVPosGridTableName).DefaultView.Count Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>退出：启动完成后先确认；停下计时器，注销登录。启动中途关闭（iStartStep=10、登录取消）不问。</summary>
    Private Sub frmPosInterfaceForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not bIsFormLoad AndAlso ClientPara.iStartStep <> 10 Then
            If Not objmsg.PMsgAskForYesOrNo(60256) Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        oTimer.Enabled = False
        Theadtimer.Enabled = False
        If TheadWorker.IsBusy Then TheadWorker.CancelAsync()
        If objClientData IsNot Nothing Then objClientData.PDescUser()
    End Sub
#End Region

#Region "后台线程与计时器"
    ''' <summary>后台：设了自动上传（iIndex=1）时上传本机单据，再取天气。</summary>
    Private Sub TheadWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TheadWorker.DoWork
        If iIndex = 1 Then objPosClientData.PSavePosRecordToNetAndDeleLocal()
        PGetWeather()
    End Sub

    Private Sub TheadWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TheadWorker.RunWorkerCompleted
        If sCity = "" Then Exit Sub
        Me.lblWeather.Text = "天气:" & sWeather(2) & System.Environment.NewLine & "最高温度:" & sWeather(0) & System.Environment.NewLine & "最低温度:" & sWeather(1)
    End Sub

    Private Sub Theadtimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Theadtimer.Tick
        If Not TheadWorker.IsBusy Then TheadWorker.RunWorkerAsync()
    End Sub

    ''' <summary>每秒：状态栏时钟；启动完成后每分钟查一次信息通知。</summary>
    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        stp4.Text = Format(Now, "yyyy-MM-dd HH:mm:ss")
        iMsgSeconds += 1
        If bStartChkMsg AndAlso iMsgSeconds >= 60 Then
            iMsgSeconds = 0
            Dim sMsg As String = objPosClientData.PClientChkMsgForPOS(60)
            If sMsg <> "" Then
                sMsgText = sMsgText & sMsg
                mnuMsgInfrom.Visible = True
            End If
        End If
    End Sub

    Private Sub mnuMsgInfrom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMsgInfrom.Click
        MessageBox.Show(sMsgText, mnuMsgInfrom.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        sMsgText = ""
        mnuMsgInfrom.Visible = False
    End Sub
#End Region

#Region "按钮与菜单"
    Private Sub lblHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelp.Click
        PSubmitF1()
    End Sub

    ''' <summary>小键盘：开或关，开在按钮的左上方。</summary>
    Private Sub btnKeyboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKeyboard.Click
        If oCalcu Is Nothing OrElse oCalcu.IsDisposed Then
            oCalcu = New Calcu
            oCalcu.oTarget = txtInput
        End If
        bUseKeyboard = Not bUseKeyboard
        If bUseKeyboard Then
            oCalcu.Location = btnKeyboard.Parent.PointToScreen(New Point(iWidth, iHeight))
            oCalcu.Show(Me)
        Else
            oCalcu.Hide()
        End If
        txtInput.Focus()
    End Sub

    ''' <summary>产品销售与服务项目：换网格的列标题与默认仓库。</summary>
    Private Sub rdbGoods_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbGoods.Click
        bService = False
        PSetFlexGridCol()
        PSetStock()
    End Sub

    Private Sub rdbService_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbService.Click
        bService = True
        PSetFlexGridCol()
        PSetStock()
    End Sub

    ''' <summary>开始（结束）退货：录入数量取负（正）。</summary>
    Private Sub mnuWithDrawID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWithDrawID.Click
        If dQty > 0 AndAlso Not objClientData.PChkPower(20011, 1) Then
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
        dQty = -dQty
        mnuWithDrawID.Text = IIf(dQty < 0, "结束退货", "开始退货")
        stp2.Text = IIf(dQty < 0, "退货", "销售")
        lblQtyText.Text = Format(dQty, sQtyFormat)
    End Sub

    ''' <summary>换标志：选一个 100×42 的 BMP，存为 poslogo.bmp（Load 时读它）。</summary>
    Private Sub ptbLogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ptbLogo.Click
        If ptOpenDia1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        If ptbLogo.Image IsNot Nothing Then ptbLogo.Image.Dispose()
        System.IO.File.Copy(ptOpenDia1.FileName, Application.StartupPath & "\poslogo.bmp", True)
        ptbLogo.Image = System.Drawing.Image.FromFile(Application.StartupPath & "\poslogo.bmp")
    End Sub

    ''' <summary>F10 其他：在按钮下弹出其他功能菜单（上传单据、当班/交班、充值卡操作、数据查询……）。</summary>
    Private Sub btnF10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnF10.Click
        cmuOtherMenu.Show(btnF10, New Point(0, btnF10.Height))
    End Sub

    Private Sub mnuUploadPosBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUploadPosBill.Click
        objPosClientData.PSavePosRecordToNetAndDeleLocal(True)
    End Sub

    ''' <summary>修改本操作员的密码。</summary>
    Private Sub mnuModifyPaw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuModifyPaw.Click
        Dim oForm As New UserManage.UserCreateForm
        oForm.iFunctionID = 80002
        oForm.iRecJID = ClientPara.iUserID
        oForm.ShowDialog(Me)
    End Sub

    ''' <summary>团购：输入团号。</summary>
    Private Sub btnJTeamCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJTeamCode.Click
        lblJTeamCodeText.Text = Trim(InputBox(lblJTeamCode.Text, btnJTeamCode.Text, lblJTeamCodeText.Text))
        lblJTeamCode.Visible = True
        lblJTeamCodeText.Visible = True
    End Sub

    ''' <summary>挂账：按编号选本部门的往来单位（基础数据 VPosClient），记在 lblJSupclientIDTxt（Tag 为其 JID）。</summary>
    Private Sub btnJMarkAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJMarkAcc.Click
        If Not objClientData.PChkPower(20026, 1) Then
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
        Dim sCode As String = Trim(InputBox(lblJSupclientID.Text, btnJMarkAcc.Text))
        If sCode = "" Then Exit Sub
        Dim oRows() As DataRow = ClientPara.oPosDataDS.Tables("VPosClient").Select("JSupClientCode='" & Replace(sCode, "'", "''") & "' and JDeptID=" & iLoginDeptID)
        If oRows.Length = 0 Then
            objmsg.PMsgString(sCode & objmsg.PReadMsgXml(60335))
            Exit Sub
        End If
        lblJSupclientIDTxt.Text = oRows(0)("JSupClientName")
        lblJSupclientIDTxt.Tag = oRows(0)("JID")
    End Sub

    ''' <summary>下载电子秤数据：称重货品（编号、名称、售价）写成 ECData.txt，交电子秤的下载程序。</summary>
    Private Sub mnuDoanLoadECData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDoanLoadECData.Click
        If Not objClientData.PChkPower(20025, 1) Then
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
        Dim oText As New System.Text.StringBuilder
        For Each oRow As DataRow In ClientPara.oPosDataDS.Tables("TGoods").Select("JWeigh=1")
            oText.AppendLine(oRow("JGoodsCode") & vbTab & oRow("JGoodsName") & vbTab & Format(oRow("JPointSalePrice"), sPriceFormat))
        Next
        System.IO.File.WriteAllText(Application.StartupPath & "\ECData.txt", oText.ToString, System.Text.Encoding.Default)
        objmsg.PMsgShowFile(Application.StartupPath & "\ECData.txt")
    End Sub
#End Region

#Region "储值卡、积分兑奖、报表"
    ''' <summary>有 iFuncID 的 iOperID 权限时，以对话框打开业务窗体。</summary>
    Private Sub PShowPosForm(ByVal oForm As Object, ByVal iFuncID As Integer, ByVal iOperID As Integer)
        If Not objClientData.PChkPower(iFuncID, iOperID) Then
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
        oForm.Name = CStr(iFuncID)
        oForm.iFunctionID = iFuncID
        oForm.iOperationID = iOperID
        oForm.ShowDialog(Me)
    End Sub

    Private Sub cmuCardOutPut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuCardOutPut.Click, btnSaleCard.Click
        If PIsOnDuty() Then PShowPosForm(New BasicEdit.SaveCardPutOutForm, 30680, 35010)
    End Sub

    Private Sub cmuCardFull_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuCardFull.Click, btnFillCard.Click
        If PIsOnDuty() Then PShowPosForm(New BasicEdit.FillSaveCardValueForm, 1901, 35010)
    End Sub

    Private Sub cmuCardMaintenance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuCardMaintenance.Click, btnCardMaintenance.Click
        PShowPosForm(New BasicEdit.SaveCardPutOutForm, 30690, 35010)
    End Sub

    Private Sub cmuReplaceCard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuReplaceCard.Click, btnCardReplace.Click
        PShowPosForm(New BasicEdit.MemberCardReplace, 1903, 35010)
    End Sub

    Private Sub cmuCardFullQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuCardFullQuery.Click
        PShowPosForm(New BasicEdit.FillSaveCardValueForm, 1901, 35060)
    End Sub

    ''' <summary>发放查询：储值卡浏览，双击打开发放单。</summary>
    Private Sub cmuCardOutPutQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuCardOutPutQuery.Click
        Dim oBrowse As New EmployeeBrowseForm
        Dim oEditForm As New BasicEdit.SaveCardPutOutForm
        oEditForm.oSaveCardBrowForm = oBrowse
        oBrowse.oEmployeeForm = oEditForm
        PShowPosForm(oBrowse, 30761, 35060)
    End Sub

    Private Sub mnuRealizeprice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRealizeprice.Click
        oRealizePriceFrom = New BasicEdit.RealizePrizeForm
        PShowPosForm(oRealizePriceFrom, 31203, 35010)
    End Sub

    ''' <summary>前台报表（TSReportOutputForm）：有查询权限时打开。</summary>
    Private Sub PShowReport(ByVal iReportJID As Integer)
        oReportOutputForm = New QueryClient.TSReportOutputForm
        oReportOutputForm.iReportJID = iReportJID
        PShowPosForm(oReportOutputForm, iReportJID, 35060)
    End Sub

    Private Sub mnuCollectReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCollectReport.Click
        PShowReport(61904)
    End Sub

    Private Sub mnuPosBillList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPosBillList.Click
        PShowReport(61901)
    End Sub

    ''' <summary>本机库的查询（frmPosReportOutPut）：未上传单据收款查询 61909、库存查询 61820。</summary>
    Private Sub PShowLocalReport(ByVal iReportJID As Integer)
        oPosReportOutputForm = New QueryClient.frmPosReportOutPut
        oPosReportOutputForm.iReportJID = iReportJID
        oPosReportOutputForm.ShowDialog(Me)
    End Sub

    Private Sub mnuLocalCollect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLocalCollect.Click
        PShowLocalReport(61909)
    End Sub

    Private Sub mnuGoodsStock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGoodsStock.Click
        PShowLocalReport(61820)
    End Sub

    Private Sub mnuGetTeamAmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGetTeamAmt.Click
        PShowReport(61918)
    End Sub
#End Region

End Class
