Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports ClientDataManage

' 013 CALDETRO's books as a user runs them: accounts 1001/6001/4103, two balanced vouchers saved, audited and
' 记账 (AccEdit, 006 AccData), then the reports of 011 opened as CALDETRO opens them (query dialog answered
' with the current month). Needs PostgreSQL with role sa / password sa.
Public Class AccReportsTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9970", sError)
        TestServer.PUseMiddleLayer(9970, 1)
        ClientPara.iCurYear = Today.Year : ClientPara.iCurMonth = Today.Month
        ClientPara.iUserID = 1 : ClientPara.iDeptID = 1
        If iCreate <> 1 Then Exit Sub
        Using PAnswer()
            PSaveAccount("1001", 1, 1) : PSaveAccount("6001", -1, 5) : PSaveAccount("4103", -1, 3)
            For Each v In {New Object() {"6001", 300D}, New Object() {"4103", 50.5D}}
                Dim f As New AccEdit.AccBill With {.iFuncID = 1701, .iOperationID = 35010}
                f.Show()
                Dim g = PData(f, "objDataSet")
                g.Rows.Add(g.NewRow) : g.Rows.Add(g.NewRow)
                g.Rows(0)("JMemo") = "收现" : g.Rows(0)("JAccID") = PAccID("1001") : g.Rows(0)("JDebitAmt") = v(1)
                g.Rows(1)("JMemo") = "收现" : g.Rows(1)("JAccID") = PAccID(v(0)) : g.Rows(1)("JCreditAmt") = v(1)
                PRun(f, "PSave")
                f.Close()
            Next
            Dim b As New AccEdit.AccBillBrowse With {.iFuncID = 1701, .iOperationID = 35040}
            b.Show()
            Dim flg = CType(GetType(AccEdit.AccGridForm).GetProperty("flgAcc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(b), C1.Win.C1FlexGrid.C1FlexGrid)
            For i = 0 To 1
                flg.Row = flg.Rows.Fixed + i
                b.GetType().GetMethod("PRun", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {"PChkBill"})
            Next
            b.Close()
            Call New AccData().PChargeAccount(True)
        End Using
    End Sub

    Private Shared Function PAccID(ByVal sCode As String) As Integer
        Return CInt(PSelect("TAccount", " where JAccCode = '" & sCode & "'").Rows(0)("JID"))
    End Function

    ' Modal windows answered as a user answers them: the query dialog with this month, questions with 是.
    Private Shared Function PAnswer() As IDisposable
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                        If TypeOf f Is QueryClient.TSReportQueryConditionForm Then
                                            CType(f, QueryClient.TSReportQueryConditionForm).PSetCondition(Today.AddDays(1 - Today.Day), Today)
                                            f.DialogResult = DialogResult.OK
                                        Else
                                            f.DialogResult = DialogResult.Yes
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    ' The report as CALDETRO opens it (MDIForm_AccMenus: iReportJID, bMemSys; the query dialog answered), its grid.
    Private Shared Function POpenReport(ByVal iReportJID As Integer) As C1.Win.C1FlexGrid.C1FlexGrid
        Dim f As New QueryClient.TSReportOutputForm With {.iReportJID = iReportJID, .bMemSys = True}
        Using PAnswer()
            f.Show()
        End Using
        Return CType(GetType(QueryClient.TSReportOutputForm).GetField("_grdList", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
    End Function

    ' 科目余额表, 总账, 明细账 and 科目汇总表 of the month show the vouchers' debit on 1001 (350.50) in a visible column; the
    ' administrator sees amounts (数量金额权限), and 科目汇总表's columns carry the report body's captions and pixel widths.
    <Fact>
    Public Sub BooksOfTheMonthShowTheVouchers()
        Assert.True(iCreate = 1, sError)
        For Each iRep In {61751, 61752, 61753, 61754}
            Using g = POpenReport(iRep)
                Dim iCol = g.Cols("JDebitAmt").Index
                Assert.True(g.Cols(iCol).Visible, iRep & " JDebitAmt hidden")
                Assert.Contains(Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed), Function(r) Val(CStr(If(g(r, iCol), "").ToString)) = 350.5)
                If iRep = 61754 Then Assert.Equal("本期借方金额", CStr(g(0, iCol))) : Assert.Equal(80, g.Cols(iCol).Width) ' JCoustomWith, pixels
                g.FindForm.Close()
            End Using
        Next
    End Sub

    ' 凭证生成 of a 费用单 (1503): the middle layer groups the expense lines by their item (JAux3), which the bill's line
    ' view gives, so the voucher is made and its debit line keeps the item.
    <Fact>
    Public Sub ExpenseBillMakesItsVoucher()
        Assert.True(iCreate = 1, sError)
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX9970;user id=sa;password=sa")
            c.Open()
            Using cmd As New Data.SqlClient.SqlCommand("INSERT TIncomeExpensesBill (JBillType,JDeptID,JBillDate,JBillCode,JBillAmt) VALUES (1503,1,'" & Today.ToString("yyyy-MM-dd") & "','FY01',80) " &
                "INSERT TIncomeExpensesGrid (JBillID,JClassID,JGridAmt) SELECT max(JID),7,80 FROM TIncomeExpensesBill " &
                "INSERT TAccForBillTrans (JDeptID,JFunctionID,JItemID,JAccID) VALUES (1,306102,7," & PAccID("4103") & "),(1,307101,0," & PAccID("1001") & ")", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Using oTimer = PAnswer(), f As New AccEdit.CreateAccBillForm With {.iFunctionID = 80123}
            f.Show()
            CType(f.GetType.GetField("cmbKind", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), ComboBox).SelectedIndex = 8 ' 费用单
            PRun(f, "PLoadData")
            f.GetType().GetMethod("PRun", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"PAutoGen"})
        End Using
        Assert.True(CInt(PSelect("TIncomeExpensesBill", " where JBillCode = 'FY01'").Rows(0)("JAccBillID")) > 0)
        Dim oDebit = PSelect("TAccGrid", " where JDebitAmt = 80").Rows.Cast(Of DataRow).Single
        Assert.Equal(PAccID("4103"), CInt(oDebit("JAccID")))
        Assert.Equal(7, CInt(oDebit("JAux3")))
    End Sub

    ' 固定资产: a card (12000, 60 months) saved with its depreciation expense account, 计提 and 生成 in 计提折旧: the voucher
    ' debits the expense account and credits 累计折旧 with 200 each.
    <Fact>
    Public Sub DepreciationMakesBalancedVoucher()
        Assert.True(iCreate = 1, sError)
        Using PAnswer()
            PSaveAccount("1601", 1, 1) : PSaveAccount("1602", -1, 1) : PSaveAccount("6602", 1, 5)
            Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX9970;user id=sa;password=sa")
                c.Open()
                Call New Data.SqlClient.SqlCommand("UPDATE TAccount SET JAccName = '累计折旧' WHERE JAccCode = '1602'", c).ExecuteNonQuery()
            End Using
            Dim f As New AccEdit.FixedAsset With {.iFunctionID = 30773, .iOperationID = 35010, .AssetInputStatus = 1}
            f.Show()
            CType(GetType(AccEdit.FixedAsset).GetField("cmbExpenses", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), ComboBox).SelectedValue = PAccID("6602")
            PPress(f, "PAdding")
            Dim r = PData(f, "objDataSet").Rows(0)
            r("JAssetName") = "电脑" : r("JOpenAmt") = 12000D : r("JUseableMonth") = 60D : r("JFixAccID") = PAccID("1601") : r("JDepreciationAccID") = PAccID("1602")
            PRun(f, "PSave")
            f.Close()
            ClientPara.iCurrYearMonth = Today.Year * 100 + Today.Month ' as the log-in sets it
            Dim d As New AccEdit.AssetDepreciation With {.iFunctionID = 1705}
            d.Show()
            PPress(d, "PCalculator")
            PPress(d, "PSave")
            PPress(d, "PAutoGen")
            d.Close()
        End Using
        Dim g = PSelect("TAccGrid", " where JBillID = (select JBillID from TAccGrid where JDebitAmt = 200)").Rows.Cast(Of DataRow)
        Assert.Equal({PAccID("6602"), PAccID("1602")}, g.Select(Function(x) CInt(x("JAccID"))).OrderByDescending(Function(x) x = PAccID("6602")))
        Assert.Equal(g.Sum(Function(x) CDec(x("JDebitAmt"))), g.Sum(Function(x) CDec(x("JCreditAmt"))))
    End Sub

    ' 多栏式明细账: a ledger defined with two columns (6001, 4103) in AccEdit's AccMultiCol, then opened as the program opens it
    ' (the query dialog picks the ledger): one amount column per defined account, with the vouchers' 300 on 6001.
    <Fact>
    Public Sub MultiColumnLedgerShowsItsColumns()
        Assert.True(iCreate = 1, sError)
        Using PAnswer()
            Dim f As New AccEdit.AccMultiCol With {.iFunctionID = 61764}
            f.Show()
            PPress(f, "PAdding")
            Dim r = PData(f, "objDataSet").Rows(0)
            r("JMultiColName") = "收入" : r("JAccID") = PAccID("6001")
            For Each s In {"6001", "4103"}
                PPress(f, "PAutoGen")
                Dim t = CType(GetType(AccEdit.AccMultiCol).GetField("oColDS", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), DataSet).Tables(0)
                t.Rows(t.Rows.Count - 1)("JAccID") = PAccID(s) : t.Rows(t.Rows.Count - 1)("JDisplayName") = "科目" & s
            Next
            PPress(f, "PSave")
            f.Close()
        End Using
        Assert.Equal(2, PSelect("TAccMultiColGrid", " where JBillID = (select JID from TAccMultiColBill where JMultiColName = '收入')").Rows.Count)
        Using g = POpenReport(61764)
            Dim iCol = g.Cols("JAccMutilCol_" & PAccID("6001") & "Amt").Index
            Assert.True(g.Cols(iCol).Visible)
            Assert.Contains(Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed), Function(i) Val(CStr(If(g(i, iCol), "").ToString)) = 300)
            g.FindForm.Close()
        End Using
    End Sub

    ' 日记账 (61763) offers the accounts to pick: its columns are 明细账's (the template copies them as the code's upgrade
    ' step does), so the report gets past its column check to the account list.
    <Fact>
    Public Sub JournalOffersTheAccounts()
        Assert.True(iCreate = 1, sError)
        Using g = POpenReport(61763)
            Dim cmb = CType(GetType(QueryClient.TSReportOutputForm).GetField("_cmbAccID", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(g.FindForm), ComboBox)
            Assert.Contains(cmb.Items.Cast(Of DataRowView), Function(r) CStr(r("JAccName")) = "1001 科目1001")
            g.FindForm.Close()
        End Using
    End Sub

End Class
