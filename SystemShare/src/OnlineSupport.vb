''' <summary>
''' 在线支持：把用户注册/问题信息经启动服务（WebTSStartup.PPutQuestion）提交，附带用户编号和机器码。
''' 网络不通时提交失败，返回 False。
''' </summary>
Public Class OnlineSupport
    Private oTSStartup As New WebTSStartup.TSStartUp

    Public Function PPutQuestion(ByVal sQuestion As String) As Boolean
        Try
            oTSStartup.Url = ServerLog.sTSStartupUrl
            oTSStartup.Timeout = 10000
            Return oTSStartup.PPutQuestion(sQuestion, ServerMangBasic.iUnitID, GetUnitIDForm.iMachineCode)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
