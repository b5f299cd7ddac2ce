' Main POS window. It inherits shared event behaviour from frmEventSupport and also provides the
' process entry point. Main starts the Windows Forms message loop on the My.Forms default instance
' of this form. The constructor runs the base setup before InitializeComponent builds the controls
' that the WithEvents fields refer to. Dispose releases the designer component container and then
' the inherited form resources. The remaining fields hold per-session state: child form
' references, login and duty status, stock and card data, and connection and timing counters.
Partial Public Class frmPosInterfaceForm
    Inherits TortaNo.frmEventSupport

    ''' <summary>
    ''' Windows Forms needs a single-threaded COM apartment on the UI thread; clipboard,
    ''' drag-and-drop and common dialogs fail without it.
    ''' </summary>
    <System.STAThread()> _
    Shared Sub Main()
        ' Using the My.Forms default instance means other code that reaches this form through
        ' My.Forms gets the same object; the message loop ends when that form closes.
        System.Windows.Forms.Application.Run(My.Forms.frmPosInterfaceForm)
    End Sub
    ''' <summary>
    ''' Because the field is WithEvents, any Handles clause for it is bound to whatever instance is
    ''' assigned, so replacing the control rebinds its handlers.
    ''' </summary>
    Friend WithEvents btnKeyboard As System.Windows.Forms.Button
