Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports ClientDataManage
Imports Xunit

Public Class ClientDataManageTests

    Private Shared iPort As Integer

    ' The middle layer's TransXml served in-process at tcp://127.0.0.1:<free port>/TSDAL_TransXml.
    Shared Sub New()
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start() : iPort = CType(l.LocalEndpoint, Net.IPEndPoint).Port : l.Stop()
        ChannelServices.RegisterChannel(New Tcp.TcpServerChannel(New Hashtable From {{"name", "TSDAL"}, {"port", iPort}, {"bindTo", "127.0.0.1"}}, Nothing), False)
        RemotingConfiguration.RegisterWellKnownServiceType(GetType(DataAccess.TransXml), "TSDAL_TransXml", WellKnownObjectMode.Singleton)
        BasicClientData.sHttpAdress = "127.0.0.1"
        BasicClientData.sHttpPort = iPort
    End Sub

    <Fact>
    Public Sub PosParametersFromStationTable()
        Dim o As New PosClientData ' POS login creates it; PosDB.mdb is not opened for that
        Dim t As New DataTable
        t.Columns.Add("JParaOrderID", GetType(Integer)) : t.Columns.Add("JPara", GetType(Integer)) : t.Columns.Add("JParaText")
        t.Rows.Add(4, 1, "COM3") : t.Rows.Add(7, 0, "1 小票抬头") : t.Rows.Add(14, 5, "120.6")
        t.Rows.Add(32, 15, "") : t.Rows.Add(50, 1, "")
        o.PSetPosParaValue(t)
        Assert.Equal(3, ClientPara.iComID)
        Assert.Equal("小票抬头", ClientPara.sCaption1)
        Assert.Equal(121, ClientPara.dPOSClrCashRestrict)
        Assert.Equal(0.15D, ClientPara.dTeamRate)
        Assert.Equal(1, ClientPara.iPwdPadCOM) ' no port given: COM1
        t.Rows(2)("JPara") = 4
        o.PSetPosParaValue(t)
        Assert.Equal(0, ClientPara.dPOSClrCashRestrict) ' the cash limit holds only in mode 5
        GC.Collect() : GC.WaitForPendingFinalizers()
    End Sub

    <Fact>
    Public Sub ServerCompressedDataSetsDecompress()
        Dim src As New DataSet
        Dim t = src.Tables.Add("TGoods")
        t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JName")
        t.Rows.Add(1, "苹果") : t.Rows.Add(2, "梨")
        Dim oServer As New DataAccess.TransBasic
        Dim oClient As New ClientData
        Dim ds = oClient.PDecompressDataSet(oServer.PCompressDataSet(src.Copy))
        Assert.Null(ds.Tables("Compress"))
        Assert.Equal("梨", ds.Tables("TGoods").Rows(1)("JName"))
        Assert.Equal(2, ClientData.PDecompressPosDataSet(oServer.PCompressPosDataset(src)).Tables("TGoods").Rows(1)("JID"))
        Assert.Same(src, oClient.PDecompressDataSet(src)) ' not compressed: passed on as it is
    End Sub

    <Serializable> Public Class NotADataSet
        Public Shared bBuilt As Boolean
        <Runtime.Serialization.OnDeserialized> Private Sub PBuilt(ByVal c As Runtime.Serialization.StreamingContext)
            bBuilt = True
        End Sub
    End Class

    ' The server's compressed DataSets, with columns of the usual types and nulls, come back whole; bytes that
    ' hold no DataSet build nothing.
    <Fact>
    Public Sub CompressedDataSetsOnlyBuildDataSets()
        Dim src As New DataSet
        Dim t = src.Tables.Add("TBill")
        For Each c In {GetType(Decimal), GetType(Date), GetType(Boolean), GetType(Byte()), GetType(Long), GetType(Double)} : t.Columns.Add(c.Name, c) : Next
        t.Rows.Add(1.5D, #3/16/2011#, True, New Byte() {1, 2}, 7L, 0.5) : t.Rows.Add()
        Dim ds = New ClientData().PDecompressDataSet(New DataAccess.TransBasic().PCompressDataSet(src.Copy))
        Assert.Equal(1.5D, ds.Tables("TBill").Rows(0)("Decimal"))
        Assert.Equal(#3/16/2011#, ClientData.PDecompressPosDataSet(New DataAccess.TransBasic().PCompressPosDataset(src)).Tables(0).Rows(0)("DateTime"))
        Assert.True(IsDBNull(ds.Tables("TBill").Rows(1)("Int64")))
        Dim ms As New IO.MemoryStream
        Using z As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress, True)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(z, New NotADataSet)
        End Using
        Assert.Null(ClientData.PDecompressPosDataSet(ms.ToArray))
        Assert.False(NotADataSet.bBuilt)
    End Sub

    <Fact>
    Public Sub AccountSetStationCheckOverRemoting()
        Dim t = New DataSet().Tables.Add()
        t.Columns.Add("JAccountSetID", GetType(Integer)) : t.Columns.Add("JMachineID", GetType(Integer))
        t.Rows.Add(1, 7)
        DataAccess.MiddleLayerPara.oPmtAccStation = t.DataSet
        BasicClientData.sHttpAdress = "127.0.0.1" : BasicClientData.sHttpPort = iPort
        BasicClientData.objTransXml = Nothing ' another test may have pointed the shared proxy elsewhere
        Dim o As New ClientData
        BasicClientData.iDALPara(2) = 7
        Assert.True(o.PReadClientAccVer(1))
        BasicClientData.iDALPara(2) = 8
        Assert.False(o.PReadClientAccVer(1)) ' account set 1 is limited to station 7
        Assert.True(o.PReadClientAccVer(2))
    End Sub

    ' A trial server (3 users) is full after three stations; a client that closes (PDescUser) frees its place.
    <Fact>
    Public Sub ClosedClientFreesItsStation()
        SystemShare.ServerMangBasic.iUserCount = 3 : SystemShare.SystemPara.bNetUse = False
        Array.Clear(DataAccess.TransXml.iStationID, 0, DataAccess.TransXml.iStationID.Length)
        Dim oServer As New DataAccess.TransXml
        For Each i In {1, 2, 3} : Assert.True(oServer.PCheckArray({0, 0, i, 0, 0, 0})) : Next
        Assert.False(oServer.PCheckArray({0, 0, 4, 0, 0, 0}))
        BasicClientData.objTransXml = oServer
        Dim iOld = BasicClientData.iDALPara
        BasicClientData.iDALPara = {0, 0, 2, 0, 0, 0}
        Try
            Call New ClientData().PDescUser()
        Finally
            BasicClientData.iDALPara = iOld : BasicClientData.objTransXml = Nothing
        End Try
        Assert.True(oServer.PCheckArray({0, 0, 4, 0, 0, 0}))
    End Sub

End Class
