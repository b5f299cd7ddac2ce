''' <summary>
''' 基础分类（30100 部门、30101 二级部门、30200 仓库，其余如 30600 货品分类在 TBasicSort 中按 JFunctionID 区分）。
''' </summary>
Public Class BasicSortForm
    Inherits BasicGridForm

    Protected Overrides Sub PLoadData()
        Select Case iFunctionID
            Case 30100, 80057
                PSetTable("部门", "TDepartment")
            Case 30101
                PSetTable("二级部门", "TDepartment")
            Case 30903
                PSetTable("门店", "TDepartment")
            Case 30200
                PSetTable("仓库", "TStock")
            Case Else
                PSetTable("基础分类", "TBasicSort", " where JFunctionID = " & iFunctionID)
                oNewValues("JFunctionID") = iFunctionID
        End Select
        MyBase.PLoadData()
        If sVTableName <> "TDepartment" OrElse objDataSet Is Nothing Then Exit Sub
        ' 类型按本窗体的种类选，上级以名称显示、可选
        Dim oTypeMap As New Specialized.ListDictionary
        For Each sItem As String In sDeptTypes
            oTypeMap.Add(CInt(sItem.Split("="c)(0)), sItem.Split("="c)(1))
        Next
        If flgBasic.Cols.Contains("JDeptType") Then flgBasic.Cols("JDeptType").DataMap = oTypeMap
        Dim oParentMap As New Specialized.ListDictionary
        oParentMap.Add(0, "")
        For Each oRow As DataRow In objDataSet.Tables(0).Select("JID is not null")
            oParentMap.Add(oRow("JID"), oRow("JClassName"))
        Next
        If flgBasic.Cols.Contains("JParentID") Then flgBasic.Cols("JParentID").DataMap = oParentMap
    End Sub

    ''' <summary>部门的类型：部门资料（iChooseType 2）、二级部门为 0 部门，自营机构资料为 1 独立核算、2 非独立核算机构。</summary>
    Private ReadOnly Property sDeptTypes() As String()
        Get
            If iChooseType = 2 OrElse iFunctionID = 30101 Then Return New String() {"0=部门"}
            Return New String() {"1=独立核算机构", "2=非独立核算机构"}
        End Get
    End Property

    ''' <summary>
    ''' 新部门：上级为表格中选定的部门（未选时为登录机构），类型为本窗体所列的第一种；中间层
    ''' （PUpdateIndieDeptID）由此找到所属的独立核算机构。
    ''' </summary>
    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PAdding" OrElse sVTableName <> "TDepartment" OrElse objDataSet Is Nothing Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
            Exit Sub
        End If
        Dim oPicked As DataRow = PCurrentRow(flgBasic)
        Dim iParentID As Integer = ClientPara.iDeptID
        If oPicked IsNot Nothing AndAlso oPicked.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(oPicked("JID")) Then iParentID = oPicked("JID")
        MyBase.tlbUISupport_ButtonClick(sender, e)
        Dim oRow As DataRow = objDataSet.Tables(0).Rows(objDataSet.Tables(0).Rows.Count - 1)
        oRow("JParentID") = iParentID
        oRow("JDeptType") = CInt(sDeptTypes(0).Split("="c)(0))
    End Sub

    ''' <summary>部门、仓库：中间层 PUpdate 每次存一条记录（第一行），新增、改过的行逐行保存。</summary>
    Protected Overrides Function PSave() As Boolean
        If sVTableName = "TBasicSort" OrElse objDataSet Is Nothing Then Return MyBase.PSave()
        For Each oRow As DataRow In objDataSet.Tables(0).Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
            Dim oDS As DataSet = objDataSet.Clone
            oDS.Tables(0).ImportRow(oRow)
            If sVTableName = "TDepartment" AndAlso oRow.RowState = DataRowState.Added Then PAddDeptPara(oDS)
            If Not objClientData.PUpdate(oDS) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' 新部门带上每个部门参数（TDeptPara，参数与值取自当前登录部门）：作为第二个表交给中间层，
    ''' 中间层（PUpdateDeptPara）把 JDeptID 为空的行记到新部门下。
    ''' </summary>
    Private Sub PAddDeptPara(ByVal oDS As DataSet)
        Dim oParaDS As DataSet = objClientData.PSelect("TDeptPara", " where JDeptID = " & ClientPara.iDeptID)
        If oParaDS Is Nothing Then Exit Sub
        Dim oPara As DataTable = oParaDS.Tables(0).Clone
        oPara.TableName = "TDeptPara"
        For Each oRow As DataRow In oParaDS.Tables(0).Rows
            Dim oNew As DataRow = oPara.NewRow
            oNew.ItemArray = oRow.ItemArray
            oNew("JID") = DBNull.Value
            oNew("JDeptID") = DBNull.Value
            oPara.Rows.Add(oNew)
        Next
        oDS.Tables.Add(oPara)
    End Sub

End Class

''' <summary>积分规则：30050 按期间、30060 特殊规则、30150 积分货品。</summary>
Public Class SetIntegralRuleForm
    Inherits BasicGridForm

    Protected Overrides Sub PLoadData()
        Select Case iFunctionID
            Case 30060
                PSetTable("特殊积分规则", "TSpecialIntegralRule")
            Case 30150
                PSetTable("积分货品", "TIntegralGoods")
            Case Else
                PSetTable("积分规则", "TPeriodIntegralRule")
        End Select
        MyBase.PLoadData()
    End Sub

