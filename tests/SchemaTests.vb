Imports Xunit

' The account-set template (DataAccess/src/MELVARIXNew.TS) restored by AccountSet's own code into the
' SQL Server stand-in, and the log-in's reads against it. Needs PostgreSQL with role sa / password sa.
Public Class SchemaTests
    Implements IClassFixture(Of SchemaTests.AccountSetOne)
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""
    ' An account set of this run's own, so that runs side by side do not restore over each other.
    Private Shared ReadOnly iAccID As Integer = 9900000 + Process.GetCurrentProcess().Id Mod 100000

    ' Drops the account set when the class is done.
    Public Class AccountSetOne
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            Call New DataAccess.AccountSet().PDropDataBase("MELVARIX" & iAccID)
        End Sub
    End Class

    Shared Sub New()
        ' The server passes its own folder, where the build puts MELVARIXNew.TS.
        iCreate = TestServer.PCreateAccountSet("MELVARIX" & iAccID, sError)
    End Sub

    Private Shared Function PSelect(ByVal sTable As String, ByVal sCondition As String) As DataSet
        Return New DataAccess.QueryData().PSelectByOrderFields(sTable, " * ", sCondition, "", {iAccID, DataAccess.MiddleLayerPara.iClientVer, 0, 0, 0, 0}, False)
    End Function

    <Fact>
    Public Sub NewAccountSetServesTheLogIn()
        Assert.True(iCreate = 1, sError)
        ' UserLoginForm → LoginSoftWare.PAccountLogin: the first user, its password as stored.
        Dim ds = PSelect("VUserAndGroup", " Where JIdentityID <> 7 and JUserCode = 'admin' and JNoUse =0")
        Dim oRow = ds.Tables(0).Rows(0)
        Assert.Equal("JUserCode", ds.Tables(0).Columns("jusercode").ColumnName)
        Assert.Equal(1, oRow("JID"))
        Assert.Equal("", SystemShare.sysFunction.PGetPassNumber(CStr(oRow("JPassword"))))
        Assert.Equal(0, oRow("JRole"))
    End Sub

    <Fact>
    Public Sub NewAccountSetGivesTheClientEveryTableSchema()
        ' ClientData.PBuildAllNewDS: one empty data set per T% table and listed view; one failure gives Nothing.
        Dim a = New DataAccess.QueryData().PIniAllDataSet({iAccID, DataAccess.MiddleLayerPara.iClientVer, 0, 0, 0, 0})
        Assert.NotNull(a)
        Assert.Contains(a, Function(ds) ds.Tables(0).TableName = "TGoods" AndAlso ds.Tables(0).Columns.Contains("JGoodsCode"))
    End Sub

    <Fact>
    Public Sub NewAccountSetIsAtTheCurrentVersion()
        ' PUpgradeDatabase starts from TSystemPara 41010; the template's version runs no step.
        Dim ds = PSelect("TSystemPara", " Where JID = 41010")
        Assert.Equal(SystemShare.AboutSoftWare.sServerVer, ds.Tables(0).Rows(0)("JParaText"))
        Assert.Equal(Now.Year, PSelect("TSystemPara", " Where JID = 41006").Tables(0).Rows(0)("JPara"))
    End Sub
End Class
