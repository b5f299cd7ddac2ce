Imports System.Runtime.Remoting.Channels
Imports SystemShare
Imports Xunit

' 015 RalraRix, the server manager. Each server runs in an application domain of its own, as in its own process.
Public Class RalraRixTests

    Private Shared ReadOnly iPort As Integer = PStartServer()

    Private Shared Function PDomain(ByVal sName As String) As AppDomain
        Return AppDomain.CreateDomain(sName, Nothing, New AppDomainSetup With {.ApplicationBase = IO.Path.GetDirectoryName(GetType(RalraRixTests).Assembly.Location)})
    End Function

    Private Shared Function PStartServer() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start() : Dim iFree = CType(l.LocalEndpoint, Net.IPEndPoint).Port : l.Stop()
        Dim d = PDomain("RalraRix")
        d.SetData("port", iFree)
        d.DoCallBack(AddressOf Server.PHost)
        ChannelServices.RegisterChannel(New Tcp.TcpClientChannel("RalraRixTests", Nothing), False)
        Return iFree
    End Function

    ' What runs inside the server's domain.
    Private Class Server
        ' The server's own hosting code, after what a trial log-in leaves (this unit's code, 3 users).
        Shared Sub PHost()
            AboutSoftWare.iUserRegCode = 1000012965
            ServerMangBasic.iUserCount = 3
            RalraRix.ServerManagerForm.PStartService(CInt(AppDomain.CurrentDomain.GetData("port")))
        End Sub

        Shared Sub PLogin()
            ServerMangBasic.iUnitID = 1000012965 ' the trial unit number of AStationPara.dat
            Dim i = New ServerLog().PServerLogin()
            AppDomain.CurrentDomain.SetData("login", i & " " & SystemPara.bServerTry & " " & ServerMangBasic.iUserCount & " " & ServerMangBasic.sHttpPort)
        End Sub
    End Class

    <Fact>
    Public Sub ClientGetsTheMiddleLayerOverTcp()
        Dim sUrl = "tcp://127.0.0.1:" & iPort & "/TSDAL_"
        Dim o = CType(Activator.GetObject(GetType(ITransXml), sUrl & "TransXml"), ITransXml)
        Dim iMsg As Integer
        ' iDALPara as a client sends it: 2 = machine code, 4 = unit; the answer is the version the client must run
        Assert.Equal("2011.03.20110316", o.PReadClientVer2({0, 20110316, 12345678, 0, 1000012965, 0}, iMsg))
        Assert.Equal(0, iMsg)
        ' the other names answer too (TransAccess through the Jet stand-in)
        For Each sName In {"TransData", "QueryData", "TransBill", "TransAccount", "TransAccBill", "TransOnlyBill",
                           "TransPosAccount", "DeleLogic", "SingleInstance", "TransBasic", "TransAccess"}
            Assert.NotNull(CType(Activator.GetObject(GetType(MarshalByRefObject), sUrl & sName), MarshalByRefObject).ToString())
        Next
    End Sub

    ' The licence check with the refusing stand-ins (TSDLLDriver, no licence service): the server's trial mode.
    <Fact>
    Public Sub RefusedLicenceGivesTrialMode()
        Dim d = PDomain("RalraRixLogin")
        d.DoCallBack(AddressOf Server.PLogin)
        Assert.Equal("1 True 3 8088", d.GetData("login"))
        AppDomain.Unload(d)
    End Sub

    ' New account set: a code whose database exists (MELVARIX2, and MELVARIX3 too) moves on to the next free number.
    <Fact>
    Public Sub TakenAccountCodeMovesToTheNextFreeNumber()
        Dim ds As New DataSet, t = ds.Tables.Add(), a As New DataTable
        t.Columns.Add("name") : t.Rows.Add("MELVARIX2") : t.Rows.Add("MELVARIX3")
        a.Columns.Add("JDBName") : a.Columns.Add("JAccountSetID")
        Using f As New RalraRix.CreateAccountForm, oTimer As New Timer With {.Interval = 100}
            AddHandler oTimer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList.ForEach(Sub(x) x.Close()) ' the message
            oTimer.Start()
            GetType(RalraRix.CreateAccountForm).GetField("oDBDS", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, ds)
            GetType(RalraRix.UISer).GetField("objRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, a.NewRow)
            f.Controls.Find("txtAccountCode", True).Single().Text = "2"
            GetType(RalraRix.CreateAccountForm).GetMethod("txtAccountCode_Leave", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {f, EventArgs.Empty})
            Assert.Equal("MELVARIX4", f.Controls.Find("txtDataName", True).Single().Text)
        End Using
    End Sub
End Class
