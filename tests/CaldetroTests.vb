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
        Assert.True(CBool(PCall(f, "PSave")))
        f.Close()
        Dim o = ClientShare.UISupportForm.objClientData
        Dim h = o.PSelect("TAccBill", " where JBillType = " & iClass).Tables(0)
        Assert.Equal(1, CInt(h.Rows(0)("JBillCode")))
        Assert.Equal(100D, CDec(o.PSelect("TAccGrid", " where JBillID = " & CInt(h.Rows(0)("JID")) & " and JAccID = " & iIncome).Tables(0).Rows(0)("JCreditAmt")))
        ' audited in the voucher list (1701, 35040): the checker is the operator, a second press takes it back
        Dim b As New AccEdit.AccBillBrowse With {.iFuncID = 1701, .iOperationID = 35040, .oAccBillEdit = New AccEdit.AccBill}
        b.Show()
        PCall(b, "PRun", "PChkBill")
        Assert.Equal(1, CInt(o.PSelect("TAccBill", " where JID = " & CInt(h.Rows(0)("JID"))).Tables(0).Rows(0)("JChkrID")))
        PCall(b, "PRun", "PChkBill")
        Assert.Equal(0, CInt(o.PSelect("TAccBill", " where JID = " & CInt(h.Rows(0)("JID"))).Tables(0).Rows(0)("JChkrID")))
        b.Close()
    End Sub

End Class
