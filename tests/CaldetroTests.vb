Imports System.Reflection
Imports Xunit
Imports ClientDataManage

' 013's start-up (MDIForm's own loading step) and AccEdit's voucher, against a new account set (001's
' AccountSet restores the template into the SQL Server stand-in) with the middle layer in-process.
' Needs PostgreSQL with role sa / password sa.
Public Class CaldetroTests
    Implements IDisposable
    Private oBoxTimer As Windows.Forms.Timer
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9913", sError)
        TestServer.PUseMiddleLayer(9913, 1)
        ClientPara.iUserID = 1 : ClientPara.iDeptID = 0 : ClientPara.iCurYear = Today.Year : ClientPara.iCurMonth = Today.Month
    End Sub

    ' Answers the program's message boxes and dialogs so that its save and refusal paths run through.
    Private Sub PAnswerBoxes()
        oBoxTimer = New Windows.Forms.Timer With {.Interval = 200}
        AddHandler oBoxTimer.Tick, AddressOf PCloseBoxes
        oBoxTimer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oBoxTimer IsNot Nothing Then oBoxTimer.Stop() ' other test classes' dialogs stay open
    End Sub

    Private Shared Sub PCloseBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(o) o.Modal).ToList
            f.Close()
        Next
    End Sub

    Private Shared Function PGet(ByVal o As Object, ByVal sName As String) As Object
        Return o.GetType.GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Private Shared Function PCall(ByVal o As Object, ByVal sMethod As String, ByVal ParamArray a() As Object) As Object
        Return o.GetType.GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, a)
    End Function

    Private Shared Function PNew(ByVal sTable As String, ByVal ParamArray v() As Object) As Integer
        Dim o = ClientShare.UISupportForm.objClientData
        Dim d = o.PSelect(sTable, " where 1 = 0")
        Dim r = d.Tables(0).NewRow
        For i = 0 To v.Length - 1 Step 2 : r(CStr(v(i))) = v(i + 1) : Next
        d.Tables(0).Rows.Add(r)
        Assert.True(o.PUpdate(d))
        Return o.PSelect(sTable, " where " & v(0) & " = '" & v(1) & "'").Tables(0).Rows(0)("JID")
    End Function

    <Fact>
    Public Sub StartUpLoadsPeriodBooksAndTrialMenus()
        Assert.True(iCreate = 1, sError)
        PAnswerBoxes()
        Dim f As New CALDETRO.MDIForm
        Dim oDS As New DataSet
        oDS.ReadXml(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CALDETRO.MDIForm).Assembly.Location), "CFixInfo.xml"), XmlReadMode.ReadSchema)
        GetType(CALDETRO.MDIForm).GetField("oDS", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, oDS)
        GetType(CALDETRO.MDIForm).GetField("objSystemLogic", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, New SystemShare.SystemLogic)
        SystemShare.SystemPara.iNetTryID = 2
        PCall(f, "PSetMDILoadValue")
        SystemShare.SystemPara.iNetTryID = 0
        Assert.Equal("业务期间：" & Today.Year & "年" & Today.Month & "月", PGet(f, "stbMDI").Panels(2).Text)
        ' trial mode: no password change, month closing or server shutdown
        For Each s In {"mnuReplacePassWord", "mnuToNextMonth", "mnuToLastMonth", "mnuCloseServer"}
            Assert.False(PGet(f, s).Enabled, s)
        Next
        Assert.True(PGet(f, "mnuAccAdd").Enabled)
        ' the docked book list: the CFixInfo rows of the book reports, in the program's order
        Assert.Equal({"总账", "科目汇总表", "明细账", "余额表"}, CType(PGet(f, "lsvBill"), Windows.Forms.ListView).Items.Cast(Of Windows.Forms.ListViewItem).Take(4).Select(Function(i) i.Text))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub VoucherEnteredSavedCheckedAndReadBack()
        Assert.True(iCreate = 1, sError)
        PAnswerBoxes()
        Dim iClass As Integer = ClientShare.UISupportForm.objClientData.PSelect("TAccBillClass", "").Tables(0).Rows(0)("JID") ' the voucher's default class
        Dim iCash = PNew("TAccount", "JAccCode", "1001", "JAccName", "现金", "JDCID", 1, "JClassID", 1)
        Dim iIncome = PNew("TAccount", "JAccCode", "5101", "JAccName", "收入", "JDCID", -1, "JClassID", 5)
        Dim f As New AccEdit.AccBill With {.iFuncID = 1701, .iOperationID = 35010}
        f.Show()
        Dim g = CType(GetType(ClientShare.UISupportForm).GetField("objDataSet", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), DataSet).Tables(0)
        g.Rows.Add(g.NewRow) : g.Rows.Add(g.NewRow)
        g.Rows(0)("JMemo") = "收现" : g.Rows(0)("JAccID") = iCash : g.Rows(0)("JDebitAmt") = 100D
        g.Rows(1)("JMemo") = "收现" : g.Rows(1)("JAccID") = iIncome : g.Rows(1)("JCreditAmt") = 90D
        Assert.False(CBool(PCall(f, "PSave"))) ' unbalanced: refused
        g.Rows(1)("JCreditAmt") = 100D
        PPress(f, "PAdding") ' a line added and left blank: dropped by the save, not a failed save
        Assert.True(CBool(PCall(f, "PSave")))
        f.Close()
        Dim o = ClientShare.UISupportForm.objClientData
        Dim h = o.PSelect("TAccBill", " where JBillType = " & iClass).Tables(0)
        Assert.Equal(1, CInt(h.Rows(0)("JBillCode")))
        Assert.Equal(2, o.PSelect("TAccGrid", " where JBillID = " & CInt(h.Rows(0)("JID"))).Tables(0).Rows.Count)
        Assert.Equal(0, CInt(h.Rows(0)("JMakerID"))) ' not 记账 until 记账 (books read JMakerID > 0)
        Assert.Equal(100D, CDec(o.PSelect("TAccGrid", " where JBillID = " & CInt(h.Rows(0)("JID")) & " and JAccID = " & iIncome).Tables(0).Rows(0)("JCreditAmt")))
        ' audited in the voucher list (1701, 35040): the checker is the operator, a second press takes it back
        Dim b As New AccEdit.AccBillBrowse With {.iFuncID = 1701, .iOperationID = 35040, .oAccBillEdit = New AccEdit.AccBill}
        b.Show()
        PCall(b, "PRun", "PChkBill")
        Assert.Equal(1, CInt(o.PSelect("TAccBill", " where JID = " & CInt(h.Rows(0)("JID"))).Tables(0).Rows(0)("JChkrID")))
        ' 记账 (the middle layer's PChargeAccount, as AccData calls it) sets the poster, 反记账 clears it
        For Each bMark In {True, False}
            Assert.Equal(1, New DataAccess.TransAccBill().PChargeAccount(BasicClientData.iDALPara, bMark, 1))
            Assert.Equal(If(bMark, 1, 0), CInt(o.PSelect("TAccBill", " where JID = " & CInt(h.Rows(0)("JID"))).Tables(0).Rows(0)("JMakerID")))
        Next
        PCall(b, "PRun", "PChkBill")
        Assert.Equal(0, CInt(o.PSelect("TAccBill", " where JID = " & CInt(h.Rows(0)("JID"))).Tables(0).Rows(0)("JChkrID")))
        b.Close()
    End Sub

    ' 凭证类别 and 出纳日记账: two rows added and saved at once are both written (the middle layer writes every row only
    ' under the V names of these tables).
    <Fact>
    Public Sub GridFormsSaveEveryNewRow()
        Assert.True(iCreate = 1, sError)
        PAnswerBoxes()
        Dim iClasses = TestServer.PSelect("TAccBillClass", "").Rows.Count
        Dim f As New AccEdit.AccBillClass With {.iFunctionID = 33520}
        f.Show()
        Dim t = TestServer.PData(f, "objDataSet")
        For Each s In {"转1", "转2"}
            PPress(f, "PAdding")
            t.Rows(t.Rows.Count - 1)("JClassCode") = s : t.Rows(t.Rows.Count - 1)("JClassName") = s
        Next
        Assert.True(CBool(PCall(f, "PSave")))
        f.Close()
        Assert.Equal(iClasses + 2, TestServer.PSelect("TAccBillClass", "").Rows.Count)
        Dim c As New AccEdit.CasherBrowse With {.iFuncID = 11787}
        c.Show()
        t = TestServer.PData(c, "objDataSet")
        For Each d In {10D, 20D}
            PPress(c, "PAdding")
            t.Rows(t.Rows.Count - 1)("JDebitAmt") = d : t.Rows(t.Rows.Count - 1)("JCreditAmt") = 0D
        Next
        Assert.True(CBool(PCall(c, "PSave")))
        c.Close()
        Assert.Equal(30D, TestServer.PSelect("TUnitBankDaily", "").Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("JDebitAmt"))))
    End Sub

    ' 部门资料 (BasicEdit, as CALDETRO opens it: 30100, choose type 2): a new department under the picked branch (总部, type 1)
    ' is a department (type 0) there, so the middle layer's walk to its accounting branch ends and the save returns.
    <Fact>
    Public Sub NewDepartmentSavesUnderThePickedBranch()
        Assert.True(iCreate = 1, sError)
        PAnswerBoxes()
        Dim f As New BasicEdit.BasicSortForm With {.iFunctionID = 30100, .iChooseType = 2}
        f.Show()
        Dim g = CType(GetType(BasicEdit.BasicGridForm).GetProperty("flgBasic", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
        g.Row = g.Rows.Fixed ' 01 总部
        PPress(f, "PAdding")
        Dim t = TestServer.PData(f, "objDataSet")
        t.Rows(t.Rows.Count - 1)("JClassCode") = "0101" : t.Rows(t.Rows.Count - 1)("JClassName") = "财务部"
        Dim oSave = Threading.Tasks.Task.Run(Function() CBool(PCall(f, "PSave")))
        Assert.True(oSave.Wait(60000), "the save did not return")
        Assert.True(oSave.Result)
        f.Close()
        Dim r = TestServer.PSelect("TDepartment", " where JClassCode = '0101'").Rows(0)
        Assert.Equal({1, 0, 1}, {CInt(r("JParentID")), CInt(r("JDeptType")), CInt(r("JIndieDeptID"))})
    End Sub

    ' 职员 (31200) shown and saved: the record's binary column is not bound to a text box, so validation passes.
    <Fact>
    Public Sub EmployeeShownAndSaved()
        Assert.True(iCreate = 1, sError)
        PAnswerBoxes()
        Dim f As New BasicEdit.EmployeeForm With {.iFunctionID = 31200, .iOperationID = 35010}
        f.Show()
        Dim r = TestServer.PData(f, "objDataSet").Rows(0)
        r("JEmpCode") = "E01" : r("JEmpName") = "张三"
        Assert.True(CBool(PCall(f, "PSave")))
        f.Close()
        Assert.Equal("张三", TestServer.PSelect("TEmployee", " where JEmpCode = 'E01'").Rows(0)("JEmpName"))
    End Sub

End Class
