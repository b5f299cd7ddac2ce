Imports ClientShare
Imports ClientDataManage
Imports AccEdit

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

#Region "私有变量"
#End Region

#Region "账户余额"

#End Region

#Region " 收支类账表"

    Private Function PGetAccountBalanceReport() As DataSet
        Dim oDS As DataSet
        Dim oDS1 As DataSet
        Dim oDS2 As DataSet
        Dim sAccTableName As String
        Dim sAccGroupField As String
        Dim sVTableNameTemp As String
        Dim sGroupTableName As String
        Dim sEndTableName As String
        Dim sGroupField As String
        Dim sFieldsResult As String
        Dim sFieldResultTemp As String
        Dim sClassFields As String
        Dim arrFieldClass() As String = Nothing
        Dim sResult As String
        Dim drArr() As DataRow

        iFirstYM = CInt(sJYear1) * 100 + CInt(sJMonth1)
        iLastYM = CInt(sJYear2) * 100 + CInt(sJMonth2)

        oDS1 = objClientData.PSelectByFields( _
        "(select distinct JYear,JMonth " & _
        "from TAccountAccHist " & _
        "union all " & _
        "select distinct JYear,JMonth from TAccountAcc) as TmpAccountAcc", _
        "isnull(min(JYear*100+JMonth),0)", _
        " where JYear*100+JMonth between " & _
        iFirstYM.ToString & " and " & iLastYM.ToString)
        If oDS1.Tables(0).Rows(0).Item(0) = 0 Then
            iFirstYM = iLastYM
        Else
            iFirstYM = oDS1.Tables(0).Rows(0).Item(0)
        End If

        oDS1 = objClientData.PSelectByFields( _
        "(select distinct JYear,JMonth " & _
        "from TAccountAccHist " & _
        "union all " & _
        "select distinct JYear,JMonth from TAccountAcc) as TmpAccountAcc", _
        "isnull(max(JYear*100+JMonth),0)", _
        " where JYear*100+JMonth between " & _
        iFirstYM.ToString & " and " & iLastYM.ToString)
        If oDS1.Tables(0).Rows(0).Item(0) > 0 Then
            iLastYM = oDS1.Tables(0).Rows(0).Item(0)
        End If

        sVTableNameTemp = "VAccount"

        If iFirstYM < iCurrentYear * 100 + iCurrentMonth Then
            sAccTableName = "VAccountBalanceHist"
        Else
            If bIncludeNoMarkBill Then
                sAccTableName = "VCurAccountBalance"
            Else
                sAccTableName = "VCurMarkAccountBalance"
            End If
        End If
        If bIncludeNoMarkBill Then
            sGroupTableName = "VAccountBalanceGather"
        Else
            sGroupTableName = "VMarkAccountBalanceGather"
        End If
        If iLastYM < iCurrentYear * 100 + iCurrentMonth Then
            sEndTableName = "VAccountBalanceHist"
        Else
            If bIncludeNoMarkBill Then
                sEndTableName = "VCurAccountBalance"
            Else
                sEndTableName = "VCurMarkAccountBalance"
            End If
        End If

        sFieldResultTemp = "JID,JClassID,JClassName,JLevelID=0,JLastLevelID=0,JAccCode,JAccName,JUseDate,JParentID,JDCID,JDCName"
        sAccGroupField = "JID=JAccID," & _
        "JOpenQty=abs(sum(JOpenQty))," & _
        "JOpenAmt=abs(sum(JOpenAmt))," & _
        "JDCOpenAmt=sum(JOpenAmt), " & _
        "JOpenDebitAmt=case JDCID " & _
        "             when 1 then  " & _
        "                     case when sum(JOpenAmt)>0 then sum(JOpenAmt) else 0.0 " & _
        "                    end " & _
        "                when -1 then  " & _
        "                     case when sum(JOpenAmt)<0 then abs(sum(JOpenAmt)) else 0.0 " & _
        "                    end " & _
        "                end, " & _
        " JOpenCreditAmt=case JDCID " & _
        "              when 1 then  " & _
        "                     case when   sum(JOpenAmt)<0 then abs(sum(JOpenAmt)) else 0.0 end " & _
        "             when -1 then  " & _
        "                     case when   sum(JOpenAmt)>0 then abs(sum(JOpenAmt)) else 0.0 end " & _
        "             end "
        sGroupField = " group by JAccID,JDCID"


        sClassFields = "JID=JAccID,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt)," & _
        "JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt)"


        Dim sJYearDebit As String = String.Empty
        Dim sJYearCredit As String = String.Empty
        If iReportJID = 61751 Then '多栏账，定制了JYearDebitQty,JYearDebitAmt,JYearCreditQty,JYearCreditAmt四个分段累加字段
            '必须对字段进行求和，因为JExpiation 是按月分配显示的，不求和会有多笔记录产生
            sJYearDebit = ",JYearDebitQty=sum(JYearDebitQty),JYearDebitAmt=sum(JYearDebitAmt)," & _
                          "JYearCreditQty=sum(JYearCreditQty),JYearCreditAmt=sum(JYearCreditAmt)"

            sJYearCredit = ",JYearDebitQty,JYearDebitAmt,JYearCreditQty,JYearCreditAmt"
        End If

        sResult = "JID=JAccID, " & _
        "JEndQty=sum(JEndQty), " & _
        "JEndAmt=abs(sum(JEndAmt))," & _
        "JDCEndAmt=sum(JEndAmt),  " & _
        "JEndDebitAmt=case JDCID " & _
        "             when 1 then  " & _
        "                     case when sum(JEndAmt)>0 then sum(JEndAmt) else 0.0 " & _
        "                    end " & _
        "                when -1 then  " & _
        "                     case when sum(JEndAmt)<0 then abs(sum(JEndAmt)) else 0.0 " & _
        "                    end " & _
        "                end, " & _
        " JEndCreditAmt=case JDCID " & _
        "              when 1 then  " & _
        "                     case when   sum(JEndAmt)<0 then abs(sum(JEndAmt)) else 0.0 end " & _
        "             when -1 then  " & _
        "                     case when   sum(JEndAmt)>0 then abs(sum(JEndAmt)) else 0.0 end " & _
        "             end " & sJYearDebit


        sFieldsResult = "JOpenQty,JOpenAmt,JDCOpenAmt,JOpenDebitAmt,JOpenCreditAmt,JDebitQty,JDebitAmt," & _
        "JCreditQty,JCreditAmt,JEndQty,JEndAmt,JDCEndAmt,JEndDebitAmt,JEndCreditAmt" & sJYearCredit

        If iReportJID = 61754 Then
            sFieldsResult = "JDebitQty,JCreditQty,JDebitAmt,JCreditAmt"
        End If

        If sFieldsResult <> "" Then
            arrFieldClass = Split(sFieldsResult, ",", , CompareMethod.Binary)
            For Each sField As String In arrFieldClass
                sFieldResultTemp += "," & sField & "=0.0"
            Next
        End If

        '1、get dataset 1
        Dim sCondition As String
        '从账表主库读账户表的时候需要将未封存科目查询出来
        If iReportJID = 61751 AndAlso iJDeptID = 0 Then
            sCondition = sSelectConditionTemp(1).Replace("and JDeptID in (", " where JDeptID in(0,") & sConditionJAccID
        Else
            sCondition = " where JDeptID in (0," & iJDeptID.ToString & ")" & sConditionJAccID
        End If

        If iAccClassID > 0 Then
            sCondition += " and JClassID = " & iAccClassID.ToString
        End If
        oDS = objClientData.PSelectByFields(sVTableNameTemp, sFieldResultTemp, sCondition)


        If iReportJID <> 61754 Then
            '2、get dataset 2   -- 第一笔分录  
            oDS1 = objClientData.PSelectByFields(sAccTableName, sAccGroupField, sCondition & " and JYear * 100 + JMonth = " & iFirstYM.ToString & sGroupField)

            oDS.Tables(0).PrimaryKey = New DataColumn() {oDS.Tables(0).Columns("JID")}
            oDS1.Tables(0).TableName = oDS.Tables(0).TableName
            oDS1.Tables(0).PrimaryKey = New DataColumn() {oDS1.Tables(0).Columns("JID")}

            '3、merge dataset
            oDS.Merge(oDS1)
        End If

        '2、get dataset 2   -- 发生额合计
        oDS1 = objClientData.PSelectByFields(sGroupTableName, sClassFields, sCondition & " and (JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") group by JAccID")
        oDS1.Tables(0).TableName = oDS.Tables(0).TableName
        oDS1.Tables(0).PrimaryKey = New DataColumn() {oDS1.Tables(0).Columns("JID")}

        '3、merge dataset
        oDS.Merge(oDS1)

        If iReportJID <> 61754 Then
            '2、get dataset 3   -- 最后一笔业务  
            oDS1 = objClientData.PSelectByFields(sEndTableName, sResult, sCondition & " and JYear * 100 + JMonth = " & iLastYM.ToString & sGroupField)
            oDS1.Tables(0).TableName = oDS.Tables(0).TableName
            oDS1.Tables(0).PrimaryKey = New DataColumn() {oDS1.Tables(0).Columns("JID")}

            '3、merge dataset
            oDS.Merge(oDS1)
        End If

        oDS1 = oDS.Clone

        For Each drDesingView As DataRow In oDS.Tables(0).Rows

            PAccountBalance(oDS.Tables(0), drDesingView("JID"), arrFieldClass, 0, 0, iReportJID)

            '根据账户树关系排序
            If iReportJID = 61751 Then
                drArr = oDS.Tables(0).Select("JID in (" & oTreeRelation.PGetAccIDbyLevel(oDS.Tables(0), drDesingView("JID"), iMinLevel, iMaxLevel) & ")" & sConditionJNomoney & "", "jclassid,JAccCode")
            Else
                drArr = oDS.Tables(0).Select("JID in (" & oTreeRelation.PTreeID(oDS.Tables(0), iAccID, iAccLevelID) & ")", "jclassid,JAccCode")
            End If

            oDS1.Merge(drArr)
        Next

        oDS1.Tables(0).PrimaryKey = Nothing
        oDS1.Tables(0).Columns("JID").AllowDBNull = True

        'JLevelID分类显示账户，自动增加JClassID分类
        PSetClassID(oDS1.Tables(0), iMinLevel)
        oDS2 = oDS1.Clone
        oDS2.Merge(oDS1.Tables(0).Select("", "JClassID"))
        oDS1.Clear()
        oDS1.Merge(oDS2.Tables(0).Select("", "JClassID"))

        PAccClassSubSum(oDS1.Tables(0), sFieldsResult)

        '显示每科目期初、期末方向、余额
        If iReportJID = 61751 Then
            '期初方向
            Dim dcColumn1 As New DataColumn("JOpenDCName", GetType(String))
            dcColumn1.Expression = "IIF(JDCOpenAmt is null and LEN(JAccName)>0 ,'平',IIF(LEN(JAccName)=0,'',IIF(JDCID=1,IIF(JDCOpenAmt>0,'借','贷'), IIF(JDCOpenAmt>0,'贷','借'))))"
            oDS1.Tables(0).Columns.Add(dcColumn1)

            '期末方向
            Dim dcColumn2 As New DataColumn("JEndDCName", GetType(String))
            dcColumn2.Expression = "IIF(JDCEndAmt is null and LEN(JAccName)>0 ,'平',IIF(LEN(JAccName)=0,'',IIF(JDCID=1,IIF(JDCEndAmt>0,'借','贷'), IIF(JDCEndAmt>0,'贷','借'))))"
            oDS1.Tables(0).Columns.Add(dcColumn2)

        End If

        Return oDS1

    End Function

    Private Sub PSetClassID(ByVal oDT As DataTable, ByVal iLevel1 As Integer)
        '20081023 只有明细余额表才进行调整
        If iReportJID <> 61751 OrElse iLevel1 <= 1 Then Exit Sub
        Dim oDr As DataRow
        For Each oDr In oDT.Rows
            oDr("JLevelID") -= (iLevel1 - 1)
        Next
    End Sub

    Private Function PGetAccountBalanceGroup() As DataSet
        Dim oDS As DataSet
        Dim oDS1 As DataSet
        Dim oDS2 As DataSet
        Dim sFieldResultTemp As String
        Dim sResult As String
        Dim arrFieldClass() As String
        Dim oDr As DataRow
        Dim sCondition As String
        Dim drArr() As DataRow

        If iReportJID = 61754 AndAlso iJDeptID = 0 Then

            sVSelectCondition = sVSelectCondition.Replace("and JDeptID in (", " and JDeptID in (0,")
            sCondition = sSelectConditionTemp(1).ToString.Replace("and JDeptID in (", " where JDeptID in (0,") & sConditionJAccID
        Else
            sCondition = " where JDeptID in (0," & iJDeptID.ToString & ")" & sConditionJAccID
        End If


        sFieldResultTemp = "JID,JClassID,JClassName,JLevelID=0,JLastLevelID=0,JAccCode,JAccName,JParentID,JDCID,JDCName"
        oDS = objClientData.PSelectByFields("VAccount", sFieldResultTemp, sCondition)

        Dim strAccID As String = ""
        For Each oDR2 As DataRow In oDS.Tables(0).Rows
            strAccID = strAccID & "," & oDR2("JID")
        Next
        If strAccID.Length > 0 Then
            strAccID = strAccID.Substring(1)
        Else
            strAccID = "null"
        End If

        sFields = "JID=JAccID," & _
                    "sum(JDebitAmt) as JDebitAmt," & _
                    "sum(JCreditAmt) as JCreditAmt," & _
                    "sum(JDebitQty) as JDebitQty," & _
                    "sum(JCreditQty)as JCreditQty"


        sSqlText = " select " & sFields & " from " & sVTableName & sVSelectCondition & " and jaccid in (" & strAccID & ") group by JAccID,JDCID"

        oDS1 = objClientData.PRunSelectCmd(sSqlText)
        oDS1.Tables(0).TableName = oDS.Tables(0).TableName
        oDS1.Tables(0).PrimaryKey = New DataColumn() {oDS1.Tables(0).Columns("JID")}

        '3、merge dataset
        oDS.Merge(oDS1)

        sResult = "JDebitAmt,JCreditAmt,JDebitQty,JCreditQty"


        arrFieldClass = New String() {"JDebitAmt", "JCreditAmt", "JDebitQty", "JCreditQty"}

        oDS2 = oDS.Clone
        For Each oDr In oDS.Tables(0).Rows
            PAccountBalance(oDS.Tables(0), oDr("JID"), arrFieldClass, 0, 0)

            drArr = oDS.Tables(0).Select("JID in (" & oTreeRelation.PGetAccIDbyLevel(oDS.Tables(0), oDr("JID"), iMinLevel, iMaxLevel) & ")" & sConditionJNomoney & "", "jclassid,JAccCode")

            oDS2.Merge(drArr)
        Next

        oDS2.Tables(0).PrimaryKey = Nothing
        oDS2.Tables(0).Columns("JID").AllowDBNull = True


        'JLevelID分类显示账户
        oDS = oDS2.Clone
        oDS.Merge(oDS2.Tables(0).Select("", "JClassID"))
        oDS2.Clear()
        oDS2.Merge(oDS.Tables(0).Select("", "JClassID"))

        PAccClassSubSum(oDS2.Tables(0), sResult)


        Return oDS2
    End Function

