Imports System.Data.SqlClient
Imports Xunit

' The SQL Server stand-in (stubs/SqlServer) on PostgreSQL, reached through the middle layer's own code.
' Needs PostgreSQL running with role sa / password sa (the README's start command).
Public Class SqlServerTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()

    ' iDALPara: account set, client version (as the middle layer expects), machine, call, unit, month.
    Private Shared Function iDalPara(Optional ByVal iAccID As Integer = 9901) As Integer()
        Return {iAccID, DataAccess.MiddleLayerPara.iClientVer, 0, 0, 0, 0}
    End Function

    Shared Sub New()
        ' Account set 9901 with the TSystemPara rows that every call reads by position.
        Using c As New SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=Master;user id=sa;password=sa")
            c.Open()
            Dim sSql = "DROP DATABASE MELVARIX9902 DROP DATABASE MELVARIX9901 CREATE DATABASE MELVARIX9901 USE MELVARIX9901 " &
                "CREATE TABLE TSystemPara (JID int PRIMARY KEY, JPara int NOT NULL) INSERT TSystemPara (JID, JPara) " &
                "SELECT JID, 2 FROM (VALUES (41001),(41002),(41005),(41013),(41018),(41019),(41020),(41025),(41031),(41039),(41043),(41044),(41051)) v(JID) " &
                "INSERT TSystemPara VALUES (41006, year(getdate())) INSERT TSystemPara VALUES (41007, month(getdate()))"
            Call New SqlCommand(sSql, c).ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub MiddleLayerReadsAndWritesThroughStandIn()
        Dim o As New DataAccess.TransBasic
        o.PRunSelectCmdNoReturn("UPDATE TSystemPara SET JPara = 41 WHERE JID = 41018", iDalPara)
        Dim ds = o.PRunSelectCmd("SELECT TOP 1 JPara, isnull(JID, 0) AS JKey FROM TSystemPara WHERE JID >= 41018 ORDER BY JID", iDalPara)
        Assert.Equal("JPara", ds.Tables(0).Columns(0).ColumnName)
        Assert.Equal(41, ds.Tables(0).Rows(0)("JPara"))
    End Sub

    <Fact>
    Public Sub WrongSqlComesBackAsSqlExceptionWithServerMessage()
        Dim sLog = IO.Path.Combine(Windows.Forms.Application.StartupPath, "ErrorLog.txt")
        IO.File.Delete(sLog)
        Assert.Null(New DataAccess.TransBasic().PRunSelectCmd("SELECT JPara FROM TNoSuchTable", iDalPara))
        Dim sText = IO.File.ReadAllText(sLog)
        Assert.Contains("SqlException", sText)
        Assert.Contains("""tnosuchtable"" does not exist", sText)
    End Sub

    <Fact>
    Public Sub AccountSetBacksUpRestoresAndDropsThroughStandIn()
        Dim sFile = IO.Path.Combine(IO.Path.GetTempPath(), "MELVARIX9901.TS")
        Dim o As New DataAccess.AccountSet
        Dim iCount = o.PChkDBCountByTry()
        Assert.Equal(1, o.PBackUpDataBase("MELVARIX9901", sFile, ""))
        Assert.Equal(1, o.PReStoreDataBase("MELVARIX9902", "MELVARIX9901", sFile, IO.Path.GetTempPath(), ""))
        Dim ds = New DataAccess.TransBasic().PRunSelectCmd("SELECT JPara FROM TSystemPara WHERE JID = 41013", iDalPara(9902))
        Assert.Equal(2, ds.Tables(0).Rows(0)("JPara"))
        Assert.Equal(iCount + 1, o.PChkDBCountByTry())
        Assert.Equal(1, o.PDropDataBase("MELVARIX9902"))
        Assert.Equal(iCount, o.PChkDBCountByTry())
    End Sub

    <Fact>
    Public Sub ProcedureWithCallersFieldsReturnsThem()
        ' CGoodsStock2's columns come from @sFields: stock of one goods in a store, opening 5, sold 2 at the POS today.
        Dim sError = ""
        Assert.True(TestServer.PCreateAccountSet("MELVARIX9915", sError) = 1, sError)
        Dim o As New DataAccess.TransBasic
        o.PRunSelectCmdNoReturn("INSERT TGoods (JGoodsCode, JGoodsName) VALUES ('SS-01', 'stock') INSERT TStock (JClassCode, JClassName) VALUES ('SS', 'store') " &
            "INSERT TStockAcc (JGoodsID, JStockID, JOpenQty) SELECT max(g.JID), max(s.JID), 5 FROM TGoods g, TStock s " &
            "INSERT TPosBill (JBillCode, JBillDate, JStockID) SELECT 'SS1', getdate(), max(JID) FROM TStock " &
            "INSERT TPosGrid (JBillID, JGoodsID, JGridQty) SELECT max(b.JID), max(g.JID), 2 FROM TPosBill b, TGoods g", iDalPara(9915))
        Dim oRow = o.PRunSelectCmd("SELECT max(JGoodsID) AS JGoodsID, max(JStockID) AS JStockID FROM TStockAcc", iDalPara(9915)).Tables(0).Rows(0)
        Dim ds = New DataAccess.TransData().PImportGoodsBySort(" where JGoodsID = " & oRow("JGoodsID"), 0, 1403, 0, "2100-01-01", iDalPara(9915), oRow("JStockID"), False)
        Assert.Equal(1, ds.Tables(0).Rows.Count)
        Assert.Equal("JMultiUnitText", ds.Tables(0).Columns("jmultiunittext").ColumnName)
        Assert.Equal(3D, CDec(ds.Tables(0).Rows(0)("JStockQty")))
    End Sub
End Class
