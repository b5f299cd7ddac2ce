' The SQL Server stand-in on a free port, named by SAdminCon.xml in the folder the middle layer reads it
' from, as the server manager writes it (JLogPw holds "sa" coded by sysFunction); put in place whole,
' since other test classes read it too. Needs PostgreSQL with role sa / password sa.
Friend Module TestServer

    Friend Function PStartStandIn() As SqlServerStandIn.TdsServer
        Dim oServer As New SqlServerStandIn.TdsServer(0, "127.0.0.1:5432")
        oServer.PStart()
        Dim ds As New DataSet("NewDataSet")
        Dim t = ds.Tables.Add("SAdminCon")
        For Each s In {"JServer", "JLogUser", "JLogPw"} : t.Columns.Add(s) : Next
        t.Columns.Add("JTallaZoPara2", GetType(Integer))
        t.Rows.Add("127.0.0.1," & oServer.iPort, "sa", SystemShare.sysFunction.PSetPassNumber("sa"), 0)
        Dim sXml = IO.Path.Combine(Windows.Forms.Application.StartupPath, "SAdminCon.xml")
        ds.WriteXml(sXml & ".new", XmlWriteMode.WriteSchema)
        If IO.File.Exists(sXml) Then IO.File.Replace(sXml & ".new", sXml, Nothing) Else IO.File.Move(sXml & ".new", sXml)
        DataAccess.MiddleLayerPara.oServerParaDS = Nothing
        Return oServer
    End Function

    ' An account set made by the server's own AccountSet from the template, which the build puts beside it.
    Friend Function PCreateAccountSet(ByVal sDBName As String, ByRef sError As String) As Integer
        Return New DataAccess.AccountSet().CreAccSet(sDBName, IO.Path.GetDirectoryName(GetType(DataAccess.AccountSet).Assembly.Location), sError)
    End Function

    ' A statement run straight on an account set's database through the stand-in.
    Friend Sub PExecute(ByVal oServer As SqlServerStandIn.TdsServer, ByVal sDBName As String, ByVal sSql As String)
        Using c As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=" & sDBName & ";user id=sa;password=sa")
            c.Open()
            Using cmd As New Data.SqlClient.SqlCommand(sSql, c) : cmd.ExecuteNonQuery() : End Using
        End Using
    End Sub

    ' The form's own (protected) load or save step.
    Friend Function PRun(ByVal oForm As Object, ByVal sMethod As String) As Object
        Return oForm.GetType().GetMethod(sMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm, Nothing)
    End Function

    Friend Function PData(ByVal oForm As Object, ByVal sField As String) As DataTable
        Dim oType As Type = If(sField = "objDataSet", GetType(ClientShare.UISupportForm), GetType(BasicEdit.BillEditForm))
        Return CType(oType.GetField(sField, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm), DataSet).Tables(0)
    End Function

    ' An account saved through AccEdit's account form as a user enters it (code, direction 1/-1, class).
    Friend Sub PSaveAccount(ByVal sCode As String, ByVal iDCID As Integer, ByVal iClassID As Integer)
        Dim f As New AccEdit.Account With {.accbrowse = New ClientShare.AccBrowse, .iOperationID = 35010}
        PRun(f, "PLoadData")
        Dim r = PData(f, "objDataSet").Rows(0)
        r("JAccCode") = sCode : r("JAccName") = "科目" & sCode : r("JDCID") = iDCID : r("JClassID") = iClassID
        PRun(f, "PSave")
    End Sub

    Friend Function PSelect(ByVal sTable As String, ByVal sCondition As String) As DataTable
        Return ClientShare.UISupportForm.objClientData.PSelect(sTable, sCondition).Tables(0)
    End Function

    ' The client's remoting proxies replaced by the middle layer's own objects: a client of account set iAccount,
    ' station iStation of the server in its trial mode (ServerLog: 3 users).
    Friend Sub PUseMiddleLayer(ByVal iAccount As Integer, ByVal iStation As Integer)
        ClientDataManage.BasicClientData.objTransBasic = New DataAccess.TransBasic
        ClientDataManage.BasicClientData.objTransData = New DataAccess.TransData
        ClientDataManage.BasicClientData.objTransBill = New DataAccess.TransBill
        ClientDataManage.BasicClientData.objTransOnlyBill = New DataAccess.TransOnlyBill
        ClientDataManage.BasicClientData.objTransAccBill = New DataAccess.TransAccBill
        ClientDataManage.BasicClientData.objQueryData = New DataAccess.QueryData
        SystemShare.ServerMangBasic.iUserCount = 3
        ClientDataManage.BasicClientData.iDALPara = {iAccount, DataAccess.MiddleLayerPara.iClientVer, iStation, 0, 0, 0}
        ClientShare.UISupportForm.objClientData = New ClientDataManage.ClientData
    End Sub

    ' The form's toolbar button as a user presses it.
    Friend Sub PPress(ByVal oForm As ClientShare.UISupportForm, ByVal sTag As String)
        Dim oBar = CType(GetType(ClientShare.UISupportForm).GetProperty("tlbUISupport", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm), Windows.Forms.ToolBar)
        Dim oButton = oBar.Buttons.Cast(Of Windows.Forms.ToolBarButton).First(Function(b) CStr(b.Tag) = sTag)
        oForm.GetType.GetMethod("tlbUISupport_ButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm, {oBar, New Windows.Forms.ToolBarButtonClickEventArgs(oButton)})
    End Sub

End Module
