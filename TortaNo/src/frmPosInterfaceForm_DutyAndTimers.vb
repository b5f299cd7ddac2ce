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
        ptbLogo.Image = System.Drawing.Image.FromFile(System.IO.Path.Combine(Application.StartupPath, "poslogo.bmp"))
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

#Region "收银键"
    ''' <summary>锁机：以本操作员重新登录（80009），无操作时转到锁屏，输入密码后回到前台。</summary>
    Private Sub btnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnF2.Click
        oPosUserloginForm = New UserManage.UserLoginForm
        oPosUserloginForm.iFunctionID = 80009
        oPosUserloginForm.ShowDialog(Me)
    End Sub

    ''' <summary>数量、单价、单品折、整单折、营业员、会员：输入框前显示键名，下一次输入（Enter）是它的值。</summary>
    Private Sub btnInputMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQty.Click, btnPrice.Click, btnHome.Click, btnPgDn.Click, btnF9.Click, btnF7.Click
        lblInput.Tag = sender
        lblInput.Text = Trim(CType(sender, Button).Text) & "："
        txtInput.Focus()
    End Sub

    ''' <summary>输入：按输入框前所示，录货品（编号或条码）或定数量、单价、折扣（百分数）、营业员、会员卡；空框不做什么。</summary>
    Private Sub btnEnter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Dim sInput As String = Trim(txtInput.Text)
        If sInput = "" Then Exit Sub
        Dim oMode As Object = lblInput.Tag
        lblInput.Tag = Nothing
        lblInput.Text = "输入："
        txtInput.Text = ""
        If oMode Is Nothing Then
            PAddGoods(sInput)
        ElseIf oMode Is btnF9 Then
            PSetHandle(sInput)
        ElseIf oMode Is btnF7 Then
            Dim oRows() As DataRow = ClientPara.oPosDataDS.Tables("VMemberCard").Select("JEmpCode='" & Replace(sInput, "'", "''") & "'")
            If oRows.Length = 0 Then
                objmsg.PMsgString(sInput & objmsg.PReadMsgXml(60335))
            Else
                lblCustomIDText.Text = oRows(0)("JEmpName")
                lblCustomIDText.Tag = oRows(0)("JID")
            End If
        ElseIf Not IsNumeric(sInput) Then
            objmsg.PMsgIDFromXml(60035)
        ElseIf oMode Is btnQty Then
            dQty = IIf(dQty < 0, -1, 1) * Math.Abs(CDec(sInput))
            lblQtyText.Text = Format(dQty, sQtyFormat)
        ElseIf oMode Is btnPrice Then
            PSetPrice(CDec(sInput))
        Else
            PSetDisc(CDec(sInput), oMode Is btnHome)
        End If
        txtInput.Focus()
    End Sub

    ''' <summary>录一行：PSelectPOSGoods 按编号或条码取货品（登录部门、会员卡、挂账单位的价格；时限内问服务器，否则用本机基础数据）。</summary>
    Private Sub PAddGoods(ByVal sCode As String)
        Dim iRetID As Integer = 0
        Dim oGoodsDS As DataSet = objPosClientData.PSelectPOSGoods(ClientPara.oPosDataDS, sCode, iLoginDeptID, CInt(lblCustomIDText.Tag), CInt(lblJSupclientIDTxt.Tag), dQty, rdbOneKey.Checked, iAddRecordSeconds, ClientPara.iStockID, iRetID)
        If Not SystemLogic.PDSHasRows(oGoodsDS) OrElse oGoodsDS.Tables(0).Rows(0)("JGoodsID") = 0 Then
            objmsg.PMsgIDFromXml(IIf(iRetID > 0, iRetID, 60588))
            Exit Sub
        End If
        Dim oGrid As DataTable = oDSGrid.Tables(sVPosGridTableName)
        Dim oRow As DataRow = oGrid.NewRow
        For Each oColumn As DataColumn In oGrid.Columns
            If oGoodsDS.Tables(0).Columns.Contains(oColumn.ColumnName) Then oRow(oColumn) = oGoodsDS.Tables(0).Rows(0)(oColumn.ColumnName)
        Next
        oRow("JGridQty") = dQty
        oRow("JHandleID") = CInt(lblJHandleIDText.Tag)
        oRow("JSettlementID") = iSettlementID
        oRow("JSaveCardID") = 0
        oGrid.Rows.Add(oRow)
        PSetGridAmt(oRow)
        dQty = IIf(dQty < 0, -1, 1)
        lblQtyText.Text = Format(dQty, sQtyFormat)
    End Sub

    ''' <summary>一行的折扣率与金额（折前、折后），本单合计、次数，名称与单价标签。</summary>
    Private Sub PSetGridAmt(ByVal oRow As DataRow)
        oRow("JDiscRate") = If(oRow("JPointSalePrice") = 0, 1, Math.Round(oRow("JGridPrice") / oRow("JPointSalePrice"), 4))
        oRow("JPreGridAmt") = Math.Round(oRow("JGridQty") * oRow("JPointSalePrice"), 2)
        oRow("JGridAmt") = Math.Round(oRow("JGridQty") * oRow("JGridPrice"), 2)
        lblName.Text = oRow("JGoodsName")
        lblPriceText.Text = Format(oRow("JGridPrice"), sPriceFormat)
        PSetTotal()
    End Sub

    Private Sub PSetTotal()
        Dim oGrid As DataTable = oDSGrid.Tables(sVPosGridTableName)
        lblTotalAmt.Text = Format(IIf(oGrid.Rows.Count = 0, 0, oGrid.Compute("sum(JGridAmt)", "")), sAmtFormat)
        iGridCount = IIf(oGrid.Rows.Count = 0, 0, oGrid.Compute("sum(JGridQty)", ""))
        stp5.Text = IIf(bService, "次数:", "数量:") & iGridCount
    End Sub

    ''' <summary>单价：改最后一行的折后单价，不低于 PSelectPOSGoodsLowestPrice 的最低售价。</summary>
    Private Sub PSetPrice(ByVal dNewPrice As Decimal)
        Dim oGrid As DataTable = oDSGrid.Tables(sVPosGridTableName)
        If oGrid.Rows.Count = 0 Then Exit Sub
        Dim oRow As DataRow = oGrid.Rows(oGrid.Rows.Count - 1)
        Dim dLowest As Decimal = objPosClientData.PSelectPOSGoodsLowestPrice(oRow("JGoodsID"), oRow("JMultiUnitID"), iLoginDeptID, iAddRecordSeconds)
        If dNewPrice < dLowest Then
            objmsg.PMsgPosLowestPriceLimit(Format(dLowest, sPriceFormat))
            Exit Sub
        End If
        oRow("JGridPrice") = dNewPrice
        PSetGridAmt(oRow)
    End Sub

    ''' <summary>
    ''' 单品折（最后一行）、整单折（各行）：折扣的百分数。本操作员没有折扣权限（20006、20007）时由有权限的主管输入代码与密码；
    ''' 不低于其折扣下限（TPosOperGoodsDisc）。
    ''' </summary>
    Private Sub PSetDisc(ByVal dRate As Decimal, ByVal bSingle As Boolean)
        Dim oGrid As DataTable = oDSGrid.Tables(sVPosGridTableName)
        If oGrid.Rows.Count = 0 Then Exit Sub
        Dim sFunc As String = " and JFunctionID=" & IIf(bSingle, 20006, 20007)
        Dim iDiscUserID As Integer = iUserID
        If objPosClientData.PHasRecordForDisc(ClientPara.oPosDataDS.Tables("TUserFunc"), " where JUserID=" & iDiscUserID & sFunc, True, iAddRecordSeconds) < 0 Then
            iDiscUserID = objPosClientData.PHasRecordForValidate(ClientPara.oPosDataDS.Tables("VUserAndGroup"), " where JNoUse=0", InputBox("主管代码与密码", lblInput.Text), True, iAddRecordSeconds)
            If iDiscUserID < 0 OrElse objPosClientData.PHasRecordForDisc(ClientPara.oPosDataDS.Tables("TUserFunc"), " where JUserID=" & iDiscUserID & sFunc, True, iAddRecordSeconds) < 0 Then
                objmsg.PMsgIDFromXml(60091)
                Exit Sub
            End If
        End If
        Dim dLowest As Decimal = objPosClientData.PHasRecordForDisc(ClientPara.oPosDataDS.Tables("TPosOperGoodsDisc"), " where JInputrID=" & iDiscUserID, IIf(bSingle, 20006, 20007), True, iAddRecordSeconds)
        If dRate < dLowest Then
            objmsg.PMsgNoLowerDisc(Format(dLowest, "0.00"))
            Exit Sub
        End If
        For i As Integer = IIf(bSingle, oGrid.Rows.Count - 1, 0) To oGrid.Rows.Count - 1
            oGrid.Rows(i)("JGridPrice") = Math.Round(oGrid.Rows(i)("JPointSalePrice") * dRate / 100, 2)
            PSetGridAmt(oGrid.Rows(i))
        Next
    End Sub

    ''' <summary>营业员：按代码取本部门的营业员（PSelectEmployee），记在最后一行与以后各行。</summary>
    Private Sub PSetHandle(ByVal sCode As String)
        Dim oEmpRow As DataRow = objPosClientData.PSelectEmployee(ClientPara.oPosDataDS.Tables("TEmployee"), sCode, iLoginDeptID, iAddRecordSeconds)
        If oEmpRow Is Nothing Then
            objmsg.PMsgString(sCode & objmsg.PReadMsgXml(60335))
            Exit Sub
        End If
        lblJHandleIDText.Text = oEmpRow("JEmpName")
        lblJHandleIDText.Tag = oEmpRow("JID")
        lblJHandleIDText.Visible = True
        Dim oGrid As DataTable = oDSGrid.Tables(sVPosGridTableName)
        If oGrid.Rows.Count > 0 Then oGrid.Rows(oGrid.Rows.Count - 1)("JHandleID") = oEmpRow("JID")
    End Sub

    ''' <summary>开新单：清掉未收款的本单。</summary>
    Private Sub btnIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIns.Click
        oDSGrid.Tables(sVPosGridTableName).Clear()
        PSetTotal()
        PSetlblQty()
        lblPriceText.Text = Format(0, sPriceFormat)
        txtInput.Focus()
    End Sub

    ''' <summary>
    ''' 收款：收本单的应收。输入框空着时收现金（现金不记收款行：应收减去收款行即现金）；输入框里是一种结算方式的编号时按它收：
    ''' 储值卡（JMarkID 1 储值卡、5 会员卡）在储值卡收款窗体中刷卡，别的全额记一行。
    ''' </summary>
    Private Sub btnEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Dim oGrid As DataTable = oDSGrid.Tables(sVPosGridTableName)
        If oGrid.Rows.Count = 0 OrElse Not PIsOnDuty() Then Exit Sub
        Dim dBillAmt As Decimal = oGrid.Compute("sum(JGridAmt)", "")
        Dim oCollectDS As DataSet = objPosClientData.PSelectIntoDS("TPosCollectGrid", "*", " where JID=-1")
        Dim oSettleRows() As DataRow = ClientPara.oPosDataDS.Tables("TPosSettlement").Select("JClassCode='" & Replace(Trim(txtInput.Text), "'", "''") & "'")
        If oSettleRows.Length > 0 AndAlso oSettleRows(0)("JID") <> 1 Then
            Dim oRow As DataRow = oCollectDS.Tables(0).NewRow
            objSystemLogic.PClearRows(oRow, 0)
            oRow("JSettlementID") = oSettleRows(0)("JID")
            oRow("JCollectAmt") = dBillAmt
            oRow("JSaveCardID") = 0
            oRow("JCreditCardNO") = ""
            oCollectDS.Tables(0).Rows.Add(oRow)
            If oSettleRows(0)("JMarkID") = 1 OrElse oSettleRows(0)("JMarkID") = 5 Then
                oRow("JCollectAmt") = 0
                Dim oCardForm As New frmSaveCardCollect
                oCardForm.oRecPosCollectDS = oCollectDS
                oCardForm.iSettlementID = oSettleRows(0)("JID")
                oCardForm.iMarkSaveID = oSettleRows(0)("JMarkID")
                oCardForm.dRecAmt = -dBillAmt
                oCardForm.ShowDialog(Me)
                If Not oCardForm.bOk Then Exit Sub
                For Each oRow In oCollectDS.Tables(0).Select("JCollectAmt=0")
                    oRow.Delete()
                Next
            End If
        End If
        If PSaveBill(dBillAmt, oCollectDS) Then
            txtInput.Text = ""
            lblReceipt.Text = Format(dBillAmt, sAmtFormat)
            btnIns_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' 存单：本单、货品行、收款行与当班的各结算方式合计一并存入本机库（PUpdateAccessWithTrans，也存为最后一单），
    ''' 联网时随即上传；流水号加一。
    ''' </summary>
    Private Function PSaveBill(ByVal dBillAmt As Decimal, ByVal oCollectDS As DataSet) As Boolean
        Dim oBillDS As DataSet = objPosClientData.PSelectIntoDS("TPosBill", "*", " where JID=-1")
        Dim oBillRow As DataRow = oBillDS.Tables(0).NewRow
        objSystemLogic.PClearRows(oBillRow, 0)
        oBillRow("JSequenceID") = CInt(sSequenceCode)
        oBillRow("JMachineID") = iLoginMachineID
        oBillRow("JInputrID") = iUserID
        oBillRow("JStockID") = ClientPara.iStockID
        oBillRow("JBillDate") = Now
        oBillRow("JBillAmt") = dBillAmt
        oBillRow("JGridType") = iGridType
        oBillRow("JTeamCode") = lblJTeamCodeText.Text
        oBillRow("JCustomID") = CInt(lblCustomIDText.Tag)
        oBillRow("JSupClientID") = CInt(lblJSupclientIDTxt.Tag)
        oBillRow("JHandleID") = CInt(lblJHandleIDText.Tag)
        oBillRow("JHighestTemp") = sWeather(0)
        oBillRow("JLowestTemp") = sWeather(1)
        oBillRow("JWeather") = sWeather(2)
        oBillRow("JClientName") = txtJClientName.Text
        oBillRow("JClientAddress") = txtJClientAddress.Text
        oBillDS.Tables(0).Rows.Add(oBillRow)
        Dim oGridDS As DataSet = objPosClientData.PSelectIntoDS("TPosGrid", "*", " where JID=-1")
        For Each oRow As DataRow In oDSGrid.Tables(sVPosGridTableName).Rows
            Dim oNewRow As DataRow = oGridDS.Tables(0).NewRow
            objSystemLogic.PClearRows(oNewRow, 0)
            For Each oColumn As DataColumn In oGridDS.Tables(0).Columns
                If oColumn.ColumnName <> "JID" AndAlso oRow.Table.Columns.Contains(oColumn.ColumnName) AndAlso Not IsDBNull(oRow(oColumn.ColumnName)) Then oNewRow(oColumn) = oRow(oColumn.ColumnName)
            Next
            oGridDS.Tables(0).Rows.Add(oNewRow)
        Next
        Dim oShiftDS As DataSet = Nothing
        If ClientPara.iUseShift > 0 Then
            Dim oShiftBill As DataSet = objPosClientData.PSelectIntoDS("TShiftRecordBill", "JID", " where JShiftStateID=1 and JMachineID=" & iLoginMachineID)
            oShiftDS = objPosClientData.PSelectIntoDS("TShiftRecordGrid", "*", " where JBillID=" & oShiftBill.Tables(0).Rows(0)("JID"))
            Dim dCash As Decimal = dBillAmt
            For Each oRow As DataRow In oCollectDS.Tables(0).Rows
                PAddShiftAmt(oShiftDS, oShiftBill.Tables(0).Rows(0)("JID"), oRow("JSettlementID"), oRow("JCollectAmt"))
                dCash -= oRow("JCollectAmt")
            Next
            PAddShiftAmt(oShiftDS, oShiftBill.Tables(0).Rows(0)("JID"), 1, dCash)
        End If
        If Not objPosClientData.PUpdateAccessWithTrans(oBillDS, oGridDS, oCollectDS, oShiftDS) Then
            objmsg.PMsgIDFromXml(25003)
            Return False
        End If
        If objPosClientData.bIsConnect Then objPosClientData.PSavePosRecordToNetAndDeleLocal(True)
        sSequenceCode = CStr(CInt(sSequenceCode) + 1)
        lblSequenceCodeText.Text = sSequenceCode
        Return True
    End Function

    ''' <summary>当班一种结算方式的收款合计（TShiftRecordGrid）加上 dAmt。</summary>
    Private Sub PAddShiftAmt(ByVal oShiftDS As DataSet, ByVal iShiftID As Integer, ByVal iSettleID As Integer, ByVal dAmt As Decimal)
        Dim oRows() As DataRow = oShiftDS.Tables(0).Select("JSettlementID=" & iSettleID)
        If oRows.Length = 0 Then
            oRows = New DataRow() {oShiftDS.Tables(0).NewRow}
            objSystemLogic.PClearRows(oRows(0), 0)
            oRows(0)("JBillID") = iShiftID
            oRows(0)("JSettlementID") = iSettleID
            oRows(0)("JSettleAmt") = 0
            oShiftDS.Tables(0).Rows.Add(oRows(0))
        End If
        oRows(0)("JSettleAmt") += dAmt
    End Sub

    ''' <summary>退出：经 Closing 确认。</summary>
    Private Sub btnEsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEsc.Click
        Me.Close()
    End Sub
#End Region

End Class