End Class

''' <summary>期初：33100 库存、33400 银行、33501 往来、33601 费用。</summary>
Public Class AccIniForm
    Inherits BasicGridForm

    Protected Overrides Sub PLoadData()
        Select Case iFunctionID
            Case 33400
                PSetTable("银行期初", "TBankAcc")
            Case 33501
                PSetTable("往来期初", "TPayCollectAcc")
            Case 33601
                PSetTable("费用期初", "TInOneAcc")
            Case Else
                PSetTable("库存期初", "TStockAcc")
        End Select
        MyBase.PLoadData()
    End Sub

End Class

''' <summary>会员积分调整：主窗体只登记功能号并显示，故窗体名在此按功能号给出，关闭时注销。</summary>
Public Class MemberIntegralChangeForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("会员积分调整", "TMemberCard")
        PShowButtons(tlbUISupport, "PSave", "PSeek", "PExcel", "PExit")
    End Sub

    Private Sub MemberIntegralChangeForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Name = "" Then Name = CStr(iFunctionID)
    End Sub

End Class

''' <summary>过期未执行的订单（1302 预警）：只读。</summary>
Public Class WarningBillForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("过期订单", "TOrderBill", " where JBillType = 1302 and JUseID = 0 and JDeliveryDate < getdate()")
        flgBasic.AllowEditing = False
        PShowButtons(tlbUISupport, "PSeek", "PExcel", "PExit")
    End Sub

End Class

''' <summary>到期的合同（1309、1311、1312 预警）：只读。</summary>
Public Class WarnContractBill
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("到期合同", "TContractBill", " where JBillType in (1309, 1311, 1312) and JUseID >= 0 and JEndDate < getdate()")
        flgBasic.AllowEditing = False
        PShowButtons(tlbUISupport, "PSeek", "PExcel", "PExit")
    End Sub

End Class

