Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports SystemShare
Partial Public Class QueryData
    Inherits TransBasic
    Implements SystemShare.IQueryData
    ''' <summary>
    ''' Holds the SELECT column list built by each report method. It is an instance field, so every
    ''' call overwrites the value left by the previous call on the same object.
    ''' </summary>
    Private sFields As String
    ''' <summary>
    ''' Holds the ORDER BY clause used by the report methods. Each of them sets it to bill-date
    ''' order before querying.
    ''' </summary>
    Private sOrderFields As String
    ''' <summary>
    ''' Holds the filter passed to PSaleBillGoodsCost and PPosBillGoodsCost. It is assembled from
    ''' the department, class and goods arguments of the report methods.
    ''' </summary>
    Private sCon As String
    ''' <summary>
    ''' Holds the comma-separated key columns passed to PGroupByDataTable2. It comes from the
    ''' group-by ID with its last two characters dropped and Code, ID and Name suffixes added.
    ''' </summary>
    Private sGroupByFields As String

    ''' <summary>
    ''' Builds a sale summary grouped by the column named in sGroupByID. It reads detail sale rows,
    ''' fills cost and gross-profit columns, strips per-bill columns, then sums quantities and
    ''' amounts per group. iTradeVer picks the data source, and the year-month bounds are passed as
    ''' text to the stored procedure and the cost routine. Any failure inside the Try sets the
    ''' result to Nothing before the optional compression.
    ''' </summary>
    Public Function PSaleCountReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, _
                                          ByVal sSelectCon As String, ByVal sMaxDeptCon As String, _
                                          ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
                                          ByVal sGroupByID As String, ByVal iTradeVer As Integer, _
                                          ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleCountReport
        ' Passed as @iGroupID to CSaleStatus. It is 1 only when grouping by goods and 0 otherwise.
        Dim iGroupType As Integer = 0
        Dim sSQL As String
        sVTableName = "VSaleStatus"
        ' Drops the last two characters, normally "ID": "JSupplierID" becomes "JSupplier", later
        ' expanded to "JSupplierCode,JSupplierID,JSupplierName,JSupplyType". An ID shorter than
        ' two characters gives Mid a negative length, which throws here, outside the Try.
        sGroupByFields = Mid(sGroupByID, 1, Len(sGroupByID) - 2)
        Dim myData As DataSet
        Dim ex As Exception
        ' Each branch selects the same bill and amount columns plus the group's own code, ID and
        ' name columns. JCostAmt, JGPAmt and JSingleGPPercent start at zero through the SQL Server
        ' alias = expression form, and PSaleBillGoodsCost later fills JCostAmt and JGPAmt.
        If sGroupByID = "JGoodsID" Then
            ' Model and unit are added to the key list alongside the goods code, ID and name.
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JModel,JUnit"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,JSaleQty,JAuxStockText='''',JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
            iGroupType = 1
        ElseIf sGroupByID = "JSupplierID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JSupplyType"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JSupplierCode,JSupplierID,JSupplierName,JSupplyType,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "

        ElseIf sGroupByID = "JSupClientID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            ' In this branch JSupClientID arrives through sGroupByFields, so it is not repeated
            ' near the end of the list as in the other branches.
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID," + sGroupByFields + _
                ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0 ,JByRefBillID,JInOutMethodID,JByRefGridID "
        ElseIf sGroupByID = "JStockID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            ' JStockID is left out of the fixed part of the list because sGroupByFields already
            ' supplies JStockCode, JStockID and JStockName.
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JGridID,JGoodsID," + sGroupByFields + _
                ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
        Else
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID," + sGroupByFields + _
                ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
        End If

        sOrderFields = " order by JBillDate "
        Try
            ' Trade versions 1, 4, 5, 7 and 8 read through the CSaleStatus stored procedure.
            ' Version 6 and any other value select directly from VSaleStatus.
            Select Case iTradeVer
                Case 1, 4, 5, 7, 8
                    Dim sMaxDeptID As String
                    sMaxDeptID = ""
                    ' Extracts the department value for @sDeptID. IndexOf is zero-based and Mid is
                    ' one-based, so adding 2 starts just past the "=": in "JDeptID = 5" the "=" is
                    ' at index 8, Mid starts at position 10 giving " 5", and Trim leaves "5". If
                    ' neither form matches, sMaxDeptID stays empty.
                    If sMaxDeptCon.Contains("=") Then
                        sMaxDeptID = Trim(Mid(sMaxDeptCon, sMaxDeptCon.IndexOf("=") + 2))
                    ElseIf sMaxDeptCon.Contains("(") And sMaxDeptCon.Contains(")") Then
                        ' For an "in (...)" condition, the text between the parentheses is taken.
                        ' In "JDeptID in (5,6)" the "(" is at index 11 and ")" at 15, so Mid(…,
                        ' 13, 3) returns "5,6".
                        sMaxDeptID = Trim(Mid(sMaxDeptCon, sMaxDeptCon.IndexOf("(") + 2, _
                                              sMaxDeptCon.IndexOfAny(")") - sMaxDeptCon.IndexOf("(") - 1))
                    End If
                    ' Quotes are doubled because the field list, filter and department value are
                    ' embedded in single-quoted T-SQL string literals inside the exec statement.
                    sFields = sFields.Replace("'", "''")
                    ' The goods ID and year-month bounds are sent as strings and @iCostMethod is
                    ' fixed at 0. sOrderFields is embedded as is, since it holds no quotes.
                    sSQL = " exec CSaleStatus @iGroupID=" + CStr(iGroupType) + ",@sFields='" + sFields + _
                            "',@sCon ='" + Replace(sSelectCon, "'", "''") + "',@sOrderCon ='" + sOrderFields + _
                            "',@iCostMethod=0,@sDeptID='" + Replace(sMaxDeptID, "'", "''") + "',@sGoodsID='" + iGoodsID.ToString + _
                            "',@sBeginYM='" + CStr(iFirstYM) + "',@sEndYM='" + CStr(iLastYM) + "'"
                    myData = PRunSelectCmd(sSQL, iDALPara, False)
                Case 6
                    ' The direct-select paths remove JMultiUnit from the column list before
                    ' querying VSaleStatus.
                    sFields = Replace(sFields, "JMultiUnit,", "")
                    sFields = Replace(sFields, "JAuxStockText='',", "")
                    myData = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)
                Case Else
                    sFields = Replace(sFields, "JMultiUnit,", "")
                    myData = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)
            End Select

            ' The cost filter combines the department condition, the class condition and, when a
            ' goods ID is non-zero, an extra "and JGoodsID = n" clause.
            If sMaxDeptCon <> "" Then sCon = sMaxDeptCon
            If sMaxClassCon <> "" Then sCon = sCon & Replace(sMaxClassCon, "JClassID", "JClassID")
            If iGoodsID <> 0 Then sCon = sCon + " and JGoodsID = " + iGoodsID.ToString
            ' Fills the zero JCostAmt and JGPAmt columns of the detail table for the same
            ' year-month range. This runs while the bill-level columns are still present in the
            ' rows.
            PSaleBillGoodsCost(myData.Tables(0), "JCostAmt", "JGPAmt", CStr(iFirstYM), CStr(iLastYM), sCon, iDALPara)
            ' Operates on the whole DataSet after costs are filled, with JSaleAmt as the amount
            ' column and JCostAmt as the cost column.
            PSetContractDescAmt(myData, True, "JSaleAmt", "JCostAmt")
            ' Removes per-bill columns so that only group keys and measures reach the grouping
            ' step. Columns.Remove throws when a column is missing, and the Catch turns that into
            ' a Nothing result.
            myData.Tables(0).Columns.Remove("JID")
            myData.Tables(0).Columns.Remove("JBillDate")
            myData.Tables(0).Columns.Remove("JBillCode")
            myData.Tables(0).Columns.Remove("JBillType")
            myData.Tables(0).Columns.Remove("JPurchSaleMethod")
            ' The grouping column itself is kept: JStockID when grouping by stock, and JGoodsID
            ' when grouping by goods.
            If sGroupByID <> "JStockID" Then myData.Tables(0).Columns.Remove("JStockID")
            myData.Tables(0).Columns.Remove("JGridID")
            If sGroupByID <> "JGoodsID" Then myData.Tables(0).Columns.Remove("JGoodsID")
            ' The Contains check lets a result without JSupClientID pass this step without
            ' throwing.
            If sGroupByID <> "JSupClientID" Then
                If myData.Tables(0).Columns.Contains("JSupClientID") Then myData.Tables(0).Columns.Remove("JSupClientID")
            End If
            myData.Tables(0).Columns.Remove("JByRefBillID")
            myData.Tables(0).Columns.Remove("JInOutMethodID")
            myData.Tables(0).Columns.Remove("JByRefGridID")
            ' Marks every row Unchanged, committing the cost values written above, before the
            ' table is grouped.
            myData.Tables(0).AcceptChanges()
            ' Groups on sGroupByFields, sums the six listed measure columns per key combination,
            ' and replaces myData with the grouped result.
            myData = oSysRowColumn.PGroupByDataTable2(myData.Tables(0), sGroupByFields, _
                                        "JSaleQty,JSaleAmt,JTaxAmt,JGridAmt,JCostAmt,JGPAmt")
        Catch ex
            myData = Nothing
        End Try
        ' Compression is the default; passing False returns the DataSet as built, or Nothing after
        ' a failure.
        If bCompress Then
            Return PCompressDataSet(myData)
        Else
            Return myData
        End If
    End Function

    ''' <summary>
    ''' Builds a point-of-sale summary in the same sequence from VPosBillListQueue. It takes date
    ''' text bounds instead of year-month integers, and also supports grouping by day or by month.
    ''' </summary>
    Public Function PPosCountReport(ByVal sJBillDate1 As String, ByVal sJBillDate2 As String, _
                                         ByVal sSelectCon As String, ByVal sMaxDeptCon As String, _
                                         ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
                                         ByVal sGroupByID As String, _
                                         ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PPosCountReport
        Dim i As Integer = CDate(sJBillDate1).Year * 100 + CDate(sJBillDate1).Month
        Dim j As Integer = CDate(sJBillDate2).Year * 100 + CDate(sJBillDate2).Month
        ' The derived table sums quantity, price, amount, discount, untaxed and tax columns over
        ' rows that agree on every other listed column, so repeated detail lines collapse into
        ' one. It carries no JBillType, JPurchSaleMethod or JGridID column.
        sVTableName = "(select JID, JBillDate, JBillCode, JDeptID, JDeptCode, " & _
                " JDeptName, JStockID, JStockCode, JStockName, JMachineID, JClassID, JClassCode, JClassName, JGoodsID, JGoodsCode, JGoodsName, " & _
                " JModel, JUnit, JSeasonID, JBrandID, JSex, JPlace, JAuxAttID1, JAuxAttID2, " & _
                " JPointSalePrice, sum(JGridQty) as JGridQty, sum(JGridPrice) as JGridPrice, " & _
                " sum(JGridAmt) as JGridAmt,sum(JPosDescAmt) as JPosDescAmt,sum(JNoTaxAmt) as JNoTaxAmt,sum(JTaxAmt) as JTaxAmt, JInputrID, JUserCode, " & _
                " JUserName, JCustomID, JCustomCode, JCustomName, JHandleID, JHandleCode, JHandleName, JCostPrice, JCostAmt, JGPAmt, JSingleGPPercent, JSupplierID, " & _
                " JSupplyType, JSupplierCode, JSupplierName, JWithdrawID,JSupClientID,JSupClientCode,JSupClientName from VPosBillListQueue " & _
                " group by JID, JBillDate, JBillCode, JDeptID, JDeptCode, JDeptName, JStockID, JStockCode, JStockName, JMachineID, " & _
                " JClassID, JClassCode, JClassName, JGoodsID, JGoodsCode, JGoodsName, " & _
                " JModel, JUnit, JSeasonID, JBrandID, JSex, JPlace, JAuxAttID1, JAuxAttID2, " & _
                "JPointSalePrice, JInputrID, JUserCode, JUserName, JCustomID, JCustomCode, JCustomName, JHandleID, JHandleCode, JHandleName, JCostPrice, " & _
                "JCostAmt, JGPAmt, JSingleGPPercent, JSupplierID, JSupplyType, JSupplierCode, JSupplierName, JWithdrawID,JSupClientID,JSupClientCode,JSupClientName" & _
                ") as VPosBillListQueue "

        sGroupByFields = Mid(sGroupByID, 1, Len(sGroupByID) - 2)
        Dim myData As DataSet
        Dim ex As Exception
        If sGroupByID = "JGoodsID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JModel,JUnit"
            ' JBillType=1207, JPurchSaleMethod=0 and JGridID=0 add constant columns that the
            ' derived table lacks. They are removed again before grouping.
            sFields = " JID,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JStockID,JGridID=0,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID "
        ElseIf sGroupByID = "JSupplierID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JSupplyType"
            sFields = " JID,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JStockID,JGridID=0,JGoodsID,JSupplierID,JSupplierName,JSupplyType,JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID "
        ElseIf sGroupByID = "JStockID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JGridID=0,JGoodsID," + sGroupByFields + _
                ",JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID "

            'ByMonthByDay
        ElseIf sGroupByID = "rdbJBillDate" Then
            ' Day grouping ignores the name-derived key: style 102 renders the date as yyyy.mm.dd
            ' inside char(12), padded with trailing spaces.
            sGroupByFields = "JYearDay"
            sFields = " JID,CONVERT(char(12), JBillDate, 102) as JYearDay,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JStockID,JGridID=0,JGoodsID,JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID"
        ElseIf sGroupByID = "rdbJMonth" Then
            sGroupByFields = "JYearMonth"
            ' LEN ignores trailing spaces, so it gives 10 for yyyy.mm.dd. SUBSTRING then keeps the
            ' first 7 characters, yyyy.mm, as the month key.
            sFields = " JID,SUBSTRING(CONVERT(char(12), JBillDate, 102),1,LEN(CONVERT(char(12), jbilldate, 102))-3) as JYearMonth,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JStockID,JGridID=0,JGoodsID,JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID "
        ElseIf sGroupByID = "JSupClientID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            ' As in the sale report, JSupClientID comes only from sGroupByFields in this branch.
            sFields = " JID,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JStockID,JGridID=0,JGoodsID," + sGroupByFields + _
                ",JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0 "
        Else
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType=1207,JPurchSaleMethod=0,JStockID,JGridID=0,JGoodsID," + sGroupByFields + _
                ",JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID "
        End If

        sOrderFields = " order by JBillDate "
        Try
            ' Every grouping reads directly through PSelectByOrderFields; there is no
            ' trade-version branch here.
            myData = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)

            If sMaxDeptCon <> "" Then sCon = sMaxDeptCon
            If sMaxClassCon <> "" Then sCon = sCon & Replace(sMaxClassCon, "JClassID", "JClassID")
            If iGoodsID <> 0 Then sCon = sCon + " and JGoodsID = " + iGoodsID.ToString
            ' The cost routine receives the original date strings rather than year-month values.
            PPosBillGoodsCost(myData.Tables(0), "JCostAmt", "JGPAmt", sJBillDate1, sJBillDate2, sCon, iDALPara)
            ' The untaxed amount, not the gross amount, is paired with cost here.
            PSetContractDescAmt(myData, True, "JNoTaxAmt", "JCostAmt")
            myData.Tables(0).Columns.Remove("JID")
            myData.Tables(0).Columns.Remove("JBillDate")
            myData.Tables(0).Columns.Remove("JBillCode")
            myData.Tables(0).Columns.Remove("JBillType")
            myData.Tables(0).Columns.Remove("JPurchSaleMethod")
            If sGroupByID <> "JStockID" Then myData.Tables(0).Columns.Remove("JStockID")
            myData.Tables(0).Columns.Remove("JGridID")
            If sGroupByID <> "JGoodsID" Then myData.Tables(0).Columns.Remove("JGoodsID")
            If sGroupByID <> "JSupClientID" Then
                If myData.Tables(0).Columns.Contains("JSupClientID") Then myData.Tables(0).Columns.Remove("JSupClientID")
            End If
            ' No JByRefBillID, JInOutMethodID or JByRefGridID columns are selected in this report,
            ' so none are removed before committing rows.
            myData.Tables(0).AcceptChanges()
            ' Sums seven measures per key, including the point-of-sale discount column
            ' JPosDescAmt.
            myData = oSysRowColumn.PGroupByDataTable2(myData.Tables(0), sGroupByFields, _
                                        "JGridQty,JNoTaxAmt,JTaxAmt,JGridAmt,JPosDescAmt,JCostAmt,JGPAmt")
        Catch ex
            myData = Nothing
        End Try
        If bCompress Then
            Return PCompressDataSet(myData)
        Else
            Return myData
        End If
    End Function


    ''' <summary>
    ''' Follows the same flow as PSaleCountReport but takes no trade-version argument. It always
    ''' selects straight from VSaleStatus, and its field lists omit JMultiUnit and JAuxStockText.
    ''' </summary>
    Public Function PSaleCountReportByTax(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, _
                                          ByVal sSelectCon As String, ByVal sMaxDeptCon As String, _
                                          ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
                                          ByVal sGroupByID As String, _
                                          ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleCountReportByTax
        sVTableName = "VSaleStatus"
        ' The key list is derived the same way as in the other reports, so the same two-character
        ' minimum applies to sGroupByID.
        sGroupByFields = Mid(sGroupByID, 1, Len(sGroupByID) - 2)
        Dim myData As DataSet
        Dim ex As Exception
        If sGroupByID = "JGoodsID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JModel,JUnit"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID,JByRefBillID,JInOutMethodID,JByRefGridID "
        ElseIf sGroupByID = "JSupplierID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JSupplyType"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JSupplierCode,JSupplierID,JSupplierName,JSupplyType,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID,JByRefBillID,JInOutMethodID,JByRefGridID "

        ElseIf sGroupByID = "JSupClientID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            ' As in the other reports, JSupClientID enters only through sGroupByFields in this
            ' branch.
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID," + sGroupByFields + _
                ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0 ,JByRefBillID,JInOutMethodID,JByRefGridID "
        ElseIf sGroupByID = "JStockID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JGridID,JGoodsID," + sGroupByFields + _
                ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
        Else
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID," + sGroupByFields + _
                ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
        End If

        sOrderFields = " order by JBillDate "
        Try
            ' Only one data source is used, so no department value is extracted and no stored
            ' procedure is built.
            myData = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)

            If sMaxDeptCon <> "" Then sCon = sMaxDeptCon
            If sMaxClassCon <> "" Then sCon = sCon & Replace(sMaxClassCon, "JClassID", "JClassID")
            If iGoodsID <> 0 Then sCon = sCon + " and JGoodsID = " + iGoodsID.ToString
            ' Costs use the year-month bounds as text, matching the plain sale report.
            PSaleBillGoodsCost(myData.Tables(0), "JCostAmt", "JGPAmt", CStr(iFirstYM), CStr(iLastYM), sCon, iDALPara)
            PSetContractDescAmt(myData, True, "JSaleAmt", "JCostAmt")
            myData.Tables(0).Columns.Remove("JID")
            myData.Tables(0).Columns.Remove("JBillDate")
            myData.Tables(0).Columns.Remove("JBillCode")
            myData.Tables(0).Columns.Remove("JBillType")
            myData.Tables(0).Columns.Remove("JPurchSaleMethod")
            ' The stock and goods IDs are kept only when they are the grouping column.
            If sGroupByID <> "JStockID" Then myData.Tables(0).Columns.Remove("JStockID")
            myData.Tables(0).Columns.Remove("JGridID")
            If sGroupByID <> "JGoodsID" Then myData.Tables(0).Columns.Remove("JGoodsID")
            If sGroupByID <> "JSupClientID" Then
                If myData.Tables(0).Columns.Contains("JSupClientID") Then myData.Tables(0).Columns.Remove("JSupClientID")
            End If
            ' These reference columns come from VSaleStatus and are dropped before grouping, as in
            ' PSaleCountReport.
            myData.Tables(0).Columns.Remove("JByRefBillID")
            myData.Tables(0).Columns.Remove("JInOutMethodID")
            myData.Tables(0).Columns.Remove("JByRefGridID")
            myData.Tables(0).AcceptChanges()
            ' Sums the same six measures as PSaleCountReport over the sGroupByFields keys.
            myData = oSysRowColumn.PGroupByDataTable2(myData.Tables(0), sGroupByFields, _
                                        "JSaleQty,JSaleAmt,JTaxAmt,JGridAmt,JCostAmt,JGPAmt")
        Catch ex
            myData = Nothing
        End Try
        ' Returns either the compressed form or the raw DataSet, which is Nothing when the Try
        ' failed.
        If bCompress Then
            Return PCompressDataSet(myData)
        Else
            Return myData
        End If

    End Function


End Class
