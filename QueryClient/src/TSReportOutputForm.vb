' Holds the state of a report output form that inherits UIBrowseForm: helper objects, report
' datasets, SQL condition fragments, filter values, display formats and an auto-refresh timer. The
' constructor runs the designer setup. Field initializers run in declaration order after the base
' constructor call and before InitializeComponent, so values such as the current year, month and
' version are read once, when each form is created. Many filter and condition fields are Public,
' so code outside the form can set them directly. Dispose releases the designer components and
' stops the refresh timer.
Imports ClientShare
Imports SystemShare
Imports BasicEdit
Imports ClientDataManage
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.Drawing.Printing

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

#Region "         Codejock核心代码生成区"

#Region "变量说明"
    ''' <summary>
    ''' Each helper here is built fresh for every form instance by its field initializer, so two
    ''' open report forms never share these objects.
    ''' </summary>
    Private oControlFix As New ControlFix
    Private oHeader As New Header
    Private oRowColumn As New RowColumn
    Private oSysRowColumn As New SysRowColumn
    Private oTransition As New Transition
    Private oPrintPreview As New PrintPreview
    Private oCreateSqlCommand As New CreateSqlCommand
    Private oDataAnalyse As New DataAnalyse
    Private oDateFormat As New DateFormat
    Private oTreeRelation As New TreeRelation
    Private oDirFile As New DirFile
    Private oUIBasic As New UIBasicForm
    ''' <summary>
    ''' Unlike the helpers above, this has no initializer and stays Nothing until something assigns
    ''' it.
    ''' </summary>
    Private oStatusForm As SystemShare.StatusForm
    ''' <summary>
    ''' Starts as an empty DataSet with no tables, so reading a table from it needs a check first.
    ''' </summary>
    Private oDSPageSetup As New DataSet
    Private sVOpenTableName As String    '视图名
    Private sFields As String   '要检索的字段
    Private sOpenSelectCondition As String  '任务条建立连接
    Private sSeleCon3 As String
    Private bIsCarryOut As Boolean    '是否结转过的报表
    Private sOrderFields As String   '排序
    Public oReportCondDataSet As New DataSet '用于调用发出单
    ''' <summary>
    ''' Declared with upper bound 84, so it has 85 slots, indices 0 to 84; index 85 would throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public sSelectConditionTemp(84) As String
    ''' <summary>
    ''' Same bound as sSelectConditionTemp, 85 slots, so index i in both arrays can describe the
    ''' same entry.
    ''' </summary>
    Public iJIDTemp(84) As Integer
    Public sStartConTemp As String
    Public sStartAccCodeTemp As String
    Public sOverAccCodeTemp As String
    Public iLevelTemp As Integer
    Private sForPosDate As String
#End Region

#Region "         窗体设计"
    Friend WithEvents pnlTitleAndGrid As System.Windows.Forms.Panel
    Friend WithEvents lblReportTitle As System.Windows.Forms.Label
    Friend WithEvents pnlReportTitle As System.Windows.Forms.Panel
    Friend WithEvents lblReportDate As System.Windows.Forms.Label
    Friend WithEvents pnlLittleItem As System.Windows.Forms.Panel
    Friend WithEvents lblJGoodsID As System.Windows.Forms.Label
    Friend WithEvents lblJModel As System.Windows.Forms.Label
    Friend WithEvents lblJStockID As System.Windows.Forms.Label
    Friend WithEvents lblJUnit As System.Windows.Forms.Label
    Friend WithEvents lblJClassID As System.Windows.Forms.Label
    Friend WithEvents lblJSupClientID As System.Windows.Forms.Label
    Friend WithEvents lblJGoodsName As System.Windows.Forms.Label
    Public WithEvents lblJDeptID As System.Windows.Forms.Label
    Friend WithEvents cmnReport As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuColSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFresszing As System.Windows.Forms.MenuItem
    Friend WithEvents lblJBankID As System.Windows.Forms.Label
    Friend WithEvents lblJSecondDeptID As System.Windows.Forms.Label
    Friend WithEvents lblJAccID As System.Windows.Forms.Label
#End Region

#Region "        Codejock代码块"

    '下面这些代码是必需的，由窗体设计器使用，不修改不要使用代码编辑器修改。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' MyBase.New and the field initializers run before InitializeComponent, so the designer code
    ''' can already use the helpers and captured settings.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cleanup runs only when disposing is True. MyBase.Dispose is always called last, whether or
    ''' not disposing is True.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' The timer is Public and never created here, so it may be Nothing. It is stopped
            ' before disposal so that no further Tick is raised on a form that is being torn down.
            If Not (tAutoRefresh Is Nothing) Then
                tAutoRefresh.Stop()
                tAutoRefresh.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region


#End Region '        Codejock核心代码区结束

#Region "属性定义" '定义属性

    ''' <summary>
    ''' These three datasets start empty and live as long as the form, so any tables added to them
    ''' stay until the form is disposed.
    ''' </summary>
    Private oReportBodyDataSet As New DataSet
    Private oReportDataSet As New DataSet
    Private oReportDataSetCopy As New DataSet
    Private oMasterDetail As MasterDetail

    Private oAuxDS As DataSet
    Public iReportJID As Integer
    Private iTempReportID As Integer

    Private oTempDataSet As New DataSet
    Private oTempDataSet1 As New DataSet
    Private sTempTableName As String

    ''' <summary>
    ''' These are Integer copies taken when the form is built, so a later change to ClientPara's
    ''' year or month does not reach a form that is already open.
    ''' </summary>
    Public iCurrentYear As Integer = ClientDataManage.ClientPara.iCurYear
    Public iCurrentMonth As Integer = ClientDataManage.ClientPara.iCurMonth
    Private sSqlText As String


    Private sTempColName As String
    Private bIsRowIDSubstantial As Boolean
    Private thisGrid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' The quantity and price formats are read from ClientPara once, when the form is built.
    ''' Because they are Public, they can be replaced after construction.
    ''' </summary>
    Public sQtyFormat As String = ClientDataManage.ClientPara.sQtyDecBit
    Public sPriceFormat As String = ClientDataManage.ClientPara.sPriceDecBit
    ''' <summary>
    ''' A custom numeric format with grouping and two fixed decimals, e.g. 1234.5 is shown as
    ''' 1,234.50 and 0 as 0.00.
    ''' </summary>
    Private sAmtFormat As String = "##,##0.00"
    ''' <summary>
    ''' The percent sign multiplies the value by 100, e.g. 0.256 is shown as 25.6%.
    ''' </summary>
    Private sPercentFormat As String = "0.0%"
    Private dCurrentInQtySum, dCurrentInAmtSum, dCurrentOutQtySum As Decimal
    Private sFlowTip As String

    Public bIsTransfer As Boolean
    Private bIsCollect As Boolean

    ''' <summary>
    ''' Left takes the first character of the version value's text and converts it to Integer, e.g.
    ''' a version of 3100 gives 3. A first character that is not a digit would throw while the form
    ''' is being built.
    ''' </summary>
    Private iTradeVer As Integer = Strings.Left(SystemShare.SystemPara.iVerID, 1)
    Private iCardType As Integer = 0

    Public sJBillDate1, sJBillDate2 As String
    Public sJYear1, sJYear2 As String
    Public sJMonth1, sJMonth2 As String
    Public sJBillCode As String
    Public sJDeptID As String
    Public sJStockID As String
    Public sJHandleID As String
    Public sJSupClientID As String
    Public sJClassID As String
    Public sJGoodsID As String
    Public sJGoodsName As String
    Public sJModel As String
    Public sJUnit As String
    Public sJBankID As String
    Public sJSecondDeptID As String
    Public iYear As Integer
    Public iIsZeroStatus As Integer
    Public iCompetition As Integer
    Public sCompetitionNumber As String
    Public sMaxDeptCon As String
    Public sJAccID As String
    Public sMaxClassCon As String
    Private sMemberCardCode As String
    Public sJMoveInStockID As String
    Public sInSupGoodsCon As String
    Public sMaxBankClassCon As String
    Public sMaxSupClientID As String
    Public sFixAssetID As String
    Private iClearType As Integer
    Private sJInputrID As String
    Private sBatchCode As String
    Public iAccFormatID As Integer
    Private sDeptScopeCon As String
    Private sJSaveCardID As String
    Private sAccID As String
    Private sPersonCon As String
    Private iPersonID As Integer
    Private iJItemID As Integer
    Private iJIOItemID As Integer
    Private iJInnerSupClient As Integer

    Private iMyDeptID As Integer
    Private sDeptCon As String
    Private sSupClientCon As String
    Private sJDeptCon As String
    Private sJItemCon As String
    Private sJInnerSupClientCon As String
    Private sJIOitemCon As String
    Private iJIOitemSelectValue As Integer
    Private bComboSelected As Boolean    'Combo是否选择标志
    Private bAccPersonDoubleClick As Boolean  '科目双击人员标记
    Private bAccDeptDoubleClick As Boolean '科目双击部门标记
    Private bAccItemDoubleClick As Boolean '科目双击核算项目标记
    Private bAccIOitemDoubleClick As Boolean '科目双击收支项目标记
    Private bAccInnerSupplyDoubleClick As Boolean  '科目双击内资标记
    Private bAccInnerClientDoubleClick As Boolean  '科目双击内客标记
    Private sConditionJAccID As String
    Private sConditionTempJAccID As String
    Private sConditionJNomoney As String
    Private oArrayAcc As New ArrayList
    Private bAccSupClientDC As Boolean
    Private bAccClientDC As Boolean
    Private sJSupClientFunctionIDCon As String
    Private sPersonID As String
    Private iJInputrID As Integer
    Private sJMachineID As String
    Private sClientID As String


#Region "新零售报表"
    Private sMyDeptID As String
    Private iSaleType As Integer
    Private sPosBillCon As String
    Private sSaleTypeName As String

    Public bMemSys As Boolean
    Public bStandard As Boolean


#End Region

#Region "自定义报表的变量声明"
    Private sColorName As String
    Private iColorID As Integer
    Private objSizeAL As New ArrayList
    ''' <summary>
    ''' Upper bound 9, so ten slots, indices 0 to 9.
    ''' </summary>
    Private iLadderDays(9) As Integer
    ''' <summary>
    ''' The fragment begins with " and", so it can only be appended after an existing condition.
    ''' Used alone, it would not form a valid WHERE clause.
    ''' </summary>
    Private sCarryOutCon = " and JChkrID>0"
    Private iJPurchSaleMethod As Integer
    Public bThreadWaning As Boolean
    Public bShowBanlce As Boolean

    Private oDTFledName As New DTFledName
    Private iMinLevel As Integer
    Private iMaxLevel As Integer
    Private iAccClassID As Integer
    Private iAccID As Integer
    Private iAccLevelID As Integer
    Private bIncludeNoMarkBill As Boolean
    Private iAccMutilColID As Integer
    ''' <summary>
    ''' Unlike the other counters, this one starts at 1, not 0.
    ''' </summary>
    Private iAccMutilColIDID As Integer = 1
    Private sMyAccConByMutilCol As String
    Private objAccDS As DataSet
    Private sJMultiColName As String = ""

#End Region

    Private iPurchSaleAim As Integer
    Private iFirstYM As Integer
    Private iLastYM As Integer
    ''' <summary>
    ''' The initializer builds a yyyyMMdd number from the year, month and that month's day count;
    ''' e.g. month 2 of a non-leap year adds 200 + 28, so the text ends in 0228. It then parses that
    ''' text back to a Date. This works only because iCurrentYear and iCurrentMonth are declared
    ''' above and are set first; moved above them, it would see 0 and DaysInMonth would throw. The
    ''' year must have four digits to match the pattern.
    ''' </summary>
    Private dLastDateInCurMonth As Date = Date.ParseExact(iCurrentYear * 10000 + iCurrentMonth * 100 + System.DateTime.DaysInMonth(iCurrentYear, iCurrentMonth), "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture)

    Private sGroupByName As String
    Private sGroupByID As String
    Private sGroupByCode As String
    Private sGroupByFields As String
    Private oDSDeptOrStock As DataSet
    Private oDSSize As DataSet

    Private iDeptOrStockID As Integer
    Private iSizeID As Integer
    Private sDeptOrStockName As String
    Private sSizeName As String

    Private iRowNumber1, iRowNumber2 As Integer '人员排名报表
    Private iColNumber1, iColNumber2 As Integer
    Private iJDeptID, iJStockID, iJBankID, iJAccID, iJClassID, iJGoodsID As Integer
    Private iJSupClientID, iJCardClassID, iSaleRatio, iJHandleID, iJBrandID As Integer
    Private bJNomoney As Boolean
    Private ofrmAuxAttGridForm As frmAuxAttGridForm
    Private objTemDs As DataSet
    Private sSeleID As String
    ''' <summary>
    ''' The cost method is captured when the form is built, like the year and month.
    ''' </summary>
    Private iStockCostMethod As Integer = ClientPara.iCostMethodID
    Private oAddRow As DataRow

    ''' <summary>
    ''' Both temporary table names get the element at index 2 of BasicClientData.iDALPara as a
    ''' suffix, read once when the form is built. Different values of that element give different
    ''' table names.
    ''' </summary>
    Private sTmpCurStockAccTableName As String = "tmpTStockAcc_" & BasicClientData.iDALPara(2)
    Private sTmpCurStockQueueAccTableName As String = "tmpTStockQueueAcc_" & BasicClientData.iDALPara(2)

    Private sCon As String
    Private sLevelFields As String
    Private iLevels As Integer
    Private oSaleTaxSetupDS As DataSet

    Private bCreatedReport As Boolean
    Private bFormLoad As Boolean

    Private iReportFormatID As Integer

#Region "报表类别"
    Private iBillType As Integer
#End Region

#Region "控件"
    Private sCmbAccCode As String

#Region "新创建的控件"
    Friend WithEvents pnlItemID As System.Windows.Forms.Panel
    Friend WithEvents cmbItemID As System.Windows.Forms.ComboBox
    Friend WithEvents lblItemID As System.Windows.Forms.Label
    Private sCmbAccName As String
    Friend WithEvents pnlAmt As System.Windows.Forms.Panel
    Friend WithEvents txtGathering As System.Windows.Forms.Label
    Friend WithEvents lblGathering As System.Windows.Forms.Label
    Friend WithEvents txtPAL As System.Windows.Forms.Label
    Friend WithEvents lblPAL As System.Windows.Forms.Label
    Friend WithEvents txtPayment As System.Windows.Forms.Label
    Friend WithEvents lblPayment As System.Windows.Forms.Label
    Friend WithEvents txtBalance As System.Windows.Forms.Label
    Friend WithEvents lblBalance As System.Windows.Forms.Label
#End Region

#End Region

    Private objCNDate As CNDate

    '-------- 刷新部分 ---------
    Public tAutoRefresh As System.Windows.Forms.Timer
    Public iInterval As Long


    Private sSqlTextTmp As String

    Private objDeptDS As DataSet
    Private bGetReportDone As Boolean       '取业务单据分析是否完成
    Private bGettingReport As Boolean       '是否正在取业务单据分析

    Private sMarkSelectCondition As String

#End Region '用户定义变量区


End Class