''' <summary>短信账户设置（80113）：群发短信登录短信服务器用的账户，系统参数 41101 主机（JParaText）与端口（JPara）、41102 账号、41103 密码、41104 注册码。</summary>
Public Class SMAccount
    Inherits BasicGridForm

    Private Shared ReadOnly sParaNames() As String = {"主机、端口", "账号", "密码", "注册码"}

    Public Sub New()
        MyBase.New()
        PSetTable("短信账户", "TSystemPara", " where JID between 41101 and 41104")
        PShowButtons(tlbUISupport, "PSave", "PSeek", "PExit")
    End Sub

    ''' <summary>各行在行头标明是哪一项。</summary>
    Protected Overrides Sub PLoadData()
        MyBase.PLoadData()
        If objDataSet Is Nothing Then Exit Sub
        Dim oView As DataView = objDataSet.Tables(0).DefaultView
        For i As Integer = 0 To oView.Count - 1
            flgBasic(flgBasic.Rows.Fixed + i, 0) = sParaNames(CInt(oView(i)("JID")) - 41101)
        Next
    End Sub

End Class

''' <summary>群发短信（80114）：列出有手机号的会员，把输入的文字经 SendMessage 发给表格中选中的会员（账户见 SMAccount）。</summary>
Public Class SMSend
    Inherits BasicGridForm

    Protected WithEvents txtPText As New TextBox
    Protected WithEvents btnPSend As New Button
    Private objSendMessage As New SendMessage

    Public Sub New()
        MyBase.New()
        PSetTable("群发短信", "TMemberCard", " where JMobileNumber <> ''")
        flgBasic.AllowEditing = False
        flgBasic.SelectionMode = SelectionModeEnum.RowRange
        PShowButtons(tlbUISupport, "PSeek", "PExcel", "PExit")
        Dim pnlSend As New Panel With {.Dock = DockStyle.Bottom, .Height = 60}
        txtPText.Multiline = True
        txtPText.Dock = DockStyle.Fill
        btnPSend.Text = "发送"
        btnPSend.Dock = DockStyle.Right
        pnlSend.Controls.AddRange(New Control() {txtPText, btnPSend})
        Controls.Add(pnlSend)
        Controls.SetChildIndex(pnlSend, Controls.GetChildIndex(flgBasic) + 1)
    End Sub

    ''' <summary>以短信账户登录，把文字发到选中各行的手机号；出错时显示 PMessage 的提示。</summary>
    Private Sub btnPSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPSend.Click
        If objDataSet Is Nothing Then Exit Sub
        Dim oView As DataView = objDataSet.Tables(0).DefaultView
        Dim oPara As DataSet = objClientData.PSelect("TSystemPara", " where JID between 41101 and 41104")
        If oPara Is Nothing Then Exit Sub
        Dim sPara(3) As String
        Dim iPort As Integer
        For Each oRow As DataRow In oPara.Tables(0).Rows
            sPara(CInt(oRow("JID")) - 41101) = oRow("JParaText").ToString
            If CInt(oRow("JID")) = 41101 AndAlso Not IsDBNull(oRow("JPara")) Then iPort = CInt(oRow("JPara"))
        Next
        Dim pHandle As IntPtr
        Dim iSent As Integer
        Dim iRet As Integer = objSendMessage.PHttpLogin(sPara(0), iPort, sPara(1), sPara(2), sPara(3), pHandle)
        For r As Integer = Math.Max(flgBasic.Selection.r1, flgBasic.Rows.Fixed) To flgBasic.Selection.r2
            If iRet < 0 OrElse r - flgBasic.Rows.Fixed >= oView.Count Then Exit For
            iRet = objSendMessage.PSendMsg(pHandle, "", oView(r - flgBasic.Rows.Fixed)("JMobileNumber").ToString, txtPText.Text, "")
            If iRet >= 0 Then iSent += 1
        Next
        If iRet < 0 Then
            objMsg.PMsgIDFromXml(objSendMessage.PMessage(iRet))
        Else
            objMsg.PMsgString("已发送 " & iSent & " 条短信。")
        End If
    End Sub

End Class