#End Region

#Region "【部门辅助核算账】"
    ''' <summary>
    ''' 部门辅助核算账
    ''' </summary>
    Private Function PGetAccAuxReport(ByVal iMyReportID As Integer) As DataSet
        Dim oResultDS As DataSet

        Dim sSelectFields As String
        Dim sSelectOrderBy As String
        Dim sSelectFieldsHead As String

        Select Case iReportJID
            Case 61759 '部往来-》往来单位
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAccID,JAccCode,JAccName,JAuxDeptID,JAuxDeptCode,JAuxDeptName"
                sSelectOrderBy = " Order By JDeptCode,JAccCode,JAuxDeptCode"

            Case 61760 '部往来-》往来单位
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAccID,JAccCode,JAccName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAccCode"

            Case 61765, 61767 '部门-》往来单位
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptCode,JAuxDeptName,JAccID,JAccCode,JAccName,JAuxSupClientID,JSupClientCode,JSupClientName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAccCode,JSupClientCode"

            Case 61766, 61768
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptCode,JAuxDeptName,JAuxSupClientID,JSupClientCode,JSupClientName,JAccID,JAccCode,JAccName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JSupClientCode,JAccCode"


            Case 61755 '部员工-》员工
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptCode,JAuxDeptName,JAccID,JAccCode,JAccName,JAuxPersonID,JEmpCode,JEmpName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAccCode,JEmpCode"

            Case 61757
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptCode,JAuxDeptName,JAuxPersonID,JEmpCode,JEmpName,JAccID,JAccCode,JAccName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JEmpCode,JAccCode"
                sVSelectCondition = sVSelectCondition.Replace("JHandleID", "JAuxPersonID")

            Case 61771 '部物料-》物料
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAccID,JAccCode,JAccName,JAux1,JItemCode,JItemName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAccCode,JItemCode"
            Case 61772
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAux1,JItemCode,JItemName,JAccID,JAccCode,JAccName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JItemCode,JAccCode"

            Case 61775, 61777 '部门-》内部往来单位
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAccID,JAccCode,JAccName,JAux2,JAuxInnerCode,JAuxInnerName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAccCode,JAuxInnerCode"

            Case 61776, 61778
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAux2,JAuxInnerCode,JAuxInnerName,JAccID,JAccCode,JAccName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAuxInnerCode,JAccCode"
                sVSelectCondition = sVSelectCondition.Replace("JInnerSupClientID", "JAux2")

            Case 61781
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAccID,JAccCode,JAccName,JAux3,JInComeExpensesCode,JInComeExpensesName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JAccCode,JInComeExpensesCode"
            Case 61780
                sSelectFieldsHead = "JDeptID,JDeptCode,JDeptName,JAuxDeptID,JAuxDeptCode,JAuxDeptName,JAux3,JInComeExpensesCode,JInComeExpensesName,JAccID,JAccCode,JAccName"
                sSelectOrderBy = " Order By JDeptCode,JAuxDeptCode,JInComeExpensesCode,JAccCode"
                sVSelectCondition = sVSelectCondition.Replace("JInExID", "JAux3")

        End Select
        sSelectFields = sSelectFieldsHead & ",JOpenDCName,JOpenQty,(JDCOpenAmt) as JOpenAmt,JDebitQty, JDebitAmt, JCreditQty, JCreditAmt,JEndDCName,JEndQty,(JDCEndAmt) as JEndAmt"
        oResultDS = objClientData.PRunSelectCmd("exec PAccountAccHist @MachineCode='" & Replace(CStr(BasicClientData.iDALPara(2)), "'", "''") & "',@sQueryFields='" & sSelectFields & "',@Con='" & Replace(sVSelectCondition, "'", "''") & "',@GroupByFields='" & sSelectFieldsHead & "',@iReportID=" & iMyReportID & ",@OrderFields='" & sSelectOrderBy & "'")

        Return oResultDS
    End Function

#End Region


End Class
