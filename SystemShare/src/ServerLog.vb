Imports System.IO
Imports SystemShare.sysfunction

Public Class ServerLog
    Inherits ServerMangBasic
    ''' <summary>
    ''' This is the primary startup-service proxy. oWebTSStartup2 is the second one: PChkServerID
    ''' asks it when this one gives no rows, and the update methods choose it for any address other
    ''' than 1.
    ''' </summary>
    Private oTSStartup As SystemShare.WebTSStartup.TSStartUp
    Private oRalraRixLock As New RalraRixShow
    Private oWebTSStartup2 As SystemShare.WebTSStartup2.TSStartUp
    '启动服务和 TSManage 的地址取自程序配置 appSettings（TSStartupUrl、TSStartupUrl2、TSManageUrl），未配置时指向本机（127.0.0.1:8089）
    Public Shared sTSStartupUrl As String = If(Configuration.ConfigurationManager.AppSettings("TSStartupUrl"), "http://127.0.0.1:8089/TSStartup.asmx")
    ''' <summary>
    ''' If() falls back only when the key is absent. A key that is present with an empty value is
    ''' used as it is.
    ''' </summary>
    Public Shared sTSStartupUrl2 As String = If(Configuration.ConfigurationManager.AppSettings("TSStartupUrl2"), "http://127.0.0.1:8089/tsstartup.asmx")
    Public Shared sTSManageUrl As String = If(Configuration.ConfigurationManager.AppSettings("TSManageUrl"), "http://127.0.0.1:8089/TSManage.asmx")


    ''' <summary>
    ''' The URLs are read from the shared fields at construction, so changing those fields later
    ''' affects only new instances. Both proxies get a timeout of 10000.
    ''' </summary>
    Sub New()
        oTSStartup = New SystemShare.WebTSStartup.TSStartUp()
        oTSStartup.Url = sTSStartupUrl
        oTSStartup.Timeout = 10000
        oWebTSStartup2 = New SystemShare.WebTSStartup2.TSStartUp
        oWebTSStartup2.Url = sTSStartupUrl2
        oWebTSStartup2.Timeout = 10000
    End Sub


    ''' <summary>
    ''' Points the shared manage proxy at sTSManageUrl and loads every column of TOnlineUse into the
    ''' shared objNetUse.
    ''' </summary>
    Private Sub PGetNetUseDS()
        oTManage = New oTSManage.TSManage
        oTManage.Url = sTSManageUrl
        objNetUse = oTManage.PSelectFromDB("TOnlineUse", " * ", "", "")
    End Sub

    ''' <summary>
    ''' Returns -1 only when no machine code is found, 0 for unit ID 1008880843, and otherwise 1 or
    ''' the lock check's non-negative result. Trial mode sets bServerTry, 3 users and port 8088. It
    ''' is entered on a negative lock check, or when a unit starting with 2 has no server row.
    ''' Net-use data is loaded afterwards whatever the outcome.
    ''' </summary>
    Function PServerLogin() As Integer
        PServerLogin = -1
        iMachinID = PGetMacCode(1)
        If iMachinID = 0 Then
            objMsg.PMsgIDFromXml(25208)
        Else
            AboutSoftWare.iUserRegCode = iUnitID
            AboutSoftWare.iUserRegMachine = iMachinID
            If SystemPara.iSpecialUserCode = 1009956943 Then
                iUserCount = -1
                sHttpPort = 0
                PServerLogin = oRalraRixLock.PJianchaMe(1009956943, iUserCount, sHttpPort)
                AboutSoftWare.iUserRegCode = SystemPara.iSpecialUserCode
                If PServerLogin < 0 Then
                    PServerLogin = 1
                    SystemPara.bServerTry = True
                    iUserCount = 3
                    sHttpPort = 8088
                End If
            ElseIf iUnitID = 1008880843 Then
                PServerLogin = 0
                iUserCount = -1
                sHttpPort = 0
                GetUnitIDForm.iMachineCode = iMachinID
            Else
                ' A splash form and a wait cursor cover the server query, and the result is 1 from
                ' here on.
                oStartSoftForm = New StartSoft
                Cursor.Current = Cursors.WaitCursor
                PChkServerID()
                oStartSoftForm.Close()
                Cursor.Current = Cursors.Default
                PServerLogin = 1
                ' Nothing means the unit ID failed PChkUnitID or a service call threw.
                If RetDataSet Is Nothing Then
                    iUserCount = -1
                    sHttpPort = 0
                    GetUnitIDForm.iMachineCode = iMachinID
                    ' The first decimal digit of the unit ID picks the check: 1 uses PJianchaMe, 2
                    ' uses PCheckRegisteredMark, and any other digit runs neither. For 2345 the
                    ' digit is 2.
                    If CDbl(Left(CStr(iUnitID), 1)) = 1 Then
                        If oRalraRixLock.PJianchaMe(iUnitID, iUserCount, sHttpPort) < 0 Then
                            PServerLogin = 1
                            SystemPara.bServerTry = True
                            iUserCount = 3
                            sHttpPort = 8088
                        End If
                    ElseIf CDbl(Left(CStr(iUnitID), 1)) = 2 Then
                        If oRalraRixLock.PCheckRegisteredMark(iUnitID, sCompanyName, iMachinID, sHttpPort, iUserCount, False) < 0 Then
                            PServerLogin = 1
                            SystemPara.bServerTry = True
                            iUserCount = 3
                            sHttpPort = 8088
                        Else
                            PServerLogin = 1
                            sHttpPort = 8088
                        End If
                    End If
                ElseIf RetDataSet.Tables(0).Rows.Count = 0 Then
                    iUserCount = -1
                    sHttpPort = 0
                    GetUnitIDForm.iMachineCode = iMachinID
                    If CDbl(Left(CStr(iUnitID), 1)) = 1 Then
                        If oRalraRixLock.PJianchaMe(iUnitID, iUserCount, sHttpPort) < 0 Then
                            PServerLogin = 1
                            SystemPara.bServerTry = True
                            iUserCount = 3
                            sHttpPort = 8088
                        End If
                    ElseIf CDbl(Left(CStr(iUnitID), 1)) = 2 Then
                        PServerLogin = 1
                        SystemPara.bServerTry = True
                        iUserCount = 3
                        sHttpPort = 8088
                        ' Only this case deletes syslogtlib.dat from the system directory.
                        If File.Exists(System.Environment.SystemDirectory & "\syslogtlib.dat") Then
                            File.Delete(System.Environment.SystemDirectory & "\syslogtlib.dat")
                        End If
                    End If
                Else
                    ' With a server row, the version check runs first, and then the port and user
                    ' count come from JHttpPort and JUserCount. The lock checks here ignore their
                    ' results. The server IP is registered only when iNetTryID is 0.
                    PChkServerVersion()
                    sHttpPort = CStr(RetDataSet.Tables(0).Rows(0).Item("JHttpPort"))
                    iUserCount = RetDataSet.Tables(0).Rows(0).Item("JUserCount")
                    If CDbl(Left(CStr(iUnitID), 1)) = 1 Then
                        oRalraRixLock.PJianchaMe(iUnitID, iUserCount, sHttpPort)
                    ElseIf CDbl(Left(CStr(iUnitID), 1)) = 2 Then
                        oRalraRixLock.PCheckRegisteredMark(iUnitID, RetDataSet.Tables(0).Rows(0).Item("JUnitName"), iMachinID, sHttpPort, iUserCount, True)
                    End If
                    If SystemPara.iNetTryID = 0 Then
                        PSetServerIP(iUnitID)
                    End If
                End If
            End If
        End If
        If SystemPara.bNetUse Then Call PGetNetUseDS()
    End Function

    ''' <summary>
    ''' iAddress 1 selects the primary service and any other value selects the second. The language
    ''' code is always "CH".
    ''' </summary>
    Function PChkUpdateDir(ByVal sVer As String, ByVal iAddress As Integer) As Boolean
        PChkUpdateDir = False
        If iAddress = 1 Then
            PChkUpdateDir = oTSStartup.PChkUpdate(sVer, "CH")
        Else
            PChkUpdateDir = oWebTSStartup2.PChkUpdate(sVer, "CH")
        End If
    End Function

    ''' <summary>
    ''' TStream is replaced by the downloaded bytes, and the length returned through ilen is not
    ''' used.
    ''' </summary>
    Sub PChkUpdateReStream(ByRef TStream() As Byte, ByVal sVer As String, ByVal sFileName As String, ByVal iAddress As Integer)
        Dim ilen As Long
        If iAddress = 1 Then
            TStream = oTSStartup.PUpdateDownLoad(sVer, "CH", sFileName, ilen)
        Else
            TStream = oWebTSStartup2.PUpdateDownLoad(sVer, "CH", sFileName, ilen)
        End If
    End Sub

    ''' <summary>
    ''' Compares the server's version with the fixed local string, and stops here when they are
    ''' equal or the server value is blank. Otherwise, if the download address is not blank and the
    ''' user answers yes to message 25008, Serversetup.exe is downloaded to the startup folder and
    ''' started without waiting.
    ''' </summary>
    Private Sub PChkServerVersion()
        Dim sVerNo As String
        sVerNo = Trim(RetDataSet.Tables(0).Rows(0).Item("JServerVer"))
        sVer = "2011.03.20110316"
        If sVer = sVerNo Or sVerNo = "" Then Exit Sub
        sDownLoadAdd = RetDataSet.Tables(0).Rows(0).Item("JServerDownload")
        If Not (Trim(sDownLoadAdd) = "") Then
            Try
                If objMsg.PMsgAskIDFromXml(25008) Then
                    oStatusForm = New StatusForm
                    oStatusForm.Show("正在下载软件新版本(从V" & sVer & " 升级到V" & sVerNo & ")，如果网速较慢将会花费较长时间，请等待。", Nothing)
                    Cursor.Current = Cursors.WaitCursor
                    Dim sFileName As String
                    sFileName = Application.StartupPath
                    sFileName += "\Serversetup.exe"
                    PDownload(sFileName, sDownLoadAdd)
                    System.Diagnostics.Process.Start(sFileName)
                    oStatusForm.Close()
                    Cursor.Current = Cursors.Default
                End If
            Catch ex As Exception
                objMsg.PMsgIDFromXml(25207)
            Finally
                ' Runs whatever the outcome of the prompt or download, but only when a download
                ' address exists, and kills every process with the given name.
                Dim p As Process
                Dim ps() As Process = Process.GetProcessesByName("RalraRix")
                For Each p In ps
                    p.Kill()
                Next
            End Try

        End If
    End Sub

    ''' <summary>
    ''' A unit ID that fails PChkUnitID skips both services and leaves bNoCon False. Otherwise the
    ''' primary service is asked, then the second one when the result is missing or has no rows. An
    ''' exception from the last call made leaves RetDataSet Nothing and bNoCon True.
    ''' </summary>
    Private Sub PChkServerID()
        If Not PChkUnitID() = True Then
            RetDataSet = Nothing
            bNoCon = False
            Exit Sub
        End If
        Try
            RetDataSet = oTSStartup.PChkServerID(iUnitID, iMachinID)
            bNoCon = False
        Catch ex As Exception
            RetDataSet = Nothing
            bNoCon = True
        End Try
        Try
            ' OrElse stops at the first true test, so Tables(0) is read only when a table exists.
            If (RetDataSet Is Nothing OrElse RetDataSet.Tables.Count = 0 OrElse RetDataSet.Tables(0).Rows.Count = 0) Then
                RetDataSet = oWebTSStartup2.PChkServerID(iUnitID, iMachinID)
                bNoCon = False
                If (RetDataSet Is Nothing AndAlso RetDataSet.Tables.Count = 0 AndAlso RetDataSet.Tables(0).Rows.Count = 0) Then
                    iGetAddress = 2
                End If
            End If
        Catch ex As Exception
            RetDataSet = Nothing
            bNoCon = True
        End Try

    End Sub

    ''' <summary>
    ''' Any failure is swallowed, so callers get no sign that the clear failed.
    ''' </summary>
    Public Sub PClearIP()
        Try
            oTSStartup.PClearIP(iUnitID)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each service is told separately, so a failure at the first still lets the second run. The
    ''' parameter hides the shared unit ID.
    ''' </summary>
    Public Sub PSetServerIP(ByVal iUnitID As Integer)
        Try
            oTSStartup.PSetServerIP(iUnitID)
        Catch ex As Exception

        End Try
        Try
            oWebTSStartup2.PSetServerIP(iUnitID)
        Catch ex As Exception

        End Try
    End Sub
End Class
