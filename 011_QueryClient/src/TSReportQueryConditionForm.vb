''' <summary>
''' 报表查询条件：日期（或年月）区间与机构，确定后 bIsCarryOut 为 True，TSReportOutputForm 取回各条件字段。
''' sSelectCondition(0) 为报表视图的 where 条件，(1) 为机构权限条件；iJID()、sSelectCondition() 按位置存各条件。
''' </summary>
Public Class TSReportQueryConditionForm
    Inherits ClientShare.DateRangeForm

#Region "传入"
    Public iReportJID, iStockCostMethod, iCurrentYear, iCurrentMonth, iSeleBillFunctionID As Integer
    Public oReportConditDataSet As DataSet
    Public sSelectConditionNew() As String
    Public iJIDNew() As Integer
    Public sStartCon, sOverAccCode, sStartAccCode As String
#End Region

#Region "传出"
    Public bIsCarryOut, bIncludeNoMarkBill, bJNomoney As Boolean
    Public iJID(99) As Integer
    Public sSelectCondition(99) As String
    Public sJBillDate1, sJBillDate2, sJYear1, sJMonth1, sJYear2, sJMonth2 As String
    Public iFirstYM, iLastYM, iYear As Integer
    Public sJBillCode, sJDeptID, sJStockID, sJHandleID, sJSupClientID, sJClassID, sJGoodsID, sJGoodsName, sJModel, sJUnit As String
    Public sJBankID, sJSecondDeptID, sJAccID, sMemberCardCode, sJMoveInStockID, sJInputrID, sJSaleTypeName, sColorName As String
    Public sJMachineID As String = "全部"
    Public sPosDate, sBatchCode, sDeptScopeCon, sPosBillCon, sGroupByName, sGroupByID, sGroupByCode As String
    Public sOpenSelectCondition, sSeleCon3, sMaxDeptCon, sMaxClassCon, sInSupGoodsCon, sMaxBankClassCon As String
    Public sCondition93, sCondition94, sJMultiColName, sJSaveCardID, sCompetitionNumber As String
    Public iCardType, iIsZeroStatus, iCompetition, iColorID, iClearType, iMinLevel, iMaxLevel As Integer
    Public iJDeptID, iJStockID, iJBankID, iJAccID, iJClassID, iJGoodsID, iJSupClientID, iJCardClassID, isupclienttype As Integer
    Public iJBrandID, iJHandleID, iPurchSaleAim, iSaleRatio, iAccClassID, iAccID, iAccLevelID As Integer
    Public iAccMutilColID As Integer
    Public iAccMutilColIDID As Integer = 1
    Public iLevel1, iFixAssetID As Integer
    Public iLadderDays(9) As Integer
    Public oArrayAccIDs As New ArrayList
#End Region

    ' 多栏账（61764）：选一个定义好的多栏账（TAccMultiColBill），报表以其栏目（TAccMultiColGrid）为各栏
    Private cmbMultiCol As ComboBox

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If iReportJID <> 61764 Then Exit Sub
        cmbMultiCol = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        cmbMultiCol.SetBounds(56, 42, 250, 22)
        Controls.Add(cmbMultiCol)
        Dim oDS As DataSet = UISupportForm.objClientData.PSelect("TAccMultiColBill", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JID")
        If oDS Is Nothing Then Exit Sub
        cmbMultiCol.DisplayMember = "JMultiColName"
        cmbMultiCol.ValueMember = "JID"
        cmbMultiCol.DataSource = oDS.Tables(0)
    End Sub

    ''' <summary>按日期区间 dBegin..dEnd 定各条件（与按“确定”相同）。</summary>
    Public Sub PSetCondition(ByVal dBegin As Date, ByVal dEnd As Date)
        sJBillDate1 = dBegin.ToString("yyyy-MM-dd")
        sJBillDate2 = dEnd.ToString("yyyy-MM-dd")
        sJYear1 = dBegin.Year.ToString : sJMonth1 = dBegin.Month.ToString
        sJYear2 = dEnd.Year.ToString : sJMonth2 = dEnd.Month.ToString
        iYear = dEnd.Year
        iFirstYM = dBegin.Year * 100 + dBegin.Month
        iLastYM = dEnd.Year * 100 + dEnd.Month
        For i As Integer = 0 To sSelectCondition.Length - 1
            sSelectCondition(i) = ""
        Next
        sSelectCondition(1) = New ClientShare.UIBrowseForm().PGetMaxDeptLimCondition("JDeptID", 0)
        If iReportJID >= 61751 AndAlso iReportJID <= 61781 Then '科目账表按会计年月
            sSelectCondition(0) = " where JYear * 100 + JMonth between " & iFirstYM & " and " & iLastYM & sSelectCondition(1)
        Else
            sSelectCondition(0) = " where JBillDate >= '" & sJBillDate1 & "' and JBillDate < '" & dEnd.AddDays(1).ToString("yyyy-MM-dd") & "'" & sSelectCondition(1)
        End If
        Select Case iReportJID
            Case 61507, 61509, 61517, 61518, 61520, 61530, 61609, 61802, 61803, 61806 '往来总账、库存汇总：视图按年月
                sSelectCondition(0) = " where JYear * 100 + JMonth between " & iFirstYM & " and " & iLastYM & sSelectCondition(1)
            Case 61305, 61306, 61415, 61416, 61525, 61805, 61921, 61807, 61819, 61821, 61822, 61823, 61851, 61913, 61914, 61917, 61925, 61982 '结存、计划、资料类：视图无单据日期
                sSelectCondition(0) = " where 1 = 1" & sSelectCondition(1)
        End Select
        If iReportJID = 61506 Or iReportJID = 61516 Or iReportJID = 61801 Then '往来期初读 VPayCollectGather、货品明细账期初读库存账（按年月）
            sOpenSelectCondition = " where JYear * 100 + JMonth = " & iFirstYM & sSelectCondition(1)
        Else
            sOpenSelectCondition = " where JBillDate < '" & sJBillDate1 & "'" & sSelectCondition(1)
        End If
        If cmbMultiCol IsNot Nothing AndAlso cmbMultiCol.SelectedValue IsNot Nothing Then
            iAccMutilColID = cmbMultiCol.SelectedValue
            sJMultiColName = cmbMultiCol.Text
            ' 各栏的方向取多栏账科目的方向（贷方科目的栏以贷方为正）
            Dim oAcc As DataSet = UISupportForm.objClientData.PSelectByFields("TAccount", "JDCID", " where JID = " & Val(CType(cmbMultiCol.SelectedItem, DataRowView)("JAccID").ToString))
            iAccMutilColIDID = IIf(oAcc IsNot Nothing AndAlso oAcc.Tables(0).Rows.Count > 0 AndAlso Val(oAcc.Tables(0).Rows(0)("JDCID").ToString) = -1, -1, 1)
        End If
        If iReportJID = 61406 Then iJID(0) = CInt(dEnd.ToString("yyyyMMdd")) '日报表表头按截止日（yyyyMMdd）取收付款与资金余额
        bIsCarryOut = True
    End Sub

    Protected Overrides Sub PSure()
        PSetCondition(dtpJBillDate1.Value.Date, dtpJBillDate2.Value.Date)
    End Sub

End Class
