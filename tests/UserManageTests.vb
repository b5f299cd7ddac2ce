Imports System.Runtime.Remoting.Messaging
Imports Xunit
Imports ClientDataManage
Imports SystemShare
Imports UserManage

<Collection("AStationPara.dat")>
Public Class UserManageTests

    ' The middle layer's answer to PSelectIntoDataset1: the named table (empty if not given).
    Private Class FakeTransBasic
        Inherits System.Runtime.Remoting.Proxies.RealProxy
        Private ReadOnly oTables As DataTable()
        Sub New(ParamArray tables As DataTable())
            MyBase.New(GetType(ITransBasic)) : oTables = tables
        End Sub
        Public Overrides Function Invoke(m As IMessage) As IMessage
            Dim c = CType(m, IMethodCallMessage), ds As New DataSet
            Dim t = oTables.FirstOrDefault(Function(x) x.TableName = CStr(c.Args(0)))
            ds.Tables.Add(If(t Is Nothing, New DataTable, t.Copy))
            Return New ReturnMessage(ds, Nothing, 0, Nothing, c)
        End Function
    End Class

    ' Runs f against the fake middle layer, then puts back the client's proxies (New ClientData sets them).
    Private Shared Function WithServer(Of T)(f As Func(Of T), ParamArray tables As DataTable()) As T
        Dim aProxies = GetType(BasicClientData).GetFields().Where(Function(x) x.IsStatic AndAlso x.FieldType.IsInterface).ToArray
        Dim aOld = aProxies.Select(Function(x) x.GetValue(Nothing)).ToArray
        Try
            ClientShare.UISupportForm.objClientData = New ClientData
            BasicClientData.objTransBasic = CType(New FakeTransBasic(tables).GetTransparentProxy, ITransBasic)
            Return f()
        Finally
            For i = 0 To aProxies.Length - 1 : aProxies(i).SetValue(Nothing, aOld(i)) : Next
        End Try
    End Function

    ' Runs f with AStationPara.dat (the station's settings) holding the given lines, then puts the file back.
    Private Shared Sub WithStation(sLines As String, f As Action)
        Dim sFile = IO.Path.Combine(Windows.Forms.Application.StartupPath, "AStationPara.dat")
        Dim sOld = If(IO.File.Exists(sFile), IO.File.ReadAllText(sFile), Nothing)
        Try
            IO.File.WriteAllText(sFile, sLines.Replace("|", vbCrLf) & vbCrLf)
            f()
        Finally
            If sOld Is Nothing Then IO.File.Delete(sFile) Else IO.File.WriteAllText(sFile, sOld)
        End Try
    End Sub

    <Fact>
    Public Sub MenuFilteredByUserRightsAndEdition()
        Dim t As New DataTable("TUserFunc")
        t.Columns.Add("JUserID", GetType(Integer)) : t.Columns.Add("JFunctionID", GetType(Integer)) : t.Columns.Add("JOperationID", GetType(Integer))
        For Each r In {({1101, 35010}), ({1102, 35020}), ({30011, 35020})} : t.Rows.Add(5, r(0), r(1)) : Next
        ClientPara.iUserID = 5
        Dim menu = {1101, 1102, 110299, 30011, 85016, 85002, 80014}
        WithStation("1000012965",
            Sub()
                ' Clothing edition, code ending in 3: 1000-1999 need the add right, 85016 is hidden
                SystemPara.iVerID = 60 : AboutSoftWare.iUserRegCode = "1000000003"
                Dim o = WithServer(Function() New PopedomControl, t)
                Assert.Equal({1101, 110299, 30011, 85002}, menu.Where(AddressOf o.PPassByPopedom))
                ' Distribution edition, code ending in 8: 30011 is not part of it, 85016 is
                SystemPara.iVerID = 30 : AboutSoftWare.iUserRegCode = "1000000008"
                o = WithServer(Function() New PopedomControl, t)
                Assert.Equal({1101, 110299, 85016, 85002}, menu.Where(AddressOf o.PPassByPopedom))
                Assert.False(o.PTreePassByPopedom(80014)) ' no network edition named in AStationPara.dat
            End Sub)
    End Sub

    <Fact>
    Public Sub PosLoginReadsStationFilesAndTrialAccountSet()
        Dim sDir = Windows.Forms.Application.StartupPath
        Try
            IO.File.WriteAllText(IO.Path.Combine(sDir, "PosPara.dat"), "7" & vbCrLf & "1005" & vbCrLf)
            IO.File.WriteAllBytes(IO.Path.Combine(sDir, "PBasicData.dat"), New SystemLogic().CompressObject(New DataSet)) ' the POS's local data
            For Each s In {"0", "3"}
                WithStation("1000012965||||" & s,
                    Sub()
                        ' station 7 has no TPosPara row: the POS login is refused
                        Assert.Equal(-25231, WithServer(Function()
                                                            LoginSoftWare.objPosClientData = New PosClientData
                                                            Return New LoginSoftWare().PGetDataByFunctinID(80008, 0, "", "")
                                                        End Function, New DataTable("TPosPara")))
                        Assert.Equal(CInt(s), SystemPara.iNetTryID)
                        Assert.Equal(If(s = "0", 1005, 1002), BasicClientData.iDALPara(0)) ' trial 3: account set 1002
                        Assert.Equal(If(s = "0", 7, 1), ClientPara.iMachineID)
                    End Sub)
            Next
            ' an account line that is not a number: the log-in fails, and PosPara.dat is not left open
            IO.File.WriteAllText(IO.Path.Combine(sDir, "PosPara.dat"), "7" & vbCrLf & "abc" & vbCrLf)
            Assert.Throws(Of InvalidCastException)(Function() New LoginSoftWare().PGetDataByFunctinID(80008, 0, "", ""))
            IO.File.Open(IO.Path.Combine(sDir, "PosPara.dat"), IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
        Finally
            SystemPara.iNetTryID = 0
            IO.File.Delete(IO.Path.Combine(sDir, "PosPara.dat")) : IO.File.Delete(IO.Path.Combine(sDir, "PBasicData.dat"))
        End Try
    End Sub

    ' The server's own hosting code in a domain of its own, after what a trial log-in leaves (as RalraRixTests).
    Private Shared Sub PHostServer()
        AboutSoftWare.iUserRegCode = 1000012965
        ServerMangBasic.iUserCount = 3
        DataAccess.MiddleLayerPara.iClientVer = New SystemLogic().PRightStrToInt("2011.03.20110316") ' as ServerManagerForm_Load
        RalraRix.ServerManagerForm.PStartService(CInt(AppDomain.CurrentDomain.GetData("port")))
    End Sub

    <Fact>
    Public Sub LogInToNewAccountSetWithRightAndWrongPassword()
        Dim sDir = Windows.Forms.Application.StartupPath, iAcc = 9800000 + Process.GetCurrentProcess().Id Mod 100000
        ' The SQL Server stand-in, named by SAdminCon.xml as the server manager writes it (sa coded by sysFunction).
        Dim oSql = TestServer.PStartStandIn()
        ' The account set, made by the server's AccountSet from the template and listed in SAccUnitSet.xml.
        Dim sBin = IO.Path.GetDirectoryName(GetType(DataAccess.AccountSet).Assembly.Location), sError = ""
        Dim sList = IO.Path.Combine(sDir, "SAccUnitSet.xml"), sOldList = If(IO.File.Exists(sList), IO.File.ReadAllText(sList), Nothing)
        Assert.Equal(1, TestServer.PCreateAccountSet("MELVARIX" & iAcc, sError))
        Dim oList As New DataSet : oList.ReadXml(If(sOldList Is Nothing, IO.Path.Combine(sBin, "SAccUnitSet.xml"), sList))
        oList.Tables(0).Rows.Add(iAcc, "Test", "MELVARIX" & iAcc, 0)
        oList.WriteXml(sList, XmlWriteMode.WriteSchema)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start() : Dim iPort = CType(l.LocalEndpoint, Net.IPEndPoint).Port : l.Stop()
        Dim d = AppDomain.CreateDomain("UserManageServer", Nothing, AppDomain.CurrentDomain.SetupInformation)
        d.SetData("port", iPort)
        d.DoCallBack(AddressOf PHostServer)
        Dim aProxies = GetType(BasicClientData).GetFields().Where(Function(x) x.IsStatic AndAlso x.FieldType.IsInterface).ToArray
        Dim aOld = aProxies.Select(Function(x) x.GetValue(Nothing)).ToArray
        Try
            ' The station's fixed server address, as LocalRegForm writes it: "(port)address" coded by sysFunction.
            WithStation("1000012965|" & sysFunction.PSetPassNumber("(" & iPort & ")127.0.0.1"),
                Sub()
                    For Each x In aProxies : x.SetValue(Nothing, Nothing) : Next
                    Dim o As New LoginSoftWare
                    Assert.Equal(1, o.PLoginConnectServer(0))
                    Assert.Equal(-25230, o.PGetDataByFunctinID(0, iAcc, "admin", "wrong"))
                    Assert.Equal(1, o.PGetDataByFunctinID(0, iAcc, "admin", ""))
                    Assert.Equal("admin", ClientPara.sUserCode)
                    ' the client's list of required columns (syscolumns.isnullable), read at its start
                    Assert.NotEqual(0, BasicClientData.objQueryData.PIniSchDataSet(BasicClientData.iDALPara).Tables(0).Rows.Count)
                End Sub)
        Finally
            For i = 0 To aProxies.Length - 1 : aProxies(i).SetValue(Nothing, aOld(i)) : Next
            AppDomain.Unload(d)
            If sOldList Is Nothing Then IO.File.Delete(sList) Else IO.File.WriteAllText(sList, sOldList)
            Call New DataAccess.AccountSet().PDropDataBase("MELVARIX" & iAcc)
        End Try
    End Sub

    ' A group's stored add/edit right (35010) of a function whose list holds only the edit item shows ticked.
    <Fact>
    Public Sub StoredEditRightShowsTicked()
        Dim t As New DataTable
        t.Columns.Add("JOperationID", GetType(Integer)) : t.Rows.Add(35010)
        Dim f = WithServer(Function() New UserGroupFunctionForm)
        For Each iFunc In {70010, 85042, 85043}
            Dim l As New Windows.Forms.CheckedListBox
            GetType(UserGroupFunctionForm).GetMethod("PGetPower", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {l, t.Select(), iFunc})
            Assert.Equal(1, l.Items.Count)
            Assert.True(l.GetItemChecked(0))
        Next
    End Sub

    ' 抵销凭证 (1720) has no 签字 (35045) in its operation list: its tree node shows ticked when every listed operation is granted.
    <Fact>
    Public Sub OffsetEntryNodeTickedWithItsListedOperations()
        Dim ds As New DataSet, t = New DataTable
        t.Columns.Add("JFunctionID", GetType(Integer)) : t.Columns.Add("JOperationID", GetType(Integer))
        For Each i In {35010, 35020, 35030, 35040, 35050, 35051, 35060} : t.Rows.Add(1720, i) : Next ' 新增 … 查询, as its list shows them
        Dim f = WithServer(Function() New UserGroupFunctionForm)
        ds.Tables.Add(t)
        GetType(UIUser).GetField("listDataSet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, ds)
        Dim n As New Windows.Forms.TreeNode
        GetType(UserGroupFunctionForm).GetMethod("PAddCheckRow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {1720, False, n})
        Assert.True(n.Checked)
    End Sub

End Class
