Imports ClientDataManage
Imports SystemShare
Imports ClientShare

''' <summary>
''' 前台（POS）窗体的基类：前台收款窗体与储值卡收款窗体共用的数据对象、格式、单据网格数据集、刷卡器，
''' 以及登录后的初始化（时限、部门、基础数据、流水号、单据网格）、本机库连接和 F1 快捷键说明。
''' </summary>
Public Class frmEventSupport
    Inherits System.Windows.Forms.Form

#Region "公共字段"
    Public Shared objClientData As ClientData
    Public Shared objPosClientData As PosClientData
    Public Shared bIcCard As Boolean             '当前卡号是刷 IC 卡读到的
    Public dIcCardBalanceAmt As Decimal          '最近一次读到的 IC 卡余额

    Protected objmsg As New MsgShow
    Protected objSystemLogic As New SystemLogic
    Protected oPOSOperate As New POSOperate

    Public iTradeVer As Integer                  '行业版本（iVerID 的十位）
    Public iFunctionID As Integer
    Public iLoginMachineID As Integer
    Public iLoginDeptID As Integer
    Public iUserID As Integer
    Public iUserGroupID As Integer
    Public iAddRecordSeconds As Integer = 5      '录单时连服务器的时限（秒），0 只用本机数据
    Public iGridCount As Integer                 '本单数量（次数）合计
    Public iGridType As Integer
    Public sQtyFormat As String = "0"
    Public sPriceFormat As String = "0.00"
    Public sAmtFormat As String = "0.00"
    Public sVPosGridTableName As String = "VPosGrid"
    Public sSequenceCode As String               '本单流水号
    Public sWeather(2) As String                 '最高温度、最低温度、天气
    Public oDSGrid As DataSet                    '单据网格（FlgBill）的数据
    Public oAuxAttGridDS As DataSet
    Public bLoad As Boolean
    Public dMemberDiscRate As Decimal = 1
    Public dPrice As Decimal
    Public dQty As Decimal = 1

    '刷卡器（ClientPara.iCardType）
    Protected oOperateICCard As New OperateICCard
    Protected oMWICCard As New MWICCard
    Protected oOperateM2 As New OperateM2
