Imports Xunit
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary
Imports DataAccess

Public Class DataAccessTests

    Private Class Basic
        Inherits TransBasic
        Public Sub New(ByVal iThreshold As Integer)
            iCompressRecordNum = iThreshold
        End Sub
    End Class

    Private Shared Function Goods(ByVal iRows As Integer) As DataSet
        Dim ds As New DataSet
        ds.Tables.Add("TGoods").Columns.Add("JGoodsName", GetType(String))
        For i As Integer = 1 To iRows
            ds.Tables(0).Rows.Add("货品" & i)
        Next
        Return ds
    End Function

    <Fact>
    Public Sub CompressDataSetGZipsTheDataSetIntoOneCell()
        Dim ds = New Basic(3).PCompressDataSet(Goods(3))
        Assert.Equal("Compress", ds.Tables(0).TableName)
        Using zip As New GZipStream(New MemoryStream(CType(ds.Tables("Compress").Rows(0)("CompressDataSet"), Byte())), CompressionMode.Decompress)
            Dim back = CType(New BinaryFormatter().Deserialize(zip), DataSet)
            Assert.Equal("货品3", back.Tables("TGoods").Rows(2)("JGoodsName"))
        End Using
    End Sub

    <Fact>
    Public Sub CompressDataSetLeavesSmallDataSetsAsTheyAre()
        Dim ds = New Basic(4).PCompressDataSet(Goods(3))
        Assert.Equal("TGoods", ds.Tables(0).TableName)
        Assert.Equal(3, ds.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ClientOfAnotherVersionGetsMinus25224()
        MiddleLayerPara.iClientVer = 7
        MiddleLayerPara.iPOSVer = 9
        Dim o As New TransData
        Assert.Equal(-25224, o.PUpdate(Goods(1), New Integer() {1, 6, 0, 0, 0, 0}))
        Assert.Equal(-25224, o.PUpdate(Goods(1), New Integer() {1, 7, 0, 80008, 0, 0}))
    End Sub

    <Fact>
    Public Sub ClientVersionCheckRefusesUnregisteredAndUnpermittedStations()
        Dim o As New TransXml
        Dim iMsg As Integer
        SystemShare.AboutSoftWare.iUserRegCode = "12345"
        Assert.Null(o.PReadClientVer2(New Integer() {1, 7, 3, 0, 12346, 0}, iMsg))
        Assert.Equal(60187, iMsg)
        MiddleLayerPara.oPmtStation = New DataSet
        MiddleLayerPara.oPmtStation.Tables.Add().Columns.Add("JMachineID", GetType(Integer))
        MiddleLayerPara.oPmtStation.Tables(0).Rows.Add(4)
        Assert.Null(o.PReadClientVer2(New Integer() {1, 7, 3, 0, 12345, 0}, iMsg))
        Assert.Equal(60471, iMsg)
        MiddleLayerPara.oPmtStation = Nothing
        SystemShare.AboutSoftWare.iUserRegCode = Nothing
    End Sub

    <Fact>
    Public Sub ServerXmlFilesAreMergedAndFiltered()
        Dim o As New TransXml
        Dim ds As New DataSet
        Dim t = ds.Tables.Add("TAccUnit")
        t.Columns.Add("JID", GetType(Integer))
        t.Columns.Add("JStateID", GetType(Integer))
        t.PrimaryKey = New DataColumn() {t.Columns(0)}
        t.Rows.Add(1, 1)
        t.Rows.Add(2, 1)
        o.PWriteXml("DataAccessTests.xml", ds)
        t.Rows(1)("JStateID") = 0
        Assert.True(o.PUpdateSrvXml("DataAccessTests.xml", ds))
        Dim sel = o.PSelectFromSrvXml("DataAccessTests.xml", "JStateID=0")
        Assert.Equal(1, sel.Tables(0).Rows.Count)
        Assert.Equal(2, sel.Tables(0).Rows(0)("JID"))
        Assert.Equal(2, o.PReadXml("DataAccessTests.xml").Tables(0).Rows.Count)
        Assert.Null(o.PReadXml("NoSuchFile.xml"))
        IO.File.Delete(IO.Path.Combine(Windows.Forms.Application.StartupPath, "DataAccessTests.xml"))
    End Sub

    ' PRunProc gives the goods queue procedure (CGoodsIOQueue) the condition as its caller wrote it: a quoted date as it
    ' stands, or with its quotes doubled as the middle layer's own callers write it. Account set 9933.
    <Fact>
    Public Sub RunProcTakesTheConditionAsWritten()
        Dim oServer = TestServer.PStartStandIn(), sError = "", iAcc = 9933
        Call New AccountSet().PDropDataBase("MELVARIX" & iAcc)
        Assert.True(TestServer.PCreateAccountSet("MELVARIX" & iAcc, sError) = 1, sError)
        Try
            Dim o As New TransBasic, iDALPara = {iAcc, MiddleLayerPara.iClientVer, 0, 0, 0, 0}
            o.PRunSelectCmdNoReturn("insert into TGoods (JGoodsCode, JGoodsName) values ('G1', '梨') insert into TStockIOBill (JBillDate, JBillType, JBillCode) values ('2025-05-02', 1102, 'RK-1') " &
                                    "insert into TStockIOGrid (JBillID, JGoodsID, JGridQty, JGridPrice, JGridAmt) select max(TStockIOBill.JID), max(TGoods.JID), 2, 3, 6 from TStockIOBill, TGoods", iDALPara)
            For Each sCon In {" where JBillDate >= '2025-05-01'", " where JBillDate >= ''2025-05-01''"}
                Assert.Equal("RK-1", o.PRunProc("CGoodsIOQueue", " JBillCode ", sCon, iDALPara).Tables(0).Rows(0)("JBillCode"))
            Next
        Finally
            Call New AccountSet().PDropDataBase("MELVARIX" & iAcc)
        End Try
    End Sub

End Class
