' Runs the form that creates or edits an account set: it moves settings between the form's
' controls and the rows of a parameter DataSet, then commits them when the user confirms.
' PSetCtrlValueByDS loads parameter rows into the controls and PSetAccParaTxt writes them back.
' Both match each row's JID against an EM_AccPara member minus CST_C_ADD. Several handlers share
' form-level state: objRow holds the account-set row being built, sDBName and iVerID carry the
' database name and edition set by txtAccountCode_Leave and cmbVer_SelectedIndexChanged, and
' oAccParaDS holds the parameter rows. btnPSure_Click then either calls PCreAccSet and writes
' fresh parameters (iOperationID 35010) or rewrites the existing rows (35020).
Imports System.Data.SqlClient
Imports tsui.STComFunction
Imports SystemShare.DataEngine
Imports System.Security

Partial Public Class CreateAccountForm
    Inherits UISer

    ''' <summary>
    ''' Records the trimmed name on entry so that the Leave handler below can tell whether the user
    ''' actually changed it.
    ''' </summary>
    Private Sub txtAccountName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountName.GotFocus
        sEnterText = Trim(txtAccountName.Text)
    End Sub

    ''' <summary>
    ''' Writes JAccountSetName into objRow only when the trimmed text differs from the value
    ''' captured on focus. btnPSure_Click writes the name again unconditionally, so this only keeps
    ''' objRow current while the form is open.
    ''' </summary>
    Private Sub txtAccountName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountName.Leave

        If Trim(txtAccountName.Text) <> sEnterText Then
            objRow.Item("JAccountSetName") = Trim(txtAccountName.Text)
        End If

    End Sub

    ''' <summary>
    ''' Derives iVerID from the selected edition index, along with which edition-specific panels and
    ''' tab pages show. An index outside 0 to 8, such as -1 with nothing selected, matches no Case
    ''' and leaves iVerID as it was.
    ''' </summary>
    Private Sub cmbVer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVer.SelectedIndexChanged
        ' Every run first resets to a baseline (explanation hidden, chkNotModifyBill enabled,
        ' three panels hidden, tbpPara3 present), so nothing from the previously chosen edition
        ' survives; each Case then turns on only what its edition needs.
        lblVerExplain.Visible = False
        ' This only re-enables the box; Checked stays as the previous edition left it. Switching
        ' from index 4 or 5 to another edition keeps the box ticked but lets the user clear it.
        chkNotModifyBill.Enabled = True

        pnlUseQC.Visible = False
        pnlClothing.Visible = False
        pnlElect.Visible = False
        If Not TbcAcc.TabPages.Contains(tbpPara3) Then
            TbcAcc.TabPages.Add(tbpPara3)
        End If
        ' Indexes 1, 2 and 3 never touch pnlUseQC, so it stays hidden from the reset above.
        ' pnlFaintly is not reset at the top, but every branch below makes it visible.
        Select Case cmbVer.SelectedIndex
            Case 0
                iVerID = EM_VER.EM_GeneralVer
                ' The top of this handler adds tbpPara3 back. Editions that do not use it
                ' remove it again here.
                If TbcAcc.TabPages.Contains(tbpPara3) Then
                    TbcAcc.TabPages.Remove(tbpPara3)
                End If
                pnlUseQC.Visible = True
                pnlClothing.Visible = False
                pnlElect.Visible = False
                pnlFaintly.Visible = True
            Case 1
                iVerID = EM_VER.EM_ITEleVer
                pnlClothing.Visible = False
                pnlElect.Visible = True
                pnlFaintly.Visible = True
            Case 2
                iVerID = EM_VER.EM_PhoneComVer
                pnlClothing.Visible = False
                pnlElect.Visible = True
                pnlFaintly.Visible = True
            Case 3
                iVerID = EM_VER.EM_ClothingVer
                pnlClothing.Visible = True
                pnlElect.Visible = False
                pnlFaintly.Visible = True
                ' Index 0 of cmbCutBarCode hides the cut-bit controls through
                ' cmbCutBarCode_SelectedIndexChanged, so picking this edition starts with no code
                ' cutting.
                cmbCutBarCode.SelectedIndex = 0
            Case 4
                iVerID = EM_VER.EM_FoodChemicaVer
                If TbcAcc.TabPages.Contains(tbpPara3) Then
                    TbcAcc.TabPages.Remove(tbpPara3)
                End If
                ' This edition forces chkNotModifyBill ticked and locks it. Index 5 below does the
                ' same without showing lblVerExplain.
                lblVerExplain.Visible = True
                chkNotModifyBill.Checked = True
                chkNotModifyBill.Enabled = False
                pnlUseQC.Visible = True
                pnlFaintly.Visible = True
            Case 5
                iVerID = EM_VER.EM_JewelryVer
                If TbcAcc.TabPages.Contains(tbpPara3) Then
                    TbcAcc.TabPages.Remove(tbpPara3)
                End If
                chkNotModifyBill.Checked = True
                chkNotModifyBill.Enabled = False
                pnlClothing.Visible = False
                pnlElect.Visible = False
                pnlFaintly.Visible = True
            Case 6
                iVerID = EM_VER.EM_Supermaraket
                If TbcAcc.TabPages.Contains(tbpPara3) Then
                    TbcAcc.TabPages.Remove(tbpPara3)
                End If
                pnlClothing.Visible = False
                pnlElect.Visible = False
                pnlFaintly.Visible = True
            Case 7
                iVerID = EM_VER.EM_Lock
                If TbcAcc.TabPages.Contains(tbpPara3) Then
                    TbcAcc.TabPages.Remove(tbpPara3)
                End If
                pnlClothing.Visible = False
                pnlElect.Visible = False
                pnlFaintly.Visible = True
            Case 8
                ' Mid with start Len(sUnitID) returns the last character of sUnitID. A unit ID
                ' ending in "2", such as "A12", selects EM_SmallGeneralVer and keeps tbpPara3; any
                ' other ending selects EM_Dept and drops it.
                If Mid(sUnitID, Len(sUnitID)) = "2" Then
                    iVerID = EM_VER.EM_SmallGeneralVer
                    pnlFaintly.Visible = True
                Else
                    iVerID = EM_VER.EM_Dept
                    If TbcAcc.TabPages.Contains(tbpPara3) Then
                        TbcAcc.TabPages.Remove(tbpPara3)
                    End If
                    pnlUseQC.Visible = True
                    pnlClothing.Visible = False
                    pnlElect.Visible = False
                    pnlFaintly.Visible = True
                End If
        End Select
        ' The quality-control box is cleared for every index except 0 and 4. The EM_Dept branch of
        ' index 8 also shows pnlUseQC, so there the panel appears with its box cleared.
        Select Case cmbVer.SelectedIndex
            Case 0, 4
            Case Else
                chkUseQC.Checked = False
        End Select
        ' Returns the tab control to its first page, whatever tab was showing before tbpPara3 was
        ' added or removed.
        TbcAcc.SelectedIndex = 0

        '1、通用行业：有追溯码管理, 同款同码同单，可选
        '4、食品及化妆品行业：有追溯码管理, 同款同码同单，可选
    End Sub

    ''' <summary>
    ''' Copies control values into the rows of myDataset.Tables(0) in place, as the inverse of
    ''' PSetCtrlValueByDS; it must run before the DataSet goes to PUpdateAccPara. Rows whose JID
    ''' matches no Case keep their stored values, and so do Cases with no body such as
    ''' EM_RelateFuzzySeek or EM_TYyAccount. Flags are stored in JPara as Checked, counts as the
    ''' NumericUpDown value, and texts go into JParaText.
    ''' </summary>
    Private Sub PSetAccParaTxt(ByRef myDataset As DataSet)
        Dim myRow As DataRow
        For Each myRow In myDataset.Tables(0).Rows
            Select Case Convert.ToInt32(myRow.Item("JID"))
                Case EM_AccPara.EM_PriceDecimalBit - CST_C_ADD
                    myRow.Item("JPara") = nudPriceDecimalBit.Value
                Case EM_AccPara.EM_QtyDecimalBit - CST_C_ADD
                    myRow.Item("JPara") = nudQtyDecimalBit.Value
                Case EM_AccPara.EM_ModityBillCode - CST_C_ADD
                    myRow.Item("JPara") = chkModityBillCode.Checked
                Case EM_AccPara.EM_NetAdvise - CST_C_ADD
                    myRow.Item("JPara") = chkNetAdvise.Checked
                Case EM_AccPara.EM_UseYears - CST_C_ADD
                    myRow.Item("JPara") = nudUseYear.Value
                Case EM_AccPara.EM_UseMonthes - CST_C_ADD
                    myRow.Item("JPara") = nudUseMonth.Value
                Case EM_AccPara.EM_UnitName - CST_C_ADD
                    myRow.Item("JParaText") = txtUnitName.Text
                Case EM_AccPara.EM_UnitTel - CST_C_ADD
                    myRow.Item("JParaText") = txtUnitTel.Text
                Case EM_AccPara.EM_RelateFuzzySeek - CST_C_ADD
                Case EM_AccPara.EM_SameGoodsToSameBill - CST_C_ADD
                    myRow.Item("JPara") = chkSameGoodsToSameBill.Checked
                Case EM_AccPara.EM_NotModifyBill - CST_C_ADD
                    myRow.Item("JPara") = chkNotModifyBill.Checked
                Case EM_AccPara.EM_UseProduct - CST_C_ADD
                    myRow.Item("JPara") = chkUseProduct.Checked
                    '单据可以引用货品生成
                Case EM_AccPara.EM_GoodsClientFuzzySeek - CST_C_ADD
                    myRow.Item("JPara") = chkGoodsClientFuzzySeek.Checked
                Case EM_AccPara.EM_AllowShortOfStock - CST_C_ADD
                    ' Maps the three list texts to 0, 1 and 2; any other text leaves JPara
                    ' unchanged. The combo must have an item selected, because ToString is called
                    ' on SelectedItem.
                    Dim sAllowShort As String = cmbAllowShortStock.SelectedItem.ToString
                    If sAllowShort = "不允许" Then
                        myRow.Item("JPara") = 0
                    ElseIf sAllowShort = "允许并且不提示" Then
                        myRow.Item("JPara") = 1
                    ElseIf sAllowShort = "允许并且提示" Then
                        myRow.Item("JPara") = 2
                    End If
                    '允许负库存
                Case EM_AccPara.EM_DisplayStockQty - CST_C_ADD
                    myRow.Item("JPara") = chkDisplayStockQty.Checked
                    '单据下货品时，显示库存量
                Case EM_AccPara.EM_DispalySureForm - CST_C_ADD
                    myRow.Item("JPara") = chkDispalySureForm.Checked
                    '数量、单价等小框，按enter显示确认单小窗体
                Case EM_AccPara.EM_VerID - CST_C_ADD
                    ' iVerID comes from cmbVer_SelectedIndexChanged rather than from reading
                    ' cmbVer here, so the stored edition is whatever that handler last derived.
                    myRow.Item("JPara") = iVerID
                Case EM_AccPara.EM_ColorCodeBit - CST_C_ADD
                    myRow.Item("JPara") = nudColorCodeBit.Value
                Case EM_AccPara.EM_SizeCodeBit - CST_C_ADD
                    myRow.Item("JPara") = nudSizeCodeBit.Value
                Case EM_AccPara.EM_UseGoodsClr - CST_C_ADD
                    myRow.Item("JPara") = chkUseGoodsClr.Checked
                Case EM_AccPara.EM_ClientCreditManage - CST_C_ADD
                    ' Follows the same pattern: two list texts map to 0 and 1, and anything else
                    ' leaves JPara as it was.
                    Dim sClientCreditGoodsManage As String = cmbClientCreditManage.SelectedItem.ToString
                    If sClientCreditGoodsManage = "不使用" Then
                        myRow.Item("JPara") = 0
                    ElseIf sClientCreditGoodsManage = "使用" Then
                        myRow.Item("JPara") = 1
                    End If
                Case EM_AccPara.EM_GoodsLowerestPriceManage - CST_C_ADD
                    Dim sGoodsLowerestPriceManage As String = cmbGoodsLowerestPriceManage.SelectedItem.ToString
                    If sGoodsLowerestPriceManage = "不使用" Then
                        myRow.Item("JPara") = 0
                    ElseIf sGoodsLowerestPriceManage = "使用" Then
                        myRow.Item("JPara") = 1
                    End If
                Case EM_AccPara.EM_UseAllotBill - CST_C_ADD
                    myRow.Item("JPara") = chkUseAllotBill.Checked
                Case EM_AccPara.EM_CostMode - CST_C_ADD
                    Dim cost As String = cmbCostMethod.SelectedItem.ToString
                    If cost = "全月平均法" Then
                        myRow.Item("JPara") = 0
                    ElseIf cost = "先进先出法" Then
                        myRow.Item("JPara") = 1
                    End If
                Case EM_AccPara.EM_UseAccClrBill - CST_C_ADD
                    Dim bill As String = cmbUseAccClrBill.SelectedItem.ToString
                    If bill = "否" Then
                        myRow.Item("JPara") = 0
                    ElseIf bill = "是" Then
                        myRow.Item("JPara") = 1
                    End If
                Case EM_AccPara.EM_OpenPYCode - CST_C_ADD
                    myRow.Item("JPara") = chkUsePYCode.Checked
                    '默认使用拼音码
                Case EM_AccPara.EM_OpenMUCode - CST_C_ADD
                Case EM_AccPara.EM_OpenIMenoCode - CST_C_ADD
                Case EM_AccPara.EM_OpenOtherCode1 - CST_C_ADD
                Case EM_AccPara.EM_BarCodeMethod - CST_C_ADD
                    ' Stores the list position itself, so reordering cmbBarCodeMethod's items
                    ' would change the meaning of values already saved.
                    myRow.Item("JPara") = cmbBarCodeMethod.SelectedIndex
                    '全部手工录入 、全部商品编号+颜色编号+尺码编号
                Case EM_AccPara.EM_ReportMemo - CST_C_ADD
                    myRow.Item("JPara") = chkReportMemo.Checked
                    '商品管理有商品有效期管理
                Case EM_AccPara.EM_UseQC - CST_C_ADD
                    myRow.Item("JPara") = chkUseQC.Checked
                    '使用QC入库
                Case EM_AccPara.EM_JWarningDate - CST_C_ADD
                    myRow.Item("JPara") = nudJWarningDate.Value
                    '设置货品限制提前预警天数 ：
                Case EM_AccPara.EM_UsePresent - CST_C_ADD
                    myRow.Item("JPara") = chkUsePresent.Checked
                    '使用买赠方式
                Case EM_AccPara.EM_UseSort - CST_C_ADD
                    myRow.Item("JPara") = chkUseSort.Checked
                    '使用商品分类管理
                Case EM_AccPara.EM_TaxRate - CST_C_ADD
                    ' CDec throws InvalidCastException when txtTaxRate does not hold a number, so
                    ' the tax rate must be numeric before confirming.
                    myRow.Item("JParaText") = CDec(txtTaxRate.Text)
                Case EM_AccPara.EM_CardType - CST_C_ADD
                    ' JParaText holds one of two things: the selected card company name when
                    ' pnlCardCom is showing, otherwise the trimmed card password.
                    ' PSetCtrlValueByDS decides which by card type index 4 rather than by panel
                    ' visibility.
                    myRow.Item("JPara") = cmbCardType.SelectedIndex
                    If pnlCardCom.Visible = True Then
                        myRow.Item("JParaText") = cmbCardCom.SelectedItem.ToString
                    Else
                        myRow.Item("JParaText") = txtCardPwd.Text.Trim
                    End If
                    '使用会员卡
                Case EM_AccPara.EM_ITax - CST_C_ADD
                    myRow.Item("JPara") = chkTax.Checked
                    '使用商品零售价税
                Case EM_AccPara.EM_ICurreny - CST_C_ADD
                    myRow.Item("JPara") = chkCurreny.Checked
                    '发卡币
                Case EM_AccPara.EM_ShopOpeningParaFaintly - CST_C_ADD
                    myRow.Item("JPara") = chkFaintly.Checked
                    '开店参数每个门店相同
                Case EM_AccPara.EM_CutBarCodeNumBitCode - CST_C_ADD
                    ' One row carries both halves of this setting: the cut mode index in JPara and
                    ' the bit count in JParaText.
                    myRow.Item("JPara") = cmbCutBarCode.SelectedIndex
                    myRow.Item("JParaText") = nudCutBarCodeBit.Value
                    '开店启动参数,商品自编码切割
                Case EM_AccPara.EM_DeptGoods - CST_C_ADD
                    myRow.Item("JPara") = chkDeptGoods.Checked
                    '商品资料增加部门大类
                Case EM_AccPara.EM_CpsRecord - CST_C_ADD
                    myRow.Item("JPara") = numCpsRecord.Value
                Case EM_AccPara.EM_ExpensesBy1101 - CST_C_ADD
                    myRow.Item("JPara") = chkExpensesBy1101.Checked
                Case EM_AccPara.EM_ConsignmentConfirm - CST_C_ADD
                    myRow.Item("JPara") = chkConsignmentConfirm.Checked
                Case EM_AccPara.EM_JBillType - CST_C_ADD
                    myRow.Item("JPara") = chkJBillType.Checked
                Case EM_AccPara.EM_SendClient - CST_C_ADD
                    myRow.Item("JPara") = ChkSendClient.Checked
                    '单据上只带下货品经销存单不显示银行
                Case EM_AccPara.EM_RepProduct - CST_C_ADD
                    myRow.Item("JPara") = chkRepProduct.Checked
                    '使用返修品入库单
                Case EM_AccPara.EM_ShortStock - CST_C_ADD
                    myRow.Item("JPara") = chkShortStock.Checked
                    '发现库存为负时后台实时补夹
                Case EM_AccPara.EM_TYyAccount - CST_C_ADD
                    '添加天翼通云账套参数
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Loads controls from parameter rows, mirroring PSetAccParaTxt case for case. When an assigned
    ''' Checked, SelectedIndex or SelectedItem actually changes, the control raises its change
    ''' event, so handlers such as cmbVer_SelectedIndexChanged run during the load and visibility
    ''' follows the stored values. NumericUpDown.Value throws ArgumentOutOfRangeException for a
    ''' number outside the control's Minimum to Maximum, so stored numbers must fit those ranges.
    ''' </summary>
    Private Sub PSetCtrlValueByDS(ByVal myDT As DataTable)
        Dim myRow As DataRow
        For Each myRow In myDT.Rows
            Select Case Convert.ToInt32(myRow.Item("JID"))
                Case EM_AccPara.EM_PriceDecimalBit - CST_C_ADD
                    nudPriceDecimalBit.Value = CDec(myRow.Item("JPara"))
                Case EM_AccPara.EM_QtyDecimalBit - CST_C_ADD
                    nudQtyDecimalBit.Value = CDec(myRow.Item("JPara"))
                Case EM_AccPara.EM_ModityBillCode - CST_C_ADD
                    chkModityBillCode.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_NetAdvise - CST_C_ADD
                    chkNetAdvise.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_UseYears - CST_C_ADD
                    nudUseYear.Value = CDec(myRow.Item("JPara"))
                Case EM_AccPara.EM_UseMonthes - CST_C_ADD
                    nudUseMonth.Value = CDec(myRow.Item("JPara"))
                Case EM_AccPara.EM_UnitName - CST_C_ADD
                    txtUnitName.Text = CStr(myRow.Item("JParaText"))
                Case EM_AccPara.EM_UnitTel - CST_C_ADD
                    txtUnitTel.Text = CStr(myRow.Item("JParaText"))
                Case EM_AccPara.EM_RelateFuzzySeek - CST_C_ADD
                    '使用分模缪关联查询,账套默认1
                Case EM_AccPara.EM_SameGoodsToSameBill - CST_C_ADD
                    chkSameGoodsToSameBill.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_NotModifyBill - CST_C_ADD
                    chkNotModifyBill.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_UseProduct - CST_C_ADD
                    chkUseProduct.Checked = CBool(myRow.Item("JPara"))
                    '单据可以引用货品生成
                Case EM_AccPara.EM_GoodsClientFuzzySeek - CST_C_ADD
                    ' Changing this box from ticked to clear fires
                    ' chkGoodsClientFuzzySeek_CheckedChanged, which also clears chkUsePYCode. So
                    ' the final state of chkUsePYCode depends on whether the EM_OpenPYCode row
                    ' comes before or after this one.
                    chkGoodsClientFuzzySeek.Checked = CBool(myRow.Item("JPara"))
                    If chkGoodsClientFuzzySeek.Checked = True Then
                        chkUsePYCode.Visible = True
                    End If
                Case EM_AccPara.EM_AllowShortOfStock - CST_C_ADD
                    Dim iParaValue As Integer = Convert.ToInt32(myRow.Item("JPara"))
                    ' A value other than 0, 1 or 2 assigns nothing and leaves the combo's current
                    ' item.
                    Select Case iParaValue
                        Case 0
                            cmbAllowShortStock.SelectedItem = "不允许"
                        Case 1
                            cmbAllowShortStock.SelectedItem = "允许并且不提示"
                        Case 2
                            cmbAllowShortStock.SelectedItem = "允许并且提示"
                    End Select
                    '允许负库存
                Case EM_AccPara.EM_DisplayStockQty - CST_C_ADD
                    chkDisplayStockQty.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_DispalySureForm - CST_C_ADD
                    chkDispalySureForm.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_VerID - CST_C_ADD
                    ' Editions are matched by display text, so a stored value selects an item only
                    ' if cmbVer's list holds exactly that text. Selecting it fires
                    ' cmbVer_SelectedIndexChanged, which derives iVerID again from the index; an
                    ' unmatched value leaves cmbVer and iVerID unchanged.
                    Dim iParaValue As Integer = Convert.ToInt32(myRow.Item("JPara"))
                    If iParaValue = EM_VER.EM_ITEleVer Then
                        cmbVer.SelectedItem = "IT电子行业"
                    ElseIf iParaValue = EM_VER.EM_GeneralVer Then
                        cmbVer.SelectedItem = "通用行业"
                    ElseIf iParaValue = EM_VER.EM_PhoneComVer Then
                        cmbVer.SelectedItem = "手机通讯行业"
                    ElseIf iParaValue = EM_VER.EM_ClothingVer Then
                        cmbVer.SelectedItem = "服装鞋帽行业"
                    ElseIf iParaValue = EM_VER.EM_FoodChemicaVer Then
                        cmbVer.SelectedItem = "食品及化妆品行业"
                    ElseIf iParaValue = EM_VER.EM_Supermaraket Then
                        cmbVer.SelectedItem = "超市便利店行业"
                    ElseIf iParaValue = EM_VER.EM_JewelryVer Then
                        cmbVer.SelectedItem = "饰品及工艺品行业"
                    ElseIf iParaValue = EM_VER.EM_Lock Then
                        cmbVer.SelectedItem = "门锁行业"
                    ElseIf iParaValue = EM_VER.EM_SmallGeneralVer Then
                        cmbVer.SelectedItem = "美容行业"
                    ElseIf iParaValue = 110 Then
                        cmbVer.SelectedItem = "餐饮行业"
                    End If
                    '行业版本
                Case EM_AccPara.EM_ColorCodeBit - CST_C_ADD
                    'BarCode选择3,4,颜色编码位数必须是3
                    nudColorCodeBit.Value = CDec(myRow.Item("JPara"))
                Case EM_AccPara.EM_SizeCodeBit - CST_C_ADD
                    nudSizeCodeBit.Value = CDec(myRow.Item("JPara"))
                Case EM_AccPara.EM_UseGoodsClr - CST_C_ADD
                    chkUseGoodsClr.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_ClientCreditManage - CST_C_ADD
                    Dim iParaValue As Integer = Convert.ToInt32(myRow.Item("JPara"))
                    Select Case iParaValue
                        Case 0
                            cmbClientCreditManage.SelectedItem = "不使用"
                        Case 1
                            cmbClientCreditManage.SelectedItem = "使用"
                    End Select
                    '客户信用度管理
                Case EM_AccPara.EM_GoodsLowerestPriceManage - CST_C_ADD
                    Dim iParaValue As Integer = Convert.ToInt32(myRow.Item("JPara"))
                    Select Case iParaValue
                        Case 0
                            cmbGoodsLowerestPriceManage.SelectedItem = "不使用"
                        Case 1
                            cmbGoodsLowerestPriceManage.SelectedItem = "使用"
                    End Select
                Case EM_AccPara.EM_UseAllotBill - CST_C_ADD
                    chkUseAllotBill.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_CostMode - CST_C_ADD
                    Dim iParaValue As Integer = Convert.ToInt32(myRow.Item("JPara"))
                    Select Case iParaValue
                        Case 0
                            cmbCostMethod.SelectedItem = "全月平均法"
                        Case 1
                            cmbCostMethod.SelectedItem = "先进先出法"
                    End Select
                Case EM_AccPara.EM_UseAccClrBill - CST_C_ADD
                    Dim iParaValue As Integer = Convert.ToInt32(myRow.Item("JPara"))
                    Select Case iParaValue
                        Case 0
                            cmbUseAccClrBill.SelectedItem = "否"
                        Case 1
                            cmbUseAccClrBill.SelectedItem = "是"
                    End Select
                Case EM_AccPara.EM_OpenPYCode - CST_C_ADD
                    chkUsePYCode.Checked = CBool(myRow.Item("JPara"))
                    '默认使用拼音码
                Case EM_AccPara.EM_OpenMUCode - CST_C_ADD
                Case EM_AccPara.EM_OpenIMenoCode - CST_C_ADD
                Case EM_AccPara.EM_OpenOtherCode1 - CST_C_ADD
                Case EM_AccPara.EM_BarCodeMethod - CST_C_ADD
                    ' Setting SelectedIndex fires cmbBarCodeMethod_SelectedIndexChanged, which
                    ' shows or hides the color and size bit controls.
                    cmbBarCodeMethod.SelectedIndex = CInt(myRow.Item("JPara"))
                    '全部手工录入 、全部商品编号+颜色编号+尺码编号
                Case EM_AccPara.EM_ReportMemo - CST_C_ADD
                    chkReportMemo.Checked = CBool(myRow.Item("JPara"))
                    '商品管理有商品有效期管理
                Case EM_AccPara.EM_UseQC - CST_C_ADD
                    chkUseQC.Checked = CBool(myRow.Item("JPara"))
                    '使用QC入库
                Case EM_AccPara.EM_JWarningDate - CST_C_ADD
                    nudJWarningDate.Value = CDec(myRow.Item("JPara"))
                    '设置货品限制天数：
                Case EM_AccPara.EM_UsePresent - CST_C_ADD
                    chkUsePresent.Checked = CBool(myRow.Item("JPara"))
                    '使用买赠方式
                Case EM_AccPara.EM_UseSort - CST_C_ADD
                    chkUseSort.Checked = CBool(myRow.Item("JPara"))
                    '使用商品分类管理
                Case EM_AccPara.EM_TaxRate - CST_C_ADD
                    txtTaxRate.Text = myRow.Item("JParaText")
                Case EM_AccPara.EM_CardType - CST_C_ADD
                    ' Index 4 means JParaText holds a card company name, which is written as
                    ' cmbCardCom's text with DBNull shown as empty. Every other index treats
                    ' JParaText as the card password.
                    cmbCardType.SelectedIndex = CInt(myRow.Item("JPara"))
                    If cmbCardType.SelectedIndex = 4 Then
                        cmbCardCom.Text = IIf(myRow.Item("JParaText") Is DBNull.Value, "", myRow.Item("JParaText"))
                    Else
                        txtCardPwd.Text = CStr(myRow.Item("JParaText"))
                    End If
                    '使用会员卡
                Case EM_AccPara.EM_ITax - CST_C_ADD
                    chkTax.Checked = CBool(myRow.Item("JPara"))
                    '使用商品零售价税
                Case EM_AccPara.EM_ICurreny - CST_C_ADD
                    chkCurreny.Checked = CBool(myRow.Item("JPara"))
                    '发卡币
                Case EM_AccPara.EM_ShopOpeningParaFaintly - CST_C_ADD
                    chkFaintly.Checked = CBool(myRow.Item("JPara"))
                    '开店参数每个门店相同
                Case EM_AccPara.EM_CutBarCodeNumBitCode - CST_C_ADD
                    ' Setting the cut mode fires cmbCutBarCode_SelectedIndexChanged. A missing or
                    ' empty bit count loads as 3.
                    cmbCutBarCode.SelectedIndex = CInt(myRow.Item("JPara"))
                    If myRow.Item("JParaText") Is DBNull.Value OrElse myRow.Item("JParaText") = "" Then
                        nudCutBarCodeBit.Value = 3
                    Else
                        nudCutBarCodeBit.Value = CDec(myRow.Item("JParaText"))
                    End If
                    '开店启动参数,商品自编码切割
                Case EM_AccPara.EM_DeptGoods - CST_C_ADD
                    chkDeptGoods.Checked = CBool(myRow.Item("JPara"))
                    '商品资料增加部门大类
                Case EM_AccPara.EM_CpsRecord - CST_C_ADD
                    ' Applies a floor of 1500: a missing value and a stored 800 both load as 1500,
                    ' while 2000 loads unchanged.
                    If myRow.Item("JPara") Is DBNull.Value OrElse myRow.Item("JPara") < 1500 Then
                        numCpsRecord.Value = 1500
                    Else
                        numCpsRecord.Value = CDec(myRow.Item("JPara"))
                    End If
                Case EM_AccPara.EM_ExpensesBy1101 - CST_C_ADD
                    chkExpensesBy1101.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_ConsignmentConfirm - CST_C_ADD
                    chkConsignmentConfirm.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_JBillType - CST_C_ADD
                    chkJBillType.Checked = CBool(myRow.Item("JPara"))
                Case EM_AccPara.EM_SendClient - CST_C_ADD
                    ChkSendClient.Checked = CBool(myRow.Item("JPara"))
                    '单据上只带下货品经销存单不显示银行
                Case EM_AccPara.EM_RepProduct - CST_C_ADD
                    chkRepProduct.Checked = CBool(myRow.Item("JPara"))
                    '使用返修品入库单
                Case EM_AccPara.EM_ShortStock - CST_C_ADD
                    chkShortStock.Checked = CBool(myRow.Item("JPara"))
                    '发现库存为负时后台实时补夹
                Case EM_AccPara.EM_TYyAccount - CST_C_ADD

            End Select

        Next
    End Sub

    ''' <summary>
    ''' Commits the form. Focus moves to the button first so that the Leave handlers of
    ''' txtAccountName and txtAccountCode run and push pending edits into objRow and sDBName before
    ''' the checks below read them.
    ''' </summary>
    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        Dim iCreateRes As Integer
        btnPSure.Focus()

        ' Both name and code must be non-empty. Each failure shows a message by ID and leaves the
        ' form open for correction.
        If Trim(txtAccountName.Text) = "" Then
            clsPublicFun.PMsgIDFromXml(60056)
            Exit Sub
        End If

        If Trim(txtAccountCode.Text) = "" Then
            clsPublicFun.PMsgIDFromXml(60662)
            Exit Sub
        End If
        objRow.Item("JAccountSetName") = Trim(txtAccountName.Text)
        ' On the create path, PCreAccSet receives sDBName and the application folder. A positive
        ' result is taken as success, and the new account set's TSystemPara rows are then read by
        ' its numeric code.
        If iOperationID = 35010 Then
            iCreateRes = oServerData.PCreAccSet(sDBName, Application.StartupPath)
            If iCreateRes > 0 Then
                oAccParaDS = oServerData.PSelectIntoDSByAcc("TSystemPara", "", CInt(Trim(txtAccountCode.Text)))
                If Not oAccParaDS Is Nothing Then
                    PSetAccParaTxt(oAccParaDS)
                    ' Fills the freshly read rows from the controls, then writes them with the
                    ' create flag True. nudUseYear.Enabled is passed along, so PCtrlEnable affects
                    ' this call too; the call's result does not change what follows.
                    If oServerData.PUpdateAccPara(oAccParaDS, objDataset, CStr(objRow.Item("JAccountSetName")), CInt(objRow.Item("JAccountSetID")), True, nudUseYear.Enabled, Convert.ToInt32(nudUseYear.Value), Convert.ToInt32(nudUseMonth.Value)) >= 0 Then
                    End If
                    ' For every edition except EM_SmallGeneralVer, one batch deletes the sort rows
                    ' with JFunctionID 30600 and every tgoods row, run through PRunCmd against
                    ' JAccountSetID.
                    If iVerID <> EM_VER.EM_SmallGeneralVer Then '服务行业
                        '增加删除服务类
                        Dim strSql As String

                        strSql = " delete from tbasicsort where JFunctionID=30600" & " delete from tgoods"
                        oServerData.PRunCmd(strSql, CInt(objRow.Item("JAccountSetID")))
                    End If
                End If
            End If
        End If

        ' The edit path reuses oAccParaDS, which must already hold this account set's parameter
        ' rows, since nothing in this method loads them. It passes False for the create flag.
        If iOperationID = 35020 Then
            PSetAccParaTxt(oAccParaDS)
            oServerData.PUpdateAccPara(oAccParaDS, objDataset, CStr(objRow.Item("JAccountSetName")), CInt(objRow.Item("JAccountSetID")), False, nudUseYear.Enabled, Convert.ToInt32(nudUseYear.Value), Convert.ToInt32(nudUseMonth.Value))
        End If
        ' The form closes after either path and for any other iOperationID, including when
        ' PCreAccSet returned zero or less.
        Me.Close()

    End Sub

    Private Sub btnPCacel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCacel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Caps the color code digits at 3 when focus leaves, so 5 becomes 3; values of 3 or less are
    ''' left alone.
    ''' </summary>
    Private Sub nudColorCodeBit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudColorCodeBit.Leave
        If nudColorCodeBit.Value > 3 Then
            nudColorCodeBit.Value = 3
        End If
    End Sub

    ''' <summary>
    ''' Applies the same cap of 3 to the size code digits.
    ''' </summary>
    Private Sub nudSizeCodeBit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudSizeCodeBit.Leave
        If nudSizeCodeBit.Value > 3 Then
            nudSizeCodeBit.Value = 3
        End If
    End Sub

    ''' <summary>
    ''' Switches editing of edition, usage period, decimal places, cost method and clearing-bill
    ''' choice as one group. btnPSure_Click passes nudUseYear.Enabled to PUpdateAccPara, so calling
    ''' this with False also changes that argument.
    ''' </summary>
    Private Sub PCtrlEnable(ByVal bEnable As Boolean)
        nudUseYear.Enabled = bEnable
        nudUseMonth.Enabled = bEnable
        nudPriceDecimalBit.Enabled = bEnable
        nudQtyDecimalBit.Enabled = bEnable
        cmbVer.Enabled = bEnable
        cmbCostMethod.Enabled = bEnable
        cmbUseAccClrBill.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Hiding chkUsePYCode also clears it, so PSetAccParaTxt stores False for EM_OpenPYCode
    ''' whenever fuzzy search is off.
    ''' </summary>
    Private Sub chkGoodsClientFuzzySeek_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGoodsClientFuzzySeek.CheckedChanged
        If chkGoodsClientFuzzySeek.Checked Then
            chkUsePYCode.Visible = True
        Else
            chkUsePYCode.Visible = False
            chkUsePYCode.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The code must parse as Int32. Otherwise a message shows, the box is cleared and focus
    ''' returns to it. A valid code N gives the database name "MELVARIX" &amp; N, so code 5 gives
    ''' MELVARIX5, and JAccountSetID becomes the code text.
    ''' </summary>
    Private Sub txtAccountCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountCode.Leave
        ' A blank code only clears the shown database name; objRow and sDBName keep whatever an
        ' earlier valid code set.
        If txtAccountCode.Text.Trim.Length <> 0 Then
            Try
                ' The conversion result is discarded. It serves only as the validity check, and a
                ' failure jumps to the Catch.
                Convert.ToInt32(txtAccountCode.Text)
                sDBName = txtAccountCode.Text
                objRow.Item("JDBName") = sDBName
            Catch ex As Exception
                clsPublicFun.PMsgIDFromXml(60645)
                txtAccountCode.Text = ""
                txtAccountCode.Focus()
                Exit Sub
            End Try

            ' If oDBDS already lists that database name, message 25232 shows and the code becomes
            ' the next number that has no database, whose name is assigned below.
            Dim iAccountCode As Integer = Convert.ToInt32(txtAccountCode.Text)
            If PMaxTSNETADDONE(oDBDS, iAccountCode) Then
                '账套跟数据库中存在报错
                clsPublicFun.PMsgIDFromXml(25232)
                ' iAccountCode comes back advanced through ByRef: with names for codes 5 and 6
                ' already listed, entering 5 yields 7, which is written back into the box.
                txtAccountCode.Text = CStr(iAccountCode)
            End If
            ' The name is the fixed prefix followed by the code text; it is shown in txtDataName
            ' and kept in sDBName for PCreAccSet.
            txtDataName.Text = "MELVARIX" & txtAccountCode.Text
            sDBName = "MELVARIX" & txtAccountCode.Text


            objRow.Item("JDBName") = sDBName
            ' JAccountSetID receives the code as text, which btnPSure_Click later reads back with
            ' CInt.
            objRow.Item("JAccountSetID") = txtAccountCode.Text
        Else
            txtDataName.Text = ""
        End If
    End Sub
    '自动增加TSNETXXX中的XXX
    Public Function PMaxTSNETADDONE(ByVal oDS As DataSet, ByRef iTSNETID As Integer) As Boolean
        ' Reports whether the prefixed name for the incoming iTSNETID is already in the name
        ' column of oDS.Tables(0). Through ByRef it advances iTSNETID to the first higher number
        ' whose name is absent. With oDS Nothing, or the name not found, it returns False and
        ' leaves iTSNETID unchanged.
        Dim bRes As Boolean = False
        Dim bIsExists As Boolean = False
        If Not oDS Is Nothing Then
            ' oFindRow is a form-level field reused by both Select calls. The filter compares the
            ' whole name, so a listed name with the same prefix and a longer number is not a
            ' match.
            oFindRow = oDS.Tables(0).Select("name ='MELVARIX" & iTSNETID & "'")
            If oFindRow.Length > 0 Then
                bRes = True
                bIsExists = True
                ' Focus returns to the code box as soon as a clash is found, before the next free
                ' number is known.
                txtAccountCode.Focus()
                ' The loop runs one Select per candidate and ends at the first gap, so with codes
                ' 3, 4 and 6 taken, starting at 3 gives 5.
                Do While bRes
                    iTSNETID += 1
                    oFindRow = oDS.Tables(0).Select("name ='MELVARIX" & iTSNETID & "'")
                    If oFindRow.Length = 0 Then
                        bRes = False
                    Else
                        bRes = True
                    End If
                Loop
            End If
        End If
        Return bIsExists
    End Function

    ''' <summary>
    ''' Index 0 shows the color and size bit controls and index 1 hides them. Any other index,
    ''' including -1 with nothing selected, leaves bEnable at its False default and hides them too.
    ''' </summary>
    Private Sub PColorSizeVisible()
        Dim bEnable As Boolean
        Select Case cmbBarCodeMethod.SelectedIndex
            Case 0 '全部手工录入
                bEnable = True
            Case 1
                bEnable = False
        End Select

        lblColorCodeBit.Visible = bEnable
        nudColorCodeBit.Visible = bEnable
        lblSizeCodeBit.Visible = bEnable
        nudSizeCodeBit.Visible = bEnable
    End Sub

    Private Sub cmbBarCodeMethod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBarCodeMethod.SelectedIndexChanged
        PColorSizeVisible()
    End Sub

    ''' <summary>
    ''' The bit count controls show only for a cut mode above index 0. PSetAccParaTxt still stores
    ''' nudCutBarCodeBit into JParaText whether or not it is visible.
    ''' </summary>
    Private Sub cmbCutBarCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCutBarCode.SelectedIndexChanged
        If cmbCutBarCode.SelectedIndex > 0 Then
            lblCutBarCodeBit.Visible = True
            nudCutBarCodeBit.Visible = True
        Else
            lblCutBarCodeBit.Visible = False
            nudCutBarCodeBit.Visible = False
        End If
    End Sub

End Class
