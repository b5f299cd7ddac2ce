' Runs the startup sequence of the POS front-end form. It stops early if another POS process is
' running, if login fails, or if the local Access database is missing or cannot be opened. Before
' each early close except the login failure, it sets ClientPara.iStartStep to 10. Once the
' database is open, it upgrades the database, copies the session identity and number formats from
' ClientPara, and loads basic data. It then binds the bill grid and sets up menus, the stock
' selector and timers according to the version and shift settings. The helpers below choose the
' default stock from TPosPara, place the on-screen buttons, fetch weather text from two web
' services in turn, show a menu by version code and bind the grid.
Imports ClientDataManage
Imports SystemShare
Imports ClientShare
Imports UserManage
Imports BasicEdit
Imports QueryClient
Imports C1.Win.C1FlexGrid

Partial Public Class frmPosInterfaceForm
    Inherits frmEventSupport

#Region "Load事件"
    Private Sub frmFace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set first and cleared only after the FlgBill_BeforeEdit call near the end, so that call
        ' still runs with the flag True.
        bIsFormLoad = True

        '2010-07-06 软件升级自动加入防火墙
        Try
            ' Any failure here is ignored, so startup goes on without it.
            sysFunction.PAddFilewall(Application.StartupPath, "TortaNo.exe")
        Catch ex As Exception
        End Try

        '先判断有无进程
        Dim bProcRunning As Boolean = objSystemLogic.PChkProc("TSPOS")
        If bProcRunning = True Then
            ClientDataManage.ClientPara.iStartStep = 10
            Me.Close()
            Exit Sub
        End If

        Try
            ' Only the first line of AStationPara.dat is read. Mid(s, Len(s)) gives its last
            ' character, so a line ending in "2" changes the title. Only an IOException is caught
            ' and shown.
            Dim oSR As New System.IO.StreamReader(Application.StartupPath + "\AStationPara.dat")
            Dim sCurVer As String
            sCurVer = oSR.ReadLine()
            oSR.Close()
            If Mid(sCurVer, Len(sCurVer)) = "2" Then
                Me.Text = "启网美容系统前台"
            End If
        Catch err As System.IO.IOException
            MsgBox(err.Message, MsgBoxStyle.Critical, "提示")
        End Try

        If System.IO.File.Exists(Application.StartupPath + "\poslogo.bmp") Then
            ptbLogo.Image = System.Drawing.Image.FromFile(System.IO.Path.Combine(Application.StartupPath, "poslogo.bmp"))
        End If

        '当是asp模式时页面登陆到POS系统，故不用弹出登陆界面
        If SystemPara.bAsp = True Then
        Else
            ' A False result closes the form without setting iStartStep, unlike the other early
            ' exits.
            If PStartLoginForm(80008) = False Then
                Me.Close()
                Exit Sub
            End If
        End If

        If Not System.IO.File.Exists(Application.StartupPath + "\PosDB.mdb") Then
            ClientDataManage.ClientPara.iStartStep = 10
            objmsg.PMsgIDFromXml(60641)
            Me.Close()
            Exit Sub
        End If

        '连接数据库
        If Me.PGetAccessDB = False Then
            ClientDataManage.ClientPara.iStartStep = 10
            Me.Close()
            Exit Sub
        End If

        '检查是否更新数据库
        Dim oPosUpGrade As New PosUpGrade
        oPosUpGrade.PUpgradePosDB(objSystemLogic.PRightStrToInt("2011.03.20110316"))

        ' Quantity and price formats come from ClientPara, but amounts always use two decimals.
        iLoginMachineID = ClientPara.iMachineID
        iLoginDeptID = ClientPara.iDeptID
        iUserID = ClientPara.iUserID
        iUserGroupID = ClientPara.iParentGroupID
        sQtyFormat = ClientPara.sQtyDecBit
        sPriceFormat = ClientPara.sPriceDecBit
        sAmtFormat = "0.00"
        ''取时限
        PGetLimitTime()
        PGetLoginDeptName()

        ''获取基础数据
        PGetBasicData(True)

        PLoginInitialize()
        lblTitle.Text = ClientPara.sWindowsCaption
        PInitializeLblText()

        ''注册计时器所需参数；
        PInitializeDSBillGrid()

        PBindFlexGrid()
        PChangeColWidth()
        Me.txtInput.Focus()

        ' Both dialogs are created once here and kept on the form for later use.
        oFrmMemberCard = New frmInputMemberCard()
        oFrmTemporalBill = New frmTemporalBill
        ''
        Me.WindowState = FormWindowState.Maximized   ''窗体最大化状态；
        ''   
        oTimer.Enabled = True  ''初始化窗体,计时器设置活动
        ''
        bStartChkMsg = True

        '设置汇率
        oPOSOperate.PSetDispRate()

        ' Trade version 6 builds the auxiliary attribute schema and shows two entry-mode radio
        ' buttons, with rdbOneKey preselected.
        If iTradeVer = 6 Then
            Me.PBuildAuxAttSchema()

            '显示排序格
            Me.rdbOneKey.Visible = True
            Me.rdbShowAuxAtt.Visible = True
            '缺省选择‘录单方式1’
            Me.rdbOneKey.Checked = True
        End If

        '前台打单为实习单
        If ClientPara.iPOSBillPracticeID = 1 Then
            Me.lblPractise.Visible = True
        End If

        '如果是尝试版，则先显示尝试版的单据
        If SystemPara.iNetTryID > 0 Then
            PSubmitF1()
        End If

        Me.PDisBalanceMnu()

        ' 清除团队信息
        objPosClientData.PClearTeamCode()

        Me.stbPos.Panels.Item(1).Text = ClientPara.iAccID
        PSize(1, 0)

        ' iIsOnDuty drives the menus. 1 enables only clock-out. 2 enables only clock-in and shows
        ' a message. 3 disables both. With shifts on, mnuCollectCount is removed; without them,
        ' both duty items are removed.
        If ClientPara.iUseShift > 0 Then
            PIsStillOnDuty()
            Select Case iIsOnDuty
                Case 1
                    mnuOnDuty.Enabled = False
                    mnuOutDuty.Enabled = True
                Case 2
                    mnuOnDuty.Enabled = True
                    mnuOutDuty.Enabled = False
                    objmsg.PMsgIDFromXml(60564)  ''请先上班；
                Case 3
                    mnuOnDuty.Enabled = False
                    mnuOutDuty.Enabled = False
            End Select
            Me.cmuOtherMenu.MenuItems.Remove(mnuCollectCount)
        Else
            '不启用换班
            Me.cmuOtherMenu.MenuItems.Remove(mnuOnDuty)
            Me.cmuOtherMenu.MenuItems.Remove(mnuOutDuty)
        End If


        ' Int keeps only the tens group of the version: iVerID 35 gives 3 and keeps the client
        ' name and address fields, while 42 gives 4 and hides them.
        If Int(SystemPara.iVerID / 10) <> 3 And Int(SystemPara.iVerID / 10) <> 9 Then
            '不是幼教版本，隐藏
            lblJClientName.Visible = False
            txtJClientName.Visible = False
            lblJClientAddress.Visible = False
            txtJClientAddress.Visible = False
        End If

        ' Any exception in this block is swallowed. The white background below is still applied.
        Try
            lblJStock.Visible = True
            cmbJStock.Visible = True
            cmbJStock.DropDownWidth = 180
            ''不允许自行选择仓库
            cmbJStock.Enabled = False
            ' Stock rows are filtered to the login department. The combo is disabled, so its value
            ' is set only in code, by PSetStock.
            Me.oCurStockDS = objPosClientData.PSelectDSByTable(ClientPara.oPosDataDS.Tables("TStock"), "TStock", "JDeptID", ClientPara.iDeptID, iAddRecordSeconds)
            If SystemLogic.PDSHasRows(oCurStockDS) Then
                cmbJStock.DataSource = oCurStockDS.Tables(0)
                cmbJStock.DisplayMember = "JClassName"
                cmbJStock.ValueMember = "JID"
            End If

            If ClientPara.bTakeMethod = True Then
                lblJTakeMethod.Visible = False
                cmbJTakeMethod.Visible = False

                cmbJTakeMethod.DropDownWidth = 180
                ' Rows with JFunctionID 30182 are copied into a clone behind a first row cleared
                ' by PClearRows. Selecting index 0 therefore starts on that empty choice.
                Dim dsSort As DataSet = objPosClientData.PSelectDSByTable(ClientPara.oPosDataDS.Tables("TBasicSort"), "TBasicSort", "JFunctionID", 30182, iAddRecordSeconds)
                If SystemLogic.PDSHasRows(dsSort) Then
                    Dim oDS As DataSet = dsSort.Clone
                    Dim oRow As DataRow = oDS.Tables(0).NewRow
                    objSystemLogic.PClearRows(oRow, 0)
                    oDS.Tables(0).Rows.Add(oRow)
                    oDS.Merge(dsSort)
                    cmbJTakeMethod.DataSource = oDS.Tables(0)
                    cmbJTakeMethod.DisplayMember = "JClassName"
                    cmbJTakeMethod.ValueMember = "JID"
                    cmbJTakeMethod.SelectedIndex = 0
                End If
            End If
            PGetStockName()

            If ClientPara.iSeleMulitGoods = 1 Then
                Me.tipFlgBill.SetToolTip(FlgBill, "按Ctrl+Q键时取消所有已选项")
            End If
        Catch ex As Exception

        End Try
        cmbJStock.BackColor = Color.White

        Dim oAccessData As New AccessOperate
        ' Row index 2 gives the period when its JTimecount is positive. Otherwise row 4 is used if
        ' its JTimeSpan is 1, and otherwise the period is 0. iIndex is 1 only when row 2's
        ' JTimeSpan is positive.
        Dim ds As DataSet = oAccessData.PSelectIntoDS("TimeLimit", " * ", "")
        If ds.Tables(0).Rows.Count > 0 Then
            If ds.Tables(0).Rows(2)("JTimecount") > 0 Then
                iTimeSpan = ds.Tables(0).Rows(2)("JTimecount")
            ElseIf ds.Tables(0).Rows(4)("JTimecount") > 0 And ds.Tables(0).Rows(4)("JTimeSpan") = 1 Then
                iTimeSpan = ds.Tables(0).Rows(4)("JTimecount")
            Else
                iTimeSpan = 0
            End If

            If ds.Tables(0).Rows(2)("JTimeSpan") > 0 Then
                iIndex = 1
            Else
                iIndex = 0
            End If

        End If
        ' The worker starts every time. The timer runs only when a period was found, and its unit
        ' is minutes: 5 gives 5*60*1000 = 300000 ms.
        TheadWorker.RunWorkerAsync()
        If iTimeSpan > 0 Then
            Theadtimer.Interval = iTimeSpan * 60 * 1000
            Theadtimer.Enabled = True
        End If

        ' These are offsets from the keyboard button's bottom-right corner. For example, X=400 and
        ' Width=50 give iWidth = 450 - 307 = 143.
        iWidth = Me.btnKeyboard.Location.X + Me.btnKeyboard.Width - 307
        iHeight = Me.btnKeyboard.Location.Y + Me.btnKeyboard.Height - 270
        Me.tipFlgBill.SetToolTip(Me.btnKeyboard, "小键盘")

        ' The stp5 panel shows iGridCount, and PSize is then called with its index and 20.
        Me.stbPos.Panels.Item(Me.stbPos.Panels.IndexOf(Me.stp5)).Text = "次数:" & iGridCount
        PSize(Me.stbPos.Panels.IndexOf(Me.stp5), 20)
        Me.rdbService.Checked = True
        bService = True
        ' bService is set just before this call, and PSetStock relies on it to pick the
        ' service-mode stock parameter.
        Me.FlgBill_BeforeEdit(Nothing, Nothing)
        bIsFormLoad = False
        PSetFlexGridCol()
        Call PSetStock()
        ' All three weather slots are emptied here. Only PGetWeather fills them.
        sWeather(0) = ""
        sWeather(1) = ""
        sWeather(2) = ""
        '幼教按钮
        If SystemPara.iVerID / 10 = 1 Then
            Me.btnJMarkAcc.Visible = True
            Me.lblJSupclientID.Visible = True
            Me.lblJSupclientIDTxt.Visible = True
            Me.btnPgDn.Visible = True
        End If

    End Sub