''' <summary>
''' 桌面设置：当前用户（iUserID）的某类桌面项目（iCustomType 1 菜单、2 资料、3 报表）。
''' 保存后令打开它的窗体（oBackForm 或 oMDIForm3）的 iSaved 为 1，以便其重读。
''' </summary>
Public Class SetDeskTopVisibleForm
    Inherits BasicGridForm

    Public iUserID As Integer
    Public iCustomType As Integer
    Public iVersionID As Integer
    Public oBackForm As Object
    Public oMDIForm3 As Object
    Public oPopedomForm As Object

    Protected Overrides Sub PLoadData()
        sVTableName = "TCustomDesksTop"
        sVSelectCondition = " where JUserID = " & iUserID & " and JCustomType = " & iCustomType & " order by JOrderID"
        oNewValues("JUserID") = iUserID
        oNewValues("JCustomType") = iCustomType
        MyBase.PLoadData()
    End Sub

    Protected Overrides Function PSave() As Boolean
        If Not MyBase.PSave() Then Return False
        If oBackForm IsNot Nothing Then oBackForm.iSaved = 1
        If oMDIForm3 IsNot Nothing Then oMDIForm3.iSaved = 1
        Return True
    End Function

End Class

''' <summary>按时间自动生成采购订单（30094）：待生单的补货明细按部门生成采购订单（PToPurchOrderBill）。</summary>
Public Class AutoPurchOrderForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("自动采购订单", "VBuildPurchOrderGridBrow")
        PShowButtons(tlbUISupport, "PDelete", "PAutoGen", "PSeek", "PExcel", "PExit")
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PAutoGen" Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
        ElseIf objDataSet IsNot Nothing AndAlso objDataSet.Tables(0).Select().Length > 0 Then
            objDataSet.AcceptChanges()
            Dim iSupClientID As Integer = CInt(objDataSet.Tables(0).Rows(0)("JSupClientID"))
            If objClientData.PToPurchOrderBill(Today.ToString("yyyy-MM-dd"), objDataSet, iSupClientID) Then
                objMsg.PMsgIDFromXml(60020)
                PLoadData()
            End If
        End If
    End Sub

End Class

''' <summary>条码打印（20040）：列出货品条码，经 ClientShare.PrintPreview 预览打印。</summary>
Public Class BarCodePrintForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("条码打印", "TGoods")
        flgBasic.AllowEditing = False
        PShowButtons(tlbUISupport, "PPrint", "PSeek", "PExcel", "PExit")
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) = "PPrint" Then
            Dim oPreview As New PrintPreview
            oPreview.thisGrid = flgBasic
            oPreview.sReportTitle = Text
            oPreview.pnlLittleItem = New Panel
            oPreview.Document = oPreview.oReportPrintDocument
            oPreview.ShowDialog()
        Else
            MyBase.tlbUISupport_ButtonClick(sender, e)
        End If
    End Sub

End Class

''' <summary>
''' 串码（产品编码）查询（64001…64004，及报表下钻）：按 sVSelectCondition 列出货品的串码库存；
''' 查询按输入的串码经 PSelectGoodsByProductCode 找货品。
''' </summary>
Public Class ProductCodeQueryForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("串码查询", "TProductCodeStock")
        flgBasic.AllowEditing = False
        PShowButtons(tlbUISupport, "PSeek", "PExcel", "PExit")
    End Sub

    Protected Overrides Sub PLoadData()
        If sVSelectCondition <> "" Then MyBase.PLoadData()
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) <> "PSeek" Then
            MyBase.tlbUISupport_ButtonClick(sender, e)
            Exit Sub
        End If
        Dim sCode As String = InputBox("串码：", Text).Trim
        If sCode = "" Then Exit Sub
        objDataSet = objClientData.PSelectGoodsByProductCode(sCode, 0)
        If objDataSet IsNot Nothing AndAlso objDataSet.Tables.Count > 0 Then flgBasic.SetDataBinding(objDataSet, objDataSet.Tables(0).TableName)
    End Sub

End Class

''' <summary>串码校验（20020）：输入串码，列出其所属货品。</summary>
Public Class CheckProdCodeForm
    Inherits ProductCodeQueryForm

    Public Sub New()
        MyBase.New()
        Text = "串码校验"
    End Sub

End Class