#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' MyBase.New runs first so the inherited frmEventSupport state exists before
    ''' InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    'Windows 窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The flag is True only on an explicit Dispose call; the managed container is touched only
        ' then, never from finalization.
        If disposing Then
            ' The container exists only when the designer added components that need one, so it
            ' can be Nothing here.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether or not disposing is True, so the window handle and inherited
        ' resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblTotalAmt As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows.Forms.Timer raises Tick on the UI thread, so its handlers can update the labels
    ''' directly.
    ''' </summary>
    Friend WithEvents oTimer As System.Windows.Forms.Timer
    Friend WithEvents cmuOtherMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuMsgInfrom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCollectReport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPosBillList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUploadPosBill As System.Windows.Forms.MenuItem
    Friend WithEvents ptbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents mnuLocalCollect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHandlerReport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPosBillCollect As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGoodsStock As System.Windows.Forms.MenuItem
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents lblMachineIDText As System.Windows.Forms.Label
    Friend WithEvents lblMachineID As System.Windows.Forms.Label
    Friend WithEvents lblCustomIDText As System.Windows.Forms.Label
    Friend WithEvents lblCustomID As System.Windows.Forms.Label
    Friend WithEvents lblJHandleIDText As System.Windows.Forms.Label
    Friend WithEvents lblSequenceCodeText As System.Windows.Forms.Label
    Friend WithEvents lblUserIDText As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblSequenceCode As System.Windows.Forms.Label
    Friend WithEvents lblJHandleID As System.Windows.Forms.Label
    Friend WithEvents mnuPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPresent As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblPriceText As System.Windows.Forms.Label
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents lblQty As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents btnEsc As System.Windows.Forms.Button
    Friend WithEvents btnPgUp As System.Windows.Forms.Button
    Friend WithEvents btnHome As System.Windows.Forms.Button
    Friend WithEvents btnPgDn As System.Windows.Forms.Button
    Friend WithEvents btnQty As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnPrice As System.Windows.Forms.Button
    Friend WithEvents btnIns As System.Windows.Forms.Button
    Friend WithEvents btnF10 As System.Windows.Forms.Button
    Friend WithEvents btnF11 As System.Windows.Forms.Button
    Friend WithEvents btnF8 As System.Windows.Forms.Button
    Friend WithEvents btnF7 As System.Windows.Forms.Button
    Friend WithEvents btnF5 As System.Windows.Forms.Button
    Friend WithEvents btnF4 As System.Windows.Forms.Button
    Friend WithEvents btnF3 As System.Windows.Forms.Button
    Friend WithEvents btnF9 As System.Windows.Forms.Button
    Friend WithEvents btnF2 As System.Windows.Forms.Button
    Friend WithEvents btnF6 As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents pnlBtn As System.Windows.Forms.Panel
    Friend WithEvents mnuCollectCount As System.Windows.Forms.MenuItem
    Friend WithEvents lblJMemoTxt As System.Windows.Forms.Label
    Friend WithEvents lblJMemo As System.Windows.Forms.Label
    Friend WithEvents lblBillDate As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents lblPractise As System.Windows.Forms.Label
    Friend WithEvents rdbOneKey As System.Windows.Forms.RadioButton
    Friend WithEvents rdbShowAuxAtt As System.Windows.Forms.RadioButton
    Friend WithEvents btnF12 As System.Windows.Forms.Button
    Friend WithEvents cmbMachineID As System.Windows.Forms.ComboBox
    Friend WithEvents btnFillBill As System.Windows.Forms.Button
    Friend WithEvents lblJTeamCode As System.Windows.Forms.Label
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a pool thread; controls on this form may be touched only
    ''' from ProgressChanged or RunWorkerCompleted, which run on the UI thread.
    ''' </summary>
    Friend WithEvents TheadWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Theadtimer As System.Windows.Forms.Timer
    Friend WithEvents stp6 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
#End Region

#Region "公共字段"
    ''' <summary>
    ''' Class-level Dim fields are Private; these child form references start as Nothing until they
    ''' are assigned.
    ''' </summary>
    Dim oUserloginForm As UserManage.UserLoginForm
    Dim oPosUserloginForm As UserManage.UserLoginForm
    Dim oFrmMemberCard As frmInputMemberCard
    Dim oFrmTemporalBill As frmTemporalBill
    Dim oAboutSoft As SystemShare.AboutSoftWare
    Dim bCancelLogin As Boolean = False
    Dim ofrmTimeLimitForm As frmTimeLimitForm
    Dim oRealizePriceFrom As BasicEdit.RealizePrizeForm

    Dim bStartChkMsg As Boolean = False

    Dim oReportOutputForm As QueryClient.TSReportOutputForm
    Dim oPosReportOutputForm As QueryClient.frmPosReportOutPut

    Dim oLoginSoftWare As UserManage.LoginSoftWare
    ''' <summary>
    ''' iCurUserID is an Integer field, so it starts at 0 until a value is assigned.
    ''' </summary>
    Dim iCurUserID As Integer
    Dim bCurAmtPower As Boolean
    Dim iIsOnDuty As Integer = 2   '2:未交接班 1:已交接班
    Dim sLastOnDutyCode As String  '上班编号
    Dim oCurStockDS As DataSet
    Dim bIsFormLoad As Boolean
    Dim sCurStockName As String
    Dim oFindRows() As DataRow
    Dim i As Integer = 1
    ''' <summary>
    ''' Shared fields hold one value for the whole process, and other code can read them without a
    ''' reference to this form.
    ''' </summary>
    Public Shared bService As Boolean
    Public Shared iWidth As Integer
    Public Shared iHeight As Integer
    Dim bChange1 As Boolean
    Dim bChange2 As Boolean
    ''' <summary>
    ''' Short limits these IDs to the range -32768 to 32767; assigning a larger Integer raises
    ''' OverflowException.
    ''' </summary>
    Dim iSettlementID As Short
    ''' <summary>
    ''' The Hashtable is created with the form, so it is never Nothing at startup; its keys and
    ''' values are Object and need casting when read.
    ''' </summary>
    Dim hSaveCard As New Hashtable
    Dim iOldCustomID As Short
    Dim bIsChange As Boolean
    Dim oSaveCardDS As DataSet
    ''' <summary>
    ''' These counters and the connection flag start at zero or False for each new form instance.
    ''' </summary>
    Private iTimeSpan As Integer = 0
    Private iIndex As Integer = 0
    Private bConnectOK As Boolean = False
    Private sCity As String = Nothing
    Private oTable As DataTable
    Private oCalcu As Calcu
    ''' <summary>
    ''' Public and False by default, so other code can turn the keyboard mode on before or after the
    ''' form loads.
    ''' </summary>
    Public bUseKeyboard As Boolean = False
    Private bYes As Boolean
#End Region
End Class
