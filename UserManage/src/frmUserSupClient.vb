' Lets an administrator choose which customers or suppliers (iOpreaType 1) or which goods (any
' other value) the user iUserID may query, by ticking rows in a grid grouped under a category
' tree. Load reads the user's current permission rows into listDataSet and the category rows into
' oBasicSortDS, then builds the tree through cmbSetType_SelectedIndexChanged, which acts as a
' click on the root node. Each node selection queries the candidate rows again, with JIsSelected
' taken from a left join on the user's permission table. In mode 1 those rows pass through the
' text filters into dvSupClient before the grid is bound. On save, ticked and unticked rows become
' inserts and deletes on listDataSet, which is written back and read again, and the grid reloads
' from the root node.
Imports C1.Win.C1FlexGrid
Imports ClientDataManage
Imports System.Text
Public Class frmUserSupClient
    '定义私有变量：
    Private oBasicSortDS As New DataSet ' 只保存类别的 表：分类树构造时传入参数。
    Private objSupClientDS As New DataSet  '往来单位表集合
    ''' <summary>
    ''' Extra clause that PFillTree appends to its TBasicSort select, so the tree shows one function
    ''' ID; cmbSetType_SelectedIndexChanged sets it before each tree rebuild.
    ''' </summary>
    Private sSort As String
    Public iUserID As Integer
    Public sUser As String
    Public iOpreaType As Integer               '操作类别：1-设置往来单位权限 2-设置货品查询权限
    Private objGoodsDS As DataSet = New DataSet '保存货品信息
    ''' <summary>
    ''' Name of the permission table for the current mode: the table key inside listDataSet, and the
    ''' table read again after a save.
    ''' </summary>
    Private sTB As String
    ''' <summary>
    ''' Filtered view of the supplier/customer rows that is bound to the grid in mode 1; chkSel and
    ''' flgSupClient_AfterEdit act only on the rows it currently shows.
    ''' </summary>
    Private dvSupClient As DataView
    ''' <summary>
    ''' False only while flgSupClient_AfterEdit sets chkSel itself, so that chkSel_CheckedChanged
    ''' does not then overwrite every visible row.
    ''' </summary>
    Private bNotChk As Boolean = True

    Public Sub New()
        MyBase.New()

        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub frmOpQueryPopedom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblTxtOperator.Text = sUser
        listDataSet = New DataSet

        Dim odataset As DataSet  '设置相应的界面
        If iOpreaType = 1 Then   '客户设置界面
            btnSelectAll.Visible = False
            btnUnSelectAll.Visible = False
            sTB = "TUserSupClient"
            ' Three queries fill one data set: the user's permission rows, the customer and
            ' supplier categories, and a supplier/customer query limited to jid=0 that gives the
            ' grid's column layout with JIsSelected fixed at 0.
            odataset = objClientData.PGetDataToFillOneDSByCon(New String() {"select * from TUserSupClient where JUserID=" & iUserID, "select JID,JClassName,JParentID,JFunctionID from TBasicSort  where JFunctionID in (30400,30500) ", "select  JIsSelected=0, JID,JSupClientCode,JSupClientName,JAddress,JContact,JTele from TSupClient   where jid=0"}, New String() {"TUserSupClient", "TBasicSort", "TSupClient"})

            ' Copies are taken because a DataTable can belong to only one DataSet at a time.
            objSupClientDS.Tables.Add(odataset.Tables("TSupClient").Copy)                     '填充数据源：往来单位表
            listDataSet.Tables.Add(odataset.Tables("TUserSupClient").Copy)
            oBasicSortDS.Tables.Add(odataset.Tables("TBasicSort").Copy)
            ' Setting the index raises cmbSetType_SelectedIndexChanged, which builds the customer
            ' tree and loads the grid.
            cmbSetType.SelectedIndex = 0

        Else   '货品查询权限设置界面
            pnlDeptFilter.Visible = False
            flgSupClient.Rows.Fixed = 1
            pnlSetType.Visible = False
            lblTip.Text = "说明：该设置仅限于库存分布表．"
            Me.Text = "设置货品查询权限"
            sTB = "TUserGoods"
            odataset = objClientData.PGetDataToFillOneDSByCon(New String() {"select * from TUserGoods where JUserID=" & iUserID, "select JID,JClassName,JParentID,JFunctionID from TBasicSort  where JFunctionID in (30600) ", "select  JIsSelected=0, JID,JGoodsCode,JGoodsName,JBarCode,JModel,JUnit,JPointSalePrice from TGoods   where jid=0"}, New String() {"TUserGoods", "TBasicSort", "TGoods"})
            objGoodsDS.Tables.Add(odataset.Tables("TGoods").Copy)                     '填充数据源：货品信息表
            listDataSet.Tables.Add(odataset.Tables("TUserGoods").Copy)
            oBasicSortDS.Tables.Add(odataset.Tables("TBasicSort").Copy)

            ' The goods screen has no type combo, so the handler is called directly to build the
            ' tree and load the grid.
            cmbSetType_SelectedIndexChanged(Nothing, Nothing)
        End If
        odataset = Nothing
    End Sub
    Private Sub PSetTree()
        '设置树表
        trvSupClientClass.BeginUpdate()
        trvSupClientClass.Nodes.Clear()

        Dim oNode As TreeNode
        If iOpreaType = 1 Then
            If cmbSetType.SelectedIndex = 0 Then
                oNode = trvSupClientClass.Nodes.Add("客户")
            Else
                oNode = trvSupClientClass.Nodes.Add("供应商")
            End If
        Else
            oNode = trvSupClientClass.Nodes.Add("货品分类")
        End If
        ' Tag 0 on the root makes trvSupClientClass_AfterSelect apply no class restriction.
        oNode.Tag = 0

        If Not IsNothing(oBasicSortDS) Then
            If oBasicSortDS.Tables("TBasicSort").Rows.Count > 0 Then
                PFillTree(0, oNode)
            End If
        End If
        ' Tag -1 makes trvSupClientClass_AfterSelect select rows whose JClassID is 0.
        trvSupClientClass.Nodes(0).Nodes.Add("无分类").Tag = -1        '添加“无分类”节点
        trvSupClientClass.CollapseAll()
        trvSupClientClass.Nodes(0).Expand()              '展开第一层节点
        trvSupClientClass.EndUpdate()
    End Sub
    ''' <summary>
    ''' Depth-first build: rows whose JParentID equals iParentID and that match sSort become nodes
    ''' tagged with their JID, and each node recurses for its own children. Top-level rows
    ''' (JParentID 0) are always attached under the root, whatever oParent is passed. With category
    ''' 5 (parent 0) and 7 (parent 5), node 5 goes under the root and node 7 under node 5.
    ''' </summary>
    Private Sub PFillTree(ByVal iParentID As Integer, ByVal oParent As TreeNode)
        Dim drResult As DataRow()
        drResult = oBasicSortDS.Tables("TBasicSort").Select("JParentID=" & iParentID & sSort)
        If drResult.Length > 0 Then
            Dim oChildNode As TreeNode
            For Each odr As DataRow In drResult
                If odr("JParentID") = 0 Then
                    oParent = trvSupClientClass.Nodes(0).Nodes.Add(odr("JClassName"))
                    oParent.Tag = odr("JID")
                    PFillTree(CInt(odr("JID")), oParent)
                Else
                    oChildNode = oParent.Nodes.Add(odr("JClassName"))
                    oChildNode.Tag = odr("JID")
                    PFillTree(CInt(odr("JID")), oChildNode)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Picks the category function ID for the tree (30400 customers, 30500 suppliers, 30600 goods
    ''' in the other mode), rebuilds the tree, then loads the grid as if the root had been clicked.
    ''' </summary>
    Private Sub cmbSetType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSetType.SelectedIndexChanged
        If iOpreaType = 1 Then
            If cmbSetType.SelectedIndex = 0 Then       '选择客户，仅客户权限控制
                sSort = " and JFunctionID=30400"
            Else                                      ' 否则是类别为供应商的权限控制。
                sSort = " and JFunctionID=30500"
            End If
        Else
            sSort = " and JFunctionID=30600"
        End If
        PSetTree()
        ' Rebuilding the tree does not raise AfterSelect, so the handler is called directly; it
        ' reads only e.Node.
        Dim e1 As New TreeViewEventArgs(trvSupClientClass.Nodes(0)) '创建一个默认事件参数  
        trvSupClientClass_AfterSelect(Nothing, e1)                 '默认点击第一个节点  添加事件
        trvSupClientClass.Nodes(0).Checked = True       '添加点击事件的时候，自动检入
    End Sub
    ''' <summary>
    ''' Styles the grid columns by name after each binding. JIsSelected becomes an editable,
    ''' unsortable check box, the named data columns get captions and widths and are read-only, and
    ''' every other column, such as JID, is hidden.
    ''' </summary>
    Private Sub PSetCol()
        '2：设置列属性
        Select Case iOpreaType
            Case 1
                For Each ocol As DataColumn In objSupClientDS.Tables("TSupClient").Columns
                    Select Case ocol.ColumnName
                        Case "JIsSelected"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "选择"
                            flgSupClient.Cols(ocol.ColumnName).Width = 40
                            flgSupClient.Cols(ocol.ColumnName).TextAlignFixed = TextAlignEnum.LeftCenter
                            ' The query returns JIsSelected as isnull(permission JID,0); typing
                            ' the grid column as Boolean shows it as a check box.
                            flgSupClient.Cols(ocol.ColumnName).DataType = System.Type.GetType("System.Boolean")  '重新定位
                            flgSupClient.Cols(ocol.ColumnName).Visible = True
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = True
                            flgSupClient.Cols(ocol.ColumnName).AllowSorting = False
                        Case "JSupClientCode"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "编码"
                            flgSupClient.Cols(ocol.ColumnName).Width = 75
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JSupClientName"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "名称"
                            flgSupClient.Cols(ocol.ColumnName).Width = 100
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JAddress"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "地址"
                            flgSupClient.Cols(ocol.ColumnName).Width = 100
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JContact"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "联系人"
                            flgSupClient.Cols(ocol.ColumnName).Width = 60
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JTele"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "电话"
                            flgSupClient.Cols(ocol.ColumnName).Width = 120
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case Else
                            flgSupClient.Cols(ocol.ColumnName).Visible = False
                    End Select

                Next
            Case Else
                ' Looks the goods table up by the TUserGoods name that
                ' trvSupClientClass_AfterSelect gives it, not by its source table name.
                For Each ocol As DataColumn In objGoodsDS.Tables("TUserGoods").Columns
                    Select Case ocol.ColumnName
                        Case "JIsSelected"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "选择"
                            flgSupClient.Cols(ocol.ColumnName).Width = 40
                            flgSupClient.Cols(ocol.ColumnName).TextAlignFixed = TextAlignEnum.LeftCenter
                            flgSupClient.Cols(ocol.ColumnName).DataType = System.Type.GetType("System.Boolean")  '重新定位
                            flgSupClient.Cols(ocol.ColumnName).Visible = True
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = True
                            flgSupClient.Cols(ocol.ColumnName).AllowSorting = False
                        Case "JGoodsCode"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "货品编码"
                            flgSupClient.Cols(ocol.ColumnName).Width = 75
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JGoodsName"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "货品名称"
                            flgSupClient.Cols(ocol.ColumnName).Width = 100
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JBarCode"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "货品条码"
                            flgSupClient.Cols(ocol.ColumnName).Width = 100
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JModel"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "规格"
                            flgSupClient.Cols(ocol.ColumnName).Width = 60
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JUnit"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "单位"
                            flgSupClient.Cols(ocol.ColumnName).Width = 120
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                        Case "JPointSalePrice"
                            flgSupClient.Cols(ocol.ColumnName).Caption = "零售价"
                            flgSupClient.Cols(ocol.ColumnName).Width = 120
                            flgSupClient.Cols(ocol.ColumnName).AllowEditing = False
                            ' Retail price uses the shared price format from ClientPara.
                            flgSupClient.Cols(ocol.ColumnName).Format = ClientPara.sPriceDecBit
                        Case Else
                            flgSupClient.Cols(ocol.ColumnName).Visible = False
                    End Select

                Next
        End Select
    End Sub
    ''' <summary>
    ''' Column setup runs after SetDataBinding because PSetCol looks the grid columns up by the
    ''' bound data's column names.
    ''' </summary>
    Private Sub PSetFlgCol(ByVal sender As Object, ByVal tablename As String)
        flgSupClient.DataBindings.Clear()
        flgSupClient.SetDataBinding(sender, tablename)
        PSetCol()

    End Sub
    ''' <summary>
    ''' Rebuilds the WHERE clause in sVSelectCondition from the node's Tag and loads the candidate
    ''' rows from the database again. The data set is replaced, so any ticks not yet saved are
    ''' discarded.
    ''' </summary>
    Private Sub trvSupClientClass_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSupClientClass.AfterSelect
        '添加获取往来单位的信息
        Dim iClassID As Integer = e.Node.Tag
        '1：定义查询条件
        If iClassID = 0 Then
            ' Root node: no class limit, so the next clause follows " where" directly, without an
            ' "and".
            sVSelectCondition = " where"
        ElseIf iClassID = -1 Then
            sVSelectCondition = " where JClassID=0  and "
        Else
            Dim sChildClassID As String
            sChildClassID = PGetChildClassSqlText(oBasicSortDS.Tables("TBasicSort"), iClassID)
            ' PGetChildClassSqlText returns leaf IDs, each prefixed by a comma; dropping the first
            ' character turns ",7,9" into "7,9" for the IN list.
            sVSelectCondition = " where JClassID in( " & CStr(Strings.Right(sChildClassID, Len(sChildClassID) - 1)) & ") and "
        End If

        ' Function IDs 30700 and 30800 pick customer or supplier records; the goods branch adds no
        ' function clause.
        If iOpreaType = 1 Then   '获取往来单位信息表
            If cmbSetType.SelectedIndex = 0 Then                       '只显示客户信息
                sVSelectCondition = sVSelectCondition & " JFunctionID=30700 "
            Else ' cmbSetType.SelectedIndex = 1  '只显示供应商信息
                sVSelectCondition = sVSelectCondition & " JFunctionID=30800  "
            End If
        End If
        '客户表 , 只显示管辖部门下的客户。
        If iOpreaType = 1 Then
            ' Mode 1 is further limited to suppliers/customers linked through tsupplydept to the
            ' departments that VUserDeptFunc lists for this user with JNoUse 0, ordered by code.
            sVSelectCondition = sVSelectCondition & " and TSupClient.JID in (Select JSupplyID from tsupplydept where jdeptid in (Select JDeptID " & _
                                " From VUserDeptFunc" & _
                                " Where JNoUse = 0 and JUserID = " & iUserID & "))  " & _
                                "Order By JSupClientCode "
            ' The left join sets JIsSelected to the JID of the user's existing permission row, or
            ' 0 when there is none, so any non-zero value means already granted.
            objSupClientDS = objClientData.PSelectByFields("TSupClient left outer join TUserSupClient on  TUserSupClient.JSupClientID=TSupClient.JID and TUserSupClient.JUserID=" & iUserID, " JIsSelected=isnull(TUserSupClient.JID,0),TSupClient.JID,JSupClientCode,JSupClientName,JAddress,JContact,JTele ", sVSelectCondition)
            objSupClientDS.Tables(0).TableName = "TSupClient"
            ' Mode 1 binds through filter_TextChanged, so the grid shows dvSupClient with the
            ' current filter text applied.
            filter_TextChanged(Nothing, Nothing)
        Else
            sVSelectCondition = sVSelectCondition & " TGoods.JNoUse=0 Order By JGoodsCode "  '添加限制
            objGoodsDS = objClientData.PSelectByFields("TGoods left outer join TUserGoods on  TUserGoods.JGoodsID=TGoods.JID and TUserGoods.JUserID=" & iUserID, " JIsSelected=isnull(TUserGoods.JID,0),TGoods.JID,JGoodsCode,JGoodsName,JBarCode,JModel,JUnit,JPointSalePrice  ", sVSelectCondition)
            ' The rename lets PSetCol find the table by the TUserGoods name.
            objGoodsDS.Tables(0).TableName = "TUserGoods"
            PSetFlgCol(objGoodsDS, "TUserGoods")
        End If

        '清空筛选框内容
        txtCode.Clear()
        txtName.Clear()
        txtContact.Clear()
        txtTelephone.Clear()
        txtAddress.Clear()
        flgSupClient_AfterEdit(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Collects the leaf categories under iParentID as a comma-prefixed list, searching the whole
    ''' TBasicSort table regardless of sSort. A node with children adds only its descendants'
    ''' leaves, not its own ID. For 5 with children 7 (leaf) and 8 (children 9 and 10) the result is
    ''' ",7,9,10", and a leaf 7 alone gives ",7". For iParentID 0 or below it returns Nothing.
    ''' </summary>
    Private Function PGetChildClassSqlText(ByVal oDataTable As DataTable, ByVal iParentID As Integer) As String

        '此函数用于查询某个节点下的子节点，包括孙节点。
        Dim sSqlText As String = Nothing
        Dim drResult As DataRow()
        If iParentID > 0 Then
            drResult = oDataTable.Select("JParentID = " & iParentID.ToString)
            If drResult.Length > 0 Then
                For Each oDataRow As DataRow In drResult
                    iParentID = oDataRow("JID")
                    sSqlText = sSqlText & PGetChildClassSqlText(oDataTable, iParentID)
                Next
            Else
                sSqlText = sSqlText & "," & iParentID.ToString
            End If

        End If
        Return sSqlText
    End Function
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        PSelectAll()
    End Sub
    ''' <summary>
    ''' Ticks every unticked row of the current mode's first table, including rows hidden by a
    ''' filter; the buttons are hidden in mode 1.
    ''' </summary>
    Private Sub PSelectAll()
        Dim oDataSet As DataSet
        oDataSet = IIf(iOpreaType = 1, objSupClientDS, objGoodsDS)
        If Not IsNothing(oDataSet) Then
            If oDataSet.Tables.Count > 0 Then
                For Each oRow As DataRow In oDataSet.Tables(0).Select("JIsSelected=0")
                    oRow("JIsSelected") = 1
                Next
            End If
        End If
    End Sub
    Private Sub btnUnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSelectAll.Click
        PUnSelectAll()
    End Sub
    ''' <summary>
    ''' Clears JIsSelected on every row holding any non-zero value, so previously granted rows read
    ''' from the join are cleared too.
    ''' </summary>
    Private Sub PUnSelectAll()
        Dim oDataSet As DataSet
        oDataSet = IIf(iOpreaType = 1, objSupClientDS, objGoodsDS)
        If Not IsNothing(oDataSet) Then
            If oDataSet.Tables.Count > 0 Then
                For Each oRow As DataRow In oDataSet.Tables(0).Select("JIsSelected<>0")
                    oRow("JIsSelected") = 0
                Next
            End If
        End If
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()                '关闭窗体退出
    End Sub
    ''' <summary>
    ''' Turns grid changes into edits on listDataSet. Only rows in the Modified state are read, and
    ''' the current JIsSelected value decides the action, so a row ticked and then unticked again
    ''' changes nothing. A ticked row with no permission row gets a new one holding JUserID and the
    ''' record's JID under sName. An unticked row deletes the first matching permission row.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        '按键，获取勾选、未勾选的记录，
        Dim sName As String
        Dim odatas As DataSet
        Dim listDatas As DataRow()
        Dim odr As DataRow
        Dim oRowTUserSupClient As DataRow
        If iOpreaType = 1 Then
            sName = "JSupClientID"
            odatas = objSupClientDS
        Else
            sName = "JGoodsID"
            odatas = objGoodsDS
        End If

        ' GetChanges returns Nothing when no row was modified; the loop is then skipped and
        ' PUpdate still runs.
        If Not IsNothing(odatas.Tables(0).GetChanges(DataRowState.Modified)) Then   '变更不为空
            For Each odr In odatas.Tables(0).GetChanges(DataRowState.Modified).Rows
                listDatas = listDataSet.Tables(sTB).Select(sName & "=" & odr("JID"))
                If odr("JIsSelected") > 0 Then
                    If listDatas.Length = 0 Then
                        oRowTUserSupClient = listDataSet.Tables(sTB).NewRow
                        oRowTUserSupClient("JUserID") = iUserID
                        oRowTUserSupClient(sName) = odr("JID")
                        listDataSet.Tables(sTB).Rows.Add(oRowTUserSupClient)
                    End If
                Else
                    If listDatas.Length > 0 Then listDatas(0).Delete()                 '删除该行
                End If
            Next
        End If
        ' After a successful write the ClientPara flags are refreshed, the grid reloads from the
        ' root, and listDataSet is read again so its rows match the database. On failure only
        ' message 60740 is shown and nothing is reloaded.
        If objClientData.PUpdate(listDataSet) Then
            objMsg.PMsgIDFromXml(60020)
            PFindRecordInTUserSupClient()
            Dim e1 As New TreeViewEventArgs(trvSupClientClass.Nodes(0)) '创建一个默认事件参数  
            trvSupClientClass_AfterSelect(Nothing, e1)                 '默认点击第一个节点  添加事件
            trvSupClientClass.Nodes(0).Checked = True       '添加点击事件的时候，自动检入
            listDataSet = objClientData.PSelectByFields(sTB, "*", " where JUserID=" & iUserID)
        Else
            objMsg.PMsgIDFromXml(60740)
        End If

    End Sub
    ''' <summary>
    ''' Acts only when the edited user is the logged-in user (ClientPara.iUserID). It sets the
    ''' matching ClientPara limit flag to whether PSelectToID returns a positive value for that
    ''' user's rows in sTB, so the running session picks up the new restriction.
    ''' </summary>
    Private Sub PFindRecordInTUserSupClient()
        If iUserID = ClientPara.iUserID Then
            If iOpreaType = 1 Then
                ClientPara.bLimitSupClient = IIf(objClientData.PSelectToID(sTB, " where JUserID=" & iUserID) > 0, True, False)
            Else
                ClientPara.bLimitGoods = IIf(objClientData.PSelectToID(sTB, " where JUserID=" & iUserID) > 0, True, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the header check box to every row in dvSupClient, meaning only rows that pass the
    ''' current filter. bNotChk is False while AfterEdit sets the box, which skips this loop.
    ''' </summary>
    Private Sub chkSel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSel.CheckedChanged
        Dim bSel As Boolean = False
        If bNotChk = True Then
            If chkSel.Checked = True Then bSel = True
            For i As Integer = 0 To dvSupClient.Count - 1
                dvSupClient(i).BeginEdit()
                dvSupClient(i)("JIsSelected") = bSel
                dvSupClient(i).EndEdit()
            Next
            If flgSupClient.Rows.Count > 0 Then
                ' Setting Row to -1 and then 0 puts the grid's cursor back on the first row after
                ' the bulk change.
                flgSupClient.Row = -1
                flgSupClient.Row = 0
            End If
        End If

    End Sub
    ''' <summary>
    ''' Escapes text for a DataView LIKE pattern: a quote is doubled, and [, ], * and % are wrapped
    ''' in brackets so they match as plain characters. For example, O'Neil% becomes O''Neil[%].
    ''' </summary>
    Private Function PEscapeFilter(ByVal sText As String) As String
        '转义筛选条件中的引号及通配符
        Dim sbText As New StringBuilder
        For Each ch As Char In sText
            Select Case ch
                Case "'"c
                    sbText.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sbText.Append("[").Append(ch).Append("]")
                Case Else
                    sbText.Append(ch)
            End Select
        Next
        Return sbText.ToString
    End Function
    ''' <summary>
    ''' Each non-empty box adds a prefix match on its column, joined with " and ", and the first
    ''' five characters (the leading " and ") are then removed. Code A1 and name Li give
    ''' JSupClientCode like 'A1%' and JSupClientName like 'Li%'. With every box empty the filter is
    ''' empty and all rows show.
    ''' </summary>
    Private Sub filter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtTelephone.TextChanged, txtContact.TextChanged, txtCode.TextChanged, txtAddress.TextChanged
        Dim sbFilterStr As New StringBuilder(String.Empty)

        If Not String.IsNullOrEmpty(txtCode.Text.Trim) Then
            sbFilterStr.Append(" and JSupClientCode like '" & PEscapeFilter(txtCode.Text.Trim) & "%'")
        End If

        If Not String.IsNullOrEmpty(txtName.Text.Trim) Then
            sbFilterStr.Append(" and JSupClientName like '" & PEscapeFilter(txtName.Text.Trim) & "%'")
        End If

        If Not String.IsNullOrEmpty(txtAddress.Text.Trim) Then
            sbFilterStr.Append(" and JAddress like '" & PEscapeFilter(txtAddress.Text.Trim) & "%'")
        End If

        If Not String.IsNullOrEmpty(txtContact.Text.Trim) Then
            sbFilterStr.Append(" and JContact like '" & PEscapeFilter(txtContact.Text.Trim) & "%'")
        End If

        If Not String.IsNullOrEmpty(txtTelephone.Text.Trim) Then
            sbFilterStr.Append(" and JTele like '" & PEscapeFilter(txtTelephone.Text.Trim) & "%'")
        End If

        If sbFilterStr.Length > 5 Then
            sbFilterStr = sbFilterStr.Remove(0, 5)
        End If

        ' The view is rebuilt from objSupClientDS on each text change and bound with an empty data
        ' member.
        dvSupClient = New DataView(objSupClientDS.Tables(0), sbFilterStr.ToString, "", DataViewRowState.CurrentRows)
        PSetFlgCol(dvSupClient, "")

    End Sub
    ''' <summary>
    ''' Keeps the header check box in step with the rows: it is ticked only when no row in
    ''' dvSupClient has JIsSelected 0, which includes an empty view. bNotChk is cleared around the
    ''' assignment so chkSel_CheckedChanged does not push the value back onto the rows.
    ''' </summary>
    Private Sub flgSupClient_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flgSupClient.AfterEdit
        If iOpreaType = 1 Then
            Dim drSel() As DataRow

            bNotChk = False

            drSel = dvSupClient.ToTable.Select("JIsSelected = 0")
            If drSel.Length > 0 Then
                chkSel.Checked = False
            Else
                chkSel.Checked = True
            End If

            bNotChk = True
        End If
    End Sub
End Class
