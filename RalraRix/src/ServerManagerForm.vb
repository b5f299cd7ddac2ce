Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports SystemShare
Imports DataAccess

''' <summary>
''' 服务器主窗口：登录(注册检查)后在 TCP 通道上发布中间层，列出账套，打开各账套管理窗体，
''' 并按设置定时提交IP、自动备份、自动升级。
''' </summary>
Public Class ServerManagerForm
    '''<summary>服务器版本，客户端登录时送来的版本号(iDALPara(1))与它相同</summary>
    Private Const sServerVer As String = "2011.03.20110316"
    Private Shared oChannel As Tcp.TcpChannel
    '''<summary>账套管理登录(管理员密码)已通过</summary>
    Private bAdminPass As Boolean
    Private oAccListDS As DataSet

#Region "中间层服务"
    ''' <summary>
    ''' 在端口 iPort 的 TCP 通道上发布中间层的 12 个类，客户端以 tcp://服务器:端口/TSDAL_类名 取得。
    ''' TransXml、SingleInstance 在实例内排队处理调用，为单一实例；其余每次调用一个新实例。
    ''' </summary>
    Public Shared Sub PStartService(ByVal iPort As Integer)
        If Not oChannel Is Nothing Then Exit Sub
        oChannel = New Tcp.TcpChannel(iPort)
        ChannelServices.RegisterChannel(oChannel, False)
        For Each oType As Type In New Type() {GetType(TransData), GetType(QueryData), GetType(TransBill), GetType(TransAccount), _
                                              GetType(TransAccBill), GetType(TransOnlyBill), GetType(TransPosAccount), GetType(DeleLogic), _
                                              GetType(SingleInstance), GetType(TransBasic), GetType(TransXml), GetType(TransAccess)}
            If oType Is GetType(TransXml) Or oType Is GetType(SingleInstance) Then
                RemotingConfiguration.RegisterWellKnownServiceType(oType, "TSDAL_" & oType.Name, WellKnownObjectMode.Singleton)
            Else
                RemotingConfiguration.RegisterWellKnownServiceType(oType, "TSDAL_" & oType.Name, WellKnownObjectMode.SingleCall)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 服务器登录：用户号取自本机 AStationPara.dat 第一行，未注册时输入用户号后再登录。
    ''' 登录设定允许的用户数和服务端口(试用版 3 个用户、8088)。
    ''' </summary>
    Private Function PServerLogin() As Boolean
        oServerLog = New ServerLog
        Try
            Using sr As New IO.StreamReader(Application.StartupPath & "\AStationPara.dat")
                ServerMangBasic.iUnitID = CInt(sr.ReadLine())
            End Using
        Catch ex As Exception
        End Try
        If oServerLog.PServerLogin() < 0 Then Return False
        If ServerMangBasic.sHttpPort = 0 Then
            Dim oGetUnitIDForm As New GetUnitIDForm
            oGetUnitIDForm.sQuestion = "服务器注册："
            oGetUnitIDForm.ShowDialog()
            If Not oGetUnitIDForm.bClose Then Return False
            IO.File.WriteAllText(Application.StartupPath & "\AStationPara.dat", oGetUnitIDForm.iUnitID & vbCrLf)
            If oServerLog.PServerLogin() < 0 Then Return False
        End If
        Return ServerMangBasic.sHttpPort > 0
    End Function
