' Declares the fields of the MDIForm partial class, which derives from SystemShare.ImeForm. The
' fields are menu items, DevExpress docking, bar and tabbed-MDI managers, list views, rich text
' boxes, background workers, data-access objects and a PlaySound import from winmm.dll. No methods
' appear here. Because the class is Partial, the compiler merges these fields with the other
' declarations of MDIForm, and a Handles clause elsewhere can bind only to fields declared
' WithEvents. Fields created with New exist as soon as the form is constructed; the rest start as
' Nothing, False or 0 and must be assigned before use.
Imports Microsoft.Win32
Imports ClientDataManage.ClientData
Imports ClientDataManage.DataEntity
Imports ClientDataManage.AccData
Imports SystemShare.MsgShow
Imports UserManage.UserBase
Imports UserManage.SessionStorage
Imports UserManage.UserData
Imports SystemShare.CustomException
Imports ClientShare.Intro
Imports SystemShare.SystemLogic
Imports SystemShare.ClientLog
Imports ClientShare.MsgExchangeForm
Imports ClientShare.frmGroupSend
Imports System.Threading

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' WithEvents lets methods attach to these menu items' Click events through Handles clauses.
    ''' Friend keeps the items visible to any code in the same assembly, not just this class.
    ''' </summary>
    Friend WithEvents mnuInnerClientBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInnerClientAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInnerClientClientAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInnerSupClientBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInnerSupClientAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInnerSupClientSupClientAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLeagueSaler As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLeagueSupply As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetChangeBrowse As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetReport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetAccReportDetail As System.Windows.Forms.MenuItem
    Friend WithEvents MumGroupAcc As System.Windows.Forms.MenuItem
    Friend WithEvents MumoffAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MumoffsetChk As System.Windows.Forms.MenuItem
    Friend WithEvents MumoffsetBrowse As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGroupReport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExpenses As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIOitem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIOAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIOIOAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOutMomey As System.Windows.Forms.MenuItem
    Friend WithEvents mnucount As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCountType As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBankCount As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMoneyDaylist As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBankBill As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBankSettleAmt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBankcomparison As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBankBanlce As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBankBalanceAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCasherAcc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCheckIn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
#Region "变量申明"

#Region "窗体、控件的变量定义"
    ''' <summary>
    ''' Visual Basic starts a Boolean field at False, so this stays False until some code sets it.
    ''' </summary>
    Private firstActivate As Boolean
    ''' <summary>
    ''' These data-access references are not created with New, so they hold Nothing until assigned;
    ''' calling a member before then throws NullReferenceException.
    ''' </summary>
    Private objClientData As ClientDataManage.ClientData
    Private oAccData As ClientDataManage.AccData
    Private ClientPara As ClientDataManage.ClientPara
    ''' <summary>
    ''' Declared As New, so a MsgShow instance is created together with the form instance and is
    ''' ready at once, unlike the neighbouring references.
    ''' </summary>
    Private objmsg As New SystemShare.MsgShow
    Private bChangeUser As Boolean
    Private bStartChkMsg As Boolean
    ''' <summary>
    ''' These child-form references hold Nothing until a form is assigned. A closed and disposed
    ''' form still leaves its reference non-Nothing, so reuse should check IsDisposed rather than
    ''' only comparing with Nothing.
    ''' </summary>
    Private oBackForm As BackForm
    Private oAssetForm As FixedAssetForm
    Private oBillform As BillBook
    Private oMsgExchangeForm As ClientShare.MsgExchangeForm
    Private iTabFormIndex As Integer
    Private bClick As Boolean
    ''' <summary>
    ''' Declared without bounds, so each of these arrays is Nothing until assigned or sized with
    ''' ReDim; reading Length or an element before then throws.
    ''' </summary>
    Private iBookBill() As Integer
    Private iInfoFunID() As Integer
    ''' <summary>
    ''' Unlike the ListViews declared WithEvents, this one cannot be wired with Handles; any event
    ''' handler for it must be attached with AddHandler.
    ''' </summary>
    Private lsvDeskTop As System.Windows.Forms.ListView
    Private bYes As Boolean
    Private iLoop As Integer
    ''' <summary>
    ''' These DataSets are not created here, so each is Nothing until assigned.
    ''' </summary>
    Private oDS As System.Data.DataSet
    Private iCount As Integer
    ''' <summary>
    ''' A String field starts as Nothing; concatenation with &amp; treats Nothing as an empty
    ''' string, but calling a String method on it throws.
    ''' </summary>
    Private sErrLog As String
    ''' <summary>
    ''' Created with the form through As New, so logging calls need no prior setup.
    ''' </summary>
    Private oClientLog As New SystemShare.ClientLog
    Private oUserDS As System.Data.DataSet
    Private oUpInfoDS As System.Data.DataSet
    Private objSystemLogic As SystemShare.SystemLogic

    ''' <summary>
    ''' The only Public field in this block, so code outside the assembly that holds the form can
    ''' read or overwrite it directly.
    ''' </summary>
    Public sText As String
    ''' <summary>
    ''' Seven separate String fields, each Nothing until assigned.
    ''' </summary>
    Private sLinkAddress1 As String
    Private sLinkAddress2 As String
    Private sLinkAddress3 As String
    Private sLinkAddress4 As String
    Private sLinkAddress5 As String
    Private sLinkAddress6 As String
    Private sLinkAddress7 As String
    Private oFrmGroupSend As ClientShare.frmGroupSend
    Private iUserID As Integer
    ''' <summary>
    ''' Another unbounded array, Nothing until assigned or sized with ReDim.
    ''' </summary>
    Private sUserID() As String
    Private sTmp As String

