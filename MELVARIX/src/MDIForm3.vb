' The main MDI window class: it builds its designer controls in the constructor and releases them
' in Dispose. It also declares the form's runtime state: cached datasets, references to child and
' warning forms, user and version IDs, two UI timers, and a winmm.dll PlaySound import with its
' flag constants.
Imports DevExpress.XtraEditors.Repository
Imports SystemShare
Imports ClientShare
Imports BasicEdit
Imports QueryClient
Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm

    Public Sub New()
        ' VB runs the field initializers right after this base call, so fields such as sFileName
        ' and oMDIItem already hold their values when InitializeComponent builds the controls.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not when called from the
        ' finalizer, where they may already be collected.
        If disposing Then
            ' The components container stays Nothing when the designer created no components, so
            ' it is checked first.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed in both cases, so its window handle and child controls are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The four dock controls mark the top, bottom, left and right edges where the bar manager
    ''' places toolbars; WithEvents lets Handles clauses bind to them.
    ''' </summary>
    Private WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Private WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Private WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Private WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Private WithEvents DockPanel1_Container As DevExpress.XtraBars.Docking.ControlContainer
    Private WithEvents DockPanel2_Container As DevExpress.XtraBars.Docking.ControlContainer

    Private iOpenedPNode As Integer
    Private iOpenedCNode As Integer
    Private oDS As DataSet

#Region " 计算界面上的大小 "
    Private bIsShow As Boolean
#End Region

#Region " 程序集 "
    '声明系统函数PlaySound
    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByVal lpszSoundName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer

    '声明常数
    Private Const SND_FILENAME = &H20000 '指示：lpSound是一个文件名
    Private Const SND_ALIAS = &H10000 '指示：lpSound是一个注册的WAVE别名
    ''' <summary>
    ''' A zero flag value means synchronous playback, so PlaySound returns only after the sound
    ''' finishes and blocks the calling thread until then.
    ''' </summary>
    Private Const SND_SYNC = 0

    '消息交流界面
    Private Shared oMsgExchangeForm As MsgExchangeForm
#End Region

#Region " 全局变量的引入 "
    ''' <summary>
    ''' Marked not CLS compliant so the compiler accepts exposing this type publicly.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared objClientData As ClientDataManage.ClientData
    Private ClientPara As ClientDataManage.ClientPara
#Region " 声明对象，含有公共的信息 "
    Private objmsg As MsgShow = New MsgShow
    Private SystemPara As SystemShare.SystemPara
#End Region

    Private bChangeUser As Boolean
    Private bStartChkMsg As Boolean = False
    Private iAddMsgPnl As Integer

#Region "需要从服务器取数据的变量"
    Public iSaved As Integer
    Private iCustomType As Integer
#End Region

#End Region

#Region " 窗体刚调入的时候保存的字典表（需要的字段） "
    Private oDeskTopReportDS As DataSet
#End Region

#Region " 方法 "

#Region " 声明全局变量 "
    Friend WithEvents oMDIItem As New DevExpress.XtraBars.BarMdiChildrenListItem
    Private bFirstEnter As Boolean = True
    Private oToNextDS As DataSet
    Private oFindRow() As DataRow
    Private oPopedomForm As UserManage.PopedomControl
    Private iUserID, iVersionID, iIndustryID As Integer
    Private iCurrentArray() As Integer
    Private sCurrentArray As String
    Private oFixInfoDS As DataSet
    Private oForSaveDS As DataSet
    Private iLoop As Integer = 0
    Private sLinkAddress1, sLinkAddress2, sLinkAddress3, sLinkAddress4 _
        , sLinkAddress5, sLinkAddress6, sLinkAddress7 As String
    Private oClientLog As New SystemShare.ClientLog
    Private oUISupport As New ClientShare.UISupportForm
    Private oUserDS As DataSet
    Private oUpInfoDS As DataSet
    Private objSystemLogic As New SystemShare.SystemLogic
#End Region

#End Region

    Public sText As String

#Region " 启动界面 "
    Private oStartLsvForm As StartLsvForm
#End Region

#Region " 行业功能分解表 "
    Private iTrvFunID As Integer = 85003
    Private oDeskTopMenuDS As DataSet
    Private lsvDeskTop As ListView
    Private iFunID() As Integer
    Private iAfterselect As Integer
#End Region

#Region " 文件地址 "
    ''' <summary>
    ''' Holds the full path of the running executable, read once when the instance is created.
    ''' </summary>
    Private sFileName As String = System.Windows.Forms.Application.ExecutablePath
#End Region

#Region " 系统帮助 "
    Private bStart As Boolean = False
    Private oManual As Manual
#End Region

#Region " 群发 "
    Private oFrmGroupSend As frmGroupSend
    Private sUserID() As String
#End Region

#Region "数据库备份过程"
    Private sTmp As String
#End Region

#Region "发送系统消息时后台进程变量定义"
#End Region

    Private oWarningDS As DataSet
    Private oReportForm As TSReportOutputForm
    Private oContractForm As WarnContractBill
    Private oWarnBirth As EmployeeBrowseForm
    Private oWarnOutdate As WarningBillForm
    Private oWarnOverdate As TSReportOutputForm
    Private iInterval As Integer   'Timer的时间间隔,以秒为单位。
    Private oAuditingTips As AuditingTips
    Private bIsTipsOn As Boolean        '表示审核标识要打开。
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch controls
    ''' without marshalling.
    ''' </summary>
    Private tOnAffect As System.Windows.Forms.Timer
    Private tOffAffect As System.Windows.Forms.Timer

#Region "需要显示的日志"
    Private sErrLog As String
#End Region
End Class
