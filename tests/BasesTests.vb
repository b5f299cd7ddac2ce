Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports ClientDataManage

' The written bases (ClientShare, BasicEdit, AccEdit) as a user meets them: rights per operation, bill amounts,
' yes/no flags, new rows, department parameters, typed fields; against a new account set with the middle layer
' in-process. Needs PostgreSQL with role sa / password sa.
Public Class BasesTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9920", sError)
        TestServer.PUseMiddleLayer(9920, 1)
        ClientPara.iCurYear = Today.Year : ClientPara.iCurMonth = Today.Month ' the log-in's period, which the report forms read
    End Sub

    Private Shared bAnswerYes As Boolean

    ' Message boxes are closed (or answered 是 where bAnswerYes is set) and their texts kept, so that a test sees which message was shown.
    Private Shared Function PCloseMessages(Optional ByVal lTexts As List(Of String) = Nothing) As IDisposable
        Dim oTimer As New Timer With {.Interval = 500}
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                        If lTexts IsNot Nothing Then lTexts.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))))
                                        If bAnswerYes Then f.DialogResult = DialogResult.Yes Else f.Close()
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function


    ' A toolbar button clicked as the user clicks it (through the base's toolbar handler).
    Private Shared Sub PClick(ByVal oForm As ClientShare.UISupportForm, ByVal sTag As String)
        Dim oButton = CType(GetType(ClientShare.UISupportForm).GetProperty("tlbUISupport", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm), ToolBar).Buttons.Cast(Of ToolBarButton).First(Function(b) CStr(b.Tag) = sTag)
        GetType(ClientShare.UISupportForm).GetMethod("tlbUISupport_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {oForm, New ToolBarButtonClickEventArgs(oButton)})
    End Sub

    ' A bill of one line (quantity at 12.5, goods 7 unless named), entered as a user enters it: the amounts are the form's.
    Private Shared Function PSavePurchaseBill(ByVal iBillType As Integer, Optional ByVal dQty As Decimal = 3D, Optional ByVal iGoodsID As Integer = 7) As Integer
        Dim f As New BasicEdit.PurchSaleBillForm With {.iFunctionID = iBillType, .iOperationID = 35010}
        PRun(f, "PLoadRecord")
        Dim g = PData(f, "oGridDS")
        g.Rows.Add(g.NewRow)
        g.Rows(0)("JGoodsID") = iGoodsID : g.Rows(0)("JGridQty") = dQty : g.Rows(0)("JGridPrice") = 12.5D
        Assert.True(CBool(PRun(f, "PSave")))
        Return CInt(PSelect("TStockIOBill", " where JBillCode = '" & CStr(PData(f, "objDataSet").Rows(0)("JBillCode")) & "'").Rows(0)("JID"))
    End Function

    <Fact>
    Public Sub BillAmountsComputedFromItsLines()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Dim iID = PSavePurchaseBill(1101)
            Assert.Equal(37.5D, CDec(PSelect("TStockIOGrid", " where JBillID = " & iID).Rows(0)("JGridAmt")))
            Assert.Equal(37.5D, CDec(PSelect("TStockIOBill", " where JID = " & iID).Rows(0)("JBillAmt")))
        End Using
    End Sub

    ' A user without 删除 (35030) on 1101 is refused in the bill list (110199) with 60091; the administrator deletes.
    <Fact>
    Public Sub DeleteRefusedWithoutTheRight()
        Assert.True(iCreate = 1, sError)
        Dim lTexts As New List(Of String)
        Using PCloseMessages(lTexts)
            Dim iID = PSavePurchaseBill(1101)
            Dim f As New BasicEdit.BillBrowseForm With {.iFunctionID = 110199, .sVSelectCondition = " where JID = " & iID}
            f.PFlashListBox()
            Dim flg = CType(GetType(ClientShare.BrowseListForm).GetProperty("flgBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            flg.Row = flg.Rows.Fixed
            Dim iUser = ClientPara.iUserID
            ClientPara.iUserID = 99
            Try
                PClick(f, "PDelete")
            Finally
                ClientPara.iUserID = iUser
            End Try
            Application.DoEvents() : Threading.Thread.Sleep(700) : Application.DoEvents()
            Assert.Equal(1, PSelect("TStockIOBill", " where JID = " & iID).Rows.Count)
            Assert.Contains(lTexts, Function(s) s.Contains("没有此项操作权限"))
            ClientPara.iUserID = 1 : bAnswerYes = True
            Try
                PClick(f, "PDelete")
            Finally
                bAnswerYes = False
            End Try
            Assert.Equal(0, PSelect("TStockIOBill", " where JID = " & iID).Rows.Count)
        End Using
    End Sub

    ' A user saved with 数量金额权限 reads back as the code tests it (objRow("JQtyAmtManage") = True).
    <Fact>
    Public Sub UserFlagReadBackAsTrue()
        Assert.True(iCreate = 1, sError)
        Dim ds = ClientShare.UISupportForm.objClientData.PSelect("TUser", " where JID = 1")
        ds.Tables(0).Rows(0)("JQtyAmtManage") = True
        Assert.True(ClientShare.UISupportForm.objClientData.PUpdate(ds))
        Dim r = PSelect("TUser", " where JID = 1").Rows(0)
        Assert.True(r("JQtyAmtManage") = True)
    End Sub

    ' A department added in the department form (30100) holds the parameters of the department the user is in (01's,
    ' from the template): the middle layer gets them with the department.
    <Fact>
    Public Sub DepartmentAddedGetsItsParameters()
        Assert.True(iCreate = 1, sError)
        Assert.Equal(50, PSelect("TDeptPara", " where JDeptID = 1").Rows.Count)
        ClientPara.iDeptID = 1
        Using PCloseMessages()
            Dim f As New BasicEdit.BasicSortForm With {.iFunctionID = 30100}
            PRun(f, "PLoadData")
            Dim t = PData(f, "objDataSet")
            t.Rows.Add(t.NewRow)
            Dim r = t.Rows(t.Rows.Count - 1)
            r("JClassCode") = "0120" : r("JClassName") = "参数门店" : r("JParentID") = 1 : r("JDeptType") = 1
            Assert.True(CBool(PRun(f, "PSave")))
        End Using
        Dim iDept = CInt(PSelect("TDepartment", " where JClassCode = '0120'").Rows(0)("JID"))
        Dim p = PSelect("TDeptPara", " where JDeptID = " & iDept)
        Assert.Equal(50, p.Rows.Count)
        Assert.Equal(1, CInt(p.Select("JParaID = 7027")(0)("JPara")))
    End Sub

    ' A purchase (1101) and a sale (1201) of department 01 move the goods' stock in and out.
    <Fact>
    Public Sub PurchaseAndSaleMoveTheStock()
        Assert.True(iCreate = 1, sError)
        ClientPara.iDeptID = 1
        Dim iGoods As Integer
        Using PCloseMessages()
            Dim g As New BasicEdit.GoodsForm With {.iPoolGoodsID = 30900, .iOperationID = 35010}
            PRun(g, "PLoadRecord")
            Dim r = PData(g, "objDataSet").Rows(0)
            r("JGoodsCode") = "ST-01" : r("JGoodsName") = "库存货品"
            Assert.True(CBool(PRun(g, "PSave")))
            iGoods = CInt(PSelect("TGoods", " where JGoodsCode = 'ST-01'").Rows(0)("JID"))
            PSavePurchaseBill(1101, 5D, iGoods)
            PSavePurchaseBill(1201, 2D, iGoods)
        End Using
        Dim t = PSelect("VGoodsIOSList", " where JGoodsID = " & iGoods)
        Assert.Equal(5D, t.Rows.Cast(Of DataRow).Sum(Function(x) CDec(x("JCurrentInQty"))))
        Assert.Equal(2D, t.Rows.Cast(Of DataRow).Sum(Function(x) CDec(x("JCurrentOutQty"))))
    End Sub

    ' 按时间自动生成采购订单 (the MELVARIX menus' ClientData.PAutoBuildPurchOrderBill, answered 是) on the replenishment day of
    ' supplier AP-S: the branch orders its store's open request (3) and its own shortfall up to the maximum stock (10,
    ' none in stock), less what it has on order already (4).
    <Fact>
    Public Sub AutoPurchaseOrderFillsUpToTheMaximumStock()
        Assert.True(iCreate = 1, sError)
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX9920;user id=sa;password=sa"),
              cmd As New Data.SqlClient.SqlCommand("INSERT TSupClient (JSupClientCode,JSupClientName,JFunctionID) VALUES ('AP-S','补货供应商',30800) " &
                "INSERT TGoods (JGoodsCode,JGoodsName,JSupClientID) SELECT 'AP-01','补货货品',JID FROM TSupClient WHERE JSupClientCode = 'AP-S' " &
                "INSERT TPurcherPeriod (JSupClientID,JWeekDayID) SELECT JID, @iWeekDay FROM TSupClient WHERE JSupClientCode = 'AP-S' " &
                "INSERT TStockQtyAnalyse (JDeptID,JGoodsID,JMinStockQty,JMaxStockQty) SELECT 1,JID,2,10 FROM TGoods WHERE JGoodsCode = 'AP-01' " &
                "INSERT TDepartment (JClassCode,JClassName,JParentID,JDeptType) VALUES ('0150','补货门店',1,2) " &
                "INSERT TOrderBill (JBillDate,JBillType,JBillCode,JDeptID,JSecondDeptID,JSupClientID) SELECT getdate(),1303,'BH-AP',JID,1,0 FROM TDepartment WHERE JClassCode = '0150' " &
                "INSERT TOrderBill (JBillDate,JBillType,JBillCode,JDeptID,JSecondDeptID,JSupClientID) SELECT getdate(),1301,'CD-AP',1,0,JID FROM TSupClient WHERE JSupClientCode = 'AP-S' " &
                "INSERT TOrderGrid (JBillID,JGoodsID,JGridQty,JChkrQty) SELECT b.JID,g.JID,3,3 FROM TOrderBill b, TGoods g WHERE b.JBillCode = 'BH-AP' AND g.JGoodsCode = 'AP-01' " &
                "INSERT TOrderGrid (JBillID,JGoodsID,JGridQty,JChkrQty) SELECT b.JID,g.JID,4,4 FROM TOrderBill b, TGoods g WHERE b.JBillCode = 'CD-AP' AND g.JGoodsCode = 'AP-01'", c)
            cmd.Parameters.AddWithValue("@iWeekDay", CInt(Now.DayOfWeek))
            c.Open() : cmd.ExecuteNonQuery()
        End Using
        bAnswerYes = True
        Try
            Using PCloseMessages()
                Assert.True(ClientShare.UISupportForm.objClientData.PAutoBuildPurchOrderBill())
            End Using
        Finally
            bAnswerYes = False
        End Try
        Dim t = PSelect("TOrderGrid", " where JGoodsID in (select JID from TGoods where JGoodsCode = 'AP-01') and JBillID in (select JID from TOrderBill where JBillType = 1301)")
        Assert.Equal({4D, 9D}, t.Rows.Cast(Of DataRow).OrderBy(Function(x) CInt(x("JBillID"))).Select(Function(x) CDec(x("JGridQty"))))
    End Sub

    ' A letter in a typed head field (JStockID, Int32) is refused with 60125 and not written back; a number is taken.
    <Fact>
    Public Sub LetterInNumberFieldRefused()
        Assert.True(iCreate = 1, sError)
        Dim lTexts As New List(Of String)
        Using oTimer = PCloseMessages(lTexts), f As New BasicEdit.PurchSaleBillForm With {.iFunctionID = 1101, .iOperationID = 35010}
            f.Show()
            Dim txt = f.Controls.Find("txtJStockID", True)(0)
            Dim txtNext = f.Controls.Find("txtJMemo", True)(0)
            f.Activate() : Application.DoEvents()
            Assert.True(txt.Focus())
            txt.Text = "abc"
            txtNext.Focus() ' leaving the field, as Tab does
            Application.DoEvents() : Threading.Thread.Sleep(700) : Application.DoEvents()
            Assert.Contains(lTexts, Function(x) x.Contains("数据类型不能转换"))
            Assert.True(txt.Focused)
            Assert.Equal(0, CInt(PData(f, "objDataSet").Rows(0)("JStockID")))
            txt.Text = "3"
            txtNext.Focus()
            Assert.True(txtNext.Focused)
            Assert.Equal(3, CInt(PData(f, "objDataSet").Rows(0)("JStockID")))
        End Using
    End Sub

    ' An account gets the parent its code implies (0 at the top), so that the carry-over finds the leaf accounts.
    <Fact>
    Public Sub AccountGetsParentFromItsCode()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            For Each sCode In {"9901", "990101"}
                Dim f As New AccEdit.Account With {.accbrowse = New ClientShare.AccBrowse, .iOperationID = 35010}
                PRun(f, "PLoadData")
                Dim r = PData(f, "objDataSet").Rows(0)
                r("JAccCode") = sCode : r("JAccName") = "科目" & sCode : r("JDCID") = 1 : r("JClassID") = 5
                Assert.True(CBool(PRun(f, "PSave")))
            Next
        End Using
        Dim oTop = PSelect("TAccount", " where JAccCode = '9901'").Rows(0)
        Dim oLeaf = PSelect("TAccount", " where JAccCode = '990101'").Rows(0)
        Assert.Equal(0, CInt(oTop("JParentID")))
        Assert.Equal(CInt(oTop("JID")), CInt(oLeaf("JParentID")))
    End Sub

    ' 总账 (61752) of the current period shows a saved voucher's amounts (the balance view gives JParentID), the voucher
    ' list answers 科目汇总表's period condition (JYear, JMonth), and 期间损益结转 carries the income over, balanced.
    <Fact>
    Public Sub GeneralLedgerAndCarryOverOfAVoucher()
        Assert.True(iCreate = 1, sError)
        ClientPara.iUserID = 1 : ClientPara.iDeptID = 1 ' 总部, whose voucher numbers the template holds
        BasicClientData.objTransAccBill = New DataAccess.TransAccBill
        Dim iCash, iIncome As Integer
        Using PCloseMessages()
            PSaveAccount("1001", 1, 1) : PSaveAccount("6001", -1, 5) : PSaveAccount("4103", -1, 3)
            iCash = CInt(PSelect("TAccount", " where JAccCode = '1001'").Rows(0)("JID"))
            iIncome = CInt(PSelect("TAccount", " where JAccCode = '6001'").Rows(0)("JID"))
            Dim f As New AccEdit.AccBill With {.iFuncID = 1701, .iOperationID = 35010}
            f.Show()
            Dim g = PData(f, "objDataSet")
            g.Rows.Add(g.NewRow) : g.Rows.Add(g.NewRow)
            g.Rows(0)("JMemo") = "收现" : g.Rows(0)("JAccID") = iCash : g.Rows(0)("JDebitAmt") = 300D
            g.Rows(1)("JMemo") = "收现" : g.Rows(1)("JAccID") = iIncome : g.Rows(1)("JCreditAmt") = 300D
            Assert.True(CBool(PRun(f, "PSave")))
            f.Close()
        End Using
        Assert.Equal(600D, PSelect("VCurVoucherList", " where JYear = " & Today.Year & " and JMonth = " & Today.Month).Rows.Cast(Of DataRow).Sum(Function(x) CDec(x("JDebitAmt")) + CDec(x("JCreditAmt"))))
        Using f As New QueryClient.TSReportOutputForm With {.iReportJID = 61752, .sJYear1 = Today.Year, .sJYear2 = Today.Year, .sJMonth1 = Today.Month, .sJMonth2 = Today.Month, .iCurrentYear = Today.Year, .iCurrentMonth = Today.Month}
            GetType(QueryClient.TSReportOutputForm).GetField("bIncludeNoMarkBill", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, True)
            Dim t = CType(GetType(QueryClient.TSReportOutputForm).GetMethod("PGetGeneralLedger", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing), DataSet).Tables(0)
            Assert.Contains(t.Rows.Cast(Of DataRow), Function(x) x("JAccID").ToString = iCash.ToString AndAlso Val(x("JDebitAmt").ToString) = 300)
        End Using
        ' 期间损益结转 (80121) finds the leaf profit-and-loss account and makes a balanced carry-over voucher
        Dim iProfit = CInt(PSelect("TAccount", " where JAccCode = '4103'").Rows(0)("JID"))
        Using oTimer = PCloseMessages(), f As New AccEdit.AccCarryLoss With {.iFunctionID = 80121}
            f.Show()
            Dim pnl = CType(GetType(AccEdit.AccGridForm).GetField("pnlPara", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Control)
            pnl.Controls.OfType(Of ComboBox).Last.SelectedValue = iProfit
            bAnswerYes = True
            Try
                f.GetType().GetMethod("PRun", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"PAutoGen"})
            Finally
                bAnswerYes = False
            End Try
        End Using
        Dim oGrid = PSelect("TAccGrid", " where JAccID in (" & iIncome & "," & iProfit & ")")
        Assert.Equal(300D, oGrid.Rows.Cast(Of DataRow).Where(Function(x) CInt(x("JAccID")) = iIncome).Sum(Function(x) Val(x("JDebitAmt").ToString)))
        Assert.Equal(300D, oGrid.Rows.Cast(Of DataRow).Where(Function(x) CInt(x("JAccID")) = iProfit).Sum(Function(x) Val(x("JCreditAmt").ToString)))
    End Sub

    ' 科目余额表 (61751) laid out 两层 (format 2): the header code gives the grid the two header rows that 011's PChangeAccFormat
    ' writes 数量/金额 into, so the data rows keep their numbers.
    <Fact>
    Public Sub BalanceReportWritesIntoItsHeaderRows()
        Assert.True(iCreate = 1, sError)
        Dim t As New DataTable
        For Each sCol In {"JAccCode", "JAccName", "JDCName"} : t.Columns.Add(sCol) : Next
        For Each sCol In {"JOpenQty", "JOpenAmt", "JDebitQty", "JDebitAmt", "JCreditQty", "JCreditAmt", "JEndQty", "JEndAmt", "JOpenDebitAmt", "JOpenCreditAmt",
                          "JEndDebitAmt", "JEndCreditAmt", "JYearDebitQty", "JYearDebitAmt", "JYearCreditQty", "JYearCreditAmt"}
            t.Columns.Add(sCol, GetType(Decimal))
        Next
        t.Rows.Add("1001", "现金", "借", 0D, 50.5D, 0D, 300D, 0D, 0D, 0D, 350.5D, 50.5D, 0D, 350.5D, 0D, 0D, 300D, 0D, 0D)
        Using f As New QueryClient.TSReportOutputForm With {.iReportJID = 61751}
            Dim g = CType(GetType(QueryClient.TSReportOutputForm).GetField("_grdList", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            GetType(QueryClient.TSReportOutputForm).GetField("thisGrid", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, g)
            g.DataSource = t
            Call New ClientShare.Header().PHeaderCenterEtoC(g, 2, t.Columns.Count)
            GetType(QueryClient.TSReportOutputForm).GetMethod("PChangeAccFormat", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {2})
            Assert.Equal("数量", g(1, g.Cols("JOpenQty").Index))
            Assert.Equal(350.5D, CDec(g(g.Rows.Fixed, g.Cols("JEndAmt").Index)))
        End Using
    End Sub

    ' 固定资产增加: a card entered without accounts starts from cleared values, so 生成 finds no voucher lines and says so
    ' (60332) instead of failing in the middle layer on NULL accounts.
    <Fact>
    Public Sub AssetCardWithoutAccountsHasNoVoucherToMake()
        Assert.True(iCreate = 1, sError)
        ClientPara.iUserID = 1 : ClientPara.iDeptID = 0
        BasicClientData.objTransAccBill = New DataAccess.TransAccBill
        Dim lTexts As New List(Of String)
        Using oTimer = PCloseMessages(lTexts), f As New AccEdit.FixedAsset With {.AssetInputStatus = 1, .iFunctionID = 30773, .iOperationID = 35010}
            f.Show()
            PRun(f, "PAddRow")
            Dim t = PData(f, "objDataSet")
            t.Rows(0)("JAssetName") = "电脑" : t.Rows(0)("JOpenAmt") = 12000D
            Assert.True(CBool(PRun(f, "PSave")))
            PRun(f, "PLoadData")
            Dim g = CType(GetType(AccEdit.AccGridForm).GetProperty("flgAcc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            g.Row = g.Rows.Fixed
            f.GetType().GetMethod("PRun", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"PAutoGen"})
            Application.DoEvents() : Threading.Thread.Sleep(700) : Application.DoEvents()
        End Using
        Assert.Contains(lTexts, Function(x) x.Contains("没有需要生成的凭证"))
        Assert.DoesNotContain(lTexts, Function(x) x.Contains("Exception"))
    End Sub

End Class