#End Region

#Region "音效助手的变量定义"
    '###############################################################
    '定义声音文件（.wav）
    '###############################################################
    '打开消息提示声
    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByVal lpszSoundName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' PlaySound flags are combined with Or. SND_FILENAME marks the first argument as a file path,
    ''' and SND_SYNC adds nothing, so SND_FILENAME Or SND_SYNC equals &amp;H20000. That call blocks
    ''' the calling thread until the sound ends. Because the Declare uses Auto, the string is
    ''' marshaled as Unicode on Unicode Windows.
    ''' </summary>
    Private Const SND_FILENAME = &H20000
    ''' <summary>
    ''' SND_ALIAS makes PlaySound treat the first argument as a system sound alias rather than a
    ''' path; it is not meant to be combined with SND_FILENAME.
    ''' </summary>
    Private Const SND_ALIAS = &H10000
    ''' <summary>
    ''' A zero flag value, so SND_SYNC changes nothing when combined with Or; synchronous playback
    ''' is what PlaySound does when SND_ASYNC is absent.
    ''' </summary>
    Private Const SND_SYNC = &H0
    Private iAddMsgPnl As Integer

#End Region

    ''' <summary>
    ''' An IContainer groups components so they can be disposed together; this field is Nothing
    ''' until a container is created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuAccForGoodsClass As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccForBank As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccForIncomeExpenses As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccForFixedAsset As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccForDeferredCharge As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccForOtherItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateAccBill As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccForInOutType As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateAccForBill As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateBillForCost As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReOrderBillCode As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateUFAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStock As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGoods As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPersonBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPerson As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeptBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeptAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPersonDetial As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeptDetial As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateCostUFAcc As System.Windows.Forms.MenuItem
    Friend WithEvents AccForPosSettlement As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeptDeptAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClientBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClientAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClientClientAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSupplierBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSupplierAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSpuSuplierAcc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGoodsSort As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGoodsDetails As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAgency As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDept As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu only shows when it is assigned to a control's ContextMenu property or shown
    ''' explicitly with Show.
    ''' </summary>
    Friend WithEvents cmuLsvDesktop As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuBalanceGroup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTransferDefine As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoTransfer As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A DevExpress DockManager hosts dock panels such as those declared next and handles their
    ''' docking, floating and auto-hiding.
    ''' </summary>
    Friend WithEvents domReportAndInfo As DevExpress.XtraBars.Docking.DockManager
    Friend WithEvents dopMsg As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents DockPanel2_Container As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents NavBarControl1 As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents nbgMsg As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents dopBill As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents DockPanel1_Container As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents NavBarGroupControlContainer1 As DevExpress.XtraNavBar.NavBarGroupControlContainer
    ''' <summary>
    ''' The SplitContainer gives two resizable panels. The controls declared after it include one
    ''' RichTextBox for display and one for input.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents rtxDisplay As System.Windows.Forms.RichTextBox
    Friend WithEvents rtxInput As System.Windows.Forms.RichTextBox
    Friend WithEvents pnl1ToolBottom As System.Windows.Forms.Panel
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents pnlSele As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPSend As System.Windows.Forms.Button
    ''' <summary>
    ''' The XtraTabbedMdiManager shows the MDI child forms of its MdiParent as tabs rather than as
    ''' separate floating windows.
    ''' </summary>
    Friend WithEvents xtmmMDIForm As DevExpress.XtraTabbedMdi.XtraTabbedMdiManager
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    ''' <summary>
    ''' In DevExpress, a BarManager docks its bars along the four BarDockControls declared with it,
    ''' one for each edge of the form.
    ''' </summary>
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents pnl1TopTop As System.Windows.Forms.Panel
    Friend WithEvents pnlLinkLabel As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents DockPanel1 As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents ControlContainer1 As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents lsvBill As System.Windows.Forms.ListView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Items of a ListView pick their icons by index or key from an ImageList, so reordering images
    ''' changes which icon each item shows.
    ''' </summary>
    Friend WithEvents imlLsvRportAndInfo As System.Windows.Forms.ImageList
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
    Friend WithEvents imlLsvDesktop As System.Windows.Forms.ImageList
    Friend WithEvents imlFunction As System.Windows.Forms.ImageList
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a thread-pool thread. Code there must not touch the form's
    ''' controls directly; ProgressChanged and RunWorkerCompleted are raised on the thread that
    ''' started the worker.
    ''' </summary>
    Friend WithEvents bgwWarning As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Calling RunWorkerAsync while this worker is still busy throws InvalidOperationException, so
    ''' a second start should check IsBusy first.
    ''' </summary>
    Friend WithEvents bwSendMes As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Despite its name, this is a MenuItem field and not a Click handler method.
    ''' </summary>
    Friend WithEvents mnuAccDayList_Click As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMuiltColAcc As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuItemBalance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuItemAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuItemItemAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAccClass As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' DevExpress places a DockPanel in an AutoHideContainer when the panel is set to auto-hide on
    ''' the left edge of the form.
    ''' </summary>
    Friend WithEvents hideContainerLeft As DevExpress.XtraBars.Docking.AutoHideContainer

#End Region
    ''' <summary>
    ''' These menu items are also declared WithEvents, so their Click events can be handled the same
    ''' way as the menu items above.
    ''' </summary>
    Friend WithEvents mnuFixedAssets As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetsClass As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetsAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetSub As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetStatus As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetTrans As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetSubtract As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDepreInput As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUsedDepre As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssetBrowser As System.Windows.Forms.MenuItem
End Class
