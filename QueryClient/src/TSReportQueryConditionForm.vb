''' <summary>
''' 报表查询条件：日期（或年月）区间，机构、仓库、往来单位、货品、经手人（报表视图有其 ID 列时），确定后 bIsCarryOut 为 True，
''' TSReportOutputForm 取回各条件字段（iJDeptID… 为所选 ID，sJDeptID… 为表头上显示的名称）。
''' sSelectCondition(0) 为报表视图的 where 条件，(1) 为机构权限条件，(3) 为经手人条件；iJID()、sSelectCondition() 按位置存各条件。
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

#Region "条件栏"
    ' 各栏：视图中的 ID 列、取选项的表与其编码列、名称列、标签
    Private Shared ReadOnly aConditionFields()() As String = {
        New String() {"JDeptID", "TDepartment", "JClassCode", "JClassName", "机构"},
        New String() {"JStockID", "TStock", "JClassCode", "JClassName", "仓库"},
        New String() {"JSupClientID", "TSupClient", "JSupClientCode", "JSupClientName", "往来单位"},
        New String() {"JGoodsID", "TGoods", "JGoodsCode", "JGoodsName", "货品"},
        New String() {"JHandleID", "TEmployee", "JEmpCode", "JEmpName", "经手人"}}
    Private ReadOnly cmbConditions(aConditionFields.Length - 1) As ComboBox
    ' 多栏账（61764）：选一个定义好的多栏账（TAccMultiColBill），报表以其栏目（TAccMultiColGrid）为各栏
    Private cmbMultiCol As ComboBox

    Public Sub New()
        MyBase.New()
        For i As Integer = 0 To aConditionFields.Length - 1
            Dim lblCondition As New Label With {.Text = aConditionFields(i)(4) & "：", .TextAlign = ContentAlignment.MiddleRight}
            lblCondition.SetBounds(4, 50 + i * 28, 70, 22)
            cmbConditions(i) = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Name = "cmb" & aConditionFields(i)(0)}
            cmbConditions(i).SetBounds(76, 50 + i * 28, 230, 22)
            Controls.AddRange(New Control() {lblCondition, cmbConditions(i)})
        Next
        ClientSize = New Size(ClientSize.Width, ClientSize.Height + aConditionFields.Length * 28)
    End Sub

    ''' <summary>各栏列出其表的记录（机构只列有报表权限的），首项“全部”（ID 0）；多栏账另列定义好的多栏账。</summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        For i As Integer = 0 To aConditionFields.Length - 1
            Dim sField() As String = aConditionFields(i)
            Dim sCon As String = " where JID > 0"
            If sField(1) = "TDepartment" Then sCon &= New ClientShare.UIBrowseForm().PGetMaxDeptLimCondition("JID", 0)
            Dim oTable As DataTable = ClientShare.UISupportForm.objClientData.PSelectByFields(sField(1), "JID," & sField(2) & " as JCode," & sField(3) & " as JName", sCon & " order by " & sField(2)).Tables(0)
            oTable.Columns.Add("JText", GetType(String), "JCode + ' ' + JName")
            Dim oAll As DataRow = oTable.NewRow
            oAll("JID") = 0 : oAll("JCode") = "" : oAll("JName") = "全部"
            oTable.Rows.InsertAt(oAll, 0)
            cmbConditions(i).DisplayMember = "JText"
            cmbConditions(i).ValueMember = "JID"
            cmbConditions(i).DataSource = oTable
        Next
        If iReportJID <> 61764 Then Exit Sub
        cmbMultiCol = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        cmbMultiCol.SetBounds(76, 50 + aConditionFields.Length * 28, 230, 22)
        Controls.Add(cmbMultiCol)
        ClientSize = New Size(ClientSize.Width, ClientSize.Height + 28)
        Dim oDS As DataSet = UISupportForm.objClientData.PSelect("TAccMultiColBill", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JID")
        If oDS Is Nothing Then Exit Sub
        cmbMultiCol.DisplayMember = "JMultiColName"
        cmbMultiCol.ValueMember = "JID"
        cmbMultiCol.DataSource = oDS.Tables(0)
    End Sub

    ''' <summary>选定栏 sField（如 "JGoodsID"）的记录；全部时为 Nothing。</summary>
    Private Function PChosenRow(ByVal sField As String) As DataRowView
        For i As Integer = 0 To aConditionFields.Length - 1
            If aConditionFields(i)(0) = sField AndAlso TypeOf cmbConditions(i).SelectedItem Is DataRowView Then
                Dim oRow As DataRowView = CType(cmbConditions(i).SelectedItem, DataRowView)
                If CInt(oRow("JID")) > 0 Then Return oRow
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>报表（已打开的 TSReportOutputForm）所读视图的列；不经视图取数的报表为 Nothing。</summary>
    Private Function PViewColumns() As DataColumnCollection
        Dim oReport As TSReportOutputForm = Application.OpenForms.OfType(Of TSReportOutputForm)().FirstOrDefault(Function(f) f.iReportJID = iReportJID)
        If oReport Is Nothing Then Return Nothing
        oReport.PGetVTableName()
        If String.IsNullOrEmpty(oReport.sVTableName) Then Return Nothing
        Return ClientShare.UISupportForm.objClientData.PSelect(oReport.sVTableName, " where 1 = 0").Tables(0).Columns
    End Function

    ''' <summary>
    ''' 所选各栏：记下其 ID 与名称（货品为编码与名称），视图有其 ID 列时加入视图条件，期初表（往来对账单的 VPayCollectGather、
    ''' 货品明细账的库存账）有其列时也加入期初条件；经手人另放 iJID(3)、sSelectCondition(3)。
    ''' </summary>
    Private Sub PSetFieldConditions()
        Dim oColumns As DataColumnCollection = PViewColumns()
        Dim sOpenFields As String = ""
        If iReportJID = 61506 Or iReportJID = 61516 Then sOpenFields = "JDeptID,JSupClientID"
        If iReportJID = 61801 Then sOpenFields = "JDeptID,JStockID,JGoodsID"
        For Each sField() As String In aConditionFields
            Dim oRow As DataRowView = PChosenRow(sField(0))
            If oRow Is Nothing Then Continue For
            Dim iID As Integer = CInt(oRow("JID"))
            Dim sName As String = oRow("JName").ToString
            Select Case sField(0)
                Case "JDeptID" : iJDeptID = iID : sJDeptID = sName
                Case "JStockID" : iJStockID = iID : sJStockID = sName
                Case "JSupClientID" : iJSupClientID = iID : sJSupClientID = sName
                Case "JGoodsID" : iJGoodsID = iID : sJGoodsID = oRow("JCode").ToString : sJGoodsName = sName
                Case "JHandleID" : iJHandleID = iID : sJHandleID = sName : iJID(3) = iID : sSelectCondition(3) = " and JHandleID = " & iID
            End Select
            If oColumns IsNot Nothing AndAlso oColumns.Contains(sField(0)) Then
                sSelectCondition(0) &= " and " & sField(0) & " = " & iID
                If sOpenFields.Split(","c).Contains(sField(0)) Then sOpenSelectCondition &= " and " & sField(0) & " = " & iID
            End If
        Next
    End Sub
#End Region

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
        ' 应付账表只列供应商及兼为供应商（JPropertiesID 1）的客户，应收账表只列客户（同 61406 表头取应付、应收的条件）；
        ' 没有往来单位资料的行（内部机构往来）照列
        Dim sSupClientType As String = ""
        Select Case iReportJID
            Case 61505, 61507, 61510, 61520, 61521, 61601, 61609
                isupclienttype = 30800
                sSupClientType = "not (JFunctionID = 30800 or JFunctionID = 30700 and JPropertiesID = 1)"
            Case 61508, 61509, 61515, 61517, 61518, 61519, 61530, 61602, 61607
                isupclienttype = 30700
                sSupClientType = "JFunctionID <> 30700"
        End Select
        If sSupClientType <> "" Then sSelectCondition(0) &= " and JSupClientID not in (select JID from TSupClient where " & sSupClientType & ")"
        bIsCarryOut = True
    End Sub

    Protected Overrides Sub PSure()
        PSetCondition(dtpJBillDate1.Value.Date, dtpJBillDate2.Value.Date)
        PSetFieldConditions()
    End Sub

End Class
