Imports System.Windows.Forms
Imports Xunit

' 015's settings and data-clearing dialogs and 009's SQL log-in, against the SQL Server stand-in, with SAdminCon.xml
' whole (TestServer's columns and the rest of the shipped file's) and put back as it was afterwards.
Public Class ServerSettingsTests
    Implements IDisposable

    Private ReadOnly oSql As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private ReadOnly sXml As String = IO.Path.Combine(Application.StartupPath, "SAdminCon.xml")
    Private ReadOnly sOld As String = IO.File.ReadAllText(sXml)

    Public Sub New()
        Dim ds As New DataSet : ds.ReadXml(sXml)
        Dim t = ds.Tables(0)
        For Each s In {"JAdminPw", "JBackUpPath", "JBackupPassword"} : t.Columns.Add(s).DefaultValue = "" : Next
        For Each s In {"JTallaZoPara1", "JBackUpType", "JBackUpDays", "JBackUpHour"} : t.Columns.Add(s, GetType(Integer)).DefaultValue = 0 : Next
        t.Columns.Add("JLastBackUpTime", GetType(Date)).DefaultValue = #1/1/2026#
        For Each c As DataColumn In t.Columns
            If t.Rows(0).IsNull(c) Then t.Rows(0)(c) = c.DefaultValue
        Next
        ds.WriteXml(sXml, XmlWriteMode.WriteSchema)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.WriteAllText(sXml, sOld)
        DataAccess.MiddleLayerPara.oServerParaDS = Nothing
    End Sub

    Private Shared Function PFind(ByVal f As Form, ByVal sName As String) As Control
        Return f.Controls.Find(sName, True)(0)
    End Function

    ' Clicks a button, closing each message box the click shows.
    Private Shared Sub PClick(ByVal f As Form, ByVal sButton As String)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Namespace = "System.Windows.Forms").ToList()
                                   m.Close()
                               Next
                           End Sub
        t.Start()
        CType(PFind(f, sButton), Button).PerformClick()
        t.Stop()
    End Sub

    ' 自动备份参数设置 saves into the file the server's timer and exit prompt read, and reopens as saved.
    <Fact>
    Public Sub AutoBackupSettingsAreReadBackByTheServer()
        Dim f As New RalraRix.BackUpAutos
        f.Show()
        CType(PFind(f, "cmbJBackUpType"), ComboBox).SelectedIndex = 2
        PFind(f, "txtPath").Text = "/tmp/"
        PFind(f, "txtPassword").Text = "pw" : PFind(f, "txtPassword2").Text = "pw"
        PClick(f, "btnOK")
        Dim oRow = New RalraRix.ServerData().PReadXML("SAdminCon.xml").Tables(0).Rows(0)
        Assert.Equal(2, CInt(oRow("JBackUpType")))
        Assert.Equal("pw", SystemShare.sysFunction.PGetPassNumber(oRow("JBackupPassword")))
        Dim g As New RalraRix.BackUpAutos
        g.Show()
        Assert.Equal("pw", PFind(g, "txtPassword").Text)
        g.Close()
    End Sub

    ' SQL服务器参数设置 saves the password typed where 001 reads it to test it, and hands the running middle layer
    ' the settings as the file holds them (coded), as at start.
    <Fact>
    Public Sub ServerParaFormSavesWhatItTestsAndHandsItToTheMiddleLayer()
        Dim ds As New DataSet : ds.ReadXml(sXml)
        ds.Tables(0).Rows(0)("JLogPw") = SystemShare.sysFunction.PSetPassNumber("old")
        ds.WriteXml(sXml, XmlWriteMode.WriteSchema)
        Dim f As New RalraRix.ServerParaForm
        f.Show()
        PFind(f, "txtJLogPw").Text = "sa"
        f.ValidateChildren() ' as leaving the box for the button does
        PClick(f, "btnPSure")
        Assert.True(f.IsDisposed) ' 60157: the test passed
        Assert.Equal("sa", SystemShare.sysFunction.PGetPassNumber(New DataAccess.TransXml().PReadXml("SAdminCon.xml").Tables(0).Rows(0)("JLogPw")))
        Assert.Equal("sa", SystemShare.sysFunction.PGetPassNumber(DataAccess.MiddleLayerPara.oServerParaDS.Tables(0).Rows(0)("JLogPw")))
        Assert.Equal(1, New RalraRix.ServerData().PRunSelectCmd("select name from sysdatabases where name = 'master'", 0).Tables(0).Rows.Count)
    End Sub

    ' 财务数据清除 and 分销数据清除, partly: bills before the month chosen go, the later ones stay; 分销数据清除 in full.
    <Fact>
    Public Sub ClearsRemoveTheirRows()
        Dim sDB = "MELVARIX9930", sError = "", o As New RalraRix.ServerData
        Call New DataAccess.AccountSet().PDropDataBase(sDB)
        Assert.Equal(1, TestServer.PCreateAccountSet(sDB, sError))
        Try
            o.PRunCmd("insert into TAccBill (JBillDate) values ('2025-05-31') insert into TAccBill (JBillDate) values ('2025-06-01')", 9930)
            Dim oList As New DataSet : oList.Tables.Add().Columns.AddRange({New DataColumn("JAccountSetID", GetType(Integer)), New DataColumn("JAccountSetName"), New DataColumn("JDBName")})
            oList.Tables(0).Rows.Add(9930, "Test", sDB)
            Dim f As New RalraRix.BackupAccountForm With {.iOperationID = 2, .oListDS = oList}
            f.Show()
            CType(PFind(f, "rdbClearPart"), RadioButton).Checked = True
            CType(PFind(f, "nudYear"), NumericUpDown).Value = 2025 : CType(PFind(f, "nudMonth"), NumericUpDown).Value = 6
            PClick(f, "btnPSure")
            Dim oDS = o.PRunSelectCmd("select JBillDate from TAccBill", 9930)
            Assert.Equal({#6/1/2025#}, oDS.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0))).ToArray())
            ' 分销数据清除 keeping June on: every bill table it names has JBillDate, so May's bill and its detail go, June's stay
            o.PRunCmd("insert into TStockIOBill (JBillDate) values ('2025-05-31') insert into TStockIOBill (JBillDate) values ('2025-06-01') insert into TStockIOGrid (JBillID) select JID from TStockIOBill", 9930)
            f = New RalraRix.BackupAccountForm With {.iOperationID = 3, .oListDS = oList}
            f.Show()
            CType(PFind(f, "rdbClearPart"), RadioButton).Checked = True
            CType(PFind(f, "nudYear"), NumericUpDown).Value = 2025 : CType(PFind(f, "nudMonth"), NumericUpDown).Value = 6
            PClick(f, "btnPSure")
            oDS = o.PRunSelectCmd("select TStockIOBill.JBillDate from TStockIOGrid left join TStockIOBill on TStockIOBill.JID = TStockIOGrid.JBillID", 9930)
            Assert.Equal({#6/1/2025#}, oDS.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0))).ToArray())
            ' 分销数据清除, all of it: every table it names is there, so the bills go, and the sales tax history too
            o.PRunCmd("insert into TSaleTaxHist (JDate) values ('2025-05-31')", 9930)
            f = New RalraRix.BackupAccountForm With {.iOperationID = 3, .oListDS = oList}
            f.Show()
            PClick(f, "btnPSure")
            Assert.Equal(0, CInt(o.PRunSelectCmd("select count(*) from TStockIOBill", 9930).Tables(0).Rows(0)(0)))
            Assert.Equal(0, CInt(o.PRunSelectCmd("select count(*) from TSaleTaxHist", 9930).Tables(0).Rows(0)(0)))
            ' an account set whose database is gone: the clear's own error (25026), not one thrown at the window
            Assert.Equal(25026, o.PClearDBData(9939, 2, 0, "", False, "", ""))
        Finally
            Call New DataAccess.AccountSet().PDropDataBase(sDB)
        End Try
    End Sub

    ' 009's SQL test saves the password as the server reads it (coded), and its data access then lists the account sets.
    <Fact>
    Public Sub ExcelImportSavesAndUsesTheServersSettings()
        Dim sServer = CStr(New DataAccess.TransXml().PReadXml("SAdminCon.xml").Tables(0).Rows(0)("JServer"))
        Dim f As New ExcelDataImport.frmTestSQL
        f.Show()
        Assert.Equal("sa", PFind(f, "txtJLogPw").Text)
        PFind(f, "txtJServer").Text = sServer
        PClick(f, "btnPSure")
        Assert.True(New ExcelDataImport.DataAccess().PTestConnection("Master")) ' 测试成功
        Assert.Equal("sa", SystemShare.sysFunction.PGetPassNumber(New DataAccess.TransXml().PReadXml("SAdminCon.xml").Tables(0).Rows(0)("JLogPw")))
        Assert.NotNull(New ExcelDataImport.DataAccess().PSelectIntoDS("Master", "sysdatabases", "name", " where name like 'melvarix%'"))
    End Sub
End Class
