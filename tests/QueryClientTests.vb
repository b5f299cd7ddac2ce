Imports System.Reflection
Imports Xunit

' 011 QueryClient: rules of the report viewer and the user-report formulas that need no server.
Public Class QueryClientTests

    Shared Sub New()
        ClientDataManage.ClientPara.iCurYear = 2024 ' the log-in's accounting period; the viewer's fields read it
        ClientDataManage.ClientPara.iCurMonth = 3
    End Sub

    Private Shared Function PCall(ByVal o As Object, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args)
    End Function

    Private Shared Sub PSet(ByVal o As Object, ByVal sName As String, ByVal oValue As Object)
        o.GetType().GetField(sName, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(o, oValue)
    End Sub

    ' 自定义报表：单元格公式 PPLUS/PSUM 与四则运算；非公式原样显示
    <Fact>
    Public Sub UserReportEvaluatesCellFormulas()
        Using f As New QueryClient.frmUserReport
            PSet(f, "sRegexText", PCall(f, "PGetFinanceRegexText"))
            Dim g = CType(f.GetType().GetField("_flgUserReport", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            g.Rows.Count = 6 : g.Cols.Count = 5
            g(2, 2) = "100.00" : g(2, 3) = "50.50" : g(3, 2) = "1" : g(3, 3) = "x"
            Assert.Equal("301.00", PCall(f, "PGetCellResult", "=PPLUS(B2,C2)*2"))
            Assert.Equal("151.50", PCall(f, "PGetCellResult", "=PSUM(B2:C3)"))
            Assert.Equal("资产", PCall(f, "PGetCellResult", "资产"))
            Assert.Equal("=PPLUS(B2)x", PCall(f, "PGetCellResult", "=PPLUS(B2)x"))
            ' 字号下拉框：选中 12，所选格的字体改为 12 号
            Dim r = CType(GetType(QueryClient.frmBasicReport).GetProperty("flgReport", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            r.Rows.Count = 3 : r.Cols.Count = 3 : r.Row = 1 : r.Col = 1
            r.Selection.Style = r.Styles.Add("Font12")
            CType(f.Controls.Find("cmbFontSize", True).Single(), Windows.Forms.ComboBox).SelectedItem = "12"
            Assert.Equal(12.0F, r.Selection.Style.Font.Size)
        End Using
    End Sub

    ' 加粗、倾斜、下划线按钮：所选格的字体随之改变
    <Fact>
    Public Sub FontButtonsChangeTheFontStyle()
        Using f As New QueryClient.frmUserReport
            Dim r = CType(GetType(QueryClient.frmBasicReport).GetProperty("flgReport", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            r.Rows.Count = 3 : r.Cols.Count = 3 : r.Row = 1 : r.Col = 1
            r.Selection.Style = r.Styles.Add("FontShape")
            Dim t = CType(f.Controls.Find("tlbFont", True).Single(), ToolBar)
            For Each s In {"PBold", "PItalic", "PUnderline"}
                GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(t, {New ToolBarButtonClickEventArgs(t.Buttons.Cast(Of ToolBarButton).Single(Function(x) CStr(x.Tag) = s))})
            Next
            Assert.Equal(FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, r.Selection.Style.Font.Style)
        End Using
    End Sub

    ' 字体、字号下拉框：所选格尚无框线样式时，也改为所选的字体、字号
    <Fact>
    Public Sub FontChosenForACellWithoutBorders()
        Using f As New QueryClient.frmUserReport
            Dim r = CType(GetType(QueryClient.frmBasicReport).GetProperty("flgReport", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            GetType(QueryClient.frmBasicReport).GetMethod("PAddStyleForGrid", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing) ' the form's load
            r.Rows.Count = 3 : r.Cols.Count = 3 : r.Row = 1 : r.Col = 1
            Dim n = CType(f.Controls.Find("cmbFontName", True).Single(), ComboBox)
            n.Items.Add(SystemFonts.DefaultFont.Name) : n.SelectedIndex = 0
            Assert.Equal(SystemFonts.DefaultFont.Name, r.Selection.Style.Font.Name)
            r(2, 2) = "x" : r.Row = 2 : r.Col = 2
            CType(f.Controls.Find("cmbFontSize", True).Single(), ComboBox).SelectedItem = "14"
            Assert.Equal(14.0F, r.Selection.Style.Font.Size)
        End Using
    End Sub

    ' 科目余额：上级科目取下级之和，记层次与末级
    <Fact>
    Public Sub AccountBalanceRollsUpToParents()
        Dim t As New DataTable
        t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JParentID", GetType(Integer))
        t.Columns.Add("JLevelID", GetType(Integer)) : t.Columns.Add("JLastLevelID", GetType(Integer))
        t.Columns.Add("JDebitAmt", GetType(Decimal))
        t.Rows.Add(1, 0, 0, 0, DBNull.Value) : t.Rows.Add(2, 1, 0, 0, 10D) : t.Rows.Add(3, 1, 0, 0, DBNull.Value) : t.Rows.Add(4, 3, 0, 0, 5D)
        Using f As New QueryClient.TSReportOutputForm
            PCall(f, "PAccountBalance", t, 1, New String() {"JDebitAmt"}, 0, 0, 61751)
        End Using
        Assert.Equal(15D, t.Rows(0)("JDebitAmt"))
        Assert.Equal(5D, t.Rows(2)("JDebitAmt"))
        Assert.Equal({1, 2, 2, 3}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("JLevelID"))).ToArray)
        Assert.Equal({0, 1, 0, 1}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("JLastLevelID"))).ToArray)
    End Sub

End Class

' A report through TSReportOutputForm's own loading (thread, view, columns, totals) against a new account
' set (001's AccountSet restores the template into the SQL Server stand-in) with the middle layer
' in-process. Needs PostgreSQL with role sa / password sa.
Public Class QueryClientReportTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9914", sError)
        ' report 61901's columns (when the template holds none) and two retail bills, the first with two goods lines
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX9914;user id=sa;password=sa")
            c.Open()
            Dim sSql = If(New Data.SqlClient.SqlCommand("SELECT count(*) FROM TBodyCol WHERE JFunctionID = 61901", c).ExecuteScalar() > 0, "", "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES " &
                "(61901,'1','JBillDate','日期','日期','20',1,1,1,0),(61901,'2','JSequenceID','单号','单号','16',1,1,1,0) ") &
                "INSERT TPosBill (JBillDate,JStockID,JCustomID,JBillAmt,JHandleID,JInputrID,JSequenceID,JMachineID,JMemo,JGridType,JCommissionRate,JSupClientID,JWithdrawID,JSaleType) VALUES " &
                "('2024-03-05',0,0,12.5,0,0,1001,0,'',3001,0,0,0,0),('2024-03-06',0,0,7.5,0,0,1002,0,'',3001,0,0,0,0) " &
                "INSERT TPosGrid (JBillID,JGoodsID,JGridQty,JGridAmt) VALUES (1,1,1,10),(1,2,1,2.5),(2,1,1,7.5) " &
                "INSERT TStock (JClassCode,JClassName,JDeptID) VALUES ('01','一号仓',1),('02','二号仓',1) " & ' and a stored-value card issued by department 01, which has two stores
                "INSERT TSaveCardSaleBill (JBillDate,JDeptID,JBillCode,JBillAmt,JDiscRate) VALUES ('2024-03-06',1,'SK01',100,0) " &
                "INSERT TGoods (JGoodsCode,JGoodsName) VALUES ('G01','笔'),('G02','纸') " & ' and a sales bill (1201): two lines of G01, one of G02
                "INSERT TStockIOBill (JBillDate,JBillType,JBillCode,JDeptID,JUseID) VALUES ('2024-03-07',1201,'XS01',0,0) " &
                "INSERT TStockIOGrid (JBillID,JGoodsID,JGridQty,JGridPrice,JGridAmt,JTaxRate) VALUES (1,1,2,5,10,0),(1,1,1,5,5,0),(1,2,1,3,3,0)"
            Using cmd As New Data.SqlClient.SqlCommand(sSql, c) : cmd.ExecuteNonQuery() : End Using
        End Using
        TestServer.PUseMiddleLayer(9914, 0)
        ' the remoting proxies that New ClientData made for the other services are dropped again (other tests make their own)
        For Each f In GetType(ClientDataManage.BasicClientData).GetFields().Where(Function(x) x.IsStatic AndAlso x.FieldType.IsInterface)
            If Runtime.Remoting.RemotingServices.IsTransparentProxy(f.GetValue(Nothing)) Then f.SetValue(Nothing, Nothing)
        Next
        ClientDataManage.ClientPara.iCurYear = 2024 : ClientDataManage.ClientPara.iCurMonth = 3
    End Sub

    ' 零售单据浏览 opened from another report (bIsTransfer): goods lines, then “汇总” lists the bills, the card issue once
    <Fact>
    Public Sub RetailBillBrowseOpensWithRowsAndSummarises()
        Assert.True(iCreate = 1, sError)
        Using f As New QueryClient.TSReportOutputForm With {.iReportJID = 61901, .bIsTransfer = True, .bStandard = True,
                .sVSelectCondition = " where JBillDate >= '2024-03-01' and JBillDate < '2024-04-01'", .sJBillDate1 = "2024-03-01", .sJBillDate2 = "2024-03-31"}
            f.Show()
            Dim g = CType(GetType(QueryClient.TSReportOutputForm).GetField("_grdList", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            Assert.Equal("VPosBillList", f.sVTableName)
            Assert.Equal(3, g.Rows.Count - g.Rows.Fixed - 1) ' goods lines and the total row
            Dim oProduct = CType(GetType(ClientShare.UISupportForm).GetField("_tbbPProduct", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), ToolBarButton)
            GetType(QueryClient.TSReportOutputForm).GetMethod("tlbUISupport_ButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f, New ToolBarButtonClickEventArgs(oProduct)})
            Assert.Equal("明细", oProduct.Text)
            Assert.Equal("VPosBill", f.sVTableName)
            Assert.Equal(3, g.Rows.Count - g.Rows.Fixed - 1) ' the two retail bills and the card issue
        End Using
    End Sub

    ' 含税销售统计表：销售单行按货品（缺省分组）合计
    <Fact>
    Public Sub SaleStatisticsGroupsByGoods()
        Assert.True(iCreate = 1, sError)
        Using f As New QueryClient.TSReportOutputForm With {.iReportJID = 61227, .bIsTransfer = True, .bStandard = True,
                .sVSelectCondition = " where JBillDate >= '2024-03-01' and JBillDate < '2024-04-01'", .sJBillDate1 = "2024-03-01", .sJBillDate2 = "2024-03-31"}
            f.Show()
            Dim t = CType(GetType(QueryClient.TSReportOutputForm).GetField("oReportDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), DataSet).Tables(0)
            Assert.Equal("VSaleAnalyse", f.sVTableName)
            Assert.Equal({"G01", "G02"}, t.Rows.Cast(Of DataRow).Take(2).Select(Function(r) r("JCode").ToString).ToArray)
            Assert.Equal(3D, CDec(t.Rows(0)("JSaleQty")))
            Assert.Equal(15D, CDec(t.Rows(0)("JGridAmt")))
        End Using
    End Sub

End Class

' The account-set report tests: the middle layer in-process for account set iAccount in March 2024, as the administrator
' (department 01, VUserDeptReportByAll), and a report from dBegin to dEnd (2024-03-31 unless given) with the condition the query dialog
' (TSReportQueryConditionForm) builds for it, handed over as its 查询 button does.
Friend Module QueryClientReport
    ' The account set MELVARIX<iAccount> made by the server's code, with the rows sSql inserts.
    Friend Function PCreateWithRows(ByVal oServer As SqlServerStandIn.TdsServer, ByVal iAccount As Integer, ByVal sSql As String, ByRef sError As String) As Integer
        PCreateWithRows = TestServer.PCreateAccountSet("MELVARIX" & iAccount, sError)
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX" & iAccount & ";user id=sa;password=sa")
            c.Open()
            Using cmd As New Data.SqlClient.SqlCommand(sSql, c) : cmd.ExecuteNonQuery() : End Using
        End Using
    End Function

    Friend Sub PUseAccountSet(ByVal iAccount As Integer)
        TestServer.PUseMiddleLayer(iAccount, 0)
        For Each f In GetType(ClientDataManage.BasicClientData).GetFields().Where(Function(x) x.IsStatic AndAlso x.FieldType.IsInterface)
            If Runtime.Remoting.RemotingServices.IsTransparentProxy(f.GetValue(Nothing)) Then f.SetValue(Nothing, Nothing)
        Next
        ClientDataManage.ClientPara.iCurYear = 2024 : ClientDataManage.ClientPara.iCurMonth = 3
        ClientDataManage.ClientPara.iUserID = 1
    End Sub

    Friend Function POpenReport(ByVal iReportJID As Integer, ByVal dBegin As Date, Optional ByVal dEnd As Date = #3/31/2024#) As QueryClient.TSReportOutputForm
        Dim q As New QueryClient.TSReportQueryConditionForm With {.iReportJID = iReportJID}
        q.PSetCondition(dBegin, dEnd)
        Dim f As New QueryClient.TSReportOutputForm With {.iReportJID = iReportJID, .bIsTransfer = True, .bStandard = True,
                .sVSelectCondition = q.sSelectCondition(0), .sJBillDate1 = q.sJBillDate1, .sJBillDate2 = q.sJBillDate2,
                .sJYear1 = q.sJYear1, .sJMonth1 = q.sJMonth1, .sJYear2 = q.sJYear2, .sJMonth2 = q.sJMonth2}
        For Each s In {"sOpenSelectCondition", "iFirstYM", "iLastYM"}
            GetType(QueryClient.TSReportOutputForm).GetField(s, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, q.GetType().GetField(s).GetValue(q))
        Next
        f.Show()
        Return f
    End Function

    Friend Function PGrid(ByVal f As QueryClient.TSReportOutputForm) As C1.Win.C1FlexGrid.C1FlexGrid
        Return CType(GetType(QueryClient.TSReportOutputForm).GetField("_grdList", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
    End Function

    Friend Function PTable(ByVal f As QueryClient.TSReportOutputForm) As DataTable
        Return CType(GetType(QueryClient.TSReportOutputForm).GetField("oReportDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), DataSet).Tables(0)
    End Function
End Module

' One report of each family through TSReportOutputForm's own loading, with the condition the query dialog
' (TSReportQueryConditionForm) builds for the report and hands over as its 查询 button does: a purchase bill
' before and one in the period, a sale bill, a stock move, an overage bill, a retail bill (paid by two settlements), a
' sale order and a payment, all of department 01 (whose TDeptPara 7007 row, which the views read, the template holds)
' and seen by the administrator.
Public Class QueryClientFamilyTests
    Implements IDisposable
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""
    Private ReadOnly iUserID As Integer = ClientDataManage.ClientPara.iUserID

    Shared Sub New()
        iCreate = PCreateWithRows(oServer, 9940, "INSERT TGoods (JGoodsCode,JGoodsName) VALUES ('G01','笔'),('G02','纸') " &
                    "INSERT TSupClient (JSupClientCode,JSupClientName) VALUES ('S01','文具厂') INSERT TStock (JClassCode,JClassName,JDeptID) VALUES ('01','仓库',1) " &
                    "INSERT TStockIOBill (JBillDate,JBillType,JBillCode,JDeptID,JStockID,JSupClientID,JBillAmt,JUseID) VALUES " &
                    "('2024-03-02',1101,'CG01',1,1,1,20,0),('2024-03-10',1101,'CG02',1,1,1,30,0),('2024-03-12',1201,'XS01',1,1,1,15,0),('2024-03-15',1203,'DB01',1,1,0,0,0),('2024-03-16',1104,'PY01',1,1,0,3,0) " &
                    "INSERT TStockIOGrid (JBillID,JGoodsID,JGridQty,JGridPrice,JGridAmt,JTaxRate,JDiscRate) VALUES (1,1,2,10,20,0,1),(2,1,3,10,30,0,1),(3,1,1,15,15,0,1),(4,1,1,10,10,0,1),(5,2,1,3,3,0,1) " &
                    "INSERT TPosBill (JBillDate,JStockID,JCustomID,JBillAmt,JHandleID,JInputrID,JSequenceID,JMachineID,JMemo,JGridType,JCommissionRate,JSupClientID,JWithdrawID,JSaleType) VALUES ('2024-03-18',1,0,5,0,0,1001,0,'',3001,0,0,0,0) " &
                    "INSERT TPosGrid (JBillID,JGoodsID,JGridQty,JGridAmt) VALUES (1,2,2,5) " &
                    "INSERT TPosSettlement (JClassCode,JClassName,JMarkID) VALUES ('003','优惠券',3),('004','折扣券',4) " & ' the retail bill paid by two settlements of
                    "INSERT TPosCollectGrid (JBillID,JSettlementID,JCollectAmt) SELECT 1, JID, 2.5 FROM TPosSettlement WHERE JMarkID IN (3,4) " & ' the kinds VPosBillList sums as its discount
                    "INSERT TOrderBill (JBillDate,JBillType,JBillCode,JDeptID,JStockID,JSupClientID,JBillAmt,JUseID) VALUES ('2024-03-08',1302,'DD01',1,1,1,40,0) " & ' a sale order, its G02 line of quantity 0
                    "INSERT TOrderGrid (JBillID,JGoodsID,JGridQty,JGridPrice,JGridAmt,JTaxRate,JDiscRate) VALUES (1,1,4,10,40,0,1),(1,2,0,3,0,0,1) " &
                    "INSERT TPayCollectBill (JBillDate,JBillType,JBillCode,JDeptID,JSupClientID,JBillAmt,JUseID) VALUES ('2024-03-20',1501,'FK01',1,1,25,0)", sError)
    End Sub

    Public Sub New()
        PUseAccountSet(9940)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClientDataManage.ClientPara.iUserID = iUserID
    End Sub

    ' The report iReportJID for 2024-03-05..2024-03-31: the dialog's condition, then the form's loading from the view
    ' sView into a grid with its columns (not the one-column grid of a report without printed columns), with no message
    ' (a failed query's messages are noted and closed, so that the test fails instead of waiting).
    Private Function POpen(ByVal iReportJID As Integer, ByVal sView As String) As QueryClient.TSReportOutputForm
        Assert.True(iCreate = 1, sError)
        Dim f As QueryClient.TSReportOutputForm, lSeen As New List(Of String)
        Using t As New Timer With {.Interval = 500}
            AddHandler t.Tick, Sub()
                                   For Each x In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToArray
                                       lSeen.Add(String.Join(" ", x.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(o) o.FieldType Is GetType(String)).Select(Function(o) o.GetValue(x))))
                                       x.Close()
                                   Next
                               End Sub
            t.Start()
            f = POpenReport(iReportJID, #3/5/2024#)
        End Using
        Assert.Empty(lSeen)
        Assert.Equal(sView, f.sVTableName)
        Assert.True(PGrid(f).Cols.Count - PGrid(f).Cols.Fixed > 1)
        Return f
    End Function

    Private Function PLoad(ByVal iReportJID As Integer, ByVal sView As String) As DataTable
        Using f = POpen(iReportJID, sView)
            Return PTable(f)
        End Using
    End Function

    Private Shared Function PValue(ByVal t As DataTable, ByVal sCode As String, ByVal sField As String) As Decimal
        Return CDec(t.Select("JBillCode = '" & sCode & "'").Single()(sField))
    End Function

    ' 采购：货品进价跟踪表 lists the period's purchase lines, not the one before it
    <Fact>
    Public Sub PurchaseReportListsThePurchaseBill()
        Dim t = PLoad(61225, "VPurchaseStatus")
        Assert.Equal(3D, PValue(t, "CG02", "JPurchaseQty"))
        Assert.Empty(t.Select("JBillCode = 'CG01'"))
    End Sub

    ' 销售：销售日报表 sums the sale by goods; a double click on the goods opens 销售明细表 with the report's condition
    ' and the goods
    <Fact>
    Public Sub SaleDailyReportOpensItsDetailForTheGoods()
        Using f = POpen(61206, "VSaleStatus")
            Dim oGoods = PTable(f).Select("JCode = 'G01'").Single()
            Assert.Equal(15D, CDec(oGoods("JGridAmt")))
            PGrid(f).Row = PGrid(f).Rows.Fixed + PTable(f).Rows.IndexOf(oGoods)
            GetType(QueryClient.TSReportOutputForm).GetMethod("grdList_DoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {PGrid(f), EventArgs.Empty})
            Using d = Application.OpenForms.OfType(Of QueryClient.TSReportOutputForm).Single(Function(x) x.iReportJID = 61208)
                Assert.Equal(f.sVSelectCondition & " and JGoodsID = 1", d.sVSelectCondition)
                Assert.Equal("VSaleStatus", d.sVTableName)
                Assert.Equal("XS01", PTable(d).Rows.Cast(Of DataRow).Single()("JBillCode"))
            End Using
        End Using
    End Sub

    ' 库存：调拨送货单明细表 lists the stock move, 盘盈(亏)单明细表 the overage bill, 货品明细账 the stock after each line
    <Fact>
    Public Sub StockReportsListTheMoveTheOverageAndTheBalance()
        Assert.Equal(1D, PValue(PLoad(61812, "VMoveInOutList"), "DB01", "JGridQty"))
        Assert.Equal(3D, PValue(PLoad(61834, "VInventBillList"), "PY01", "JBillInAmt"))
        Dim t = PLoad(61801, "VGoodsIOSLedger")
        Assert.Equal({5D, 4D}, {PValue(t, "CG02", "JStockQty"), PValue(t, "XS01", "JStockQty")}) ' after 2 + 3 bought, after 1 sold
    End Sub

    ' 账务：科目汇总表 opened as CALDETRO opens it (MDIForm_AccMenus: bMemSys, the query dialog answered with March) in this
    ' account set, which has no accounts yet (TAccount empty): no account rows, and no message
    <Fact>
    Public Sub AccountSummaryOfASetWithoutAccountsOpensEmpty()
        Assert.True(iCreate = 1, sError)
        Dim f As New QueryClient.TSReportOutputForm With {.iReportJID = 61754, .bMemSys = True}, lSeen As New List(Of String)
        Using t As New Timer With {.Interval = 500}
            AddHandler t.Tick, Sub()
                                   For Each x In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToArray
                                       If TypeOf x Is QueryClient.TSReportQueryConditionForm Then
                                           CType(x, QueryClient.TSReportQueryConditionForm).PSetCondition(#3/1/2024#, #3/31/2024#)
                                           x.DialogResult = DialogResult.OK
                                       Else
                                           lSeen.Add(String.Join(" ", x.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                           x.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            f.Show()
        End Using
        Using f
            Assert.Empty(lSeen)
            Assert.Empty(PTable(f).Rows)
        End Using
    End Sub

    ' 零售：零售货品年销售汇总表 lists the retail bill's goods line once, though the bill was paid by two settlements
    <Fact>
    Public Sub RetailReportListsTheRetailBill()
        Assert.Equal({2D}, PLoad(61905, "VPosBillList").Select("JGoodsCode = 'G02'").Select(Function(r) CDec(r("JGridQty"))))
    End Sub

    ' 订单：销货订单完成状态 lists the sale order's lines, the one of quantity 0 too, with nothing carried out
    <Fact>
    Public Sub SaleOrderStatusListsTheOrdersLines()
        Dim t = PLoad(61302, "VSOrderCarryOutStatus")
        Assert.Equal({"G01 4 4", "G02 0 0"}, t.Select("JBillCode = 'DD01'", "JGoodsCode").Select(Function(r) r("JGoodsCode") & " " & Val(r("JGridQty").ToString) & " " & Val(r("JBalanceQty").ToString))) ' a zero is shown blank
    End Sub

    ' 往来：供应商往来对账单 opens with the balance of the purchase before the period (PAddSupClientCurAmt's
    ' sum, read with the dialog's condition), then the period's purchase and payment
    <Fact>
    Public Sub SupplierStatementOpensWithTheEarlierPurchase()
        Dim t = PLoad(61506, "VPurchaseAccCompare")
        Assert.Equal("期初余额", t.Rows(0)("JSummary"))
        Assert.Equal(20D, CDec(t.Rows(0)("JBalanceAmt")))
        Assert.Equal(30D, PValue(t, "CG02", "JGoodsAmt"))
        Assert.Equal(25D, PValue(t, "FK01", "JPayAmt"))
    End Sub

    ' 账务：明细账 whose queries fail (the account set's database is gone) hands the failure on, to be told, instead of
    ' returning what it had as the report
    <Fact>
    Public Sub AccountListHandsOnAFailedQuery()
        Assert.True(iCreate = 1, sError)
        ClientDataManage.BasicClientData.iDALPara(0) = 9989 ' no such database
        Using f As New QueryClient.TSReportOutputForm With {.iReportJID = 61753, .sJYear1 = "2024", .sJMonth1 = "3", .sJYear2 = "2024", .sJMonth2 = "3"}
            Assert.Throws(Of TargetInvocationException)(Function() GetType(QueryClient.TSReportOutputForm).GetMethod("PGetAccList", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing))
        End Using
        PUseAccountSet(9940)
    End Sub

End Class

' The 报表 menu and its reports as a user meets them: each menu item of CFixInfo.xml opens the report its
' caption names; the reports, through TSReportOutputForm's own loading, show their goods, partners, quantities and
' amounts; 货品明细账 keeps its balance at cost; the query dialog's fields and its supplier/customer filter; the chart
' button. A purchase of two lines (235.00) from a supplier and a sale of two lines (132.00) to a customer in March 2024,
' the account set's current period; the user sees costs.
Public Class QueryClientMenuTests
    Implements IDisposable
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""
    Private ReadOnly iUserID As Integer = ClientDataManage.ClientPara.iUserID
    Private ReadOnly bQueryCost As Boolean = ClientDataManage.ClientPara.bQueryCost

    Shared Sub New()
        iCreate = PCreateWithRows(oServer, 9947, "INSERT TGoods (JGoodsCode,JGoodsName) VALUES ('G01','笔'),('G02','纸') " &
                    "INSERT TSupClient (JSupClientCode,JSupClientName,JFunctionID) VALUES ('S01','文具厂',30800),('C01','商店',30700) INSERT TStock (JClassCode,JClassName,JDeptID) VALUES ('01','仓库',1) " &
                    "INSERT TStockIOBill (JBillDate,JBillType,JBillCode,JDeptID,JStockID,JSupClientID,JBillAmt,JUseID) VALUES ('2024-03-10',1101,'CG01',1,1,1,235,0),('2024-03-12',1201,'XS01',1,1,2,132,0) " &
                    "INSERT TStockIOGrid (JBillID,JGoodsID,JGridQty,JGridPrice,JGridAmt,JTaxRate,JDiscRate) VALUES (1,1,10,15,150,0,1),(1,2,17,5,85,0,1),(2,1,4,20,80,0,1),(2,2,4,13,52,0,1) " &
                    "UPDATE TSystemPara SET JPara = 2024 WHERE JID = 41006 UPDATE TSystemPara SET JPara = 3 WHERE JID = 41007", sError)
    End Sub

    Public Sub New()
        PUseAccountSet(9947)
        ClientDataManage.ClientPara.bQueryCost = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClientDataManage.ClientPara.iUserID = iUserID
        ClientDataManage.ClientPara.bQueryCost = bQueryCost
    End Sub

    Private Shared Function PField(Of T)(ByVal f As Object, ByVal oType As Type, ByVal sName As String) As T
        Return CType(oType.GetField(sName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), T)
    End Function

    ' The report for March 2024, loaded as a report opened from another one.
    Private Function POpen(ByVal iReportJID As Integer) As QueryClient.TSReportOutputForm
        Assert.True(iCreate = 1, sError)
        Return POpenReport(iReportJID, #3/1/2024#)
    End Function

    ' The report opened as from the menu: its load clicks 查询, and the dialog is answered as a user does (March 2024,
    ' the goods sGoodsCode if given, 确定).
    Private Function PQuery(ByVal iReportJID As Integer, ByVal sGoodsCode As String) As QueryClient.TSReportOutputForm
        Assert.True(iCreate = 1, sError)
        Dim bAnswered As Boolean = False
        Dim oError As Exception = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim q = Application.OpenForms.OfType(Of QueryClient.TSReportQueryConditionForm).FirstOrDefault(Function(x) x.Visible)
                                   If q Is Nothing OrElse bAnswered Then Return
                                   bAnswered = True
                                   Try
                                       Dim d = q.Controls.OfType(Of DateTimePicker).ToArray
                                       d(0).Value = #3/1/2024# : d(1).Value = #3/31/2024#
                                       If sGoodsCode <> "" Then
                                           Dim c = CType(q.Controls.Find("cmbJGoodsID", True).Single(), ComboBox)
                                           c.SelectedIndex = c.Items.Cast(Of DataRowView).ToList.FindIndex(Function(r) r("JCode").ToString = sGoodsCode)
                                       End If
                                   Catch ex As Exception
                                       oError = ex
                                   End Try
                                   CType(q.AcceptButton, Button).PerformClick()
                               End Sub
            t.Start()
            Dim f As New QueryClient.TSReportOutputForm With {.iReportJID = iReportJID, .bStandard = True}
            f.Show()
            Assert.True(bAnswered)
            If oError IsNot Nothing Then f.Dispose() : Throw oError
            Return f
        End Using
    End Function

    Private Shared Function PVisible(ByVal f As QueryClient.TSReportOutputForm) As String()
        Return PGrid(f).Cols.Cast(Of C1.Win.C1FlexGrid.Column).Where(Function(c) c.Visible).Select(Function(c) c.Name).ToArray
    End Function

    Private Shared Function PValue(ByVal t As DataTable, ByVal sFilter As String, ByVal sField As String) As Object
        Return t.Select(sFilter).Single()(sField)
    End Function

    ' Each item of the 报表 menu opens the report whose title (PChooseReportTitle) is its caption
    <Fact>
    Public Sub MenuCaptionsNameTheReportsTheyOpen()
        Dim ds As New DataSet
        ds.ReadXml(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(QueryClient.TSReportOutputForm).Assembly.Location), "CFixInfo.xml"), XmlReadMode.ReadSchema)
        Dim aWrong As New List(Of String)
        Dim iChecked As Integer = 0
        Using f As New QueryClient.TSReportOutputForm
            Dim lbl = PField(Of Label)(f, GetType(QueryClient.TSReportOutputForm), "_lblReportTitle")
            For Each r As DataRow In ds.Tables(0).Select("JParentID = 85050")
                f.iReportJID = CInt(r("JID"))
                lbl.Text = ""
                GetType(QueryClient.TSReportOutputForm).GetMethod("PChooseReportTitle", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing)
                If lbl.Text = "" Then Continue For ' 单据汇总表 and 定制报表 have no title of their own
                iChecked += 1
                If lbl.Text <> r("JClassName").ToString Then aWrong.Add(r("JID").ToString & " " & r("JClassName").ToString & " → " & lbl.Text)
            Next
        End Using
        Assert.Empty(aWrong)
        Assert.True(iChecked > 170)
    End Sub

    ' 采购/销售统计表 list the goods with quantity and amount; 采购/销售明细表 the supplier/customer under 单位编号/单位名称;
    ' 供应商往来对账单 the amounts; 库存分布表 the balance quantity and amount
    <Fact>
    Public Sub ReportsShowTheirGoodsPartnersAndAmounts()
        Using f = POpen(61103)
            Assert.Subset(PVisible(f).ToHashSet, {"JModel", "JPurchaseQty", "JPurchasePrice", "JPurchaseAmt"}.ToHashSet)
            Assert.Equal(10D, CDec(PValue(PTable(f), "JCode = 'G01'", "JPurchaseQty")))
            Assert.Equal(85D, CDec(PValue(PTable(f), "JCode = 'G02'", "JPurchaseAmt")))
        End Using
        Using f = POpen(61204)
            Assert.Subset(PVisible(f).ToHashSet, {"JSaleQty", "JSaleAmt", "JCostAmt"}.ToHashSet)
            Assert.Equal(52D, CDec(PValue(PTable(f), "JCode = 'G02'", "JSaleAmt")))
        End Using
        For Each o In {({61104, "文具厂"}), ({61208, "商店"})}
            Using f = POpen(CInt(o(0)))
                Assert.Contains("JSupClientName", PVisible(f))
                Assert.DoesNotContain("JSecondDeptName", PVisible(f))
                Assert.Equal(o(1), PValue(PTable(f), "JGoodsCode = 'G01'", "JSupClientName"))
            End Using
        Next
        Using f = POpen(61506)
            Assert.Subset(PVisible(f).ToHashSet, {"JGoodsQty", "JGoodsAmt", "JPayAmt"}.ToHashSet)
            Assert.Equal(235D, CDec(PTable(f).Compute("sum(JGoodsAmt)", "")))
        End Using
        Using f = POpen(61805)
            Assert.Subset(PVisible(f).ToHashSet, {"JStockQty", "JStockAmt"}.ToHashSet)
            Assert.Equal(6D, CDec(PValue(PTable(f), "JGoodsCode = 'G01'", "JStockQty")))
        End Using
    End Sub

    ' 货品明细账: each goods' rows add up as shown (the balance before + 本期增加 − 本期减少, which goes out at cost, its
    ' price × quantity), and the last balance is 库存分布表's amount: 6 of G01 left at 15.00, 90.00
    <Fact>
    Public Sub GoodsLedgerRowsAddUpAtCost()
        Dim t As DataTable, sOut() As String
        Using f = POpen(61801)
            t = PTable(f)
            sOut = {"Qty", "Price", "Amt"}.Select(Function(s) PVisible(f).Single(Function(c) c Like "J*Out" & s)).ToArray
        End Using
        Using f = POpen(61805)
            For Each g In {"G01", "G02"}
                Dim dBalance As Decimal = 0
                For Each r In t.Select("JGoodsCode = '" & g & "'", "JBillDate")
                    Dim d = Function(s As String) If(IsDBNull(r(s)), 0D, CDec(r(s))) ' a zero is shown blank
                    Assert.Equal(Math.Round(d(sOut(0)) * d(sOut(1)), 2), d(sOut(2)))
                    dBalance += d("JCurrentInAmt") - d(sOut(2))
                    Assert.Equal(dBalance, d("JStockAmt"))
                Next
                Assert.Equal(CDec(PValue(PTable(f), "JGoodsCode = '" & g & "'", "JStockAmt")), dBalance)
            Next
        End Using
        Assert.Equal(90D, CDec(PValue(t, "JBillCode = 'XS01' and JGoodsCode = 'G01'", "JStockAmt")))
    End Sub

    ' From the menu through its query dialog 应付款总账 and 供应商单据结算明细表 list the supplier's 235.00, not the
    ' customer's 132.00; 客户单据结算明细表 the customer's only
    <Fact>
    Public Sub PayablesAndReceivablesListOnlyTheirPartners()
        For Each o In {({61507, "S01", "JEndAmt", 235D}), ({61505, "S01", "JBillAmt", 235D}), ({61515, "C01", "JBillAmt", 132D})}
            Using f = PQuery(CInt(o(0)), "")
                Assert.Equal({o(1)}, PTable(f).Rows.Cast(Of DataRow).Select(Function(r) r("JSupClientCode").ToString).ToArray)
                Assert.Equal(CDec(o(3)), CDec(PTable(f).Rows(0)(o(2))))
            End Using
        Next
    End Sub

    ' The dialog's goods field: 采购明细表 lists only that goods' line and the report keeps the goods chosen
    <Fact>
    Public Sub QueryDialogNarrowsToTheChosenGoods()
        Using f = PQuery(61104, "G02")
            Assert.Equal({"G02"}, PTable(f).Rows.Cast(Of DataRow).Select(Function(r) r("JGoodsCode").ToString).ToArray)
            Assert.Equal("G02", f.sJGoodsID)
        End Using
    End Sub

    ' 采购统计表's 图表 button is on its toolbar and opens the chart
    <Fact>
    Public Sub ChartButtonShowsAndOpensTheChart()
        Using f = POpen(61103)
            Dim tbb = PField(Of ToolBarButton)(f, GetType(ClientShare.UIBrowseForm), "_tbbPBalance")
            Assert.True(tbb.Visible)
            Assert.True(tbb.Rectangle.Width > 0)
            GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tbb.Parent, {New ToolBarButtonClickEventArgs(tbb)})
            Using c = Application.OpenForms.OfType(Of QueryClient.MyChartForm).Single()
                Assert.Contains("JPurchaseAmt", c.sColName)
            End Using
        End Using
    End Sub
End Class
