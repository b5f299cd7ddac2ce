Imports SystemShare.sysFunction

''' <summary>
''' 客户端登录（ServerLog 的客户端对应）：取得服务器地址和端口。
''' 固定IP/VPN/局域网方式的地址和端口取自 AStationPara.dat（LocalRegForm 写入）；
''' 动态IP方式向启动服务查询服务器地址（PChkClientID），查询结果同时带回登录消息。
''' 返回 "No" 表示用户号不对，须注册；返回 "" 表示取不到地址。
''' </summary>
Public Class ClientLog
    Inherits ServerMangBasic
    Private oTSStartup As New WebTSStartup.TSStartUp
    Private oWebTSStartup2 As New WebTSStartup2.TSStartUp
    Private Shared oLoginMsgDS As New DataSet

    Sub New()
        oTSStartup.Url = ServerLog.sTSStartupUrl
        oTSStartup.Timeout = 10000
        oWebTSStartup2.Url = ServerLog.sTSStartupUrl2
        oWebTSStartup2.Timeout = 10000
    End Sub

    Public Function PClientLogin(ByVal iFunctionID As Integer) As String
        Dim oRegLogic As New RegLogic
        iMachinID = PGetMacCode(iFunctionID)
        AboutSoftWare.iUserRegCode = iUnitID
        AboutSoftWare.iUserRegMachine = iMachinID
        GetUnitIDForm.iMachineCode = iMachinID
        RegLogic.iUnitID = iUnitID
        RegLogic.iMachinID = iMachinID
        RegLogic.iFunctionID = iFunctionID
        oRegLogic.PChkLocalReg()
        If RegLogic.bLocalReg Then
            sHttpPort = Val(oRegLogic.sPort)
            Return oRegLogic.sIP
        End If
        If Not PChkUnitID() Then Return "No"
        PChkClientID()
        If RetDataSet Is Nothing OrElse RetDataSet.Tables.Count = 0 OrElse RetDataSet.Tables(0).Rows.Count = 0 Then Return ""
        oLoginMsgDS = RetDataSet
        sHttpPort = RetDataSet.Tables(0).Rows(0).Item("JHttpPort")
        Return CStr(RetDataSet.Tables(0).Rows(0).Item("JServerIP"))
    End Function

    ''' <summary>单机版：服务在本机</summary>
    Public Function PClientLoginForSingle(ByVal iFunctionID As Integer) As String
        AboutSoftWare.iUserRegCode = SystemPara.iSpecialUserCode
        AboutSoftWare.iUserRegMachine = PGetMacCode(iFunctionID)
        Return "127.0.0.1"
    End Function

    ''' <summary>登录时启动服务带回的消息（第二个表：JTitle、JDescription、JLinkAddress）</summary>
    Public Function PGetClientLoginMsg() As DataSet
        Return oLoginMsgDS
    End Function

    Private Sub PChkClientID()
        Try
            RetDataSet = oTSStartup.PChkClientID(iUnitID)
        Catch ex As Exception
            RetDataSet = Nothing
        End Try
        If RetDataSet Is Nothing OrElse RetDataSet.Tables.Count = 0 OrElse RetDataSet.Tables(0).Rows.Count = 0 Then
            Try
                RetDataSet = oWebTSStartup2.PChkClientID(iUnitID)
            Catch ex As Exception
                RetDataSet = Nothing
            End Try
        End If
    End Sub
End Class
