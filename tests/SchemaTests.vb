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

    ' Report 61406's 货品编码 column and the collection list's (61782) client columns name the fields their data gives.
    <Fact>
    Public Sub ReportColumnsBindTheirOwnFields()
        Assert.Equal("JGoodsCode", PSelect("TBodyCol", " Where JFunctionID = 61406 and JNameNumber = 20").Tables(0).Rows(0)("JFieldName"))
        Dim t = PSelect("TBodyCol", " Where JFunctionID = 61782 and JNameNumber in (30,40) Order by JNameNumber").Tables(0)
        Assert.Equal({"JSupClientCode", "JSupClientName"}, t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("JFieldName"))))
    End Sub

    ' A stored-value card's amount keeps its cents.
    <Fact>
    Public Sub SaveCardAmountKeepsCents()
        PExecute(oServer, "MELVARIX" & iAccID, "INSERT TSaveCard (JSaveCardCode,JCustomAmt) VALUES ('SV-01',12.34)")
        Assert.Equal(12.34D, CDec(PSelect("TSaveCard", " Where JSaveCardCode = 'SV-01'").Tables(0).Rows(0)("JCustomAmt")))
    End Sub

    ' Brand return contracts (1312, type 3) on sales of 1500 and 800 against a target of 1000 at 5% within and 10% beyond.
    <Fact>
    Public Sub BrandReturnContractEarnsItsRates()
        PExecute(oServer, "MELVARIX" & iAccID, "INSERT TGoods (JGoodsCode,JGoodsName,JBrandID) VALUES ('BR-A','A',901),('BR-B','B',902) " &
                 "INSERT TContractBill (JBillCode,JBillType,JReturnType,JDeptID,JSupClientID,JUseID) VALUES ('HT-A',1312,3,1,1,0),('HT-B',1312,3,1,1,0) " &
                 "INSERT TReturnContractBrandGrid (JBillID,JBrandID,JReturnAmt,JReturnRate,JReturnRate2) SELECT JID,CASE JBillCode WHEN 'HT-A' THEN 901 ELSE 902 END,1000,5,10 FROM TContractBill WHERE JBillCode LIKE 'HT-_' " &
                 "INSERT TStockIOBill (JBillCode,JBillType,JDeptID,JSecondDeptID,JUseID) VALUES ('NX-01',1206,1,1,0) " &
                 "INSERT TStockIOGrid (JBillID,JGoodsID,JGridAmt) SELECT b.JID,g.JID,CASE g.JGoodsCode WHEN 'BR-A' THEN 1500 ELSE 800 END FROM TStockIOBill b, TGoods g WHERE b.JBillCode = 'NX-01' AND g.JGoodsCode LIKE 'BR-_'")
        Dim t = PSelect("VContractReturn1312", " Where JBillCode LIKE 'HT-_' Order by JBillCode").Tables(0)
        Assert.Equal({100D, 40D}, t.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("JReturnProfitByAmt"))))
    End Sub
End Class
