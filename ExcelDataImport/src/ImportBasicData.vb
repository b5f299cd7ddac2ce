' Declares the controls and private state of a Windows Forms form whose class is split across
' partial files: buttons, panels, labels, combo boxes, text boxes, a picture box and an open-file
' dialog, plus data sets, strings and integer flags. The controls are declared WithEvents, so
' handlers in the class can bind to them with Handles clauses. Option Strict Off applies to this
' file only and permits late binding and implicit narrowing conversions in it.
Option Strict Off
Option Explicit On
Imports System.IO.File
Partial Public Class ImportBasicData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without an initializer, so it stays Nothing until code in the class assigns a
    ''' container to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Friend lets other code in the same assembly reach these controls directly. With WithEvents,
    ''' assigning a new object to a field moves any Handles-bound handlers from the old object to
    ''' the new one.
    ''' </summary>
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents pnlExcelFile As System.Windows.Forms.Panel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblExcelPath As System.Windows.Forms.Label
    Friend WithEvents txtStartToEnd As System.Windows.Forms.TextBox
    Friend WithEvents lblStartToEnd As System.Windows.Forms.Label
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents cmbSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents ofdExcel As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents pnlExcelPara As System.Windows.Forms.Panel
    Friend WithEvents pnlBasic As System.Windows.Forms.Panel
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents txtExcelPathAndName As System.Windows.Forms.TextBox
    Friend WithEvents ptbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents pnlMatch As System.Windows.Forms.Panel
    Friend WithEvents lblSeleStock As System.Windows.Forms.Label
    Friend WithEvents cmbSeleStock As System.Windows.Forms.ComboBox
    Friend WithEvents lblJPlace As System.Windows.Forms.Label
    Friend WithEvents lblJRefCostPrice As System.Windows.Forms.Label
    Friend WithEvents lblJSale3Price As System.Windows.Forms.Label
    Friend WithEvents lblJPointSaelPrice As System.Windows.Forms.Label
    Friend WithEvents lblJWholeSalePrice As System.Windows.Forms.Label
    Friend WithEvents lblJBarCode As System.Windows.Forms.Label
    Friend WithEvents lblJUnit As System.Windows.Forms.Label
    Friend WithEvents lblJModel As System.Windows.Forms.Label
    Friend WithEvents lblJGoodsCode As System.Windows.Forms.Label
    Friend WithEvents lblJGoodsName As System.Windows.Forms.Label
    Friend WithEvents pnlSup As System.Windows.Forms.Panel
    Friend WithEvents lblJPostCode As System.Windows.Forms.Label
    Friend WithEvents lblJFax As System.Windows.Forms.Label
    Friend WithEvents lblJArtPerson As System.Windows.Forms.Label
    Friend WithEvents lblJWebSite As System.Windows.Forms.Label
    Friend WithEvents lblMobileNumber As System.Windows.Forms.Label
    Friend WithEvents lblJTele As System.Windows.Forms.Label
    Friend WithEvents lblJContact As System.Windows.Forms.Label
    Friend WithEvents lblJEmail As System.Windows.Forms.Label
    Friend WithEvents lblJBank As System.Windows.Forms.Label
    Friend WithEvents lblJTaxCode As System.Windows.Forms.Label
    Friend WithEvents lblJBankAccount As System.Windows.Forms.Label
    Friend WithEvents lblJSupClietnName As System.Windows.Forms.Label
    Friend WithEvents pnlEmp As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblJMobileNumber As System.Windows.Forms.Label
    Friend WithEvents lblJIdentityCode As System.Windows.Forms.Label
    Friend WithEvents lblJBirthDay As System.Windows.Forms.Label
    Friend WithEvents lblJEmpCode As System.Windows.Forms.Label
    Friend WithEvents lblJEmpName As System.Windows.Forms.Label
    Friend WithEvents JCustomAddress As System.Windows.Forms.ComboBox
    Friend WithEvents lblJCustomAddress As System.Windows.Forms.Label
    Friend WithEvents lblJTele2 As System.Windows.Forms.Label
    Friend WithEvents JIdentityCode As System.Windows.Forms.ComboBox
    Friend WithEvents JBirthDay As System.Windows.Forms.ComboBox

    '定义工作簿数组
    Private sWorkBooksSheetName() As String
    Private oExcelOperate As ExcelOperate
    Private oDataAccess As DataAccess
    ''' <summary>
    ''' These data set fields start as Nothing, so any code that reads them must run after they have
    ''' been assigned.
    ''' </summary>
    Private oDBDS As DataSet
    Private oPosDataDS As DataSet
    Private sExcelCode As String
    Private sExcelName As String
    Private sCodeCopy As String
    Private oPanelCopy As Panel
    ''' <summary>
    ''' Being Public, this field and the copy field below can be read or replaced directly by code
    ''' outside the form.
    ''' </summary>
    Public oImportDataSet As DataSet 'Excel中的数据
    Public oImportDSCopy As DataSet
    Private sTableName As String
    Private oTargetDataSet As DataSet
    Private sSeleCondition As String
    ''' <summary>
    ''' Integer fields default to 0, which matches the "not selected" value that the comments give
    ''' for the language and build-type fields below.
    ''' </summary>
    Private iFunctionID As Integer
    Private iLanguage As Integer '语言：0：未选择；1： 2： 3：
    Private sMsg As String
    Private sTip As String
    Private oBrandDS As DataSet
    Private iVer As Integer
    Private iBuildType As Integer ''建账方式：0：未选择；1：手工建账；2：系统建账
    ''' <summary>
    ''' Starts as Nothing like the other object fields, so it must be assigned before its rows are
    ''' read.
    ''' </summary>
    Private oSeleStockDT As DataTable

    ''' <summary>
    ''' Each of the three names is its own rectangular two-dimensional string array. None has bounds
    ''' until a ReDim or an assignment gives it some, so indexing one before that throws a
    ''' NullReferenceException.
    ''' </summary>
    Private sChrField(,) As String, sTraField(,) As String, sEnField(,) As String
    Private oDSCardClass As DataSet

End Class
