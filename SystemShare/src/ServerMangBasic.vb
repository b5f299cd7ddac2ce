Option Strict Off
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Timers
Imports SystemShare.sysFunction

Public Class ServerMangBasic
    '登录界面和公司信息类
    Public Shared iUnitID, iUserCount As Integer
    ''' <summary>
    ''' Starts as an empty set, which PChkServerID replaces or sets to Nothing.
    ''' </summary>
    Protected RetDataSet As New DataSet
    Protected sysFunction As sysFunction
    Protected objMsg As New MsgShow
    Public Shared sCompanyName As String
    '公司信息
    Protected iMachinID As Integer
    '机器编号

    Protected sMyIP As String = Nothing
    Protected sVer As String
    '软件版本
    Protected sDownLoadAdd As String
    '下载地址
    Protected sVTableName As String = "TUnitInfo"
    '表名V必须加


    Protected sCondition As String
    Protected sCmdText As String
    Protected bRet As Boolean = True
    Protected oStartSoftForm As StartSoft
    Protected oStatusForm As StatusForm
    Protected SystemPara As SystemPara
    Public iGetAddress As Integer = 1
    Protected bNoCon As Boolean = False

    Protected oAboutSoftWare As AboutSoftWare
    ''' <summary>
    ''' Defaults to 8088, the same port that PServerLogin uses in trial mode.
    ''' </summary>
    Public Shared sHttpPort As Integer = 8088
    Public Shared oTManage As oTSManage.TSManage
    Public Shared objNetUse As DataSet
    ''' <summary>
    ''' Checks the shared unit ID through PCheckkUnitID. PChkServerID skips the web services when
    ''' this returns False.
    ''' </summary>
    Public Function PChkUnitID() As Boolean
        PChkUnitID = PCheckkUnitID(iUnitID)
    End Function
End Class
