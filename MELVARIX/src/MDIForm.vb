Imports System.ComponentModel
Imports SystemShare
Imports ClientShare
Imports ClientDataManage
Imports QueryClient
Imports UserManage
Imports System.Threading
Imports DevExpress.XtraBars

Partial Public Class MDIForm
    Inherits ImeForm
    ''' <summary>
    ''' Flags are the SND_* bit values combined with Or. Without an async flag the call blocks until
    ''' the sound ends, so calling it on the UI thread freezes the window for that time.
    ''' </summary>
    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByVal lpszSoundName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' 131072 is &amp;H20000 and 65536 is &amp;H10000, separate bits, so they can be combined with
    ''' Or.
    ''' </summary>
    Private Const SND_FILENAME As Integer = 131072     ' name is a file
    Private Const SND_ALIAS As Integer = 65536         ' name is an alias name
    ''' <summary>
    ''' Zero sets no bit, so Or-ing it in changes nothing. Playback is synchronous whenever no async
    ''' flag is given.
    ''' </summary>
    Private Const SND_SYNC As Integer = 0              ' play synchronously (default)

    Dim oMsgExchangeForm As MsgExchangeForm
    ''' <summary>
    ''' Shared, so one value serves the whole process and other forms can reach it as
    ''' MDIForm.objClientData.
    ''' </summary>
    <CLSCompliant(False)> Public Shared objClientData As ClientData
    Dim ClientPara As ClientPara
    Dim objmsg As New MsgShow
    Dim SystemPara As SystemPara

    Dim bChangeUser As Boolean

    Dim bStartChkMsg As Boolean = False
    Dim oBackForm As BackForm
    Dim iAddMsgPnl As Integer
    ''' <summary>
    ''' Created when the form instance is constructed, before InitializeComponent runs, and not
    ''' among the items InitializeComponent adds to BarManager.Items.
    ''' </summary>
    Friend WithEvents oMainSubItem As New DevExpress.XtraBars.BarSubItem
    Friend WithEvents oSubSubItem As New DevExpress.XtraBars.BarSubItem
    Friend WithEvents oBtnItem As New DevExpress.XtraBars.BarButtonItem
    Friend WithEvents oMDIItem As New DevExpress.XtraBars.BarMdiChildrenListItem
    Dim oMenuParaDS As DataSet
    Dim oMenuParaDT As DataTable
    Dim bFirstEnter As Boolean = True
    Dim oToNextDS As DataSet
    Dim oFindRow As DataRow()
    Dim oPopedomForm As PopedomControl
    ''' <summary>
    ''' Application.ExecutablePath gives the full path of the running executable, file name
    ''' included, read once when the form is constructed.
    ''' </summary>
    Dim sFileName As String = Application.ExecutablePath
    ''' <summary>
    ''' InitializeComponent sets WorkerReportsProgress and WorkerSupportsCancellation to True, so
    ''' ReportProgress and CancelAsync can be called on this worker; with either left False, the
    ''' matching call throws InvalidOperationException.
    ''' </summary>
    Friend WithEvents bwSendMsg As System.ComponentModel.BackgroundWorker
    Dim bStart As Boolean
#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Field initializers run after MyBase.New and before InitializeComponent, so the bar items and
    ''' sFileName already exist when the designer code runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The container holds the warning timer, the bar manager and the look-and-feel component, so
    ''' disposing it also stops the timer.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' Five panels: StatusBarPanel1 springs to fill whatever width the four fixed panels leave
    ''' (120+140+200+120 = 580 pixels).
    ''' </summary>
    Friend WithEvents stbMDI As System.Windows.Forms.StatusBar
    ''' <summary>
    ''' Interval 30000 is milliseconds, so 30 seconds per tick; InitializeComponent never enables
    ''' it, so it stays idle until started.
    ''' </summary>
    Friend WithEvents tmeWarning As System.Windows.Forms.Timer
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel6 As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' Customization and the toolbars popup are turned off, so users cannot rearrange the menu;
    ''' MaxItemId 2 follows the only designer item, which has Id 1.
    ''' </summary>
    Friend WithEvents BarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents BarDockControl1 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl2 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl3 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl4 As DevExpress.XtraBars.BarDockControl
    ''' <summary>
    ''' Docked at the top across the whole row and cannot be closed.
    ''' </summary>
    Friend WithEvents MainMenu As DevExpress.XtraBars.Bar
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    ''' <summary>
    ''' Lists the open MDI child windows, which exist because IsMdiContainer is True.
    ''' </summary>
    Friend WithEvents BarMdiChildrenListItem1 As DevExpress.XtraBars.BarMdiChildrenListItem


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIForm))
        Me.stbMDI = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel6 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel
        Me.tmeWarning = New System.Windows.Forms.Timer(Me.components)
        Me.BarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.MainMenu = New DevExpress.XtraBars.Bar
        Me.BarDockControl1 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl2 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl3 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl4 = New DevExpress.XtraBars.BarDockControl
        Me.BarMdiChildrenListItem1 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.bwSendMsg = New System.ComponentModel.BackgroundWorker
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'stbMDI
        '
        Me.stbMDI.Location = New System.Drawing.Point(0, 471)
        Me.stbMDI.Name = "stbMDI"
        Me.stbMDI.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel6, Me.StatusBarPanel2, Me.StatusBarPanel3, Me.StatusBarPanel4})
        Me.stbMDI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.stbMDI.ShowPanels = True
        Me.stbMDI.Size = New System.Drawing.Size(752, 22)
        Me.stbMDI.TabIndex = 1
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 155
        '
        'StatusBarPanel6
        '
        Me.StatusBarPanel6.Name = "StatusBarPanel6"
        Me.StatusBarPanel6.Width = 120
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 140
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Width = 200
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Name = "StatusBarPanel4"
        Me.StatusBarPanel4.Width = 120
        '
        'tmeWarning
        '
        Me.tmeWarning.Interval = 30000
        '
        'BarManager
        '
        Me.BarManager.AllowCustomization = False
        Me.BarManager.AllowQuickCustomization = False
        Me.BarManager.AllowShowToolbarsPopup = False
        Me.BarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.MainMenu})
        Me.BarManager.DockControls.Add(Me.BarDockControl1)
        Me.BarManager.DockControls.Add(Me.BarDockControl2)
        Me.BarManager.DockControls.Add(Me.BarDockControl3)
        Me.BarManager.DockControls.Add(Me.BarDockControl4)
        Me.BarManager.Form = Me
        Me.BarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarMdiChildrenListItem1})
        Me.BarManager.MainMenu = Me.MainMenu
        Me.BarManager.MaxItemId = 2
        '
        'MainMenu
        '
        Me.MainMenu.BarName = "Custom 1"
        Me.MainMenu.DockCol = 0
        Me.MainMenu.DockRow = 0
        Me.MainMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.MainMenu.OptionsBar.DisableClose = True
        Me.MainMenu.OptionsBar.DrawDragBorder = False
        Me.MainMenu.OptionsBar.UseWholeRow = True
        Me.MainMenu.Text = "Custom 1"
        '
        'BarMdiChildrenListItem1
        '
        Me.BarMdiChildrenListItem1.Caption = "BarMdiChildrenListItem1"
        Me.BarMdiChildrenListItem1.Id = 1
        Me.BarMdiChildrenListItem1.Name = "BarMdiChildrenListItem1"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "The Asphalt World"
        '
        'bwSendMsg
        '
        Me.bwSendMsg.WorkerReportsProgress = True
        Me.bwSendMsg.WorkerSupportsCancellation = True
        '
        'MDIForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(752, 493)
        Me.Controls.Add(Me.stbMDI)
        Me.Controls.Add(Me.BarDockControl3)
        Me.Controls.Add(Me.BarDockControl4)
        Me.Controls.Add(Me.BarDockControl2)
        Me.Controls.Add(Me.BarDockControl1)
        Me.DisableTheme = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "MDIForm"
        Me.Text = "启网分销连锁.NET客户机"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
