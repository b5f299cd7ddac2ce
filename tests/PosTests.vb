Imports System.Reflection
Imports Xunit
Imports ClientDataManage

' 016 TortaNo's jobs on its local store PosDB.mdb (the Jet stand-in stubs/OleDb) with the server: Load's
' check of the store and of the shift, 交班 (the shift uploaded and removed locally) and 上传单据 (offline
' bills reach the server's tables and leave the store). Account set 9960, with the middle layer in-process
' (as BasicEditTests). Needs PostgreSQL with role sa / password sa.
Public Class PosTests
    Implements IDisposable

    Private Const iAcc As Integer = 9960
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""
    Private ReadOnly oLocal As New AccessOperate

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX" & iAcc, sError)
        BasicClientData.objTransBasic = New DataAccess.TransBasic
        BasicClientData.objTransData = New DataAccess.TransData
        BasicClientData.objQueryData = New DataAccess.QueryData
        BasicClientData.objTransSingleInstance = New DataAccess.SingleInstance
        SystemShare.ServerMangBasic.iUserCount = 3
    End Sub

    Public Sub New()
        oLocal.PRunSqlCmdByTrans({"delete from TShiftRecordBill", "delete from TPosBill", "delete from TPosGrid", "delete from TPosCollectGrid", "delete from TeamCode"})
        BasicClientData.iDALPara = {iAcc, DataAccess.MiddleLayerPara.iClientVer, 1, 0, 0, 0}
        TortaNo.frmEventSupport.objPosClientData = New PosClientData
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oLocal.PRunSqlCmdByTrans({"delete from TShiftRecordBill", "delete from TPosBill", "delete from TPosGrid", "delete from TPosCollectGrid", "delete from TeamCode"})
    End Sub

    Private Function PRunSql(ByVal sSql As String) As DataTable
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX" & iAcc & ";user id=sa;password=sa")
            Dim t As New DataTable
            c.Open()
            Call New Data.SqlClient.SqlDataAdapter(sSql, c).Fill(t)
            Return t
        End Using
    End Function

    Private Function PLocalRows(ByVal sTable As String) As Integer
        Return oLocal.PSelectIntoDS(sTable, "*", "").Tables(0).Rows.Count
    End Function

    Private Shared Function PRun(ByVal o As Object, ByVal sName As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args)
    End Function

    <Fact>
    Public Sub StoreAndShiftFoundAndTheShiftHandedOver()
        Assert.True(iCreate = 1, sError)
        Dim ds = oLocal.PSelectIntoDS("TShiftRecordBill", "*", " where JID=-1")
        ds.Tables(0).Rows.Add(DBNull.Value, 2, 1, "pos-202612150800", Now, DBNull.Value, 1, 0, 0)
        Assert.True(oLocal.PUpdate(ds, "TShiftRecordBill"))
        Using oPos As New TortaNo.frmPosInterfaceForm With {.iLoginMachineID = 1, .iUserID = 2}
            Assert.True(CBool(PRun(oPos, "PGetAccessDB"))) ' Load's check of PosDB.mdb
            PRun(oPos, "PIsStillOnDuty")
            Assert.Equal(1, oPos.GetType().GetField("iIsOnDuty", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oPos)) ' this cashier's shift
            PRun(oPos, "mnuOutDuty_Click", Nothing, EventArgs.Empty) ' 交班
        End Using
        Assert.Equal(0, PLocalRows("TShiftRecordBill"))
        Assert.Equal(1, PRunSql("select * from TShiftRecordBill where JShiftCode = 'pos-202612150800' and JShiftStateID = 2").Rows.Count)
    End Sub

    <Fact>
    Public Sub OfflineBillsAreUploadedAndLeaveTheStore()
        Assert.True(iCreate = 1, sError)
        Assert.True(oLocal.PRunSqlCmdByTrans({
            "insert into TPosBill (JID, JBillDate, JStockID, JBillAmt, JInputrID, JSequenceID, JMachineID, JBillCode) values (1, '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "', 1, 12.5, 2, 1, 1, 'PT-0001')",
            "insert into TPosGrid (JID, JBillID, JGoodsID, JGridQty, JPointSalePrice, JGridAmt) values (1, 1, 1, 1, 12.5, 12.5)",
            "insert into TPosCollectGrid (JID, JBillID, JSettlementID, JCollectAmt) values (1, 1, 1, 12.5)"}))
        Using oPos As New TortaNo.frmPosInterfaceForm
            PRun(oPos, "mnuUploadPosBill_Click", Nothing, EventArgs.Empty) ' 其他 → 上传单据
        End Using
        Assert.Equal(0, PLocalRows("TPosBill") + PLocalRows("TPosGrid") + PLocalRows("TPosCollectGrid"))
        Dim t = PRunSql("select JID, JBillAmt from TPosBill where JBillCode = 'PT-0001'")
        Assert.Equal(12.5D, CDec(t.Rows(0)("JBillAmt")))
        Assert.Equal(1, PRunSql("select * from TPosCollectGrid where JBillID = " & t.Rows(0)("JID").ToString).Rows.Count)
    End Sub

    ' The Jet SQL that Load's team-code clearing and the card payment's balance send to the store.
    <Fact>
    Public Sub TeamCodesOfOtherDaysClearedAndLocalCardPaymentsSummed()
        Dim o = TortaNo.frmEventSupport.objPosClientData
        Assert.True(oLocal.PRunSqlCmdByTrans({"insert into TeamCode (JTeamCode, JBillDate) values ('old', '2026-12-01 10:00:00.5')",
            "insert into TeamCode (JTeamCode, JBillDate) values ('today', '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "')"}))
        o.PClearTeamCode()
        Assert.Equal("today", oLocal.PSelectIntoDS("TeamCode", "*", "").Tables(0).Rows(0)("JTeamCode")) : Assert.Equal(1, PLocalRows("TeamCode"))
        Dim sSum = "IIF(isnull(sum(JCollectAmt)),0,sum(JCollectAmt)) as JLocalAmt", sCon = " where JSettlementID=5 and JSaveCardID=7"
        Assert.Equal(0D, CDec(o.PSelectIntoDS("TPosCollectGrid", sSum, sCon).Tables(0).Rows(0)("JLocalAmt")))
        oLocal.PRunSqlCmd("insert into TPosCollectGrid (JBillID, JSettlementID, JCollectAmt, JSaveCardID) values (1, 5, 20, 7), (2, 5, 5.5, 7), (3, 1, 9, 7)")
        Assert.Equal(25.5D, CDec(o.PSelectIntoDS("TPosCollectGrid", sSum, sCon).Tables(0).Rows(0)("JLocalAmt")))
    End Sub

    ' 其他 → 数据查询 → 未上传单据收款查询: the local bills by settlement, in 011's frmPosReportOutPut (whose
    ' captions written into the grid's header rows fail on the grid stand-in, message 60114).
    <Fact>
    Public Sub LocalCollectQueryShowsTheOfflineBills()
        ClientPara.iUserID = 2 : ClientPara.sUserName = "收款员"
        ClientPara.oPosDataDS = New DataSet
        Dim t = ClientPara.oPosDataDS.Tables.Add("TPosSettlement")
        t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JClassCode") : t.Columns.Add("JClassName")
        t.Rows.Add(1, "01", "现金") : t.Rows.Add(2, "02", "储值卡")
        Assert.True(oLocal.PRunSqlCmdByTrans({
            "insert into TPosBill (JID, JBillDate, JBillAmt, JInputrID, JMachineID, JBillCode) values (1, '2026-12-15 09:30:00', 30, 2, 1, 'PT-0002')",
            "insert into TPosCollectGrid (JBillID, JSettlementID, JCollectAmt) values (1, 2, 20)"}))
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 500}
        Dim oSeen As DataTable = Nothing
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Windows.Forms.Application.OpenForms.OfType(Of QueryClient.frmPosReportOutPut).ToArray
                                        oSeen = CType(f.GetType().GetField("oReportDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), DataSet).Tables(0)
                                        f.Close()
                                    Next
                                    For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal AndAlso Not TypeOf x Is QueryClient.frmPosReportOutPut).ToArray : f.Close() : Next
                                End Sub
        oTimer.Start()
        Using oPos As New TortaNo.frmPosInterfaceForm
            PRun(oPos, "mnuLocalCollect_Click", Nothing, EventArgs.Empty)
        End Using
        oTimer.Stop()
        ' the bill's cash remainder and card payment (the settlement's name kept through the grouping by its
        ' code), then the day's subtotal and the total
        Assert.Equal({"收款员 现金=10", "收款员 储值卡=20", "小计 =30", "合计 =30"}, oSeen.Rows.Cast(Of DataRow).Select(Function(r) r("JInputrName") & " " & r("JSettlementName") & "=" & CDec(r("JBillAmt")).ToString("0")))
    End Sub

    ' Load's download of the basic data (PGetBasicData) for a till of a small general edition's account set (TSystemPara
    ' 41018 = 10, as 新建账套 writes it): they hold the member consumption discounts that a card of discount type 2 is priced by.
    <Fact>
    Public Sub SmallEditionsBasicDataHoldTheConsumptionDiscounts()
        Assert.True(iCreate = 1, sError)
        PRunSql("update TSystemPara set JPara = 10 where JID = 41018; insert into TMemCardConsumeDisc (JFunctionID, JTotalConsumeAmt, JDiscount) values (30060, 500, 0.9)")
        Try
            Call New ClientData().PSelect("TSystemPara", " where JID = 41018") ' the log-in: the server reads the account set's edition
            ClientPara.oPosDataDS = Nothing
            Using oPos As New TortaNo.frmPosInterfaceForm
                PRun(oPos, "PGetBasicData", False)
            End Using
            Assert.Equal(0.9D, CDec(ClientPara.oPosDataDS?.Tables("TMemCardConsumeDisc")?.Rows(0)("JDiscount")))
        Finally
            PRunSql("update TSystemPara set JPara = 20 where JID = 41018; delete from TMemCardConsumeDisc")
            Call New ClientData().PSelect("TSystemPara", " where JID = 41018")
        End Try
    End Sub

    ' The same download for a till of department 1 holds the checked promotions (促销单) whose departments list 1, not
    ' those of departments 11 or 12 alone.
    <Fact>
    Public Sub BasicDataHoldTheDepartmentsOwnPromotions()
        Assert.True(iCreate = 1, sError)
        PRunSql("insert into TSecondPromoleBill (JUseDept, JBillCode, JChkrID) values ('12,1', 'CX-1', 1); insert into TSecondPromoleBill (JUseDept, JBillCode, JChkrID) values ('11,12', 'CX-2', 1)")
        Try
            ClientPara.iMachineID = 1 : ClientPara.iDeptID = 1 : ClientPara.iDeptGoods = 0
            Dim ds = New PosClientData().PGetAllDataForPOS(False)
            Assert.Equal({"CX-1"}, ds.Tables("TSecondPromoleBill").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("JBillCode"))).ToArray())
        Finally
            PRunSql("delete from TSecondPromoleBill")
        End Try
    End Sub

    ' 其他 → 充值卡操作 → 充值卡发放 (and 维护): the form opens on a new issue bill and its collection lines.
    <Fact>
    Public Sub CardIssueFormOpensOnItsBillAndCollectionLines()
        Assert.True(iCreate = 1, sError)
        ClientShare.UISupportForm.objClientData = New ClientData
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 2000} ' a refused query's message would wait for a click
        AddHandler oTimer.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToList.ForEach(Sub(x) x.Close())
        oTimer.Start()
        Dim f As New BasicEdit.SaveCardPutOutForm With {.iFunctionID = 30680, .iOperationID = 35010}
        PRun(f, "PLoadRecord")
        oTimer.Stop()
        Assert.Equal(0, CType(f.GetType().GetField("oGridDS", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), DataSet).Tables(0).Rows.Count)
    End Sub

    ' The sales screen as Load leaves it (the bill grid on the POS basic data: payment methods 1 cash, 2 a
    ' stored-value card), its keys pressed as the cashier presses them, with goods on the server.
    Private Function PSalesForm(ByVal sSequence As String) As TortaNo.frmPosInterfaceForm
        ClientPara.iUseShift = 0 : ClientPara.iStockID = 1
        ClientPara.oPosDataDS = New DataSet
        Dim t = ClientPara.oPosDataDS.Tables.Add("TEmployee") : t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JEmpName")
        t = ClientPara.oPosDataDS.Tables.Add("TPosSettlement") : t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JClassCode") : t.Columns.Add("JClassName") : t.Columns.Add("JMarkID", GetType(Integer))
        t.Rows.Add(1, "001", "现金", 0) : t.Rows.Add(2, "002", "储值卡", 1)
        If PRunSql("select * from TGoods where JGoodsCode = 'P01'").Rows.Count = 0 Then PRunSql("insert into TGoods (JGoodsCode, JBarCode, JGoodsName, JUnit, JPointSalePrice) values ('P01', '6901', '可乐', '瓶', 3), ('P02', '6902', '面包', '个', 4.5)")
        Dim f As New TortaNo.frmPosInterfaceForm With {.iLoginMachineID = 1, .iUserID = 2, .iLoginDeptID = 1, .sSequenceCode = sSequence}
        PRun(f, "PInitializeDSBillGrid") : PRun(f, "PBindFlexGrid")
        Return f
    End Function

    Private Shared Sub PKeys(ByVal f As TortaNo.frmPosInterfaceForm, ByVal sInput As String, ParamArray arrKeys() As Windows.Forms.Keys)
        CType(f.GetType().GetProperty("txtInput", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Windows.Forms.TextBox).Text = sInput
        For Each k In arrKeys
            f.GetType().GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {New Windows.Forms.Message, k})
        Next
    End Sub

    ' Closes the messages the keys bring up, counted in iSeen.
    Private iSeen As Integer
    Private Function PMessageCloser() As Windows.Forms.Timer
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 500}
        AddHandler oTimer.Tick, Sub()
                                    For Each x In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(o) o.Modal).ToArray
                                        iSeen += 1 : x.Close()
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    ' 输入 by code and by barcode (this one after 数量 3), an unknown code (its message closed), 收款 in cash: the
    ' bill and its lines reach the server at once and leave the store; the next sequence number follows.
    <Fact>
    Public Sub SaleRungUpAndPaidInCashReachesTheServer()
        Assert.True(iCreate = 1, sError)
        Dim oTimer = PMessageCloser()
        Using f = PSalesForm("7")
            PKeys(f, "P01", Windows.Forms.Keys.Enter)
            PKeys(f, "", Windows.Forms.Keys.Multiply) : PKeys(f, "3", Windows.Forms.Keys.Enter)
            PKeys(f, "6902", Windows.Forms.Keys.Enter)
            PKeys(f, "X9", Windows.Forms.Keys.Enter)
            Assert.Equal(2, f.oDSGrid.Tables(0).Rows.Count)
            PKeys(f, "", Windows.Forms.Keys.End)
            Assert.Equal("8", f.sSequenceCode)
            Assert.Equal(0, f.oDSGrid.Tables(0).Rows.Count)
        End Using
        oTimer.Stop()
        Assert.Equal(1, iSeen) ' the unknown code's message
        Assert.Equal(0, PLocalRows("TPosBill") + PLocalRows("TPosGrid"))
        Dim t = PRunSql("select JID, JBillAmt, JInputrID, JStockID from TPosBill where JSequenceID = 7 and JMachineID = 1")
        Assert.Equal({16.5D, 2D, 1D}, {CDec(t.Rows(0)("JBillAmt")), CDec(t.Rows(0)("JInputrID")), CDec(t.Rows(0)("JStockID"))})
        Assert.Equal({"1 3", "3 13.5"}, PRunSql("select JGridQty, JGridAmt from TPosGrid where JBillID = " & t.Rows(0)("JID").ToString & " order by JGridAmt").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0.##") & " " & CDec(r(1)).ToString("0.##")))
        Assert.Equal(0, PRunSql("select * from TPosCollectGrid where JBillID = " & t.Rows(0)("JID").ToString).Rows.Count) ' cash: the bill amount less the collection rows
    End Sub

    ' 输入 on a till of the colour-size edition (TSystemPara 41018 = 60; Load checks 一码到底 there): a goods with colours
    ' that is out of use (JNoUse 1) is not sold by its pinyin code, its message closed.
    <Fact>
    Public Sub DisabledGoodsNotSoldByItsPinyinCode()
        Assert.True(iCreate = 1, sError)
        PRunSql("update TSystemPara set JPara = 60 where JID = 41018")
        If PRunSql("select * from TGoods where JGoodsCode = 'P09'").Rows.Count = 0 Then PRunSql("insert into TGoods (JGoodsCode, JGoodsName, JUnit, JPointSalePrice, JPYCode, JNoUse, JAuxClassID1) values ('P09', '停用衬衫', '件', 9, 'TYCS', 1, 1)")
        Dim oTimer = PMessageCloser()
        Try
            Using f = PSalesForm("15")
                CType(f.GetType().GetProperty("rdbOneKey", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Windows.Forms.RadioButton).Checked = True
                PKeys(f, "TYCS", Windows.Forms.Keys.Enter)
                Assert.Equal(0, f.oDSGrid.Tables(0).Rows.Count)
            End Using
        Finally
            oTimer.Stop()
            PRunSql("update TSystemPara set JPara = 20 where JID = 41018")
            Call New ClientData().PSelect("TSystemPara", " where JID = 41018")
        End Try
        Assert.Equal(1, iSeen)
    End Sub

    ' 收款员日报表 61904 through 011's loading (the query dialog's condition for today): a sale rung up and uploaded
    ' by cashier c3 shows as c3's cash for the day (the other tests' bills of today are user 2's).
    <Fact>
    Public Sub CashiersDailyReportShowsTheUploadedSale()
        Assert.True(iCreate = 1, sError)
        If PRunSql("select * from TUser where JUserCode = 'c3'").Rows.Count = 0 Then PRunSql("insert into TUser (JUserCode, JUserName, JUserGroupID) values ('c2', '收款员', 1), ('c3', '收款员乙', 1); insert into TStock (JClassCode, JClassName, JDeptID) values ('01', '仓库', 1); insert into TPosSettlement (JClassCode, JClassName, JMarkID) values ('002', '储值卡', 1)")
        Dim oTimer = PMessageCloser()
        Using f = PSalesForm("13")
            f.iUserID = CInt(PRunSql("select JID from TUser where JUserCode = 'c3'").Rows(0)(0))
            PKeys(f, "P01", Windows.Forms.Keys.Enter)
            PKeys(f, "", Windows.Forms.Keys.End)
        End Using
        QueryClientReport.PUseAccountSet(iAcc)
        Using r = QueryClientReport.POpenReport(61904, Today, Today)
            oTimer.Stop()
            Dim g = QueryClientReport.PGrid(r) ' the builder's columns shown with their captions
            Assert.Equal({"日期", "机构", "金额", "收款员", "结算方式"}, {"JBillDate", "JDeptName", "JBillAmt", "JUserName", "JSettlementName"}.Select(Function(c) If(g.Cols(c).Visible, CStr(g(0, g.Cols(c).Index)), "")))
            Assert.Equal({"总部 现金=3"}, QueryClientReport.PTable(r).Select("JUserName = '收款员乙'").Select(Function(x) x("JDeptName") & " " & x("JSettlementName") & "=" & CDec(x("JBillAmt")).ToString("0.##")))
        End Using
    End Sub

    ' 收款 with the stored-value card's settlement code in 输入: frmSaveCardCollect takes 2.00 of 4.50 from card C001,
    ' the rest is cash; the card's collection row goes up with the bill.
    <Fact>
    Public Sub CardPaymentGivesTheCardsCollectionRow()
        Assert.True(iCreate = 1, sError)
        TortaNo.frmEventSupport.objClientData = New ClientData
        If PRunSql("select * from TSaveCard where JSaveCardCode = 'C001'").Rows.Count = 0 Then PRunSql("insert into TSaveCard (JSaveCardCode, JSaveCardName, JOpenAmt, JStateID, JCardType) values ('C001', '王五', 100, 1, 1)")
        Dim iCardID = CInt(PRunSql("select JID from TSaveCard where JSaveCardCode = 'C001'").Rows(0)(0))
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 500}
        AddHandler oTimer.Tick, Sub()
                                    For Each c In Windows.Forms.Application.OpenForms.OfType(Of TortaNo.frmSaveCardCollect).ToArray
                                        oTimer.Stop()
                                        Dim oBox = Function(s As String) CType(c.GetType().GetProperty(s, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(c), Windows.Forms.TextBox)
                                        oBox("txtJCardNOTxt").Text = "C001" : PRun(c, "PGetCardByCode")
                                        PRun(c, "txtPw_Leave", Nothing, EventArgs.Empty)
                                        oBox("txtAmt").Text = "2" : PRun(c, "txtAmt_Leave", Nothing, EventArgs.Empty)
                                        PRun(c, "btnSubmit_Click", Nothing, EventArgs.Empty)
                                    Next
                                End Sub
        oTimer.Start()
        Using f = PSalesForm("9")
            PKeys(f, "P02", Windows.Forms.Keys.Enter)
            PKeys(f, "002", Windows.Forms.Keys.End)
        End Using
        oTimer.Stop()
        Dim t = PRunSql("select c.JSettlementID, c.JCollectAmt, c.JSaveCardID, c.JCreditCardNO from TPosCollectGrid c join TPosBill b on b.JID = c.JBillID where b.JSequenceID = 9 and b.JMachineID = 1")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal({"2", "2", iCardID.ToString, "C001"}, {CInt(t.Rows(0)(0)).ToString, CDec(t.Rows(0)(1)).ToString("0.##"), CInt(t.Rows(0)(2)).ToString, CStr(t.Rows(0)(3))})
    End Sub

    ' 单价 not below the lowest price (refused with its message), 整单折 within the cashier's right 20007 and not below
    ' the cashier's TPosOperGoodsDisc limit (85%: 80 refused, 90 taken from the list price).
    <Fact>
    Public Sub PriceAndDiscountKeepToTheirLimits()
        Assert.True(iCreate = 1, sError)
        Dim oTimer = PMessageCloser()
        Using f = PSalesForm("11")
            If PRunSql("select * from TPosOperGoodsDisc where JInputrID = 2").Rows.Count = 0 Then PRunSql("insert into TUserFunc (JUserID, JFunctionID, JOperationID) values (2, 20007, 1); insert into TPosOperGoodsDisc (JInputrID, JWholeDiscRate, JSingleDiscRate) values (2, 0.85, 1)")
            Dim t = ClientPara.oPosDataDS.Tables.Add("TGoods") : t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JMinInPrice", GetType(Decimal))
            t.Rows.Add(PRunSql("select JID from TGoods where JGoodsCode = 'P01'").Rows(0)(0), 2.5D)
            t = ClientPara.oPosDataDS.Tables.Add("TGoodsPrice") : t.Columns.Add("JGoodsID", GetType(Integer)) : t.Columns.Add("JMultiUnitID", GetType(Integer)) : t.Columns.Add("JMinInPrice", GetType(Decimal))
            ClientPara.oPosDataDS.Tables.Add("TUserFunc") : ClientPara.oPosDataDS.Tables.Add("TPosOperGoodsDisc") ' asked on the server
            PKeys(f, "P01", Windows.Forms.Keys.Enter)
            PKeys(f, "", Windows.Forms.Keys.Divide) : PKeys(f, "2", Windows.Forms.Keys.Enter)
            Assert.Equal(3D, CDec(f.oDSGrid.Tables(0).Rows(0)("JGridPrice")))
            PKeys(f, "", Windows.Forms.Keys.Divide) : PKeys(f, "2.6", Windows.Forms.Keys.Enter)
            Assert.Equal(2.6D, CDec(f.oDSGrid.Tables(0).Rows(0)("JGridAmt")))
            PKeys(f, "", Windows.Forms.Keys.PageDown) : PKeys(f, "80", Windows.Forms.Keys.Enter)
            PKeys(f, "", Windows.Forms.Keys.PageDown) : PKeys(f, "90", Windows.Forms.Keys.Enter)
            Assert.Equal(2.7D, CDec(f.oDSGrid.Tables(0).Rows(0)("JGridAmt")))
        End Using
        oTimer.Stop()
        Assert.Equal(2, iSeen)
    End Sub

End Class