#End Region

    ''' <summary>取时限：登录时读出的本机 TimeLimit 第一行是录单时连服务器的秒数。</summary>
    Protected Sub PGetLimitTime()
        Dim ods As DataSet = ClientPara.oDSTimeLimit
        If SystemLogic.PDSHasRows(ods) Then iAddRecordSeconds = ods.Tables(0).Rows(0)("JTimecount")
    End Sub

    ''' <summary>登录部门的名称（ClientPara.sDeptName），取自前台基础数据的部门表。</summary>
    Protected Sub PGetLoginDeptName()
        If ClientPara.oPosDataDS Is Nothing OrElse Not ClientPara.oPosDataDS.Tables.Contains("TDepartment") Then Exit Sub
        Dim oRows() As DataRow = ClientPara.oPosDataDS.Tables("TDepartment").Select("JID=" & iLoginDeptID)
        If oRows.Length > 0 Then ClientPara.sDeptName = oRows(0)("JClassName")
    End Sub

    ''' <summary>从服务器取前台基础数据（bWriteFile 时同时存入本机，断网登录时读它）；取不到时用登录时读到的本机数据。</summary>
    Protected Sub PGetBasicData(ByVal bWriteFile As Boolean)
        Dim ods As DataSet = objPosClientData.PGetAllDataForPOS(bWriteFile)
        If ods IsNot Nothing Then ClientPara.oPosDataDS = ods
    End Sub

    ''' <summary>登录后的初值：本机本月的下一流水号（基础数据的 TLastBill 是本机本月最后一单）。</summary>
    Protected Sub PLoginInitialize()
        Dim iSequenceID As Integer = 0
        If ClientPara.oPosDataDS IsNot Nothing AndAlso ClientPara.oPosDataDS.Tables.Contains("TLastBill") Then
            If ClientPara.oPosDataDS.Tables("TLastBill").Rows.Count > 0 Then iSequenceID = ClientPara.oPosDataDS.Tables("TLastBill").Rows(0)("JSequenceID")
        End If
        sSequenceCode = CStr(iSequenceID + 1)
        iGridCount = 0
        dQty = 1
        dPrice = 0
    End Sub

    ''' <summary>单据网格的空数据集：货品行的各列（PSelectPOSGoods 填写的与网格显示的）。</summary>
    Protected Sub PInitializeDSBillGrid()
        Dim oTable As New DataTable(sVPosGridTableName)
        For Each sName As String In New String() {"JGoodsCode", "JGoodsName", "JModel", "JUnit", "JAuxAttName1", "JAuxAttName2", "JCreditCardNO"}
            oTable.Columns.Add(sName, GetType(String))
        Next
        For Each sName As String In New String() {"JGoodsID", "JClassID", "JMultiUnitID", "JAuxAttID1", "JAuxAttID2", "JPriceAttID", "JHandleID", "JSettlementID", "JSaveCardID", "JSuitID"}
            oTable.Columns.Add(sName, GetType(Integer))
        Next
        For Each sName As String In New String() {"JGridQty", "JPointSalePrice", "JGridPrice", "JTempPrice", "JDiscRate", "JPreGridAmt", "JGridAmt", "JTaxRate", "JTransRate"}
            oTable.Columns.Add(sName, GetType(Decimal))
        Next
        oDSGrid = New DataSet
        oDSGrid.Tables.Add(oTable)
    End Sub

    ''' <summary>连接本机库 PosDB.mdb：试读一次 TimeLimit，读不出（库坏、密码不对、没有 Jet）时提示并返回 False。</summary>
    Protected Function PGetAccessDB() As Boolean
        If objPosClientData.PSelectIntoDS("TimeLimit", " * ", "") Is Nothing Then
            objmsg.PMsgIDFromXml(25003)
            Return False
        End If
        Return True
    End Function

    '键盘的键与窗体上的键按钮（btn 加名）：F2…F12、Ins、End、Home、PgUp、PgDn、Enter、Esc 同名，小键盘 * 为数量、/ 为单价
    Private Shared arrKeys() As Keys = {Keys.F2, Keys.F3, Keys.F4, Keys.F5, Keys.F6, Keys.F7, Keys.F8, Keys.F9, Keys.F10, Keys.F11, Keys.F12, _
        Keys.Insert, Keys.End, Keys.Home, Keys.PageUp, Keys.PageDown, Keys.Enter, Keys.Escape, Keys.Multiply, Keys.Divide}
    Private Shared arrKeyNames() As String = {"F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12", _
        "Ins", "End", "Home", "PgUp", "PgDn", "Enter", "Esc", "Qty", "Price"}

    ''' <summary>F1：快捷键说明——各键与其按钮（键面板隐藏时也列出）。</summary>
    Protected Sub PSubmitF1()
        Dim sText As String = ""
        For i As Integer = 0 To arrKeys.Length - 1
            Dim oCtrls() As Control = Me.Controls.Find("btn" & arrKeyNames(i), True)
            If oCtrls.Length > 0 Then sText = sText & If(i < 18, arrKeyNames(i), Mid("*/", i - 17, 1)) & vbTab & Trim(oCtrls(0).Text) & vbCrLf
        Next
        MessageBox.Show(sText, "快捷键", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>键盘：F1 快捷键说明，别的键按下它的按钮（键面板隐藏时也按）；按过的键不再交给有焦点的控件。</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.F1 Then
            PSubmitF1()
            Return True
        End If
        Dim i As Integer = Array.IndexOf(arrKeys, keyData)
        If i >= 0 Then
            Dim oCtrls() As Control = Me.Controls.Find("btn" & arrKeyNames(i), True)
            If oCtrls.Length > 0 AndAlso oCtrls(0).Enabled Then
                GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCtrls(0), New Object() {EventArgs.Empty})
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