#End Region

#Region "设置仓库"

    Private Sub PSetStock()

        Dim rows() As DataRow
        If bService = True Then
            ' Service mode reads parameter 48 and other modes read parameter 1. The first row's
            ' JPara is selected, and ClientPara.iStockID is then read back from the combo.
            rows = ClientDataManage.ClientPara.oPosDataDS.Tables("TPosPara").Select("JParaOrderID=48")
        Else
            rows = ClientDataManage.ClientPara.oPosDataDS.Tables("TPosPara").Select("JParaOrderID=1")
        End If

        If Not rows Is Nothing Then
            If rows.Length > 0 Then
                cmbJStock.SelectedValue = rows(0).Item("JPara")
                ClientDataManage.ClientPara.iStockID = cmbJStock.SelectedValue
            End If
        End If

    End Sub

#End Region

#Region "设置数字按钮"
    ''' <summary>
    ''' The buttons are laid out in two rows, at y 0 and y 40, on a 56-pixel horizontal step.
    ''' </summary>
    Private Sub PSetButton()
        '2011-1-25根据无键盘操作的功能添加数字按钮
        Me.btnPgUp.Location = New System.Drawing.Point(56, 40)
        Me.btnF10.Location = New System.Drawing.Point(392, 0)
        Me.btnEsc.Location = New System.Drawing.Point(448, 0)
        Me.btnEnd.Location = New System.Drawing.Point(56, 40)
        Me.btnEnter.Location = New System.Drawing.Point(112, 40)
        Me.btnIns.Location = New System.Drawing.Point(168, 40)
        Me.btnPgUp.Location = New System.Drawing.Point(224, 40)
        Me.btnSaleCard.Location = New System.Drawing.Point(280, 40)
        Me.btnCardMaintenance.Location = New System.Drawing.Point(392, 40)
        Me.btnCardReplace.Location = New System.Drawing.Point(448, 40)
        Me.btnHome.Visible = True
        Me.btnFillCard.Location = New System.Drawing.Point(504, 40)
        Me.btnHome.Location = New System.Drawing.Point(336, 40)

    End Sub
#End Region

#Region "得到天气信息"
    Private Sub PGetWeather()
        ' The city is parameter 47 for this machine. If no row is found, sCity keeps its previous
        ' value.
        Dim ds As DataSet = frmEventSupport.objClientData.PSelectByFields("TPosPara", "JParaText", " where JParaOrderID=47 and JMachineID=" & iLoginMachineID)
        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    sCity = ds.Tables(0).Rows(0)("JParaText")
                End If
            End If
        End If

        Dim str() As String = Nothing
        sWeather(0) = ""
        sWeather(1) = ""
        sWeather(2) = ""
        If sCity = "" Then Exit Sub
        ' The first service has a 5-second timeout and takes its URL from the Weather1 setting.
        ' Errors are swallowed, which leaves str Nothing and leads to the second service.
        Dim ws1 As New Weather1.WeatherWebService()
        ws1.Timeout = 5000
        ws1.Url = System.Configuration.ConfigurationManager.AppSettings("Weather1")
        Try
            str = ws1.getWeatherbyCityName(sCity)
        Catch ex As Exception

        End Try
        Dim arrTemperature() As String
        If Not str Is Nothing Then
            ' In the first service's result, element 5 is split on "/" into the two temperature
            ' slots. Slot 2 gets the last two characters of element 6, a comma, and element 7.
            arrTemperature = str(5).Split("/")
            sWeather(2) = Microsoft.VisualBasic.Right(str(6), 2) + "," + str(7)
            sWeather(0) = arrTemperature(0).Trim
            If arrTemperature.Length > 1 Then sWeather(1) = arrTemperature(1).Trim
        Else
            Dim ws As New Weather2.Service()
            ws.Timeout = 5000
            ws.Url = System.Configuration.ConfigurationManager.AppSettings("Weather2")
            Try
                str = ws.getWeatherbyCityName(sCity, Weather2.theDayFlagEnum.Today)
            Catch ex As Exception

            End Try
            If Not str Is Nothing Then
                ' In the second service's result, element 3 is split on "~", and "℃" is added to
                ' the first part only. Slot 2 joins elements 2 and 4.
                arrTemperature = str(3).Split("~")
                sWeather(2) = str(2) + "," + str(4)
                sWeather(0) = arrTemperature(0) + "℃"
                If arrTemperature.Length > 1 Then sWeather(1) = arrTemperature(1).Trim
            End If
        End If
    End Sub

#End Region
    ''
    ''计费美容需求新增控件；
#Region "计费美容相关__需求更新"


    ''美餐结算    '' 
    Private Sub PDisBalanceMnu()
        ' No Int is applied here, so only iVerID 40, 50, 70 or 80 match exactly. For example, 45
        ' gives 4.5 and hides the menu.
        If SystemPara.iVerID / 10 = 4 Or SystemPara.iVerID / 10 = 5 Or SystemPara.iVerID / 10 = 7 Or SystemPara.iVerID / 10 = 8 Then
            Me.mnuDoanLoadECData.Visible = True
        Else
            Me.mnuDoanLoadECData.Visible = False
        End If
    End Sub

#End Region

#Region "绑定ap网格"
    Private Sub PBindFlexGrid()
        ' The grid binds to the sVPosGridTableName table in oDSGrid. Columns are then set up, and
        ' Load sets them up again later.
        Me.FlgBill.SetDataBinding(oDSGrid, sVPosGridTableName)
        PSetFlexGridCol()
    End Sub
#End Region

End Class
