' Fills the header area of the report output form for the report chosen by iReportJID. Every
' caption label first gets its default prefix plus the matching selection value held in the form's
' fields. A Select Case on the report ID then passes the labels and panels that report uses to
' oControlFix.PSingleDisplay, and may replace captions, move panels or reset totals. The default
' captions must be set before the Select Case, so the per-report overrides replace them rather
' than the other way round.
Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm


    ''' <summary>
    ''' Takes no arguments and reads only form state: iReportJID and the sJ* and other selection
    ''' fields must already hold their values. Calling it again rebuilds every caption from those
    ''' fields, so earlier per-report wording is overwritten and then applied again.
    ''' </summary>
    Private Sub PChooseReportTop()
        ' The default captions are built here for every report, whether or not it shows the label.
        ' The Select Case below mostly only switches labels on, relying on these texts.
        lblJGoodsID.Text = "货品编码：" & sJGoodsID
        lblJGoodsName.Text = "货品名称：" & sJGoodsName
        lblJModel.Text = "规    格：" & sJModel
        lblJUnit.Text = "单    位：" & sJUnit

        lblJClassID.Text = "所属分类：" & sJClassID
        lblJDeptID.Text = "机    构：" & sJDeptID
        lblJStockID.Text = "仓    库：" & sJStockID
        lblJSupClientID.Text = "往来单位：" & sJSupClientID
        lblJBankID.Text = "账    户：" & sJBankID
        lblJInputrID.Text = "制 单 人：" & sJInputrID
        lblJSaleTypeName.Text = "营业种类：" & sSaleTypeName
        ' The 61707 wording is set ahead of the Select Case. Its case below only enables
        ' lblJDeptID and lblJSecondDeptID, so these captions are the ones shown.
        If iReportJID = 61707 Then '流通受托商品之间调拨汇总表
            lblJDeptID.Text = "来源机构：" & sJDeptID
            lblJSecondDeptID.Text = "去向机构：" & sJSecondDeptID
        End If
        ' VB runs only the first Case whose list holds the ID. A report ID in no list leaves every
        ' caption with its default text, and this method enables nothing for it.
        Select Case iReportJID
            Case 61764
                ' The title is built from sJMultiColName; if that field is empty, only the fixed
                ' suffix remains.
                lblReportTitle.Text = sJMultiColName & "多栏账"
            Case 61921
                ' This is the only case that passes False for the report date label.
                oControlFix.PSingleDisplay(lblReportDate, False) '隐藏报表期间
            Case 61103, 61104, 61105, 61205, 61206, 61208, 61209, 61210, 61211, 61212, 61213, 61214, 61215, 61220, _
                 61221, 61222, _
                61225, 61228, 61301, 61302, 61307, 61309, 61312, _
                61313, 61314, 61327, 61505, 61506, 61508, 61510, 61515, 61516, 61519, 61521, 61530, 61601, 61602, _
                61607, 61783, 61802, 61806
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJSupClientID, True)  '基础资料往来单位
            Case 61836 '仓库转货品统计表
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJStockID, True)  '基础资料仓库
            Case 61837 '货品转仓库统计表
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJStockID, True)  '基础资料仓库
            Case 61406 '保费收入通知查询
                oControlFix.PSingleDisplay(lblJDeptID, True)
                ' Besides hiding the amount panel, the four total text boxes are reset to "0" so
                ' no figures from an earlier run stay in them.
                pnlAmt.Visible = False '隐藏
                txtBalance.Text = "0"
                txtGathering.Text = "0"
                txtPAL.Text = "0"
                txtPayment.Text = "0"
                ' With pnlAmt hidden, the date label is moved to a fixed point at (262, 40).
                lblReportDate.Location = New Point(262, 40)
            Case 61407 '车辆保费统计表
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门

            Case 61226
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJGoodsID, True)  '基础资料货品

            Case 61207, 61216, 61217, 61218, 61223, 61224, 61229, 61304, 61305, 61306, _
            61310, 61401, 61403, 61501, 61502, 61503, 61504, 61507, 61509, _
            61511, 61512, 61517, 61518, 61520, 61604, 61606, 61609, 61706, 61751, 61754, _
                    61805, 61807, 61821, 61823, 61827, 61839, 61844, 61845, 61905, 61906, _
             61907, 61913, 61919, 61990, 61991, 62000, 62001
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门

            Case 61230, 61803, 61804, 61813, 61814, 61815, 61816, 61819, 61822, _
                    61833, 61834 '状态一致新增状态表
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJStockID, True) '基础资料仓库

            Case 61323, 61324
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJStockID, True)  '基础资料仓库
                oControlFix.PSingleDisplay(lblJGoodsID, True) '基础资料货品
                oControlFix.PSingleDisplay(lblJSupClientID, True)  '基础资料往来单位

            Case 61835
                oControlFix.PSingleDisplay(lblJGoodsID, True)
                oControlFix.PSingleDisplay(lblJDeptID, True)
                ' When bThreadWaning is set, both department fields are cleared before the
                ' captions below are rebuilt. The two labels then show only their prefixes.
                ' Because the fields themselves are emptied, later code that reads sJDeptID or
                ' sJSecondDeptID also sees "".
                If bThreadWaning Then
                    sJDeptID = ""
                    sJSecondDeptID = ""
                End If
                ' This overrides the default 机构 caption set above the Select Case; the same
                ' pattern repeats in the later cases that rename lblJDeptID.
                lblJDeptID.Text = "申请机构：" & sJDeptID  '基础资料部门
                oControlFix.PSingleDisplay(lblJSecondDeptID, True)
                lblJSecondDeptID.Text = "发货机构：" & sJSecondDeptID       '基础资料二级部门

            Case 61204, 61219, 61227, 61315, 61522, 61523, 62301 '移动无需一个物流部门
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJSupClientID, True)  '基础资料往来单位
                oControlFix.PSingleDisplay(lblJClassID, True)  '基础资料一级分类

            Case 61325
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJSupClientID, True)  '基础资料往来单位
                oControlFix.PSingleDisplay(lblJGoodsID, True)  '基础资料货品

            Case 61303
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                ' This case gives the same 申请/发货 captions as 61835 but has no bThreadWaning check,
                ' so the field values are always shown.
                lblJDeptID.Text = "申请机构：" & sJDeptID  '基础资料部门
                oControlFix.PSingleDisplay(lblJSecondDeptID, True)
                lblJSecondDeptID.Text = "发货机构：" & sJSecondDeptID       '基础资料二级部门

            Case 61801 '附成品明细表
                oControlFix.PSingleDisplay(lblJGoodsID, True)
                oControlFix.PSingleDisplay(lblJGoodsName, True)
                oControlFix.PSingleDisplay(lblJModel, True)
                oControlFix.PSingleDisplay(lblJUnit, True)
                oControlFix.PSingleDisplay(lblJStockID, True) '基础资料仓库
                oControlFix.PSingleDisplay(lblJClassID, True) '基础资料一级分类

            Case 61326, 61902, 61903
                oControlFix.PSingleDisplay(lblJDeptID, True)
                oControlFix.PSingleDisplay(lblJClassID, True)

            Case 61917
                oControlFix.PSingleDisplay(lblJDeptID, True)

            Case 61701, 61702, 61703, 61704
                oControlFix.PSingleDisplay(lblJDeptID, True)
                lblJDeptID.Text = "机构/部门：" & sJDeptID '基础资料部门

            Case 61705, 61708
                oControlFix.PSingleDisplay(lblJDeptID, True) ' 部门
                oControlFix.PSingleDisplay(lblJBankID, True) ' 账户

            Case 61707
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门  
                oControlFix.PSingleDisplay(lblJSecondDeptID, True)

            Case 61402, 61846, 61847
                oControlFix.PSingleDisplay(lblJDeptID, True) '部门
                ' lblJAccID is passed to PSingleDisplay with True and then has Visible set to
                ' False directly. Because the direct assignment comes last, the label ends up
                ' hidden for these three reports, and lblAccID is passed False.
                oControlFix.PSingleDisplay(lblJAccID, True) '账户ID
                oControlFix.PSingleDisplay(lblAccID, False) '账户名查询标题
                lblJAccID.Visible = False '隐藏账户类型

            Case 61404 '待摊费用台账
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门 
                oControlFix.PSingleDisplay(lblJAccID, True) '账户ID
                ' 61404 keeps lblJAccID visible and relabels it with sJAccID, unlike the 61402
                ' group above.
                lblJAccID.Text = "待摊费用：" & sJAccID
            Case 61809, 61811 '调拨非在途 机构到机构
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                ' Here the department field is captioned as the receiving side. Cases 61308, 61810
                ' and 61812 below reverse this, captioning the same field as the sending side.
                lblJDeptID.Text = "调入机构：" & sJDeptID '基础资料部门
                oControlFix.PSingleDisplay(lblJSecondDeptID, True)
                lblJSecondDeptID.Text = "调出机构：" & sJSecondDeptID       '基础资料二级部门

            Case 61308, 61810, 61812 ' 调拨非在途 机构到机构
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                lblJDeptID.Text = "调出机构：" & sJDeptID '基础资料部门
                oControlFix.PSingleDisplay(lblJSecondDeptID, True)
                lblJSecondDeptID.Text = "调入机构：" & sJSecondDeptID       '基础资料二级部门

            Case 61817, 61818, 61825, 61826 '调拨非在途 仓库到仓库
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                lblJDeptID.Text = "调出机构：" & sJDeptID '基础资料部门
                oControlFix.PSingleDisplay(lblJStockID, True) '基础资料仓库
                ' The warehouse-to-warehouse cases use four labels: lblJDeptID and lblJStockID for
                ' the sending side, and lblJSecondDeptID and lblJMoveInStockID for the receiving
                ' side.
                lblJStockID.Text = "调出仓库：" & sJStockID '基础资料仓库
                oControlFix.PSingleDisplay(lblJSecondDeptID, True)
                lblJSecondDeptID.Text = "调入机构：" & sJSecondDeptID       '基础资料二级部门
                oControlFix.PSingleDisplay(lblJMoveInStockID, True) '基础资料仓库
                lblJMoveInStockID.Text = "调入仓库：" & sJMoveInStockID '基础资料仓库

            Case 61851 '一级分类出入库明细表
                oControlFix.PSingleDisplay(lblJClassID, True)

            Case 61914
                oControlFix.PSingleDisplay(lblJDeptID, True)
                oControlFix.PSingleDisplay(lblJInputrID, True) '基础资料收款员
                lblJInputrID.Text = "收 款 员：" & sJInputrID
            Case 61915, 61916
                oControlFix.PSingleDisplay(lblJDeptID, True)
            Case 61311
                oControlFix.PSingleDisplay(lblJDeptID, True) ' 部门
                lblJDeptID.Text = "机　　构：" & sJDeptID
                oControlFix.PSingleDisplay(lblJSecondDeptID, True) ' 二级部门
                lblJSecondDeptID.Text = "客　　户：" & sJSecondDeptID '基础资料客户
                '页面布局优化
            Case 61755, 61759, 61765, 61767, 61771, 61775, 61777, 61781 ' 账户
                oControlFix.PSingleDisplay(pnlAccID, True) ' 账户ID和账户名称
                ' These account-panel reports move pnlAccID to (16, 50). Case 61756 enables the
                ' same panel without moving it.
                pnlAccID.Location = New Point(16, 50)
            Case 61780
                oControlFix.PSingleDisplay(pnlJInExID, True) '往来单位
                pnlJInExID.Location = New Point(16, 50)
            Case 61760
                oControlFix.PSingleDisplay(pnlDeptID, True) ' 部门ID
            Case 61756     ' 账户
                oControlFix.PSingleDisplay(pnlAccID, True) ' 账户ID和账户名称

            Case 61757
                oControlFix.PSingleDisplay(pnlPersonID, True) '员工ID
            Case 61772
                oControlFix.PSingleDisplay(pnlItemID, True) '银行
                pnlItemID.Location = New Point(16, 50)
            Case 61770
                oControlFix.PSingleDisplay(pnlDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(pnlPersonID, True) '基础资料员工
            Case 61766, 61768
                ' 61766 and 61768 share pnlSupClientID. Only 61768 changes its caption, and
                ' nothing here sets it back, so a later call for 61766 keeps whatever text the
                ' label already holds.
                If iReportJID = 61768 Then lblSupClientID.Text = "供应商"
                oControlFix.PSingleDisplay(pnlSupClientID, True)
                pnlSupClientID.Location = New Point(16, 50)
            Case 61776, 61778
                ' The same one-way caption change as above, applied to lblJInnerSupClient for
                ' 61778.
                If iReportJID = 61778 Then lblJInnerSupClient.Text = "供应商"
                oControlFix.PSingleDisplay(pnlJInnerSupClient, True)
                pnlJInnerSupClient.Location = New Point(16, 50)
            Case 61316
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJSaleTypeName, True) '营业类别
                ' Cases 61316 and 61317 enable the same three labels. lblJSaleAmt gets no caption
                ' in this method, so it shows whatever text it already has.
                oControlFix.PSingleDisplay(lblJSaleAmt, True) '金额
            Case 61317
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJSaleTypeName, True) '营业类别
                oControlFix.PSingleDisplay(lblJSaleAmt, True) '金额
            Case 61318, 61320
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
            Case 61319, 61321
                oControlFix.PSingleDisplay(lblJDeptID, True)
                oControlFix.PSingleDisplay(lblJStockID, True)
            Case 61322
                oControlFix.PSingleDisplay(lblJDeptID, True) '基础资料部门
                oControlFix.PSingleDisplay(lblJSaleTypeName, True) '营业类别
            Case 61922, 61923
                oControlFix.PSingleDisplay(lblJGoodsID, True) '会员卡号
                ' For member reports the goods labels are reused: lblJGoodsID shows
                ' sMemberCardCode instead of sJGoodsID. lblJGoodsName is set to its prefix alone,
                ' with no value appended.
                lblJGoodsID.Text = "会员卡号:" & sMemberCardCode
                oControlFix.PSingleDisplay(lblJGoodsName, True)
                lblJGoodsName.Text = "会员姓名:"
        End Select
    End Sub
End Class
