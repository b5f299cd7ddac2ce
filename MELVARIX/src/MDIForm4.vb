' Declares the main MDI shell form: a DevExpress bar, docking, tabbed-MDI and navigation-bar
' layout with message, bill and info list views, plus the private state its event handlers share.
' The constructor turns on visual styles and then builds the controls, and Dispose releases the
' designer container before handing off to the base ImeForm. A winmm PlaySound declaration and its
' flag constants let the form play sounds. Shared fields hold the client data and the
' message-exchange form, so they belong to the type rather than to one window.
Imports ClientDataManage
Imports ClientShare
Imports DevExpress.XtraNavBar
Imports SystemShare
Imports UserManage

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Field initializers such as objmsg, oClientLog, oUISupport and oMDIItem have already run by
    ''' the time this body starts.
    ''' </summary>
    Public Sub New()
        ' Visual styles are switched on before InitializeComponent so the controls it creates get
        ' themed rendering; enabling them after the handles exist would leave those controls
        ' unthemed.
        Application.EnableVisualStyles()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose 以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization, when the objects they refer to may already be collected.
        If disposing Then
            ' components can be Nothing when no container was created, so this check avoids a null
            ' dereference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths so ImeForm and Form can free their own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The four dock controls are the top, bottom, left and right edges where the BarManager can
    ''' dock its bars.
    ''' </summary>
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents DockPanel1_Container As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents dopfunction As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents DockPanel2_Container As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents btiStatus As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btiAccID As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btiTime As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btiDept As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btiUserName As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsubFile As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbtnReUser As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnRePwd As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnExit As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A WinForms Timer raises Tick on the UI thread, so its handler can touch controls directly
    ''' without marshaling.
    ''' </summary>
    Friend WithEvents tmeWarning As System.Windows.Forms.Timer
    ''' <summary>
    ''' Shows the MDI child forms as tabs inside this form instead of as floating child windows.
    ''' </summary>
    Friend WithEvents xtmmMDIForm As DevExpress.XtraTabbedMdi.XtraTabbedMdiManager
    Friend WithEvents badcStyle As DevExpress.XtraBars.BarAndDockingController
    Friend WithEvents dlafMDIStype As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents bmaMDITitle As DevExpress.XtraBars.BarManager
    Friend WithEvents bTitle As DevExpress.XtraBars.Bar
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ControlContainer1 As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents ControlContainer2 As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents dopMsg As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents ControlContainer3 As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents lsvInfo As System.Windows.Forms.ListView
    Friend WithEvents bsiHelp As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbtHelp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnAboutTorrelor As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlLinkLabel As System.Windows.Forms.Panel
    Friend WithEvents Llbl As System.Windows.Forms.LinkLabel
    Friend WithEvents dopInfo As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents imlLsvRportAndInfo As System.Windows.Forms.ImageList
    Friend WithEvents munOpen As System.Windows.Forms.MenuItem
    Friend WithEvents imlLsvDesktop As System.Windows.Forms.ImageList
    Friend WithEvents tipShowLsvInfo As System.Windows.Forms.ToolTip
    Friend WithEvents bStatus As DevExpress.XtraBars.Bar
    Friend WithEvents cmuLsvDesktop As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Lists the open MDI child forms as menu entries, so a user can switch between them from the
    ''' menu.
    ''' </summary>
    Friend WithEvents BarMdiChildrenListItem1 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents domReportAndInfo As DevExpress.XtraBars.Docking.DockManager
    Friend WithEvents hcrReport As DevExpress.XtraBars.Docking.AutoHideContainer
    Friend WithEvents bsiWindowForm As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbtStartForm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnFull As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents panelContainer1 As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents NavBarGroup1 As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents NavBarControl1 As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents NavBarGroup2 As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents nbiStore As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiShop As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiMember As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiReport1 As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiInfo As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiSystemInfo As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents dopBill As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents lsvBill As System.Windows.Forms.ListView
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblEdition As System.Windows.Forms.Label
    Friend WithEvents imlFunction As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Declare Auto lets the runtime choose ANSI or Unicode marshaling for the sound name; the
    ''' function returns nonzero on success and zero on failure.
    ''' </summary>
    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByVal lpszSoundName As String, _
    ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
    Dim oDS As System.Data.DataSet
    ''' <summary>
    ''' These values are ORed together into dwFlags; SND_FILENAME and SND_ALIAS decide whether
    ''' lpszSoundName is read as a file path or as a sound alias.
    ''' </summary>
    Private Const SND_FILENAME As Int32 = &H20000            '    The lpszSoundName parameter is a file name.
    Private Const SND_ALIAS As Int32 = &H10000               '   The lpszSoundName parameter is a registry entry or a predefined SystemSound.

    ''' <summary>
    ''' SND_SYNC is zero, so ORing it in changes nothing: without an async flag, PlaySound already
    ''' blocks until the sound finishes.
    ''' </summary>
    Private Const SND_SYNC As Int32 = &H0                    '    This is the default value. The sound is played synchronously, and the function returns after the sound event is complete.
    ''' <summary>
    ''' Shared, so one MsgExchangeForm reference is kept for the type rather than one per form
    ''' instance.
    ''' </summary>
    Private Shared oMsgExchangeForm As MsgExchangeForm
    <CLSCompliant(False)> _
    Public Shared objClientData As ClientData         '   上一个登陆的窗体传过的ClientData,因为MDI系统是一次性的
    Private ClientPara As ClientPara
    Dim objmsg As New MsgShow
    Dim SystemPara As SystemPara
    Dim bChangeUser As Boolean
    ' # 通过是否改变操作者来确定是否把原来的子窗体隐藏起来。
    Dim bStartChkMsg As Boolean = False
    Dim iAddMsgPnl As Integer              '一个全局变量，二个方法会用到它；保存当前的消息数量，如果增加一个则变化
    ' 一般为0 如果大于0说明已经画过一个了，就不再画了（最多设置一行两个消息）
    Public iSaved As Integer          '0表明全部没有问题，1表明FORM1中发生变化，2表明FORM2中发生变化，3全部发生变化
    Private iCustomType As Integer    '标志Tab控件的选择项
    Private oDeskTopReportDS As DataSet      ' 保存面板上报表选择的窗体集
    ''' <summary>
    ''' Created with New during field initialization, so it already exists when InitializeComponent
    ''' runs; WithEvents lets Handles clauses bind to its events.
    ''' </summary>
    Friend WithEvents oMDIItem As New DevExpress.XtraBars.BarMdiChildrenListItem
    Dim bFirstEnter As Boolean = True

    Dim i As Integer = 0
    Dim oToNextDS As DataSet         '操作下一步的DataSet
    Dim oFindRow() As DataRow        '临时保存找到的DATAROW
    Dim oPopedomForm As PopedomControl       '权限窗口
    Dim iUserID As Integer
    Dim iVersionID As Integer
    Dim iIndustryID As Integer
    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until an array is assigned; reading Length or
    ''' indexing before that throws.
    ''' </summary>
    Dim iCurrentArray() As Integer
    Dim sCurrentArray As String
    Dim oFixInfoDS, oForSaveDS As DataSet
    Dim iLoop As Integer = 0
    ''' <summary>
    ''' These strings start as Nothing. VB string comparison treats Nothing as equal to an empty
    ''' string, but instance calls such as Trim on an unassigned one throw.
    ''' </summary>
    Dim sLinkAddress1, sLinkAddress2, sLinkAddress3, sLinkAddress4, sLinkAddress5 As String
    Dim sLinkAddress6, sLinkAddress7 As String
    ''' <summary>
    ''' Created once per form, so every handler writes through the same ClientLog instance.
    ''' </summary>
    Dim oClientLog As New ClientLog      '记录系统所有操作的日志
    Dim oUISupport As New UISupportForm

    Dim oUserDS As System.Data.DataSet

    Dim oUpInfoDS As DataSet

    ' 本窗体所对应的基类实例
    Private objSystemLogic As New SystemLogic

    Public sText As String


    Dim oStartLsvForm As StartLsvForm

    Dim iTrvFunID As Int32 = 85003     '桌面Lsv上仓库中台功能的功能编号
    Dim oDeskTopMenuDS As DataSet
    Dim lsvDeskTop As System.Windows.Forms.ListView
    ''' <summary>
    ''' Like iCurrentArray, these function-ID arrays have no bounds and remain Nothing until
    ''' assigned, so each must be filled before it is looped over or indexed.
    ''' </summary>
    Dim iStoreFunID() As Int32
    Dim iShopFunID() As Int32
    Dim iMemberFunID() As Integer
    Dim iReportFunID() As Integer
    Dim iInfoFunID() As Integer
    Dim iSystemFunID() As Integer
    Dim iBill() As Int32
    Dim iConsume() As Int32

    Dim iCount As Int32
    Dim bYes As Boolean
    Dim oFrmGroupSend As ClientShare.frmGroupSend  '群发窗体实例

    Dim sUserID() As String
    Dim sTmp As String

    Dim x As Integer

    ''' <summary>
    ''' DoWork runs on a thread-pool thread; when the worker is started from the UI thread,
    ''' ProgressChanged and RunWorkerCompleted come back to it, so only those handlers should touch
    ''' controls such as ptxMsg or pnlMsg.
    ''' </summary>
    Friend WithEvents bsSendMsg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ptxMsg As System.Windows.Forms.PictureBox
    Friend WithEvents pnl1ToolBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlSele As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlReceiveText As System.Windows.Forms.Panel
    Friend WithEvents pnlMsg As System.Windows.Forms.Panel
    Friend WithEvents lklbl6 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle6 As System.Windows.Forms.Label
    Friend WithEvents lklbl5 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle5 As System.Windows.Forms.Label
    Friend WithEvents lblTitle1 As System.Windows.Forms.Label
    Friend WithEvents lklbl4 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle4 As System.Windows.Forms.Label
    Friend WithEvents lklbl1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle2 As System.Windows.Forms.Label
    Friend WithEvents lklbl2 As System.Windows.Forms.LinkLabel
    Friend WithEvents lbltitle3 As System.Windows.Forms.Label
    Friend WithEvents lklbl3 As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' When dragged, a Splitter resizes the control docked just before it in z-order.
    ''' </summary>
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlSendText As System.Windows.Forms.Panel

    Dim y As Integer
    Friend WithEvents pnlMsg1 As System.Windows.Forms.Panel
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    ''' <summary>
    ''' Integer fields default to 0, so iJPreDays reads as zero until code assigns it.
    ''' </summary>
    Dim iJPreDays As Integer

End Class
