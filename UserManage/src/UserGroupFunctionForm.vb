' Edits the function and operation permissions of one user or one user group. For a user, it also
' edits which departments the user may operate on, run reports for and query stock in. Load picks
' the mode from iFunctionID: 80103 works on a user through TUserFunc plus three department tables,
' and any other value works on a group through TUserGroupFunc. Load reads the rows into
' listDataSet and builds a tree of functions, either from CFixInfo.XML menu rows (iSendFuncID
' 80105) or from a fixed list of captions. Selecting a leaf fills chlJOperationID via PGetPower
' and rebuilds oOperDV. Ticking a leaf or an operation adds or deletes listDataSet rows through
' that view, using the iFuncID and oOperDV the tree events last set. Changes stay in the datasets
' until btnSure copies the department grid flags back and saves.
Imports SystemShare
Imports ClientDataManage

''' <summary>
''' listDataSet, listRow, sSeleCon, iFunctionID and the obj* helpers are used here but not declared
''' in this class; the mode tests throughout compare iFunctionID with 80103 (user) and 80101
''' (group).
''' </summary>
Public Class UserGroupFunctionForm
    Inherits UIUser

    ''' <summary>
    ''' Chooses how the tree is built and how a node finds its function row. With 80105 the tree
    ''' comes from CFixInfo.XML menu rows and each node's Tag holds the function ID. With any other
    ''' value PAddNewNodes builds fixed captions with no Tag, and each node is matched to a function
    ''' row by its text.
    ''' </summary>
    Public iSendFuncID As Integer
    ''' <summary>
    ''' Departments with JDeptType &gt; 0, loaded in user mode only and extended with the JBill,
    ''' JReport and JStockReport flag columns that the department grid edits; it stays Nothing in
    ''' group mode, which PChkDepart and PAddDataColumnAtDeptDS test for.
    ''' </summary>
    Dim oDeptListDS As DataSet
    Dim oDeptListDV As DataView
    ''' <summary>
    ''' TUserDeptFunc rows of the user, one per department the user may operate on; rebuilt from the
    ''' JBill flags by PTurnValueByDeptFG and also edited by chlDept_SelectedIndexChanged.
    ''' </summary>
    Dim oDeptManageDS As DataSet
    ''' <summary>
    ''' TUserDeptReport rows of the user; the JReport flag of each department mirrors whether a row
    ''' for it exists here.
    ''' </summary>
    Dim oDeptReportDS As DataSet
    ''' <summary>
    ''' TUserStockReport rows of the user; Load hides the JStockReport column when this is not
    ''' Nothing, which happens only in user mode.
    ''' </summary>
    Dim oDeptStockReporDS As DataSet
    ''' <summary>
    ''' Sorted on JDeptID so that FindRows(department ID) can locate the row to delete when a
    ''' department is unchecked in chlDept.
    ''' </summary>
    Dim oDeptmanageDV As DataView
    ''' <summary>
    ''' Rows read from CFixInfo.XML, used to map a tree node to its function row: by JID when
    ''' iSendFuncID is 80105, by JClassName otherwise.
    ''' </summary>
    Dim oFixInfoDS As DataSet
    Dim oReadUGPowerDS As DataSet '指定权限时用于查询传过来的用户组现有的权限
    ''' <summary>
    ''' A user ID when iFunctionID is 80103 and a group ID otherwise; it is written into JUserID or
    ''' JUserGroupID of every new permission row.
    ''' </summary>
    Public iRecUserOrGroupID As Integer
    ''' <summary>
    ''' The group whose TUserGroupFunc rows are copied to a user who has no TUserFunc rows yet.
    ''' </summary>
    Public iRecGroupID As Integer
    ''' <summary>
    ''' Shown in lblUseText as the name of the user or group being edited.
    ''' </summary>
    Public sRecUGName As String

    Private iFuncID As Integer '临时存放功能ID，以便用于查询功能ID的详细内容
    ''' <summary>
    ''' When True, chlDept_SelectedIndexChanged ignores one change and then resets this to False.
    ''' </summary>
    Private bFormLoad As Boolean
    ''' <summary>
    ''' Rows of listDataSet for the function last picked in the tree; AfterSelect hands them to
    ''' PGetPower so existing operations appear ticked.
    ''' </summary>
    Dim oSeleOperRow() As DataRow
    ''' <summary>
    ''' View over listDataSet filtered to the current function and sorted on JOperationID, so that
    ''' FindRows(operation ID) finds its row. It is rebuilt by every AfterCheck and AfterSelect on a
    ''' leaf, and it is the view through which rows are added and deleted.
    ''' </summary>
    Dim oOperDV As DataView

    '插入节点时使用的变量
    Dim oTrvParaDS As New DataSet
    ''' <summary>
    ''' Working nodes shared by PAddNote and PAddSubNote; the recursive calls in PAddSubNote
    ''' reassign oSubNote as they go.
    ''' </summary>
    Dim oNote As TreeNode
    Dim oSubNote As TreeNode

    ''' <summary>
    ''' Receives the menu visibility calls Load makes with PSetMenuTrue and PSetMenuFalse before
    ''' PAddNote asks PTreePassByPopedom about each node. A later list can therefore name IDs an
    ''' earlier one already named; for example, PFZSetTrueBasicOnSingle passes 85010 and 30061,
    ''' which PSingleVersionMenuFalse has just passed as false.
    ''' </summary>
    Dim oPopedomForm As New PopedomControl


    Private Sub UserGroupFunctionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' User mode: function permissions live in TUserFunc, and the department panel with its
        ' three per-department tables is loaded as well.
        If iFunctionID = 80103 Then
            sVTableName = "TUserFunc"
            sVSelectCondition = " Where JUserID =" & iRecUserOrGroupID

            ' Only departments with a positive JDeptType are offered; JID links them to the
            ' JDeptID column of the three department tables.
            oDeptListDS = objClientData.PSelectByFields("TDepartment", "JID,JClassCode,JClassName", " Where JDeptType >0")
            oDeptListDV = New DataView(oDeptListDS.Tables(0))
            ' The flag columns must exist and start False before the grid is bound and before
            ' PTurnDispByDeptFunc sets the True ones.
            PAddDataColumnAtDeptDS()
            PBindAndFormatFlg()

            '查询数据库里用户对机构操作的权限
            oDeptManageDS = objClientData.PSelect("TUserDeptFunc", sVSelectCondition)
            ' The view shares oDeptManageDS's table, so rows added or deleted through it are saved
            ' with that dataset in btnSure.
            oDeptmanageDV = New DataView(oDeptManageDS.Tables(0), Nothing, "JDeptID", DataViewRowState.CurrentRows)
            '查询数据库里用户对机构的报表查询权限
            oDeptReportDS = objClientData.PSelect("TUserDeptReport", sVSelectCondition)
            '查询数据库里用户对机构的库存查询权限
            oDeptStockReporDS = objClientData.PSelect("TUserStockReport", sVSelectCondition)


            '将数据库里的用户对应的机构的操作权限，查询权限，库存查询权限赋值到
            '机构列表对应字段上，并显示
            PTurnDispByDeptFunc()
        Else
            ' Group mode: only TUserGroupFunc is edited, so the department panel is hidden and the
            ' operation list takes the freed space.
            sVTableName = "TUserGroupFunc"
            sVSelectCondition = " Where JUserGroupID =" & iRecUserOrGroupID
            pnlDeptList.Visible = False
            chlJOperationID.Dock = DockStyle.Fill
            lblUser.Text = "用户组："
        End If
        ' listDataSet holds the current permission rows, one per function and operation pair;
        ' every later edit works on this dataset until btnSure saves it.
        listDataSet = objClientData.PSelect( _
        sVTableName, sVSelectCondition)

        '加载用户对应的权限
        If iFunctionID = 80103 Then
            '对TUserFunc的处理
            If listDataSet.Tables(0).Rows.Count = 0 Then
                Dim i As Integer
                ' A user with no permission rows of their own starts from their group's
                ' permissions. Each TUserGroupFunc row of iRecGroupID becomes a new row in
                ' listDataSet with this user's ID and the same JFunctionID and JOperationID. The
                ' copies are only in memory and reach TUserFunc only if btnSure saves them.
                oReadUGPowerDS = objClientData.PSelect("TUserGroupFunc", " Where JUserGroupID = " & iRecGroupID)
                For i = 0 To oReadUGPowerDS.Tables(0).Rows.Count - 1
                    listRow = objSystemLogic.PInsertRows(listDataSet)
                    objSystemLogic.PClearRows(listRow, 0)
                    listRow("JUserID") = iRecUserOrGroupID
                    listRow("JFunctionID") = oReadUGPowerDS.Tables(0).Rows(i)("JFunctionID")
                    listRow("JOperationID") = oReadUGPowerDS.Tables(0).Rows(i)("JOperationID")
                Next
                ' The group rows are needed only for the copy above.
                oReadUGPowerDS = Nothing

            End If
        Else
            '对TUserGroupFunc的处理
        End If

        ' Kept for the whole session so that tree events can turn a node into its function row
        ' without another read.
        oFixInfoDS = ClientShare.ClientLogic.PSelectFromHostXml("CFixInfo.XML", "")     '已经读好的类型
        lblUseText.Text = sRecUGName

        ' Tree built from menu rows, with check boxes, so that ticking a whole function is
        ' possible.
        If iSendFuncID = 80105 Then
            '加载树控件
            trvItems.CheckBoxes = True
            ' Menu rows restricted by JObjectID: JID, JParentID, JOrderID and JClassName drive the
            ' tree. This copy is pruned, renamed and reparented below before PAddNote reads it, so
            ' those steps must stay ahead of PAddNote.
            oTrvParaDS = ClientShare.ClientLogic.PSelectFromHostXml("CFixInfo.XML", " JObjectID =1000000001")

            ''--------------～～～～～～～～～～～～～～～～～--------------'
            '控制权限标志
            ''--------------～～～～～～～～～～～～～～～～～--------------'
            oPopedomForm.PSetMenuFalse("85002,85004,85006,85009,85011,85018,85052,85051,110399,120399,130499,110699,150799,120699,150899,130399,190199,150999,195099,85089,190299,190399,140999,131399,1310,131099,85043,61980,30627,30621,141099,141199,141299")

            ' Cleared before PAddNote adds top-level nodes, so the tree holds only this build.
            trvItems.Nodes.Clear()

            '单门店业务分析
            If (SystemPara.iVerID = 30 Or SystemPara.iVerID = 90) And Not ClientPara.bOutProduct Then
                ' Only when SystemPara.iVerID is 30 or 90 and ClientPara.bOutProduct is False are
                ' 1215 and its 99-suffixed companion passed as true; every other case passes them
                ' as false.
                oPopedomForm.PSetMenuTrue("1215,121599")
            Else
                oPopedomForm.PSetMenuFalse("1215,121599")
            End If

            '上网查询
            If AboutSoftWare.iUserRegCode <> "1000013268" And AboutSoftWare.iUserRegCode <> "1000089368" And AboutSoftWare.iUserRegCode <> "1000130868" Then
                ' Three specific registration codes keep these three menu IDs; any other code
                ' passes them to PSetMenuFalse.
                oPopedomForm.PSetMenuFalse("61406,62001,61407")
            End If
            '交接班
            If AboutSoftWare.iUserRegCode <> "1006216743" Then
                ' One specific registration code keeps menu 61530; every other code passes it as
                ' false.
                oPopedomForm.PSetMenuFalse("61530")
            End If
            '定制
            oPopedomForm.PSetMenuFalse("1313")
            '只有专业版有代销和寄售菜单
            If Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) <> "8" Then '8为专业版
                ' The last character of the registration code picks the edition branches here and
                ' below; any last character other than 8 passes 1231 as false.
                oPopedomForm.PSetMenuFalse("1231")
            End If


            '定制版，取消“入库批次”、“分店零售出库批次”左菜单
            If Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) = "3" Then '3为定制版
                ' These rows are removed from oTrvParaDS itself, so PAddNote never sees them,
                ' whatever PTreePassByPopedom would say.
                Dim oArrRow() As DataRow = oTrvParaDS.Tables(0).Select("JID in (850516,61825,61826,85048,85060)")
                If oArrRow.Length > 0 Then
                    For Each oRow As DataRow In oArrRow
                        oTrvParaDS.Tables(0).Rows.Remove(oRow)
                    Next
                End If
            End If


            '更改相应菜单的字成对应软件的字样
            '总部支持生产，取消表格要单据格式
            If SystemPara.iVerID = 10 Then
                ' iVerID 10 passes this list of menu IDs as true and every other version passes
                ' the same list as false; the spaces inside the string are part of the text handed
                ' on.
                oPopedomForm.PSetMenuTrue("30622,30192, 30194, 30624, 30626,30910,30198")
            Else
                oPopedomForm.PSetMenuFalse("30622,30192, 30194, 30624, 30626,30910,30198")
            End If

            ' These two IDs are passed as false in every edition.
            oPopedomForm.PSetMenuFalse("30210,30222")

            '免费用户和私定版专属菜单的菜单隐藏
            Select Case SystemPara.iSpecialUserCode
                ' Two special user codes run the single-version list; the second one then passes a
                ' smaller list back as true, so the order of the two calls matters.
                Case 1009983843
                    PSingleVersionMenuFalse()
                Case 1009996143
                    PSingleVersionMenuFalse()
                    PFZSetTrueBasicOnSingle()
            End Select

            ' A code ending in 2 hands oTrvParaDS to oPopedomForm's own PSelectTreeMenuDS, not to
            ' the private method of the same name in this form; a code ending in 6 prunes and
            ' reparents the rows through PMemVersionMenuTrue.
            Select Case Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1)
                Case "2" '免费版
                    oPopedomForm.PSelectTreeMenuDS(oTrvParaDS)
                Case "6"
                    '定制版菜单隐藏
                    PMemVersionMenuTrue()
            End Select


            '系统树菜单不是用数据存放的，因为如果用数据存放的话，不好实现不显示没权限的菜单
            '并且，用数据存放的话，不好实现多层的显示
            PAddNote()
        Else
            ' Fixed tree without check boxes on the nodes' side of the data: its leaves are
            ' matched to functions by caption in the tree events.
            trvItems.CheckBoxes = False
            trvItems.Nodes.Clear()

            ' Builds the caption tree; lblExplain2 belongs only to the menu-driven tree and is
            ' hidden here.
            PAddNewNodes()
            lblExplain2.Visible = False

            ' oDeptStockReporDS is loaded only in user mode, so the stock-query column is hidden
            ' for users whenever this fixed tree is shown.
            If Not oDeptStockReporDS Is Nothing Then
                flgDept.Cols("JStockReport").Visible = False
            End If
        End If

        ' Registration codes ending in 6 hide the explanation label, and hide grid column 5 when
        ' the department grid has been bound, which happens only in user mode.
        If Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) = 6 Then
            lblExplain.Visible = False
            If Not flgDept.DataSource Is Nothing Then
                flgDept.Cols(5).Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the fixed tree used when iSendFuncID isn't 80105. Its nodes carry no Tag, so
    ''' AfterCheck and AfterSelect find a leaf's function by comparing its caption with JClassName
    ''' in oFixInfoDS. A caption changed here must match a row there, or that leaf offers no
    ''' operations. Each TreeNode(text, children) call receives its children when it is constructed,
    ''' so ODlyParaSubNote can be re-dimensioned, dropping its contents, for the next group.
    ''' </summary>
    Private Sub PAddNewNodes()
        Dim sPName As String
        Dim ODlyParaNode As TreeNode
        ' Upper bound 1 gives two slots, one for each child of the first group.
        Dim ODlyParaSubNote(1) As TreeNode

        sPName = "文件"

        ODlyParaSubNote(0) = New TreeNode("更换操作员")
        ODlyParaSubNote(1) = New TreeNode("更改密码")
        ' The group node keeps its own references to these two children, so the array is free to
        ' be reused.
        ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        trvItems.Nodes.Add(ODlyParaNode)


        ' A top-level node with no children is itself a leaf, so ticking or selecting it is
        ' handled like any other function.
        ODlyParaNode = New TreeNode("凭证")
        trvItems.Nodes.Add(ODlyParaNode)

        ODlyParaNode = New TreeNode("抵销凭证")
        trvItems.Nodes.Add(ODlyParaNode)

        sPName = "固定资产"
        ' Eleven slots, 0 to 10, for the fixed-asset children.
        ReDim ODlyParaSubNote(10)
        ODlyParaSubNote(0) = New TreeNode("固定资产类别")
        ODlyParaSubNote(1) = New TreeNode("增加方式")
        ODlyParaSubNote(2) = New TreeNode("减少方式")
        ODlyParaSubNote(3) = New TreeNode("使用状态")
        ODlyParaSubNote(4) = New TreeNode("固定资产变动")
        ODlyParaSubNote(5) = New TreeNode("固定资产减少")
        ODlyParaSubNote(6) = New TreeNode("工作量录入")
        ODlyParaSubNote(7) = New TreeNode("计提折旧")
        ODlyParaSubNote(8) = New TreeNode("固定资产资料")
        ODlyParaSubNote(9) = New TreeNode("固定资产及折旧汇总表")
        ODlyParaSubNote(10) = New TreeNode("固定资产及折旧明细表")
        ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        trvItems.Nodes.Add(ODlyParaNode)


        ODlyParaNode = New TreeNode("凭证号重排")
        trvItems.Nodes.Add(ODlyParaNode)

        ODlyParaNode = New TreeNode("记账")
        trvItems.Nodes.Add(ODlyParaNode)

        ' One special user code gets no document-to-voucher group at all; every other code gets
        ' the four children below.
        If SystemShare.SystemPara.iSpecialUserCode = 1009969243 Then
        Else
            '生成凭证
            sPName = "生成凭证"
            ReDim ODlyParaSubNote(3)
            ODlyParaSubNote(0) = New TreeNode("单据生成凭证")
            ODlyParaSubNote(1) = New TreeNode("期末销售成本生成凭证")
            ODlyParaSubNote(2) = New TreeNode("单据生成用友(U8)凭证")
            ODlyParaSubNote(3) = New TreeNode("期末销售成本生成用友(U8)凭证")
            ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
            trvItems.Nodes.Add(ODlyParaNode)
        End If
        '出纳
        sPName = "出纳"
        ' Eight slots, 0 to 7, for the cashier children.
        ReDim ODlyParaSubNote(7)
        ODlyParaSubNote(0) = New TreeNode("账户期初")
        ODlyParaSubNote(1) = New TreeNode("初始未达项录入")
        ODlyParaSubNote(2) = New TreeNode("出纳日记账录入")
        ODlyParaSubNote(3) = New TreeNode("银行对账单录入")
        ODlyParaSubNote(4) = New TreeNode("对账")
        ODlyParaSubNote(5) = New TreeNode("余额调节表")
        ODlyParaSubNote(6) = New TreeNode("出纳结账")
        ODlyParaSubNote(7) = New TreeNode("支票登记簿")
        ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        trvItems.Nodes.Add(ODlyParaNode)

        sPName = "账簿"
        ' Fourteen slots: six plain ledgers in 0 to 5, then eight two-level groups in 6 to 13
        ' whose own children are the balance reports.
        ReDim ODlyParaSubNote(13)
        ODlyParaSubNote(0) = New TreeNode("总账")
        ODlyParaSubNote(1) = New TreeNode("三栏式明细账")
        ODlyParaSubNote(2) = New TreeNode("多栏式明细账")
        ODlyParaSubNote(3) = New TreeNode("日记账")
        ODlyParaSubNote(4) = New TreeNode("科目余额表")
        ODlyParaSubNote(5) = New TreeNode("科目汇总表")

        ' Each of the eight small arrays becomes the children of one third-level group; their two
        ' leaves are matched to functions by caption like every other leaf.
        Dim oSubNote_01(1) As TreeNode
        oSubNote_01(0) = New TreeNode("个人科目余额表")
        oSubNote_01(1) = New TreeNode("个人余额表")

        Dim oSubNote_02(1) As TreeNode
        oSubNote_02(0) = New TreeNode("部门科目余额表")
        oSubNote_02(1) = New TreeNode("部门余额表")

        Dim oSubNote_03(1) As TreeNode
        oSubNote_03(0) = New TreeNode("外部客户科目余额表")
        oSubNote_03(1) = New TreeNode("外部客户余额表")

        Dim oSubNote_04(1) As TreeNode
        oSubNote_04(0) = New TreeNode("外部供应商科目余额表")
        oSubNote_04(1) = New TreeNode("外部供应商余额表")

        Dim oSubNote_05(1) As TreeNode
        oSubNote_05(0) = New TreeNode("项目科目余额表")
        oSubNote_05(1) = New TreeNode("项目余额表")

        Dim oSubNote_06(1) As TreeNode
        oSubNote_06(0) = New TreeNode("内部客户科目余额表")
        oSubNote_06(1) = New TreeNode("内部客户余额表")

        Dim oSubNote_07(1) As TreeNode
        oSubNote_07(0) = New TreeNode("收支项目科目余额表")
        oSubNote_07(1) = New TreeNode("收支项目余额表")

        Dim oSubNote_08(1) As TreeNode
        oSubNote_08(0) = New TreeNode("内部供应商科目余额表")
        oSubNote_08(1) = New TreeNode("内部供应商余额表")


        '设置节点文本


        ODlyParaSubNote(6) = New TreeNode("个人往来", oSubNote_01)
        ' Parents are also matched by caption when selected, but AfterCheck and AfterSelect skip
        ' them before any lookup because they have children.
        ODlyParaSubNote(7) = New TreeNode("部门往来", oSubNote_02)
        ODlyParaSubNote(8) = New TreeNode("外部客户往来", oSubNote_03)
        ODlyParaSubNote(9) = New TreeNode("外部供应商往来", oSubNote_04)
        ODlyParaSubNote(10) = New TreeNode("项目往来", oSubNote_05)
        ODlyParaSubNote(11) = New TreeNode("内部客户往来", oSubNote_06)
        ODlyParaSubNote(12) = New TreeNode("收支项目往来", oSubNote_07)
        ODlyParaSubNote(13) = New TreeNode("内部供应商往来", oSubNote_08)
        '添加父节点
        ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)

        '添加节点到TreeView上
        trvItems.Nodes.Add(ODlyParaNode)


        '期末
        sPName = "期末"
        ' Four slots for the period-end children.
        ReDim ODlyParaSubNote(3)
        ODlyParaSubNote(0) = New TreeNode("期间损益结转")
        ODlyParaSubNote(1) = New TreeNode("自动转账")
        ODlyParaSubNote(2) = New TreeNode("结账")
        ODlyParaSubNote(3) = New TreeNode("反结账")
        ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        trvItems.Nodes.Add(ODlyParaNode)

        '资料
        If SystemShare.SystemPara.iSpecialUserCode = 1009969243 Then
            sPName = "资料"
            ' The special user code gets the 21 data-maintenance entries; other codes get the same
            ' list plus one more entry at index 21.
            ReDim ODlyParaSubNote(20)
            ODlyParaSubNote(0) = New TreeNode("自营机构资料")
            ODlyParaSubNote(1) = New TreeNode("加盟分销商资料")
            ODlyParaSubNote(2) = New TreeNode("加盟供应商资料")
            ODlyParaSubNote(3) = New TreeNode("部门资料")
            ODlyParaSubNote(4) = New TreeNode("会计科目")
            ODlyParaSubNote(5) = New TreeNode("凭证类别")
            ODlyParaSubNote(6) = New TreeNode("科目类型")
            ODlyParaSubNote(7) = New TreeNode("客户分类")
            ODlyParaSubNote(8) = New TreeNode("客户明细资料")
            ODlyParaSubNote(9) = New TreeNode("供应商分类")
            ODlyParaSubNote(10) = New TreeNode("供应商明细资料")
            ODlyParaSubNote(11) = New TreeNode("项目资料")
            ODlyParaSubNote(12) = New TreeNode("职员资料")
            ODlyParaSubNote(13) = New TreeNode("仓库资料")
            ODlyParaSubNote(14) = New TreeNode("账户资料")
            ODlyParaSubNote(15) = New TreeNode("货品分类")
            ODlyParaSubNote(16) = New TreeNode("货品明细资料")
            ODlyParaSubNote(17) = New TreeNode("结算方式")
            ODlyParaSubNote(18) = New TreeNode("自动转账定义")
            ODlyParaSubNote(19) = New TreeNode("公共参数设置")
            ODlyParaSubNote(20) = New TreeNode("期初余额")
            ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        Else
            sPName = "资料"
            ReDim ODlyParaSubNote(21)
            ODlyParaSubNote(0) = New TreeNode("自营机构资料")
            ODlyParaSubNote(1) = New TreeNode("加盟分销商资料")
            ODlyParaSubNote(2) = New TreeNode("加盟供应商资料")
            ODlyParaSubNote(3) = New TreeNode("部门资料")
            ODlyParaSubNote(4) = New TreeNode("会计科目")
            ODlyParaSubNote(5) = New TreeNode("凭证类别")
            ODlyParaSubNote(6) = New TreeNode("科目类型")
            ODlyParaSubNote(7) = New TreeNode("客户分类")
            ODlyParaSubNote(8) = New TreeNode("客户明细资料")
            ODlyParaSubNote(9) = New TreeNode("供应商分类")
            ODlyParaSubNote(10) = New TreeNode("供应商明细资料")
            ODlyParaSubNote(11) = New TreeNode("项目资料")
            ODlyParaSubNote(12) = New TreeNode("职员资料")
            ODlyParaSubNote(13) = New TreeNode("仓库资料")
            ODlyParaSubNote(14) = New TreeNode("账户资料")
            ODlyParaSubNote(15) = New TreeNode("货品分类")
            ODlyParaSubNote(16) = New TreeNode("货品明细资料")
            ODlyParaSubNote(17) = New TreeNode("结算方式")
            ODlyParaSubNote(18) = New TreeNode("自动转账定义")
            ODlyParaSubNote(19) = New TreeNode("公共参数设置")
            ODlyParaSubNote(20) = New TreeNode("期初余额")
            ODlyParaSubNote(21) = New TreeNode("单据转凭证对应科目设置")
            ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        End If
        trvItems.Nodes.Add(ODlyParaNode)

        '系统
        sPName = "系统"
        ' Two slots for the system group, added last so it appears at the bottom of the tree.
        ReDim ODlyParaSubNote(1)
        ODlyParaSubNote(0) = New TreeNode("用户及权限设置")
        ODlyParaSubNote(1) = New TreeNode("关闭远程服务器")
        ODlyParaNode = New TreeNode(sPName, ODlyParaSubNote)
        trvItems.Nodes.Add(ODlyParaNode)

    End Sub

    ''' <summary>
    ''' Turns a tick on a leaf into permission rows. PTreeViewCheckControl runs first for any node,
    ''' parent or leaf. Only leaves (GetNodeCount(True) = 0) go further. The function row is found
    ''' by Tag or caption, iFuncID, oSeleOperRow and oOperDV are pointed at it, and PAddCheckRow
    ''' adds a row for each missing operation when ticked or deletes them when unticked. The node is
    ''' then selected so that AfterSelect redraws the operation list from the changed rows.
    ''' </summary>
    Private Sub trvItems_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvItems.AfterCheck

        '画面上被选中或取消节点引起的相关处理
        Call SystemShare.SystemLogic.PTreeViewCheckControl(e)

        '查找节点所属功能的所有权限
        If iSendFuncID = 80105 Then
            ' Parent nodes produce no rows here; whatever PTreeViewCheckControl did to their
            ' children raises AfterCheck on those children separately.
            If e.Node.GetNodeCount(True) > 0 Then
            Else
                Dim oFixRow() As DataRow
                ' The Tag is concatenated into the filter, so it must be a number present as a JID
                ' for the lookup to find a row.
                oFixRow = oFixInfoDS.Tables(0).Select("JID = " & e.Node.Tag)

                If oFixRow.Length > 0 Then
                    ' iFuncID is shared state: PAddCheckRow writes it into new rows, and the
                    ' operation list handler reads it later.
                    iFuncID = CType(oFixRow(0).Item("JID"), Integer)
                    sSeleCon = " JFunctionID = " & CStr(e.Node.Tag)
                    oSeleOperRow = listDataSet.Tables(0).Select(sSeleCon)
                    ' Functions 1217, 1218 and 1219 each have a companion ID formed by appending
                    ' 99 (1217 gives 121799). The view covers both IDs, so rows of either are
                    ' found, and PAddCheckRow adds or deletes the companion alongside the main
                    ' row.
                    Select Case iFuncID
                        Case 1217
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1217,121799)", _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                        Case 1218
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1218,121899)", _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                        Case 1219
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1219,121999)", _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                        Case Else
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID = " & iFuncID, _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                    End Select
                    ' No node is passed, so PAddCheckRow edits rows instead of only setting a
                    ' check state.
                    Call PAddCheckRow(iFuncID, e.Node.Checked)
                End If
            End If
            ' Selecting the node raises AfterSelect, which rebuilds chlJOperationID and oOperDV
            ' from the rows just changed.
            trvItems.SelectedNode = e.Node  '改变选择的节点
        Else
            '画面选择treeview类型节点
            If e.Node.GetNodeCount(True) > 0 Then
            Else
                Dim oFixRow() As DataRow
                ' In the fixed tree the caption is the only link to a function, so this exact-text
                ' match on JClassName decides whether the leaf has any operations.
                oFixRow = oFixInfoDS.Tables(0).Select("JClassName = '" & e.Node.Text & "'")

                If oFixRow.Length > 0 Then
                    iFuncID = CType(oFixRow(0).Item("JID"), Integer)
                    sSeleCon = " JFunctionID = " & iFuncID
                    oSeleOperRow = listDataSet.Tables(0).Select(sSeleCon)
                    Select Case iFuncID
                        Case 1217
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1217,121799)", _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                        Case 1218
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1218,121899)", _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                        Case 1219
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1219,121999)", _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                        Case Else
                            oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID = " & iFuncID, _
                                                   "JOperationID", DataViewRowState.CurrentRows)
                    End Select
                    ' Same row editing as the menu-driven branch; only the way the function row
                    ' was found differs.
                    Call PAddCheckRow(iFuncID, e.Node.Checked)
                End If
            End If
            trvItems.SelectedNode = e.Node '改变选择的节点
        End If
    End Sub

    '函 数 名：PAddCheckRow----------------～～～～～～～～～～～～～～～～～--------------
    '函数作用： 为选中的节点增加新的行数据
    '参数说明：iFunID: 功能ID；bFalse：选中为 True 未选中为 False；
    '返回变量：
    '函数调用：1.选中一个节点引起 trvItems_AfterCheck事件触发，并在其中的汇总功能ID分类时调用
    '修改记录：10-5-28, 在做权限的时候显示隐藏包括（按钮）
    '----------------～～～～～～～～～～～～～～～～～--------------
    Private Sub PAddCheckRow(ByVal iFunID As Integer, ByVal bFalse As Boolean, Optional ByVal oNote As TreeNode = Nothing)
        ' Works in two modes. With oNote given, during the initial tree build, it only sets
        ' oNote.Checked: False at the first operation the function offers that has no row in
        ' listDataSet, True if all are present, and True when the function offers none. Without
        ' oNote, for a tick from AfterCheck, bFalse True adds the missing rows through oOperDV and
        ' bFalse False deletes them. New rows take JFunctionID from the field iFuncID, so the
        ' caller must set it and oOperDV for this same function first.
        Dim iOperateID As Integer
        Dim oSeleRow() As DataRow
        Dim sCheckName() As String = Nothing
        Dim sCheck As String
        Dim oNewDVRow As DataRowView
        Dim oArrDVRow(-1) As DataRowView
        Dim oDeleRow() As DataRow = Nothing
        Dim oPDeleRow() As DataRow = Nothing

        ' Ranges are tested top to bottom and the first match wins: 1001 takes the single 编辑 from
        ' the next branch rather than the 1001–1999 list. IDs 2–999, and IDs in no range, leave
        ' sCheckName Nothing.
        If iFunID > 1 And iFunID < 1000 Then
            '暂时减菜单，不添加权限项
        ElseIf iFunID = 1000 Or iFunID = 1001 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 1001 And iFunID < 2000 Then
            If iFunID = 1701 Then
                ReDim sCheckName(7)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "签字"
                sCheckName(5) = "打印\预览"
                sCheckName(6) = "设置"
                sCheckName(7) = "查询"
            ElseIf iFunID = 1720 Then
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "打印\预览"
                sCheckName(5) = "设置"
                sCheckName(6) = "查询"
            ElseIf iFunID >= 1702 And iFunID <= 1705 Then
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "打印\预览"
                sCheckName(5) = "设置"
                sCheckName(6) = "查询"
                '代销寄售分析
            ElseIf iFunID = 1231 Then
                ReDim sCheckName(1)
                sCheckName(0) = "新增"
                sCheckName(1) = "查询"
            Else
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "打印\预览"
                sCheckName(5) = "设置"
                sCheckName(6) = "查询"
            End If
        ElseIf iFunID = 20001 Or iFunID = 20004 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 20015 And iFunID <= 20100 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID > 30000 And iFunID < 30699 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 30700 And iFunID < 31099 Then
            If iFunID = 30770 Then
                ReDim sCheckName(5)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "导入"
            ElseIf iFunID = 30700 Or iFunID = 30800 Then
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "查询"
                sCheckName(6) = "设置机构"
            ElseIf iFunID = 30775 Then
                ReDim sCheckName(2)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
            Else
                ReDim sCheckName(5)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                '定编的功能
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "查询"

            End If
        ElseIf iFunID >= 31100 And iFunID <= 31110 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 31111 And iFunID < 32999 Then
            ReDim sCheckName(5)
            sCheckName(0) = "新增"
            sCheckName(1) = "修改"
            sCheckName(2) = "删除\作废"
            '定编的功能
            sCheckName(3) = "打印\预览"
            sCheckName(4) = "设置"
            sCheckName(5) = "查询"
        ElseIf iFunID > 33000 And iFunID < 35000 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID > 60000 And iFunID < 70000 Then
            '批发的部分功能
            If iFunID = 61764 Then
                ReDim sCheckName(5)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                '定编的功能
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "查询"
            Else
                ' Other 60001–69999 functions offer only print, settings and query, so their rows
                ' never include 35010.
                ReDim sCheckName(2)
                sCheckName(0) = "打印\预览"
                sCheckName(1) = "设置"
                sCheckName(2) = "查询"
            End If
        ElseIf iFunID > 80000 And iFunID < 81000 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
            '调价格单
        ElseIf iFunID = 85043 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
            '通知单
        ElseIf iFunID = 85042 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
            '坏帐列表
        ElseIf iFunID = 80122 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID = 85045 Then
            ' 85045 pairs 领用 with the other operations; 领用 shares operation ID 35045 with 签字.
            ReDim sCheckName(5)
            sCheckName(0) = "新增"
            sCheckName(1) = "删除\作废"
            sCheckName(2) = "审核"
            sCheckName(3) = "打印\预览"
            sCheckName(4) = "领用"
            sCheckName(5) = "查询"
        End If

        ' The function offers no operations, so in build mode the node counts as fully granted and
        ' nothing else is done.
        If sCheckName Is Nothing Then
            If Not oNote Is Nothing Then
                oNote.Checked = True
            End If
            Exit Sub
        End If

        ' Each name maps to one operation ID; 新增 and 编辑 share 35010, and 签字 and 领用 share 35045.
        ' For example, function 30770 yields 35010, 35020, 35030, 35050, 35051 and 35055.
        For Each sCheck In sCheckName
            Select Case sCheck
                Case "新增", "编辑"
                    iOperateID = 35010
                Case "修改"
                    iOperateID = 35020
                Case "删除\作废"
                    iOperateID = 35030
                Case "审核"
                    iOperateID = 35040
                Case "打印\预览"
                    iOperateID = 35050
                Case "设置"
                    iOperateID = 35051
                Case "设置机构"
                    iOperateID = 35052
                Case "查询"
                    iOperateID = 35060
                Case "签字", "领用"
                    iOperateID = 35045
                Case "导入"
                    iOperateID = 35055
            End Select

            If Not oNote Is Nothing Then
                '选中节点时，使被选操作权限项前面的选择框为选择（不改变listDataSet的值）
                oSeleRow = listDataSet.Tables(0).Select("JFunctionID=" & iFunID & " and JOperationID =" & iOperateID)
                ' One missing operation is enough to leave the node unticked, so a partly granted
                ' function shows as unticked in the tree.
                If oSeleRow.Length = 0 Then
                    oNote.Checked = False
                    Exit Sub
                Else
                    oNote.Checked = True
                End If
            Else
                If bFalse Then
                    '选中节点时，使被选操作权限项前面的选择框为选择（不改变listDataSet的值）
                    oArrDVRow = oOperDV.FindRows(iOperateID)
                    '若被选操作权限项在listDataSet中没有则增加新的行
                    If oArrDVRow.Length = 0 Then
                        ' AddNew on the filtered view adds the row to listDataSet's table, and
                        ' EndEdit commits it there; the row is saved only when btnSure runs.
                        oNewDVRow = oOperDV.AddNew()
                        If iFunctionID = 80103 Then
                            oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                        Else
                            oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                        End If
                        oNewDVRow.Item("JFunctionID") = iFuncID
                        oNewDVRow.Item("JOperationID") = iOperateID
                        oNewDVRow.EndEdit()

                        '附加
                        Select Case iFunID
                            ' The companion row with the 99-suffixed ID gets the same operation,
                            ' so the two functions are always granted together from the tree.
                            Case 1217
                                oNewDVRow = oOperDV.AddNew()
                                If iFunctionID = 80103 Then
                                    oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                                Else
                                    oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                                End If
                                oNewDVRow.Item("JFunctionID") = 121799
                                oNewDVRow.Item("JOperationID") = iOperateID
                                oNewDVRow.EndEdit()
                            Case 1218
                                oNewDVRow = oOperDV.AddNew()
                                If iFunctionID = 80103 Then
                                    oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                                Else
                                    oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                                End If
                                oNewDVRow.Item("JFunctionID") = 121899
                                oNewDVRow.Item("JOperationID") = iOperateID
                                oNewDVRow.EndEdit()
                            Case 1219
                                oNewDVRow = oOperDV.AddNew()
                                If iFunctionID = 80103 Then
                                    oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                                Else
                                    oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                                End If
                                oNewDVRow.Item("JFunctionID") = 121999
                                oNewDVRow.Item("JOperationID") = iOperateID
                                oNewDVRow.EndEdit()
                        End Select

                    End If
                Else
                    '在被选操作权限项在listDataSet中有的情况下需要将相应取消的功能权限删除
                    oArrDVRow = oOperDV.FindRows(iOperateID)
                    ' DataRow.Delete removes a row that was only added in this session and marks a
                    ' loaded row for deletion when saved. Only the first match is removed, so a
                    ' duplicate row for the same operation remains.
                    If oArrDVRow.Length > 0 Then
                        oArrDVRow(0).Delete()
                    End If


                    ' The companion is looked up on the whole table by both IDs; again only the
                    ' first match is deleted.
                    Select Case iFunID
                        Case 1217
                            oDeleRow = oOperDV.Table.Select("JFunctionID=121799 AND JOperationID=" & iOperateID)
                            If oDeleRow.Length > 0 Then
                                oDeleRow(0).Delete()
                            End If
                        Case 1218
                            oPDeleRow = oOperDV.Table.Select("JFunctionID=121899 AND JOperationID=" & iOperateID)
                            If oPDeleRow.Length > 0 Then
                                oPDeleRow(0).Delete()
                            End If
                        Case 1219
                            oPDeleRow = oOperDV.Table.Select("JFunctionID=121999 AND JOperationID=" & iOperateID)
                            If oPDeleRow.Length > 0 Then
                                oPDeleRow(0).Delete()
                            End If
                    End Select

                End If
            End If
        Next
    End Sub
    '函 数 名：trvItems_AfterSelect----------------～～～～～～～～～～～～～～～～～--------------
    '函数作用： 根据选择的节点，转换treeview属性所在位置
    '参数说明：sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs
    '返回变量：
    '函数调用：
    '修改记录：
    '----------------～～～～～～～～～～～～～～～～～--------------
    Private Sub trvItems_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvItems.AfterSelect
        ' Refreshes chlJOperationID for the selected node and points iFuncID, oSeleOperRow and
        ' oOperDV at its function, which chlJOperationID_SelectedIndexChanged relies on. A parent
        ' node clears the list. In menu-tree mode a node without a Tag leaves the list and the
        ' shared state as they were. The shared listRow is overwritten with the function row.
        Dim oFixRow() As DataRow

        If iSendFuncID = 80105 Then
            ' Parents offer no operations of their own, so the list is emptied and no state is
            ' changed.
            If e.Node.GetNodeCount(True) > 0 Then
                chlJOperationID.Items.Clear()
                Exit Sub
            ElseIf e.Node.Tag Is Nothing Then
                Exit Sub
            Else
                oFixRow = oFixInfoDS.Tables(0).Select("JID = " & e.Node.Tag)
                If oFixRow Is Nothing Then
                    chlJOperationID.Items.Clear()
                    Exit Sub
                End If
            End If
        Else
            Dim sClName As String
            sClName = e.Node.Text
            oFixRow = oFixInfoDS.Tables(0).Select("JClassName = '" & sClName & "'")
            If oFixRow Is Nothing Then
                chlJOperationID.Items.Clear()
                Exit Sub
            End If

        End If


        ' An empty lookup, for a caption or Tag with no function row, just empties the list.
        If oFixRow.Length > 0 Then
            listRow = oFixRow(0)
            iFuncID = CType(listRow("JID"), Integer)
            sSeleCon = " JFunctionID = " & iFuncID
            oSeleOperRow = listDataSet.Tables(0).Select(sSeleCon)
            ' PGetPower appends with AddRange, so the list must be cleared first or old items
            ' would remain.
            chlJOperationID.Items.Clear()
            PGetPower(chlJOperationID, oSeleOperRow, iFuncID)
            ' The view is rebuilt after the list is filled; a click in the list then edits this
            ' function's rows, including the companion rows for 1217–1219.
            Select Case iFuncID
                Case 1217
                    oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1217,121799)", _
                                           "JOperationID", DataViewRowState.CurrentRows)
                Case 1218
                    oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1218,121899)", _
                                           "JOperationID", DataViewRowState.CurrentRows)
                Case 1219
                    oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID in(1219,121999)", _
                                           "JOperationID", DataViewRowState.CurrentRows)
                Case Else
                    oOperDV = New DataView(listDataSet.Tables(0), "JFunctionID = " & iFuncID, _
                                           "JOperationID", DataViewRowState.CurrentRows)
            End Select

        Else
            chlJOperationID.Items.Clear()
        End If
    End Sub
    '相应 chlJOperationID 中的项的点击和删除动作
    Private Sub chlJOperationID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlJOperationID.SelectedIndexChanged
        ' Applies a click on one operation to listDataSet through oOperDV, using the iFuncID and
        ' oOperDV set by the last AfterSelect. The item's check state decides between adding a
        ' row, plus the 99-suffixed companion for 1217–1219, and deleting the first matching one.
        ' The selected tree node's tick then follows: ticked when every item is checked, unticked
        ' otherwise.
        Dim sItemName As String
        Dim iItemIndex As Integer
        Dim iOperateID As Integer
        Dim oDelDVRow() As DataRowView
        Dim oNewDVRow As DataRowView
        Dim oDeleRow() As DataRow
        Dim oPDeleRow() As DataRow
        Dim oDelStockRow() As DataRow

        sItemName = chlJOperationID.SelectedItem
        ' FindStringExact returns the index of the first item with exactly this text. The
        ' AfterCheck handler is detached next, so that setting SelectedNode.Checked below does not
        ' run PAddCheckRow over the whole function; it is attached again at the end.
        iItemIndex = chlJOperationID.FindStringExact(sItemName)

        '在以后的操作过程中不触发nodeafteCheck
        RemoveHandler trvItems.AfterCheck, AddressOf trvItems_AfterCheck

        '将操作名称转换为相应的代号
        Select Case sItemName
            ' Same name-to-ID table as PAddCheckRow; an item text not listed leaves iOperateID at
            ' 0.
            Case "新增", "编辑"
                iOperateID = 35010
            Case "修改"
                iOperateID = 35020
            Case "删除\作废"
                iOperateID = 35030
            Case "审核"
                iOperateID = 35040
            Case "打印\预览"
                iOperateID = 35050
            Case "设置"
                iOperateID = 35051
            Case "设置机构"
                iOperateID = 35052
            Case "查询"
                iOperateID = 35060
            Case "签字", "领用"
                iOperateID = 35045
            Case "导入"
                iOperateID = 35055
        End Select

        ' A checked item always adds a row through the view, without first looking for an existing
        ' one.
        If chlJOperationID.GetItemChecked(iItemIndex) Then
            '在数据集中没有被选操作权限项的时候时只为它的前面打上选择标记
            oNewDVRow = oOperDV.AddNew()
            If iFunctionID = 80103 Then
                oNewDVRow.Item("JUserID") = iRecUserOrGroupID
            Else
                oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
            End If
            oNewDVRow.Item("JFunctionID") = iFuncID
            oNewDVRow.Item("JOperationID") = iOperateID
            oNewDVRow.EndEdit()

            ' The companion function gets the same operation, so the two stay in step with what
            ' the tree does.
            Select Case iFuncID
                Case 1217
                    oNewDVRow = oOperDV.AddNew()
                    If iFunctionID = 80103 Then
                        oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                    Else
                        oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                    End If
                    oNewDVRow.Item("JFunctionID") = 121799
                    oNewDVRow.Item("JOperationID") = iOperateID
                    oNewDVRow.EndEdit()
                Case 1218
                    oNewDVRow = oOperDV.AddNew()
                    If iFunctionID = 80103 Then
                        oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                    Else
                        oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                    End If
                    oNewDVRow.Item("JFunctionID") = 121899
                    oNewDVRow.Item("JOperationID") = iOperateID
                    oNewDVRow.EndEdit()
                Case 1219
                    oNewDVRow = oOperDV.AddNew()
                    If iFunctionID = 80103 Then
                        oNewDVRow.Item("JUserID") = iRecUserOrGroupID
                    Else
                        oNewDVRow.Item("JUserGroupID") = iRecUserOrGroupID
                    End If
                    oNewDVRow.Item("JFunctionID") = 121999
                    oNewDVRow.Item("JOperationID") = iOperateID
                    oNewDVRow.EndEdit()
            End Select

            ' Ticking the node here does not reach PAddCheckRow because AfterCheck is detached;
            ' only the node's appearance changes.
            If chlJOperationID.CheckedItems.Count = chlJOperationID.Items.Count Then
                trvItems.SelectedNode.Checked = True
            End If
        Else
            '在数据集中有被选操作权限项的时候时只取消它的选择标记
            oDelDVRow = oOperDV.FindRows(iOperateID)
            ' Only the first row with this operation in the filtered view is deleted.
            If oDelDVRow.Length > 0 Then
                oDelDVRow(0).Delete()
            End If

            ' The companion row is looked up on the whole table by both IDs and its first match
            ' deleted.
            Select Case iFuncID
                Case 1217
                    oDeleRow = oOperDV.Table.Select("JFunctionID=121799 AND JOperationID=" & iOperateID)
                    If oDeleRow.Length > 0 Then
                        oDeleRow(0).Delete()
                    End If
                Case 1218
                    oPDeleRow = oOperDV.Table.Select("JFunctionID=121899 AND JOperationID=" & iOperateID)
                    If oPDeleRow.Length > 0 Then
                        oPDeleRow(0).Delete()
                    End If
                Case 1219
                    oDelStockRow = oOperDV.Table.Select("JFunctionID=121999 AND JOperationID=" & iOperateID)
                    If oDelStockRow.Length > 0 Then
                        oDelStockRow(0).Delete()
                    End If
            End Select

            ' Any unchecked item leaves the function partly granted, which the tree shows as
            ' unticked.
            If chlJOperationID.CheckedItems.Count <> chlJOperationID.Items.Count Then
                trvItems.SelectedNode.Checked = False
            End If
        End If
        ' If anything above throws, this line is not reached and later tree ticks stop producing
        ' rows.
        AddHandler trvItems.AfterCheck, AddressOf trvItems_AfterCheck

    End Sub

    ''' <summary>
    ''' Saves the permissions. User mode requires at least one department flag, copies the grid
    ''' flags into the three department datasets and saves four datasets together. Group mode
    ''' (iFunctionID 80101) saves listDataSet alone. The form closes only when the save reports
    ''' success, so a failed save keeps every edit on screen.
    ''' </summary>
    Private Sub btnSure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSure.Click
        If iFunctionID = 80103 Then
            ' A user with no department flag at all gets message 60735 and nothing is saved.
            If Not PChkDepart() Then
                objMsg.PMsgIDFromXml(60735)

                Exit Sub
            End If
        End If


        If iFunctionID = 80103 Then
            ' The flags must be copied into the department datasets before they are handed to
            ' PUpdate4, or the grid changes would be left out.
            PTurnValueByDeptFG()
            If objClientData.PUpdate4(listDataSet, oDeptManageDS, oDeptReportDS, oDeptStockReporDS, Nothing) = True Then
                Me.Close()
            End If
        ElseIf iFunctionID = 80101 Then
            ' Group mode has no department data, so only the permission rows are saved, followed
            ' by message 60020.
            If objClientData.PUpdate(listDataSet) Then
                objMsg.PMsgIDFromXml(60020)
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as one department has any of the three flags set. With no flagged
    ''' department, or with oDeptListDS Nothing, the function ends without a Return statement and
    ''' yields the Boolean default False.
    ''' </summary>
    Private Function PChkDepart() As Boolean
        Dim oRowTemp As DataRow

        If Not oDeptListDS Is Nothing Then
            For Each oRowTemp In oDeptListDS.Tables(0).Rows
                '不等于0时必然全部为‘真’
                If oRowTemp("JBill") Or oRowTemp("JReport") Or oRowTemp("JStockReport") Then
                    Return True
                End If
            Next
        End If
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills myChlBox with the operation names the function offers and ticks each one for which
    ''' iOperRow holds a row. The ranges largely match PAddCheckRow, with extra single-编辑 ranges for
    ''' 11700–11999 and 70001–70999. IDs 2–999 and IDs in no range leave the box empty.
    ''' </summary>
    Private Sub PGetPower(ByRef myChlBox As CheckedListBox, ByVal iOperRow() As DataRow, ByVal iFunID As Integer)
        Dim iCounter As Integer
        Dim sCheckName() As String = Nothing


        '为了更改附加菜单，只能选择、取消附加菜单点击，不能选择其他权限，需要改变程序
        '由于选择区别了菜单来自功能列表还是附加列表，而自己只在附加列表定义了菜单，所以里面要
        '重新定位菜单了，所以选择操作里面有下面的调整

        If iFunID > 1 And iFunID < 1000 Then
            '暂时减菜单，不添加权限项
            Exit Sub
        ElseIf iFunID = 1000 Or iFunID = 1001 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 1001 And iFunID < 2000 Then
            If iFunID = 1701 Then
                ReDim sCheckName(7)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "签字"
                sCheckName(5) = "打印\预览"
                sCheckName(6) = "设置"
                sCheckName(7) = "查询"
            ElseIf iFunID >= 1702 And iFunID <= 1705 Then
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "打印\预览"
                sCheckName(5) = "设置"
                sCheckName(6) = "查询"
                '代销寄售分析
            ElseIf iFunID = 1231 Then
                ReDim sCheckName(1)
                sCheckName(0) = "新增"
                sCheckName(1) = "查询"
            Else
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "审核"
                sCheckName(4) = "打印\预览"
                sCheckName(5) = "设置"
                sCheckName(6) = "查询"
            End If
        ElseIf iFunID = 20001 Or iFunID = 20004 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 11700 And iFunID <= 11999 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 20015 And iFunID <= 20100 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID > 30000 And iFunID < 30699 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 30700 And iFunID < 31099 Then
            If iFunID = 30770 Then
                ReDim sCheckName(5)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "导入"
            ElseIf iFunID = 30700 Or iFunID = 30800 Then
                ReDim sCheckName(6)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "查询"
                sCheckName(6) = "设置机构"
            ElseIf iFuncID = 30775 Then
                ReDim sCheckName(2)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
            Else
                ReDim sCheckName(5)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                '定编的功能
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "查询"

            End If
        ElseIf iFuncID >= 31100 And iFunID <= 31110 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID >= 31111 And iFunID < 32999 Then
            ReDim sCheckName(5)
            sCheckName(0) = "新增"
            sCheckName(1) = "修改"
            sCheckName(2) = "删除\作废"
            '定编的功能
            sCheckName(3) = "打印\预览"
            sCheckName(4) = "设置"
            sCheckName(5) = "查询"
        ElseIf iFunID > 33000 And iFunID < 35000 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID > 60000 And iFunID < 70000 Then
            '批发的部分功能
            If iFunID = 61764 Then
                ReDim sCheckName(5)
                sCheckName(0) = "新增"
                sCheckName(1) = "修改"
                sCheckName(2) = "删除\作废"
                '定编的功能
                sCheckName(3) = "打印\预览"
                sCheckName(4) = "设置"
                sCheckName(5) = "查询"
            Else
                ReDim sCheckName(2)
                sCheckName(0) = "打印\预览"
                sCheckName(1) = "设置"
                sCheckName(2) = "查询"
            End If
        ElseIf iFunID > 70000 And iFunID < 71000 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID > 80000 And iFunID < 81000 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
            '调价格单
        ElseIf iFunID = 85043 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
            '通知单
        ElseIf iFunID = 85042 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
            '坏帐列表
        ElseIf iFunID = 80122 Then
            ReDim sCheckName(0)
            sCheckName(0) = "编辑"
        ElseIf iFunID = 85045 Then
            ReDim sCheckName(5)
            sCheckName(0) = "新增"
            sCheckName(1) = "删除\作废"
            sCheckName(2) = "审核"
            sCheckName(3) = "打印\预览"
            sCheckName(4) = "领用"
            sCheckName(5) = "查询"
        Else
            Exit Sub
        End If

        If sCheckName Is Nothing Then
            Exit Sub
        End If

        ' AddRange keeps the array order, so the operations appear in the order listed above.
        myChlBox.Items.AddRange(sCheckName)
        For iCounter = 0 To iOperRow.Length - 1
            ' Each existing row ticks at most one item; rows whose operation the function doesn't
            ' list find no item and are passed over.
            Select Case Convert.ToInt32(iOperRow(iCounter)("JOperationID"))
                Case 35010
                    ' 35010 is shown as 编辑 for the single-operation functions and as 新增 otherwise.
                    ' And binds tighter than Or, so the unparenthesised 31100–31110 test still
                    ' reads as one range.
                    If iFunID = 1000 Or iFunID = 1001 Or _
                    iFuncID = 20001 Or iFuncID = 20004 Or _
                    (iFuncID >= 20015 And iFuncID <= 20100) Or _
                    (iFunID > 30000 And iFunID < 30699) Or _
                    iFuncID >= 31100 And iFunID <= 31110 Or _
                    (iFunID > 33000 And iFunID < 35000) Or _
                    (iFunID > 80000 And iFunID < 81000) Or (iFunID >= 11700 And iFunID <= 11999) Or _
                    (iFunID > 70000 And iFunID < 71000) Or iFunID = 85042 Or iFunID = 85043 Then

                        If myChlBox.FindStringExact("编辑") >= 0 Then
                            myChlBox.SetItemChecked(myChlBox.FindStringExact("编辑"), True)
                        End If
                    ElseIf iFunID = 61901 Then
                    ElseIf iFunID = 30210 Then
                        '系统里的单据的菜单上点所有的权限其实只有编辑权限（包括冲正、查询等），权限中的名称改为“编辑”，解决无法设置“冲正”权限的问题
                        If myChlBox.FindStringExact("编辑") >= 0 Then
                            ' Function 30210 uses 编辑 for 35010 even though it is outside the
                            ' single-operation ranges.
                            myChlBox.SetItemChecked(myChlBox.FindStringExact("编辑"), True)
                        End If
                    Else
                        ' Default for 35010: the document-style functions show it as 新增.
                        If myChlBox.FindStringExact("新增") >= 0 Then
                            myChlBox.SetItemChecked(myChlBox.FindStringExact("新增"), True)
                        End If
                    End If
                Case 35020
                    If myChlBox.FindStringExact("修改") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("修改"), True)
                    End If
                Case 35030
                    If myChlBox.FindStringExact("删除\作废") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("删除\作废"), True)
                    End If
                Case 35040
                    '日结没有审核
                    If iFunID <> 1000 Then
                        ' Function 1000 offers only 编辑, so this and the query check below are
                        ' skipped outright for it.
                        If myChlBox.FindStringExact("审核") >= 0 Then
                            myChlBox.SetItemChecked(myChlBox.FindStringExact("审核"), True)
                        End If
                    End If

                Case 35050
                    If myChlBox.FindStringExact("打印\预览") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("打印\预览"), True)
                    End If
                Case 35051
                    If myChlBox.FindStringExact("设置") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("设置"), True)
                    End If
                Case 35052
                    If myChlBox.FindStringExact("设置机构") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("设置机构"), True)
                    End If
                Case 35060
                    '日结记录只有编辑
                    If iFunID <> 1000 Then
                        If myChlBox.FindStringExact("查询") >= 0 Then
                            myChlBox.SetItemChecked(myChlBox.FindStringExact("查询"), True)
                        End If
                    End If
                Case 35045
                    ' 35045 is shown as 签字 where the function offers it (1701) and as 领用 otherwise
                    ' (85045).
                    If myChlBox.FindStringExact("签字") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("签字"), True)
                    ElseIf myChlBox.FindStringExact("领用") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("领用"), True)
                    End If
                Case 35055
                    If myChlBox.FindStringExact("导入") >= 0 Then
                        myChlBox.SetItemChecked(myChlBox.FindStringExact("导入"), True)
                    End If
            End Select
        Next

    End Sub

    '设置可操作机构的选择动作
    Private Sub chlDept_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlDept.SelectedIndexChanged
        ' Keeps oDeptManageDS in step with chlDept. A checked item adds a TUserDeptFunc row for
        ' the department at the same index in oDeptListDS. An unchecked item deletes the first row
        ' FindRows finds for that JDeptID. The order of items in chlDept must therefore match the
        ' row order of oDeptListDS.Tables(0).
        Dim iSelectIndex As Integer
        Dim iDeptID As Integer
        Dim oNewDRow As DataRowView
        Dim oDelArr() As DataRowView

        ' While bFormLoad is True the change is ignored, and the flag is cleared afterwards either
        ' way.
        If Not bFormLoad Then
            iSelectIndex = chlDept.SelectedIndex
            ' The list index is used directly as a row index into the department table.
            iDeptID = CType(oDeptListDS.Tables(0).Rows(iSelectIndex)("JID"), Integer)

            If chlDept.GetItemChecked(iSelectIndex) Then
                oNewDRow = oDeptmanageDV.AddNew()
                oNewDRow.Item("JUserID") = iRecUserOrGroupID
                oNewDRow.Item("JDeptID") = iDeptID
                oNewDRow.EndEdit()
            Else
                oDelArr = oDeptmanageDV.FindRows(iDeptID)
                If oDelArr.Length > 0 Then
                    oDelArr(0).Delete()
                End If
            End If
        End If
        bFormLoad = False
    End Sub

    Private Sub PGetDeptPower(ByVal myDataset As DataSet, ByVal myChList As CheckedListBox)
        '该函数目的是将数据库里对机构的操作权限转化为选择机构的chelistbox上的选择
        Dim iRowCounter As Integer
        ' Ticks in myChList the name of each department that has a row in myDataset, looking the
        ' name up in oDeptListDS by JDeptID. Items are matched by exact text, so a department's
        ' list caption must equal its JClassName.
        Dim iDeptID As Integer
        Dim oRow() As DataRow
        Dim sDeptClName As String = Nothing

        For iRowCounter = 0 To myDataset.Tables(0).Rows.Count - 1
            iDeptID = CType(myDataset.Tables(0).Rows(iRowCounter)("JDeptID"), Integer)
            oRow = oDeptListDS.Tables(0).Select("JID =" & iDeptID)
            If oRow.Length > 0 Then
                sDeptClName = oRow(0)("JClassName")
            End If

            ' Rows with a non-positive JDeptID are passed over.
            If iDeptID > 0 And sDeptClName <> "" Then
                myChList.SetItemChecked(myChList.FindStringExact(sDeptClName), True)
            End If
        Next
    End Sub


    Private Sub UserGroupFunctionForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closed fires whether the form was saved or cancelled.
        DelInstance(iFunctionID)
    End Sub

    ''' <summary>
    ''' Adds the three per-department flag columns when they are missing and sets every department's
    ''' flags to False. Calling it again on the same table resets the flags without adding columns
    ''' twice.
    ''' </summary>
    Private Sub PAddDataColumnAtDeptDS()
        If Not oDeptListDS Is Nothing Then
            If Not oDeptListDS.Tables(0).Columns.Contains("JBill") Then
                oDeptListDS.Tables(0).Columns.Add("JBill", Type.GetType("System.Boolean"))
            End If
            If Not oDeptListDS.Tables(0).Columns.Contains("JReport") Then
                oDeptListDS.Tables(0).Columns.Add("JReport", Type.GetType("System.Boolean"))
            End If
            If Not oDeptListDS.Tables(0).Columns.Contains("JStockReport") Then
                oDeptListDS.Tables(0).Columns.Add("JStockReport", Type.GetType("System.Boolean"))
            End If
            Dim sField(2) As String
            Dim oValue(2) As Object

            sField(0) = "JBill"
            sField(1) = "JReport"
            sField(2) = "JStockReport"
            oValue(0) = False
            oValue(1) = False
            oValue(2) = False

            ' Every flag must start False: PTurnDispByDeptFunc only ever sets True, and
            ' PTurnValueByDeptFG deletes rows for any flag that isn't True.
            objSystemLogic.PSetDSValue(oDeptListDS.Tables(0), sField, oValue)
        End If
    End Sub

    ''' <summary>
    ''' Binds the department grid to oDeptListDS's table, so a tick in the grid writes straight into
    ''' the flag columns that PChkDepart, PTurnValueByDeptFG and the select-all buttons use. It does
    ''' nothing in group mode, where the dataset is Nothing.
    ''' </summary>
    Private Sub PBindAndFormatFlg()
        If oDeptListDS Is Nothing Then Exit Sub
        flgDept.SetDataBinding(oDeptListDS, oDeptListDS.Tables(0).TableName)
        If flgDept.Cols.Contains("JID") Then
            ' JID is hidden but stays in the bound table, where PTurnValueByDeptFG reads it as the
            ' department key.
            flgDept.Cols("JID").Visible = False
        End If
        If flgDept.Cols.Contains("JClassCode") Then
            flgDept.Cols("JClassCode").Caption = "机构编号"
            flgDept.Cols("JClassCode").Width = 100
            flgDept.Cols("JClassCode").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If

        If flgDept.Cols.Contains("JClassName") Then
            flgDept.Cols("JClassName").Caption = "机构名称"
            flgDept.Cols("JClassName").Width = 150
            flgDept.Cols("JClassName").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If

        If flgDept.Cols.Contains("JBill") Then
            flgDept.Cols("JBill").Caption = "单据操作"
            flgDept.Cols("JBill").Width = 75
            flgDept.Cols("JBill").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If
        If flgDept.Cols.Contains("JReport") Then
            flgDept.Cols("JReport").Caption = "报表查询"
            flgDept.Cols("JReport").Width = 75
            flgDept.Cols("JReport").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If

        If flgDept.Cols.Contains("JStockReport") Then
            flgDept.Cols("JStockReport").Caption = "其他机构库存查询"
            flgDept.Cols("JStockReport").Width = 110
            flgDept.Cols("JStockReport").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If
    End Sub

    ''' <summary>
    ''' Sets a department's flag True when its dataset has at least one row for that department. For
    ''' example, a department with a TUserDeptReport row but no rows in the other two tables gets
    ''' only JReport True, and the rest stay False.
    ''' </summary>
    Private Sub PTurnDispByDeptFunc()
        Dim aryTemp() As DataRow
        Dim iRowTemp As DataRow

        For Each iRowTemp In oDeptListDS.Tables(0).Rows
            aryTemp = oDeptManageDS.Tables(0).Select("JDeptID =" & iRowTemp!JID)
            If aryTemp.Length > 0 Then
                iRowTemp!JBill = True
            End If

            aryTemp = oDeptReportDS.Tables(0).Select("JDeptID =" & iRowTemp!JID)
            If aryTemp.Length > 0 Then
                iRowTemp!JReport = True
            End If

            aryTemp = oDeptStockReporDS.Tables(0).Select("JDeptID =" & iRowTemp!JID)
            If aryTemp.Length > 0 Then
                iRowTemp!JStockReport = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the grid flags back as rows. A True flag with no row inserts one with this user's ID
    ''' and the department ID, and a False flag with rows deletes the first of them. For example,
    ''' JBill True with no TUserDeptFunc row inserts one, and JReport False with one TUserDeptReport
    ''' row marks that row deleted. Rows already matching their flag are left unchanged, so repeated
    ''' saves add no duplicates.
    ''' </summary>
    Private Sub PTurnValueByDeptFG()
        Dim aryTemp() As DataRow
        Dim iRowTemp As DataRow
        Dim oNewRow As DataRow

        For Each iRowTemp In oDeptListDS.Tables(0).Rows
            aryTemp = oDeptManageDS.Tables(0).Select("JDeptID =" & iRowTemp!JID)
            If iRowTemp!JBill = True Then
                If aryTemp.Length = 0 Then
                    ' Applies only when no row exists, so a row already added through chlDept for
                    ' the same department is not added twice.
                    oNewRow = objSystemLogic.PInsertRows(oDeptManageDS)
                    oNewRow("JUserID") = iRecUserOrGroupID
                    oNewRow("JDeptID") = iRowTemp!JID
                End If
            Else
                If aryTemp.Length > 0 Then
                    ' Only the first matching row is deleted; a department holding two rows in
                    ' this table keeps one.
                    aryTemp(0).Delete()
                End If
            End If

            aryTemp = oDeptReportDS.Tables(0).Select("JDeptID =" & iRowTemp!JID)
            If iRowTemp!JReport = True Then
                If aryTemp.Length = 0 Then
                    oNewRow = objSystemLogic.PInsertRows(oDeptReportDS)
                    oNewRow("JUserID") = iRecUserOrGroupID
                    oNewRow("JDeptID") = iRowTemp!JID
                End If
            Else
                If aryTemp.Length > 0 Then
                    aryTemp(0).Delete()
                End If
            End If

            aryTemp = oDeptStockReporDS.Tables(0).Select("JDeptID =" & iRowTemp!JID)
            If iRowTemp!JStockReport = True Then
                If aryTemp.Length = 0 Then
                    oNewRow = objSystemLogic.PInsertRows(oDeptStockReporDS)
                    oNewRow("JUserID") = iRecUserOrGroupID
                    oNewRow("JDeptID") = iRowTemp!JID
                End If
            Else
                If aryTemp.Length > 0 Then
                    aryTemp(0).Delete()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets all three flags True on every department through PSetSeleCacelAll.
    ''' </summary>
    Private Sub btnSeleAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSeleAll.Click
        Dim oValue() As Object

        ReDim oValue(2)
        oValue(0) = True
        oValue(1) = True
        oValue(2) = True

        PSetSeleCacelAll(oValue)
    End Sub

    ''' <summary>
    ''' Sets all three flags False on every department; the rows follow only when btnSure calls
    ''' PTurnValueByDeptFG.
    ''' </summary>
    Private Sub btnCancelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelAll.Click
        Dim oValue() As Object

        ReDim oValue(2)
        oValue(0) = False
        oValue(1) = False
        oValue(2) = False

        PSetSeleCacelAll(oValue)
    End Sub

    ''' <summary>
    ''' The three values are paired with JBill, JReport and JStockReport and applied to every
    ''' department row.
    ''' </summary>
    Private Sub PSetSeleCacelAll(ByVal oValue() As Object)
        Dim sField(2) As String

        sField(0) = "JBill"
        sField(1) = "JReport"
        sField(2) = "JStockReport"

        objSystemLogic.PSetDSValue(oDeptListDS.Tables(0), sField, oValue)
    End Sub

    ''' <summary>
    ''' Builds the top level of the menu tree from oTrvParaDS rows whose JOrderID is between 110 and
    ''' 220, in JOrderID order. Each one that passes PTreePassByPopedom is handed to PAddSubNote,
    ''' which attaches it to trvItems only if at least one descendant gets in.
    ''' </summary>
    Private Sub PAddNote()
        Dim oFindRowArr As DataRow()
        Dim sCurLangName As String
        Dim oSeekRow As DataRow

        oFindRowArr = oTrvParaDS.Tables(0).Select("JOrderID >= 110 and JOrderID <= 220", "JOrderID")

        For Each oSeekRow In oFindRowArr
            oNote = New System.Windows.Forms.TreeNode
            sCurLangName = oSeekRow("JClassName")
            ' The caption is cut before the first "(": "文件(&F)" has "(" at zero-based index 2, and
            ' Mid takes 2 characters, giving "文件". A caption without "(" makes IndexOf return -1,
            ' and Mid rejects a negative length, so every top-level JClassName must contain "(".
            oNote.Text = Mid(sCurLangName, 1, sCurLangName.IndexOf("("))
            ' The Tag holds the JID, which AfterCheck and AfterSelect use to find the function
            ' row.
            oNote.Tag = oSeekRow.Item("JID")
            If oPopedomForm.PTreePassByPopedom(oNote.Tag) Then
                PAddSubNote(oNote, trvItems)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recursively adds oNote's children from oTrvParaDS and then attaches oNote to oParentObject
    ''' (trvItems or a parent node) if at least one child was admitted. Each node starts ticked and
    ''' becomes unticked when any child is unticked; an unticked node unticks its parent node in
    ''' turn. The result is that a group shows ticked only when every function under it is fully
    ''' granted.
    ''' </summary>
    Private Sub PAddSubNote(ByVal oNote As TreeNode, ByVal oParentObject As Object)
        Dim i As Integer, j As Integer
        Dim oFindRowArr As DataRow()
        Dim oFindRowArr0 As DataRow()
        Dim iPosion As Integer
        Try
            ' Children are rows whose JParentID equals this node's Tag, in JOrderID order; a node
            ' without children is never attached here.
            oFindRowArr = oTrvParaDS.Tables(0).Select("JParentID = " & oNote.Tag, "JOrderID")

            If oFindRowArr.Length > 0 Then
                ' Ticked provisionally; the loop below unticks it as soon as one child turns out
                ' unticked.
                oNote.Checked = True
                For iPosion = 0 To oFindRowArr.Length - 1
                    oFindRowArr0 = oTrvParaDS.Tables(0).Select("JParentID = " & oFindRowArr(iPosion)("JID"), "JOrderID")
                    ' Menu rows 30020, 30188 and 30120 appear only when SystemPara.iVerID is 20.
                    If oFindRowArr(iPosion)("JID") = 30020 Or _
                        oFindRowArr(iPosion)("JID") = 30188 Or _
                        oFindRowArr(iPosion)("JID") = 30120 Then
                        If SystemShare.SystemPara.iVerID <> 20 Then
                            Continue For
                        End If
                    End If

                    ' A child with no children of its own becomes a leaf node.
                    If oFindRowArr0.Length < 1 Then
                        oSubNote = New System.Windows.Forms.TreeNode
                        oSubNote.Text = oFindRowArr(iPosion)("JClassName")
                        oSubNote.Tag = oFindRowArr(iPosion)("JID")
                        ' Under 85015, three leaves get fixed captions in place of their
                        ' JClassName.
                        If oNote.Tag = 85015 Then
                            i = Integer.Parse(oFindRowArr(iPosion)("JID"))
                            If i = 1314 Then
                                oSubNote.Text = "补货单"
                            ElseIf i = 20018 Then
                                oSubNote.Text = "审核补货单"
                            ElseIf i = 85018 Then
                                oSubNote.Text = "单据查询"
                            End If
                        End If
                        '将原来是存到数据库中的，现改写在代码中
                        Select Case SystemPara.iSpecialUserCode
                            ' For the two special user codes, leaves with these two captions are
                            ' left out.
                            Case 1009983843, 1009996143
                                If oSubNote.Text = "直拨采购开票" Or oSubNote.Text = "直拨销售开票" Then
                                    Continue For
                                End If
                        End Select

                        ' With ClientPara.bGenericBillType set, leaves with these two captions are
                        ' left out.
                        If ClientPara.bGenericBillType Then
                            If oSubNote.Text = "直拨采购单" Or oSubNote.Text = "直拨销售单" Then
                                Continue For
                            End If
                        End If

                        '根据管理员的权限来显示 菜单项
                        If oPopedomForm.PTreePassByPopedom(oSubNote.Tag) Then
                            ' j counts the children admitted by PTreePassByPopedom in this call;
                            ' the node is attached only if it ends above zero.
                            oNote.Nodes.Add(oSubNote)
                            j += 1

                        End If
                    ElseIf oNote.Tag = 85015 And (oFindRowArr(iPosion)("JID") = 85016 Or oFindRowArr(iPosion)("JID") = 85019) Then
                        ' Under 85015, the groups 85016 and 85019 are left out with all their
                        ' descendants.
                        Continue For
                    Else
                        oSubNote = New System.Windows.Forms.TreeNode
                        oSubNote.Text = oFindRowArr(iPosion)("JClassName")
                        oSubNote.Tag = oFindRowArr(iPosion)("JID")
                        '根据管理员的权限来显示 菜单项
                        If oPopedomForm.PTreePassByPopedom(oSubNote.Tag) Then
                            ' The child is built with its own children first and attaches itself
                            ' to oNote from inside the recursive call.
                            PAddSubNote(oSubNote, oNote)
                            j += 1
                        End If
                    End If

                    ' Build mode of PAddCheckRow sets the node's tick from listDataSet. Children
                    ' skipped by Continue For never reach this line and do not affect their
                    ' parent's tick.
                    Call PAddCheckRow(oSubNote.Tag, False, oSubNote)
                    ' One unticked child is enough to untick the parent.
                    If oSubNote.Checked = False Then oNote.Checked = False
                Next

                If j > 0 Then
                    ' oParentObject is typed Object, so Nodes.Add and Checked are resolved by late
                    ' binding on either a TreeView or a TreeNode.
                    oParentObject.nodes.add(oNote)
                    If oNote.Checked = False Then
                        ' A TreeView has no tick of its own, so only a parent TreeNode is
                        ' unticked.
                        If oParentObject.GetType.Name = "TreeView" Then
                        Else
                            oParentObject.checked = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception shows its full text and abandons the rest of this node's children; the
            ' node is then not attached.
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Passes a fixed list of menu IDs to PSetMenuFalse for the special single-version users and
    ''' then passes 61607 as true.
    ''' </summary>
    Private Sub PSingleVersionMenuFalse()
        '特定的版本菜单不显示,之前放到了数据库中，不稳定，现在直接在代码中做定制
        Dim sStrFalseMenu As String = "1301,130199,1302,130299,1110,111099,1210,121099,20020,85010,85015,85014,30061,30052,85056,160199,85029,85030,20004,31220,20040,20021,30160,33601,33501,33400,85043,80012,61609,61511,61509,61512,61522,61523,61804,61802,61806,61809,61811,61810,61812,61915,61916,61504,61401,61402,61403,61404,61225,61226"
        oPopedomForm.PSetMenuFalse(sStrFalseMenu)
        oPopedomForm.PSetMenuTrue("61607")
    End Sub

    ''' <summary>
    ''' Passes a smaller list back as true after PSingleVersionMenuFalse; 85010, 30061, 61802,
    ''' 61806, 61915, 61916 and 30160 appear in both lists.
    ''' </summary>
    Private Sub PFZSetTrueBasicOnSingle()
        Dim strTrue As String = "85010,30061,61819,61802,61806,61915,61916,30160,30011,30031,30630"
        oPopedomForm.PSetMenuTrue(strTrue)
    End Sub

    ''' <summary>
    ''' Reduces the menu rows to a fixed set for one edition. It collects the listed IDs that exist
    ''' in oTrvParaDS and passes them as true, moves some under new parents through
    ''' PSetMenuParentID, and then deletes every row outside the list along with rows named in the
    ''' exclusion list. The deletion must come last, because PSetMenuParentID needs rows that are
    ''' removed afterwards.
    ''' </summary>
    Private Sub PMemVersionMenuTrue()
        Dim sTrueMenu As String
        Dim sStrTrueMenu As String
        Dim oTrueRowArr As DataRow()
        Dim oTrueRow As DataRow
        Dim lFlag As Integer
        Dim oFlagRows As DataRow()
        Dim oFalseRowArr As DataRow()
        Dim oFalseRow As DataRow

        sStrTrueMenu = "85058, 30052, 85013, 30620, 30060, 31201, 30672, 1902, " & _
        "85014, 30660, 61908, 61980, 61982, 61203, 61916, 61915, 61983, " & _
        "85012, 85050, 85099, 85099, 61983, 30760, 30670, 85054, 30050, 30627, " & _
        "31203, 31205, 85055, 30680, 1901, 30690, 1903, 85032, " & _
        "80012, 80107, 85001, 80001, 80002, 30100, " & _
        "31200, 85041, 80105, 80004, 80006, 80007, 85042, 80113, 80114"
        ' The literal list contains 85099 and 61983 twice; an IN filter matches each row once
        ' regardless.
        oTrueRowArr = oTrvParaDS.Tables(0).Select("JID in (" & sStrTrueMenu & ")")

        ' Menu 30100 is renamed only when it sits at JOrderID 20001.
        oFlagRows = oTrvParaDS.Tables(0).Select("JID=30100 AND JOrderID = 20001")
        If oFlagRows.Length > 0 Then
            oFlagRows(0)("JClassName") = "分店资料"
        End If

        sTrueMenu = Nothing
        ' Joins the found JIDs with commas in the order Select returns them. For example, rows
        ' 85058 and 30052 give "85058,30052", and lFlag marks that the first ID is already in
        ' place.
        For Each oTrueRow In oTrueRowArr
            If lFlag = 0 Then
                sTrueMenu = oTrueRow("JID")
            Else
                sTrueMenu = sTrueMenu & "," & oTrueRow("JID")
            End If
            lFlag = 1
        Next


        ' When none of the listed IDs exist, sTrueMenu is still Nothing here.
        oPopedomForm.PSetMenuTrue(sTrueMenu)
        ' Reparenting runs while every row still exists; several rows it moves, such as 30761 and
        ' 190199, are not in the list and are removed just after.
        PSetMenuParentID()

        ' A row is removed if its JID is outside the list or its JClassName is one of the seven
        ' names, so a listed ID with such a name is removed as well.
        oFalseRowArr = oTrvParaDS.Tables(0).Select("JID not in (" & sStrTrueMenu & ") OR JClassName IN ('部门资料', '会员卡管理', '储值卡管理', '会员积分管理', '会员(储值)卡操作', '单据查询', '会员报表')")
        If oFalseRowArr.Length > 0 Then
            For Each oFalseRow In oFalseRowArr
                oTrvParaDS.Tables(0).Rows.Remove(oFalseRow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves fixed rows under the groups 85058, 85041 and 85050, so PAddSubNote finds them as those
    ''' groups' children. Each lookup takes element 0 directly, so every ID named here must exist in
    ''' oTrvParaDS or an index exception is raised.
    ''' </summary>
    Private Sub PSetMenuParentID()
        oTrvParaDS.Tables(0).Select("JID=30620")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30060")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=31201")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30672")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=1902")(0)("JParentID") = 85058

        oTrvParaDS.Tables(0).Select("JID=30660")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30760")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30670")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30050")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30627")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=31203")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=31205")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30680")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=1901")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30690")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=1903")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=30761")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=190199")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=190299")(0)("JParentID") = 85058
        oTrvParaDS.Tables(0).Select("JID=190399")(0)("JParentID") = 85058

        ' 80113 and 80114 go under 85041.
        oTrvParaDS.Tables(0).Select("JID=80113")(0)("JParentID") = 85041
        oTrvParaDS.Tables(0).Select("JID=80114")(0)("JParentID") = 85041

        ' These seven report rows go under 85050.
        oTrvParaDS.Tables(0).Select("JID=61983")(0)("JParentID") = 85050
        oTrvParaDS.Tables(0).Select("JID=61980")(0)("JParentID") = 85050
        oTrvParaDS.Tables(0).Select("JID=61908")(0)("JParentID") = 85050
        oTrvParaDS.Tables(0).Select("JID=61982")(0)("JParentID") = 85050
        oTrvParaDS.Tables(0).Select("JID=61203")(0)("JParentID") = 85050
        oTrvParaDS.Tables(0).Select("JID=61915")(0)("JParentID") = 85050
        oTrvParaDS.Tables(0).Select("JID=61916")(0)("JParentID") = 85050
    End Sub

    ''' <summary>
    ''' Reshapes a menu dataset through oPopedomForm in a fixed order: reparent, delete, rename,
    ''' regroup under 85015, and then two more rounds of deletes. Load calls oPopedomForm's method
    ''' of the same name rather than this one.
    ''' </summary>
    Private Sub PSelectTreeMenuDS(ByVal oDS As DataSet)
        Dim iDeleID() As Integer
        Dim iParentID() As Integer

        '调整菜单的位置
        ReDim iDeleID(2)
        iDeleID(0) = 1501
        iDeleID(1) = 150199
        iDeleID(2) = 31203
        ReDim iParentID(2)
        iParentID(0) = 85003
        iParentID(1) = 85004
        iParentID(2) = 85013
        ' iDeleID and iParentID are parallel arrays: 1501 goes under 85003, 150199 under 85004 and
        ' 31203 under 85013.
        oPopedomForm.PUpdateParentID(oDS, iDeleID, iParentID)

        ReDim iDeleID(35)
        iDeleID(0) = 85053 '交接班
        iDeleID(1) = 1311
        iDeleID(2) = 131199
        iDeleID(3) = 85010
        iDeleID(4) = 85005
        iDeleID(5) = 85055
        iDeleID(6) = 85045
        iDeleID(7) = 30061
        iDeleID(8) = 140999
        iDeleID(9) = 1409 '会员积分管理
        iDeleID(10) = 30761
        iDeleID(11) = 190199 '发放会员卡
        iDeleID(12) = 30060
        iDeleID(13) = 1902
        iDeleID(14) = 190299 '换卡
        iDeleID(15) = 61913
        iDeleID(16) = 30052 '积分积点控制
        iDeleID(17) = 1903 '发放会员卡
        iDeleID(18) = 20044 '部门设置
        iDeleID(19) = 85054 '单据查询
        iDeleID(20) = 150200 '单据查询(添加菜单的时候会产生重复)
        iDeleID(21) = 61228 '修改确定日结
        iDeleID(22) = 61511 '交接班统计,要先设置为false,然后在设置
        iDeleID(23) = 61823 '月结,要先设置为false,然后在设置
        iDeleID(24) = 61230 '冲账
        iDeleID(25) = 61807 '服务员奖金统计表
        iDeleID(26) = 61908 '门店(VIP)会员消费明细表
        iDeleID(27) = 61904 '门店(VIP)会员储值卡消费统计表
        iDeleID(28) = 61901 '营业记录单据
        iDeleID(29) = 61902 '美容卡发放明细表
        iDeleID(30) = 61903 '美容卡消费统计表
        iDeleID(31) = 61910 '美容卡消费统计
        iDeleID(32) = 61911 '会员卡消费统计表
        iDeleID(33) = 61914 '农行POS机消费统计表
        iDeleID(34) = 61918 '会员消费统计表
        iDeleID(35) = 33300 '初始未达项录入

        ' Thirty-six menu IDs, indexes 0 to 35, are handed to PDeleteMeun in one call.
        oPopedomForm.PDeleteMeun(iDeleID, oDS)

        ' PMenuChange pairs each menu ID with its new caption.
        oPopedomForm.PMenuChange(85013, "会员管理", oDS)
        oPopedomForm.PMenuChange(30620, "会员分类", oDS)
        oPopedomForm.PMenuChange(30672, "会员号码制作", oDS)
        oPopedomForm.PMenuChange(31201, "会员资料", oDS)
        oPopedomForm.PMenuChange(85014, "美容卡管理", oDS)
        oPopedomForm.PMenuChange(30622, "美容卡分类", oDS)
        oPopedomForm.PMenuChange(30660, "美容卡面值", oDS)
        oPopedomForm.PMenuChange(30670, "美容卡初始", oDS)
        oPopedomForm.PMenuChange(30760, "美容卡资料", oDS)

        oPopedomForm.PMenuChange(61915, "美容卡消费统计表", oDS)
        oPopedomForm.PMenuChange(61916, "美容卡消费明细表", oDS)
        oPopedomForm.PMenuChange(20001, "美容前台参数设置", oDS)
        oPopedomForm.PMenuChange(20015, "前台营业记录日结", oDS)
        oPopedomForm.PMenuChange(85015, "调拨(&I)", oDS)

        oPopedomForm.PMenuChange(61901, "营业记录单据", oDS)
        oPopedomForm.PMenuChange(190399, "美容卡换卡", oDS)

        Dim iArrpopedom(4) As Integer
        iArrpopedom(0) = 120399
        iArrpopedom(1) = 110399
        iArrpopedom(2) = 1203
        iArrpopedom(3) = 1103
        iArrpopedom(4) = 85018
        ' Five IDs, including 85018, are passed to PSaveMeun with 85015 as the group they are
        ' saved under.
        oPopedomForm.PSaveMeun(85015, iArrpopedom, oDS)

        ReDim iDeleID(6)
        iDeleID(0) = 85027
        iDeleID(1) = 85023
        iDeleID(2) = 61851
        iDeleID(3) = 61806
        iDeleID(4) = 61802
        iDeleID(5) = 85029 '库存金额表计算
        iDeleID(6) = 85031 '库存金额计算本期时候本期结存的%的内容不需要显示
        ' A second delete round of seven IDs, run after the regrouping above.
        oPopedomForm.PDeleteMeun(iDeleID, oDS)

        ReDim iDeleID(15)
        iDeleID(0) = 30130 '体检单
        iDeleID(1) = 30135 '特殊体连接公式
        iDeleID(2) = 85039 '体检单设置
        iDeleID(3) = 20040 '体检表设置
        iDeleID(4) = 85034 '公司设置
        iDeleID(5) = 85037 '个人设置
        iDeleID(6) = 80011 '问题单
        iDeleID(7) = 30188 'A版本隐藏发货单冲账菜单
        iDeleID(8) = 30120 '隐藏专业版的定制
        iDeleID(9) = 30182 '隐藏专业版订单预览菜单
        iDeleID(10) = 1308 '生产计划
        iDeleID(11) = 33501 '现金日记账
        iDeleID(12) = 33601 '登记单位录入
        iDeleID(13) = 33400 '银行票据登记簿
        iDeleID(14) = 20004
        iDeleID(15) = 30901 '隐藏了备货单，隐藏用友
        ' A final round of sixteen IDs; 30188 and 30120 are also among the IDs that PAddSubNote
        ' passes over unless iVerID is 20.
        oPopedomForm.PDeleteMeun(iDeleID, oDS)
    End Sub
End Class
