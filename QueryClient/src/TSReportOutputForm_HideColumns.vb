' Prepares the report grid of a browse form for display: it reads a department parameter flag,
' adds an opening-balance row, and hides grid columns that depend on the report. All three methods
' work on shared form state, chiefly iReportJID, oReportDataSet and thisGrid, plus grouping and
' version settings. PAddOpenRow picks a source for the opening figures by report ID, puts a
' labelled row at index 0 of the first report table, and fills its balance columns from the first
' row of that source. PHideColumnsByReport maps each report ID, and for some reports the grouping
' or version, to a comma-separated list of column names. PHideColumns then applies that list to
' thisGrid and skips any name the grid does not have.
Imports ClientDataManage.BasicClientData
Imports SystemShare.SystemPara
Imports ClientShare.UIDataForm.DataViewHelper
Imports ClientShare.UISupportForm
Imports ClientDataManage
Imports BasicEdit
Imports AccEdit
Imports ClientShare
Imports System.Data.SqlClient

Imports QueryClient.QueryClient
Imports QueryClient.TSReportCondition
Imports SystemShare
Imports C1.Win.C1FlexGrid
Imports Microsoft.Office.Interop
Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    '修改于20091117
    '结束

    ''' <summary>
    ''' 是否有超长单子数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PIsLongFlow() As Boolean
        Dim oDS As New DataSet
        ' Reads the JPara value of department parameter 7007 for the current department iJDeptID.
        oDS = objClientData.PSelectByFields("TDeptPara", " JPara ", " where JDeptID = " & iJDeptID & " and JParaID = 7007 ")
        ' AndAlso keeps Rows(0) from being read when the result is empty. When there is no row, or
        ' the value is zero or negative, no Return runs and the Boolean function yields its
        ' default, False.
        If oDS.Tables(0).Rows.Count > 0 AndAlso oDS.Tables(0).Rows(0).Item("JPara") > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Gets the opening figures from a source that depends on iReportJID, inserts a new first row
    ''' labelled 期初余额 into the report table, and fills that row's quantity, price or balance columns
    ''' from the first row of the fetched data.
    ''' </summary>
    Private Sub PAddOpenRow()

        Dim oRow As DataRow
        Dim oDS As New DataSet

        If iReportJID = 61801 Then '商品统计表
            ' Stock summary: builds the query with POpenAmtSqlText over the stock-account opening
            ' quantity and amount, keyed by goods ID.
            sSqlText = POpenAmtSqlText("StockAcc", "JOpenQty,JOpenAmt", "TGoods", "JGoodsID")
            oDS = objClientData.PRunSelectCmd(sSqlText)
        ElseIf iReportJID = 61601 Or iReportJID = 61602 Or iReportJID = 61519 Or iReportJID = 61521 Then                       '供应商欠款 

            ' Department and supplier/customer conditions start as an empty string and "0". They
            ' are handed to PChangeDeptCon and PChangeSupClientCon before being sent to the
            ' procedure.
            Dim sSupClientIDCon As String, sDeptIDCon As String
            sDeptIDCon = ""
            PChangeDeptCon(sDeptIDCon)
            sSupClientIDCon = "0"
            PChangeSupClientCon(sSupClientIDCon)

            ' Single quotes are doubled so the values stay inside their T-SQL string literals.
            ' Both date parameters receive sJBillDate1. @sFields asks for isnull(sum(JOpenAmt),0),
            ' so the result carries one total and gives 0 instead of NULL when nothing matches.
            sSqlText = " exec CPayCollectAccGather @sMachineCode=" & iDALPara(2) & ",@sDeptID ='" & Replace(sDeptIDCon, "'", "''") & "',@sSupClientID= '" & Replace(sSupClientIDCon, "'", "''") & "',@sReportID='" & iReportJID & "',@sBeginDate='" & CDate(sJBillDate1) & "',@sEndDate='" & CDate(sJBillDate1) & "',@sFields='isnull(sum(JOpenAmt),0) as JOpenAmt',@sSelectCon=''"
            oDS = objClientData.PRunSelectCmd(sSqlText)
        ElseIf iReportJID = 61922 Or iReportJID = 61923 Then
            Dim sMemCardID As String = ""
            Dim oRowTemp As DataSet
            '转换会员卡编码为ID
            oRowTemp = objClientData.PSelect("TMemberCard", " where JEmpCode='" & Replace(sMemberCardCode, "'", "''") & "'")
            ' A missing card becomes "(-66)" and a found card becomes "(" & JID & ")". @CardID
            ' therefore always gets a parenthesised value, never an empty one.
            If oRowTemp Is Nothing OrElse oRowTemp.Tables.Count = 0 OrElse oRowTemp.Tables(0).Rows.Count() = 0 Then
                sMemCardID = "(-66)"
            Else
                sMemCardID = "(" & oRowTemp.Tables(0).Rows(0).Item("JID").ToString() & ")"
            End If

            ' Each period is packed as year*100+month, so month 7 of year Y becomes Y*100+7. This
            ' keeps the begin and end year-months comparable as plain integers.
            sSqlText = "exec CMemberCardAccReport @MachineCode='" & iDALPara(2) & "',@BeginYM='" & CInt(sJYear1) * 100 + CInt(sJMonth1) & "',@EndYM='" & CInt(sJYear2) * 100 + CInt(sJMonth2) & "',@CardID='" & sMemCardID & " '"
            oDS = objClientData.PRunSelectCmd(sSqlText)
        Else

            ' Every other report reads its opening data from the table named in sVOpenTableName,
            ' filtered by sOpenSelectCondition. This includes 61506, 61516, 61705, 61402 and
            ' 61404, which are handled below.
            oDS = objClientData.PSelect(sVOpenTableName, sOpenSelectCondition)
        End If

        oRow = oReportDataSet.Tables(0).NewRow
        ' InsertAt(…, 0) puts the opening row above all detail rows. Every assignment below writes
        ' to Rows(0) and relies on this position.
        oReportDataSet.Tables(0).Rows.InsertAt(oRow, 0)
        ' The label goes into JSummary when that column exists, otherwise into JMemo. If the table
        ' has neither, the row stays unlabelled.
        If oReportDataSet.Tables(0).Columns.Contains("JSummary") Then
            oReportDataSet.Tables(0).Rows(0).Item("JSummary") = "期初余额"
        ElseIf oReportDataSet.Tables(0).Columns.Contains("JMemo") Then
            oReportDataSet.Tables(0).Rows(0).Item("JMemo") = "期初余额"
        End If

        ' Report IDs with no case here keep the inserted row empty apart from its label. For every
        ' handled case, an empty source gives zeros instead of leaving DBNull.
        Select Case iReportJID
            Case 61801  '商品统计表
                If oDS.Tables(0).Rows.Count > 0 Then
                    oReportDataSet.Tables(0).Rows(0).Item("JStockQty") = oDS.Tables(0).Rows(0).Item("JOpenQty")
                    ' Checks for zero quantity so the average price is never divided by zero. For
                    ' example, JOpenAmt 150 with JOpenQty 30 gives JStockPrice 5, while JOpenQty 0
                    ' gives 0.
                    If oDS.Tables(0).Rows(0).Item("JOpenQty") <> 0 Then
                        oReportDataSet.Tables(0).Rows(0).Item("JStockPrice") = oDS.Tables(0).Rows(0).Item("JOpenAmt") / oDS.Tables(0).Rows(0).Item("JOpenQty")
                    Else
                        oReportDataSet.Tables(0).Rows(0).Item("JStockPrice") = 0
                    End If
                    oReportDataSet.Tables(0).Rows(0).Item("JStockAmt") = oDS.Tables(0).Rows(0).Item("JOpenAmt")
                Else

                    oReportDataSet.Tables(0).Rows(0).Item("JStockQty") = 0
                    oReportDataSet.Tables(0).Rows(0).Item("JStockPrice") = 0
                    oReportDataSet.Tables(0).Rows(0).Item("JStockAmt") = 0
                End If
            Case 61506, 61516        '库存超储台帐
                If oDS.Tables(0).Rows.Count > 0 Then
                    ' Uses PGetColSumAmt on the JOpenAmt column of the whole result, not just the
                    ' first row as the other cases do.
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = PGetColSumAmt(oDS.Tables(0), "JOpenAmt", "")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If
            ' The procedure call above already summed JOpenAmt, so the first row holds the full
            ' opening amount.
            Case 61601, 61602, 61519  '供应商欠款 
                If oDS.Tables(0).Rows.Count > 0 Then
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = oDS.Tables(0).Rows(0).Item("JOpenAmt")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If
            Case 61521     '客户欠款
                If oDS.Tables(0).Rows.Count > 0 Then
                    ' The customer-debt balance takes the negated total. An opening amount of 200
                    ' is shown as a JBalanceAmt of -200.
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = -PGetColSumAmt(oDS.Tables(0), "JOpenAmt", "")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If
            Case 61705     '员工支付
                If oDS.Tables(0).Rows.Count > 0 Then
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = oDS.Tables(0).Rows(0).Item("JOpenAmt")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If
            Case 61402, 61404  '公司账户台帐
                If oDS.Tables(0).Rows.Count > 0 Then
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = oDS.Tables(0).Rows(0).Item("JOpenAmt")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If

            Case 61922     '会员卡异动报表
                If oDS.Tables(0).Rows.Count > 0 Then
                    ' The member-card movement report uses the opening fill amount as its starting
                    ' balance.
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = oDS.Tables(0).Rows(0).Item("JOpenFillAmt")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If
            Case 61923     '会员卡数量异动报表
                If oDS.Tables(0).Rows.Count > 0 Then
                    ' The card quantity report puts the opening quantity into JBalanceAmt, so the
                    ' balance column holds a count for this report.
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = oDS.Tables(0).Rows(0).Item("JOpenQty")
                Else
                    oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") = 0
                End If
        End Select

    End Sub

    ''' <summary>
    ''' 根据报表隐藏列
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PHideColumnsByReport()
        ' Report IDs not listed leave every column visible. Several cases also depend on iVerID,
        ' iTradeVer, iReportFormatID, iStockCostMethod, sGroupByID or sGroupByName, so those
        ' values must be set before this runs.
        Select Case iReportJID
            Case 61844, 61845   '期初库存表
                ' Version 60 keeps the auxiliary attribute name columns visible; other versions
                ' hide them as well.
                If SystemPara.iVerID = 60 Then
                    PHideColumns("JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2")
                Else
                    PHideColumns("JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2,JAuxAttName1,JAuxAttName2")
                End If
            Case 61835   '进销存调拨汇总
                PHideColumns("JDeptID,JSecondDeptID,JGoodsID")
            Case 61530
                PHideColumns("JID")
            Case 62001 '不入账流水账
                PHideColumns("JInExID")
            Case 61104, 61208, 61214, 61312, 61402, 61404, 61501, 61502, 61506, 61516, 61519, 61521, 61524, 61525, 61601, 61602, 61703, 61704, 61705, 61707, 61801, 61811, 61812, 61815, 61816, 61818, 61826
                PHideColumns("JID,JBillType,JDeptID")
            Case 61301, 61302, 61303, 61304, 61307, 61308, 61309, 61311, 61314, 61783  '2008-12-27库存物品表
                ' Format 2 also hides the second attribute name and the grid, check, carry-out and
                ' balance quantity columns.
                If iReportFormatID = 2 Then
                    PHideColumns("JID,JBillType,JUseAuxID,JGoodsID,JGoodsStockID,JAuxAttName2,JGridQty,JChkrQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt") '隐藏列
                Else
                    PHideColumns("JID,JBillType,JUseAuxID,JGoodsID,JGoodsStockID") '隐藏列
                End If
            Case 61503, 61504, 61511, 61512
                ' Grouping by bill date keeps JID visible and hides only JDeptID. Any other
                ' grouping hides both.
                If sGroupByName <> "rdbJBillDate" Then
                    PHideColumns("JID,JDeptID")
                ElseIf sGroupByName = "rdbJBillDate" Then
                    PHideColumns("JDeptID")
                End If
            Case 61911
                PHideColumns("JBillDate2")
            Case 61305, 61306
                PHideColumns("JID")
            Case 61922, 61923
                If bShowBanlce Then
                    PHideColumns("JBalanceAmt")
                End If
            Case 61204, 61211, 61220, 61221, 61227
                ' sGroupByID is used directly as a column name. Supplier grouping also hides
                ' JSupplyType.
                If sGroupByID = "JSupplierID" Then
                    PHideColumns(sGroupByID & ",JSupplyType")
                Else
                    PHideColumns(sGroupByID)
                End If
            Case 61315, 62301
                ' The current group-by column is added at the end of the fixed list.
                PHideColumns("JGoodsID,JSupplierID,JSupplyType,JSupClientID,JStockID,JDeptID,JID,JAuxAttID1,JAuxAttCode1," & sGroupByID)
                ' Trade version 6 grouped by JSupClientJGoodsID or JSeasonID also hides JSeasonID.
                If iTradeVer = 6 And (sGroupByID = "JSupClientJGoodsID" Or sGroupByID = "JSeasonID") Then
                    PHideColumns("JSeasonID")
                End If
            Case 61522, 61803, 61809, 61810, 61813, 61814, 61817, 61825, 61907
                PHideColumns("JGoodsID,JDeptID,JStockID,JSupClientID")
            Case 61804
                If iTradeVer = 1 And SystemPara.iVerID <> 110 Then
                    PHideColumns("JGoodsID,JDeptID,JStockID,JCurInQty_ConsIn,JCurInQty_2,JCurOutQty_Sale,JCurOutQty_LoanOut,JCurOutQty_5")
                Else
                    PHideColumns("JGoodsID,JDeptID,JStockID")
                End If
            Case 61323, 61324
                PHideColumns("JGoodsID,JID,JBillType")
            Case 61509, 61609, 61839
                PHideColumns("JDeptID")
            Case 61507, 61508, 61510, 61517, 61518, 61520
                PHideColumns("JSupClientID,JDeptID")
            Case 61930, 61931
                PHideColumns("JMemCardID,JGoodsID,JInputrID,JCardClassID,JDeptID")
            Case 61782
                PHideColumns("JID,JHandleID,JDeptID,JSupClientID,JBillType")
            Case 61415, 61416 ' 2009-11-07日 库存成本表
                PHideColumns("JHandleID,JGoodsID,JClassID,JBrandID,JDeptID,JPercentType,JSetType")
            Case 61105, 61205, 61206, 61212, 61213, 61802, 61806, 61836
                ' Reports 61206 and 61212 grouped by JBillDate keep the group column visible.
                ' Every other report in this case hides it.
                If (iReportJID = 61206 Or iReportJID = 61212) And (sGroupByID = "JBillDate") Then
                    'Do Nothing
                Else
                    PHideColumns(sGroupByID)
                End If
            Case 61505, 61515
                PHideColumns("JID,JBillType,JClrID,JClrBillType")
            Case 61805, 61823
                ' Both the JStockID and JDeptAndSizeID branches hide the same three columns. Every
                ' other combination hides the full set of auxiliary class and attribute columns.
                If iTradeVer = 6 And iStockCostMethod = 0 And sGroupByID = "JStockID" Then
                    PHideColumns("JGoodsID,JAuxAttID1,JAuxAttCode1")
                ElseIf iTradeVer = 6 And iStockCostMethod = 0 And sGroupByID = "JDeptAndSizeID" Then
                    PHideColumns("JGoodsID,JAuxAttID1,JAuxAttCode1")
                Else
                    PHideColumns("JGoodsID,JAuxClassID1,JAuxClassID2,JUseAuxID,JAuxAttID1,JAuxAttCode1,JAuxAttCode2,JAuxAttID2")
                End If
            Case 61103, 61228
                ' Trade version 6 grouped by goods hides only the goods and first-attribute
                ' columns. Version 6 grouped by supplier-goods or season hides goods, supplier and
                ' season.
                If iTradeVer = 6 And sGroupByID = "JGoodsID" Then
                    PHideColumns("JGoodsID,JAuxAttID1,JAuxAttCode1")
                ElseIf iTradeVer = 6 And (sGroupByID = "JSupClientJGoodsID" Or sGroupByID = "JSeasonID") Then
                    PHideColumns("JGoodsID,JSupClientID,JSeasonID")
                Else
                    PHideColumns(sGroupByID)
                End If
            Case 61225
                PHideColumns("JGoodsID,JYear,JMonth,JRowCount,JGridPrice")
            Case 61226
                PHideColumns("JDeptID,JSupClientID,JYear,JMonth")
            Case 61326
                If iTradeVer = 6 And sGroupByID = "JGoodsID" Then
                    PHideColumns("JGoodsID,JAuxAttID1,JAuxAttCode1")
                ElseIf sGroupByID = "JSupplierID" Then
                    PHideColumns("JSupplyType")
                ElseIf sGroupByID = "JClassID" Then
                    PHideColumns("JClassID")
                ElseIf sGroupByID = "JSupClientID" Then
                    PHideColumns("JSupClientID")
                End If
                ' Runs after the grouping branch, so the price, tax, amount and discount columns
                ' are hidden for every grouping of 61326.
                PHideColumns("JGridPrice,JNoTaxAmt,JTaxAmt,JGridAmt,JDiscAmt")
            Case 61902
                If iTradeVer = 6 And sGroupByID = "JGoodsID" Then
                    PHideColumns("JGoodsID,JAuxAttID1,JAuxAttCode1")
                ElseIf sGroupByID = "JSupplierID" Then
                    PHideColumns("JSupplyType")
                ElseIf sGroupByID = "JClassID" Then
                    PHideColumns("JClassID")
                ElseIf sGroupByID = "JSupClientID" Then
                    PHideColumns("JSupClientID")
                End If
            Case 61903    '按品牌汇总差价分析表,2008-12-17;
                ' Grouping by day or by month leaves every column visible. An unlisted grouping
                ' hides its own column.
                If sGroupByID = "JGoodsID" Then
                    PHideColumns("JGoodsID")
                ElseIf sGroupByID = "JSupplierID" Then
                    PHideColumns("JSupplierID,JSupplyType")
                ElseIf sGroupByID = "rdbJBillDate" Then
                    'Do Nothing
                ElseIf sGroupByID = "rdbJMonth" Then
                    'Do Nothing
                Else
                    PHideColumns(sGroupByID)
                End If
            Case 61229
                PHideColumns("JDeptID")
            Case 61701, 61702
                ' Compares sGroupByName, not sGroupByID, so bill-date grouping keeps the group
                ' column visible.
                If sGroupByName <> "rdbJBillDate" Then
                    PHideColumns(sGroupByID)
                End If
            Case 61706
                PHideColumns("JDeptID,JDeptCode")
            Case 61210
                If iStockCostMethod = 1 Then
                    PHideColumns("JID,JBillType,JStockID,JGoodsID,JPurchSaleMethod,JCostAmt,JDeptID")
                Else
                    PHideColumns("JID,JBillType,JDeptID")
                End If
            Case 61837
                PHideColumns("JID,JGoodsID")
            Case 61401, 61403
                PHideColumns("JDeptID,JAccID")
            Case 61990
                PHideColumns("JDebSerialNumber,JDebReportID,JCreSerialNumber,JCreReportID")
            Case 61819
                PHideColumns("JGoodsID,JAuxClassID1,JAuxClassID2,JUseAuxID")
            Case 61910
                PHideColumns("JHandleCode")
            Case 61708
                PHideColumns("JBankID,JBankType")
            Case 61523
                PHideColumns("JID,JBillType,JClrID,JClrBillType")
            Case 61207, 61216, 61905, 61906, 61915
                ' PGetLikeColName is given the pattern "*ID". PHideColumns splits its result on
                ' commas, so several names must come back as a comma-separated list.
                sTempColName = oRowColumn.PGetLikeColName(oReportDataSet, "*ID")
                PHideColumns(sTempColName)
            Case 61209, 61215
                If iStockCostMethod = 1 Then
                    PHideColumns("JID,JBillType,JStockID,JGoodsID,JPurchSaleMethod,JDeptID")
                Else
                    PHideColumns("JID,JBillType,JGoodsID,JDeptID")
                End If
            Case 62000
                ' Removes the primary key from the report table before its key and serial number
                ' columns are hidden.
                oReportDataSet.Tables(0).PrimaryKey = Nothing
                PHideColumns("JID,JReportID,JSerialNumber")
            Case 61219
                If sGroupByID = "JSupplierID" Then
                    PHideColumns(sGroupByID & ",JDeptID,JSupplyType")
                ElseIf sGroupByID = "JDeptID" Then
                    PHideColumns(sGroupByID)
                Else
                    PHideColumns(sGroupByID & ",JDeptID")
                End If
            Case 61821
                PHideColumns("JDeptID,JStockID,JGoodsID")
            Case 61822
                PHideColumns("JYear,JMonth,JStockID,JGoodsID")
            Case 61755, 61757, 61759, 61760, 61765, 61766, 61767, 61768, 61771, 61772, 61775, 61776, 61777, 61778, 61780, 61781
                ' The second call hides JDCName in addition to the long fixed list.
                PHideColumns("JAux1,JAux2,JAux3,JAux4,JAux5,JAccID,JAuxDeptID,JAuxSupClientID,JAuxPersonID,JID,JOpenQty,JOpenDebitAmt,JOpenCreditAmt,JDebitQty,JCreditQty,JEndQty,JEndDebitAmt,JEndCreditAmt,JDeptID,JDCID")
                PHideColumns("JDCName")
            Case 61918
                PHideColumns("JInputrID,JID,JGoodsID")
            Case 61751
                PHideColumns("JID,JLevelID,JLastLevelID,JParentID,JClassID,JClassName,JDCID,JDCName,JQtyMarkID")
            Case 61754
                PHideColumns("JID,JLevelID,JLastLevelID,JParentID,JClassID,JClassName,JDCID,JQtyMarkID")
            Case 61222
                PHideColumns("JDeptID,JSupClientID,JGoodsID")
            Case 61313
                PHideColumns("JID,JBillType,JSupClientID,JGoodsID")
            Case 61752
                PHideColumns("JYear,JDCID,JDCName,JQtyMarkID,JBillCode,JAccID,JParentID")
            Case 61753, 61763, 61764
                PHideColumns("JID,JYear,JDCID,JDCName,JAccID,JQtyMarkID,JDCEndQty,JAccCode,JAccName")
            Case 61917
                PHideColumns("JPosOperatorID,JSettlementID")
            Case 61230
                PHideColumns("JClassID,JGoodsID,JSupClientID")
            Case 61316
                PHideColumns("JF_PosSettleID,JC_PosSettleID,JG_PosSettleID,JS_PosSettleID")
            Case 61317
                PHideColumns("JHandleID,JCustomID,JGoodsID")
            Case 61318
                PHideColumns("JCardType,JCardID,JDeptID")
            Case 61319
                PHideColumns("JMaxClassID,JGoodsID,JClassID")
            Case 61320
                PHideColumns("JGoodsID,JClassID2,JClassID3")
            Case 61321
                PHideColumns("JGoodsID,JClassID,JMaxClassID")
            Case 61322
                PHideColumns("JID,JGridID,JDeptID,JCardID,JCustomID,JClassID,JMaxClassID,JHandleID,JGoodsID")
            Case 61325
                PHideColumns("JGoodsID,JSupClientID,JSeasonID")
            Case 61919
                PHideColumns("JID,JBillType,JDeptID,JSecondDeptID,JInOutType,JOutMethod,JCardID,JHandleID,JInputrID,JChkrID,JChkrDate,JUseID")
            Case 61327
                PHideColumns("JID,JReturnType,JDeptID,JSupClientID,JBillType,JGoodsID,JBeginDate,JEndDate")
            Case 61982 '消费次数
                ' JConsumeCount stays visible only when the last character of iUserRegCode is "6".
                If Strings.Right(AboutSoftWare.iUserRegCode, 1) <> "6" Then
                    PHideColumns("JConsumeCount")
                End If
            Case 61925
                PHideColumns("JMemberCardID,JCardClassID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JYearFillAmt,JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes,JConsumeCount")
            Case 61909 '条码明细表--20130717
                ' Outside trade version 6, the two auxiliary attribute name columns are hidden as
                ' well. Version 6 keeps them visible.
                If iTradeVer <> 6 Then
                    PHideColumns("JGoodsID,JBarCode,JAuxAttName1,JauxattName2,JUnit,JQty,JUseAuxID,JAuxAttID1,JAuxStockText,JAuxAttCode1,JAuxAttID2,JAuxAttCode2,JAuxStockTxt,JPrice,JAmt,JPointSalePrice,JPointSaleAmt,JStockQty2,JStockAmt2,JStockQty1,JStockAmt1")
                Else
                    PHideColumns("JGoodsID,JBarCode,JUnit,JQty,JUseAuxID,JAuxAttID1,JAuxStockText,JAuxAttCode1,JAuxAttID2,JAuxAttCode2,JAuxStockTxt,JPrice,JAmt,JPointSalePrice,JPointSaleAmt,JStockQty2,JStockAmt2,JStockQty1,JStockAmt1")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' 隐藏列
    ''' </summary>
    ''' <param name="sFieldNames"></param>
    ''' <remarks></remarks>
    Private Sub PHideColumns(ByVal sFieldNames As String)
        ' Only hides columns; nothing here makes a column visible again, and hiding an already
        ' hidden or repeated name changes nothing.
        Dim sArr() As String, sFieldName As String

        ' Split does not trim, so names must be given without spaces around the commas, or they
        ' will not match any grid column.
        sArr = Split(sFieldNames, ",")
        For Each sFieldName In sArr
            ' The Contains check skips names the grid lacks. A list built for many reports can
            ' therefore include columns that a given report does not return, without raising an
            ' error.
            If thisGrid.Cols.Contains(sFieldName) Then thisGrid.Cols(sFieldName).Visible = False
        Next
    End Sub

End Class