#End Region

    Private Sub ServerManagerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not PServerLogin() Then
            Me.Close()
            Exit Sub
        End If
        '中间层所用的客户端版本、服务器参数和允许的工作站
        MiddleLayerPara.iClientVer = oSystemLogic.PRightStrToInt(sServerVer)
        MiddleLayerPara.iPOSVer = MiddleLayerPara.iClientVer
        oServerData.PGetSerParaDS(oServerData.PReadXML("SAdminCon.xml"))
        oServerData.PReflashPmtStation()
        PStartService(ServerMangBasic.sHttpPort)

        stbServer.Text = "服务端口：" & ServerMangBasic.sHttpPort & "    用户数：" & ServerMangBasic.iUserCount & IIf(SystemPara.bServerTry, "    试用版", "")
        PFillAccList()
        PSetTallaZoTimer(oServerData.PReadXML("SAdminCon.xml").Tables(0).Rows(0)("JTallaZoPara1"))
        Dim oUpdateDS As DataSet = oServerData.PReadXML("AutoUpdateSet.xml")
        tmeAutoUpgrade.Enabled = Not oUpdateDS Is Nothing AndAlso oUpdateDS.Tables(0).Rows(0)("JDay") > 0
        tmeAutoBackUp.Start()
    End Sub

    Private Sub ServerManagerForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If oServerLog Is Nothing Or oAccListDS Is Nothing Then Exit Sub
        '退出时提示备份
        Dim oRow As DataRow = oServerData.PReadXML("SAdminCon.xml").Tables(0).Rows(0)
        If oRow("JBackUpType") = 2 AndAlso MsgBox("退出前备份所有账套吗？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "RalraRix") = MsgBoxResult.Yes Then
            PBackUpAll(oRow)
        End If
        oServerLog.PClearIP()
    End Sub

    Private Sub PFillAccList()
        oAccListDS = oServerData.PReadXML("SAccUnitSet.xml")
        lvwAccountSet.Items.Clear()
        If oAccListDS Is Nothing Then Exit Sub
        For Each oRow As DataRow In oAccListDS.Tables(0).Rows
            lvwAccountSet.Items.Add(New ListViewItem(New String() {CStr(oRow("JAccountSetID")), CStr(oRow("JAccountSetName")), CStr(oRow("JDBName"))}))
        Next
    End Sub

    '''<summary>所有账套备份到备份路径，文件名为 数据库名_yyyyMMdd.TS</summary>
    Private Sub PBackUpAll(ByVal oAdminRow As DataRow)
        Dim sPassword As String = sysFunction.PGetPassNumber(CStr(oAdminRow("JBackupPassword")))
        For Each oRow As DataRow In oAccListDS.Tables(0).Rows
            oServerData.PBackUpDataBase(oRow("JDBName"), oAdminRow("JBackUpPath") & oRow("JDBName") & "_" & Format(Now, "yyyyMMdd") & ".TS", True, sPassword)
        Next
    End Sub

#Region "定时器"
    '''<summary>每隔 iMinute 分钟提交一次本服务器IP，0 为不提交</summary>
    Private Sub PSetTallaZoTimer(ByVal iMinute As Integer)
        tmeTallaZo.Enabled = iMinute > 0
        If iMinute > 0 Then tmeTallaZo.Interval = iMinute * 60000
    End Sub

    Private Sub tmeTallaZo_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeTallaZo.Tick
        oServerLog.PSetServerIP(ServerMangBasic.iUnitID)
    End Sub

    '''<summary>自动备份：相隔天数已到且到了设定的钟点</summary>
    Private Sub tmeAutoBackUp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeAutoBackUp.Tick
        Dim oDS As DataSet = oServerData.PReadXML("SAdminCon.xml")
        Dim oRow As DataRow = oDS.Tables(0).Rows(0)
        If oRow("JBackUpType") = 1 AndAlso Now.Hour = oRow("JBackUpHour") AndAlso Now >= CDate(oRow("JLastBackUpTime")).Date.AddDays(oRow("JBackUpDays")) Then
            oRow("JLastBackUpTime") = Now
            oServerData.PWriteXML("SAdminCon.xml", oDS)
            PBackUpAll(oRow)
        End If
    End Sub

    '''<summary>自动升级：到了 AutoUpdateSet.xml 的升级日期(JUpTime)时检查并下载新版本，再定下次日期</summary>
    Private Sub tmeAutoUpgrade_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeAutoUpgrade.Tick
        Dim oDS As DataSet = oServerData.PReadXML("AutoUpdateSet.xml")
        Dim oRow As DataRow = oDS.Tables(0).Rows(0)
        If oRow("JDay") = 0 OrElse Now < CDate(oRow("JUpTime")) Then Exit Sub
        oRow("JUpTime") = Now.Date.AddDays(oRow("JDay")).ToString()
        oServerData.PWriteXML("AutoUpdateSet.xml", oDS)
        Try
            If oServerLog.PChkUpdateDir(sServerVer, oServerLog.iGetAddress) Then
                Dim bytFile() As Byte = Nothing
                oServerLog.PChkUpdateReStream(bytFile, sServerVer, "Serversetup.exe", oServerLog.iGetAddress)
                IO.File.WriteAllBytes(Application.StartupPath & "\Serversetup.exe", bytFile)
                Process.Start(Application.StartupPath & "\Serversetup.exe")
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "菜单"
    '''<summary>账套管理登录，每次运行只需一次</summary>
    Private Function PChkAdmin() As Boolean
        If Not bAdminPass Then
            Dim oForm As New AdminPasswordForm
            oForm.iFunctionID = 0
            oForm.ShowDialog()
            bAdminPass = oForm.bPass
        End If
        Return bAdminPass
    End Function

    '''<summary>选中的账套号，未选为 0</summary>
    Private Function PSeleAccountID() As Integer
        If lvwAccountSet.SelectedItems.Count = 0 Then Return 0
        Return CInt(lvwAccountSet.SelectedItems(0).Text)
    End Function

    Private Sub PShowForm(ByVal oForm As Form)
        If PChkAdmin() Then oForm.ShowDialog()
    End Sub

    Private Sub mnuCreateAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateAcc.Click, mnuModifyAcc.Click
        Dim oForm As New CreateAccountForm
        oForm.sUnitID = CStr(ServerMangBasic.iUnitID)
        If sender Is mnuCreateAcc Then
            oForm.iOperationID = 35010
        Else
            oForm.iOperationID = 35020
            oForm.iAccountID = PSeleAccountID()
            If oForm.iAccountID = 0 Then Exit Sub
        End If
        PShowForm(oForm)
        PFillAccList()
    End Sub

    Private Sub mnuBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBackup.Click, mnuRestore.Click, mnuClearAcc.Click, mnuClearStock.Click, mnuClearPos.Click
        If oAccListDS Is Nothing Then Exit Sub
        Dim oForm As New BackupAccountForm
        oForm.iOperationID = Array.IndexOf(New Object() {mnuBackup, mnuRestore, mnuClearAcc, mnuClearStock, mnuClearPos}, sender)
        oForm.oListDS = oAccListDS
        PShowForm(oForm)
        PFillAccList()
    End Sub

    Private Sub mnuCompanyInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCompanyInfo.Click
        If PSeleAccountID() = 0 Then Exit Sub
        Dim oForm As New CompanyInfo
        oForm.iAccountID = PSeleAccountID()
        PShowForm(oForm)
    End Sub

    Private Sub mnuMobilePos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMobilePos.Click
        If PSeleAccountID() = 0 Then Exit Sub
        Dim oForm As New MobilePosFunction
        oForm.iAccountID = PSeleAccountID()
        PShowForm(oForm)
    End Sub

    Private Sub mnuImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        PShowForm(New ImportBasicData)
    End Sub

    Private Sub mnuServerPara_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuServerPara.Click
        PShowForm(New ServerParaForm)
    End Sub

    Private Sub mnuBackUpAutos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBackUpAutos.Click
        PShowForm(New BackUpAutos)
    End Sub

    Private Sub mnuTallaZoPara_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTallaZoPara.Click
        Dim oForm As New TallaZoParaForm
        PShowForm(oForm)
        If oForm.bOk Then PSetTallaZoTimer(oForm.iHandOverID)
    End Sub

    Private Sub mnuUpdateSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpdateSet.Click
        PShowForm(New UpdateSet)
    End Sub

    Private Sub mnuMachineCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMachineCode.Click
        PShowForm(New MachineCodeMark)
    End Sub

    Private Sub mnuMachineCodeAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMachineCodeAcc.Click
        PShowForm(New MachineCodeAccMark)
    End Sub

    Private Sub mnuTSMReg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTSMReg.Click
        PShowForm(New TSMReg)
    End Sub

    Private Sub mnuAdminPw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdminPw.Click
        Dim oForm As New AdminPasswordForm
        oForm.iFunctionID = 1
        oForm.ShowDialog()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        oAboutSoft = New AboutSoftWare
        oAboutSoft.ShowDialog()
    End Sub
#End Region
End Class
