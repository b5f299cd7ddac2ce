Imports ClientDataManage.BasicClientData
Imports SystemShare
''' <summary>
''' Drives client start-up and login. It picks the server endpoint, fills the shared
''' ClientDataManage.ClientPara and BasicClientData.iDALPara values, checks the user and the
''' machine, and loads per-account settings. Most results are returned as integers: 1 means success
''' and negative values are error codes.
''' </summary>
Public Class LoginSoftWare
    Private ClientPara As ClientDataManage.ClientPara
    ''' <summary>
    ''' Scratch DataSet shared by the login methods. PGetDataByFunctinID reads the account-set row
    ''' from it before calling PAccountLogin, because PAccountLogin replaces it with the user query
    ''' result.
    ''' </summary>
    Private objDataset As DataSet
    Private sysFunction As SystemShare.sysFunction
    Private SystemPara As SystemShare.SystemPara
    Private oClientLog As SystemShare.ClientLog
    Private objmsg As New MsgShow
    Private objSystemLogic As New SystemShare.SystemLogic
    <CLSCompliant(False)>
    Public Shared objClientData As ClientDataManage.ClientData
    <CLSCompliant(False)>
    Public Shared objPosClientData As ClientDataManage.PosClientData
    Private oAboutSoftWareForm As SystemShare.AboutSoftWare
    Private oGetUnitIDForm As SystemShare.GetUnitIDForm
    Private oUISupportForm As ClientShare.UISupportForm
    Private oUIUserForm As UIUser


    Private oSetServerIP As SetServerIP

    ''' <summary>
    ''' 完成账务登录验证
    ''' </summary>
    ''' <returns>整型错误代码</returns>
    ''' <remarks></remarks>
    Public Function PAccountLogin(ByVal iFuncID As Int32, ByVal sUserCode As String, ByVal sPassWord As String) As Integer
        ' Starts at 1, which stays the success value when every check below passes.
        Dim iReturn As Int32 = 1
        ' Function IDs 0, 80001 and 80013 look the user up through the general client data object.
        ' Every other ID goes through the POS data object. Trimming and doubling single quotes
        ' lets a code like O'Neil match as a literal.
        If iFuncID = 0 Or iFuncID = 80001 Or iFuncID = 80013 Then
            objDataset = objClientData.PSelectByOrderFields("VUserAndGroup", " * ", " Where JIdentityID <> 7 and JUserCode = '" & Replace(Trim(sUserCode), "'", "''") & "' and JNoUse =0", "")
        Else
            objDataset = objPosClientData.PGetLoginUserDS(Trim(sUserCode))
        End If
        ' Both a failed query and an empty result give -25229. When several rows match, only the
        ' first row is used.
        If objDataset Is Nothing Then
            iReturn = -25229
        Else
            If objDataset.Tables(0).Rows.Count = 0 Then
                iReturn = -25229
            Else
                ' The typed password is compared with the value PGetPassNumber derives from the
                ' stored JPassword. A mismatch gives -25230.
                If sPassWord <> SystemShare.sysFunction.PGetPassNumber(CStr(objDataset.Tables(0).Rows(0).Item("JPassword"))) Then
                    iReturn = -25230
                Else
                    ' The 80009 login only needs the user ID and parent group. All other IDs load
                    ' the full user profile and then the supplier and goods restriction flags,
                    ' which depend on the user ID that was just set.
                    If iFuncID = 80009 Then
                        ClientDataManage.ClientPara.iUserID = objDataset.Tables(0).Rows(0).Item("JID")
                        ClientDataManage.ClientPara.iParentGroupID = objDataset.Tables(0).Rows(0).Item("JParentGroupID")
                    Else
                        PGetClientParaUserValue(objDataset.Tables(0))
                        PFindRecordInTUserSupClient()
                    End If
                End If
            End If
        End If
        Return iReturn
    End Function
    ''' <summary>
    ''' Copies the first row's columns into the shared ClientPara fields through implicit
    ''' conversion. The table must have at least one row and all nine columns, or indexing fails.
    ''' </summary>
    Public Sub PGetClientParaUserValue(ByVal myDSTable As DataTable)
        Dim myDSRow As DataRow
        myDSRow = myDSTable.Rows(0)
        ClientDataManage.ClientPara.iUserID = myDSRow("JID")
        ClientDataManage.ClientPara.sUserName = myDSRow("JUserName")
        ClientDataManage.ClientPara.sUserCode = myDSRow("JUserCode")
        ClientDataManage.ClientPara.bAmtPower = myDSRow("JQtyAmtManage")
        ClientDataManage.ClientPara.bQueryCost = myDSRow("JQueryCost")
        ClientDataManage.ClientPara.iSendInformID = myDSRow("JSendInformID")
        ClientDataManage.ClientPara.iParentGroupID = myDSRow("JParentGroupID")
        ClientDataManage.ClientPara.bQueryGoodsCost = myDSRow("JQueryGoodsCostID")
        ClientDataManage.ClientPara.iRole = myDSRow("JRole")
    End Sub
    ''' <summary>
    ''' Each flag becomes True when PSelectToID returns a value above zero for the current user in
    ''' the table. iUserID must already be set, as PAccountLogin does, or the wrong user is checked.
    ''' </summary>
    Private Sub PFindRecordInTUserSupClient()
        ClientDataManage.ClientPara.bLimitSupClient = IIf(objClientData.PSelectToID("TUserSupClient", " where JUserID=" & ClientDataManage.ClientPara.iUserID) > 0, True, False)
        ClientDataManage.ClientPara.bLimitGoods = IIf(objClientData.PSelectToID("TUserGoods", " where JUserID=" & ClientDataManage.ClientPara.iUserID) > 0, True, False)
    End Sub
    ''' <summary>
    ''' Loads every active user except the logged-in one. Because of that, it must run after
    ''' PAccountLogin has set iUserID.
    ''' </summary>
    Public Sub PGetDataForAllUserDS()
        ClientDataManage.ClientPara.oAllInUseUserDS = objClientData.PSelect("TUser", " Where JNoUse =0 and JID <> " & ClientDataManage.ClientPara.iUserID)
        PAddItemToCmb()
    End Sub
    ''' <summary>
    ''' Both rows are inserted at index 0, so the second one ends up first. The final order is JID
    ''' 10000, then JID 900, then the real users. The table must contain JID, JUserCode and
    ''' JUserName columns.
    ''' </summary>
    Private Sub PAddItemToCmb()
        Dim myRow As DataRow
        myRow = ClientDataManage.ClientPara.oAllInUseUserDS.Tables(0).NewRow
        myRow("JID") = 900
        myRow("JUserCode") = ""
        myRow("JUserName") = "群发"
        ClientDataManage.ClientPara.oAllInUseUserDS.Tables(0).Rows.InsertAt(myRow, 0)
        myRow = ClientDataManage.ClientPara.oAllInUseUserDS.Tables(0).NewRow
        myRow("JID") = 10000
        myRow("JUserCode") = ""
        myRow("JUserName") = "全部"
        ClientDataManage.ClientPara.oAllInUseUserDS.Tables(0).Rows.InsertAt(myRow, 0)
    End Sub
    ''' <summary>
    ''' Sets the local clock to the server time first, then applies the locale settings. A failure
    ''' in either step is caught inside the step.
    ''' </summary>
    Public Sub PSetWindowsTimeFormat(ByVal iFuncID As Int32)
        PGetSQLTime(iFuncID)
        PSetWindowsSysDateFormat()
    End Sub
    Private Sub PGetSQLTime(ByVal iFuncID As Int32)
        Dim myServerTime As Date
        Try
            ' Creates the client data object if it is missing, so the non-POS branch has something
            ' to call. The POS object is not created here.
            If objClientData Is Nothing Then
                objClientData = New ClientDataManage.ClientData
            End If
            ' POS (80008) and smart client (80009) read the server time through the POS object.
            ' All other IDs use the client data object. Any exception in this step is caught and
            ' the clock is left unchanged.
            If iFuncID = 80008 Or iFuncID = 80009 Then
                myServerTime = objPosClientData.PGetServerSysTimeWithoutCut()
            Else
                myServerTime = objClientData.PGetServerSysTime()
            End If
            SystemShare.sysFunction.PSetSysTime(myServerTime.Year, myServerTime.Month, myServerTime.Day, myServerTime.Hour, myServerTime.Minute, myServerTime.Second)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub PSetWindowsSysDateFormat()
        Try
            SystemShare.sysFunction.PSetlocaleInfo()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub PGetSoftVer()
        ' Int floors the version ID divided by 10. For example, iVerID 35 gives 3, so bUseProduct
        ' is True, and 62 gives 6, so it is False. A group not listed in either case leaves
        ' bUseProduct unchanged.
        Select Case Int(SystemPara.iVerID / 10)
            Case 3, 9 ''''流通与成套
                ClientDataManage.ClientPara.bUseProduct = True
            Case 4, 6, 7, 5, 8, 11
                ClientDataManage.ClientPara.bUseProduct = False
        End Select

    End Sub
    ''' <summary>
    ''' Only function IDs 0, 80008, 80013 and 80009 do any work. Any other ID returns 1 without
    ''' contacting a server.
    ''' </summary>
    Public Function PLoginConnectServer(ByVal iFunctionID As Int32) As Integer
        Dim iReturn As Int32 = 1
        Select Case iFunctionID
            Case 0, 80008, 80013

                ''''设置连接配置信息
                Dim iReadUnitID As String
                Dim sOrgUnitID As System.IO.StreamReader = Nothing
                Dim s4 As String
                ' Records a process name for each function ID before the endpoint is resolved.
                Select Case iFunctionID
                    Case 0
                        ClientDataManage.ClientPara.sProcessName = "MELVARIX"
                    Case 80008
                        ClientDataManage.ClientPara.sProcessName = "TSPOS"
                    Case 80013
                        ClientDataManage.ClientPara.sProcessName = "CALDETRO"
                End Select


                ' For the three listed special user codes, the endpoint comes from
                ' PClientLoginForSingle. The special code itself is passed as the unit ID, and no
                ' station file is read.
                Select Case SystemShare.SystemPara.iSpecialUserCode
                    Case 1009983843, 1009996143, 1009969243
                        oClientLog = New SystemShare.ClientLog
                        ClientDataManage.BasicClientData.sHttpAdress = oClientLog.PClientLoginForSingle(iFunctionID)
                        ClientDataManage.BasicClientData.sHttpPort = SystemShare.ServerMangBasic.sHttpPort
                        objClientData = New ClientDataManage.ClientData
                        objPosClientData = New ClientDataManage.PosClientData
                        PSetClientDataDALPara(iFunctionID, SystemShare.SystemPara.iSpecialUserCode)
                        If iFunctionID = 80008 Then
                            ClientDataManage.ClientPara.oDSTimeLimit = objPosClientData.PSelectIntoDS("TimeLimit", "*", "")
                        End If
                    Case Else
                        Try
                            ' The station file supplies the unit ID on its first line, and its
                            ' fifth line is read into s4. If opening or reading fails, message
                            ' 60159 is shown, -1 is returned, and Exit Select leaves the rest of
                            ' this branch. Finally closes the reader in every case.
                            sOrgUnitID = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\AStationPara.dat")
                            iReadUnitID = sOrgUnitID.ReadLine
                            sOrgUnitID.ReadLine()
                            sOrgUnitID.ReadLine()
                            sOrgUnitID.ReadLine()
                            s4 = sOrgUnitID.ReadLine
                            SystemShare.ServerMangBasic.iUnitID = iReadUnitID
                            sOrgUnitID.Close()
                        Catch ex As Exception
                            objmsg.PMsgIDFromXml(60159)
                            iReturn = -1
                            Exit Select
                        Finally
                            If sOrgUnitID IsNot Nothing Then
                                sOrgUnitID.Close()
                            End If
                        End Try
                        ' A trial ID above zero replaces the unit ID read from the file with a
                        ' fixed one.
                        If SystemShare.SystemPara.iNetTryID > 0 Then
                            SystemShare.ServerMangBasic.iUnitID = 1000012965
                        End If
                        ' Local trial mode uses a fixed endpoint and fixed registration values and
                        ' skips the login service. Otherwise the endpoint comes from PClientLogin.
                        ' If that returns an empty address, the SetServerIP dialog asks the user
                        ' for the address and port.
                        If SystemShare.SystemPara.bLocalTry = True Then
                            ClientDataManage.BasicClientData.sHttpAdress = "devhost.example"
                            ClientDataManage.BasicClientData.sHttpPort = "8088"
                            SystemShare.AboutSoftWare.iUserRegMachine = 36034622
                            SystemShare.AboutSoftWare.iUserRegCode = iReadUnitID
                        Else
                            oClientLog = New SystemShare.ClientLog
                            ClientDataManage.BasicClientData.sHttpAdress = oClientLog.PClientLogin(iFunctionID)
                            ClientDataManage.BasicClientData.sHttpPort = SystemShare.ServerMangBasic.sHttpPort
                            If ClientDataManage.BasicClientData.sHttpAdress = "" Then
                                oSetServerIP = New SetServerIP
                                oSetServerIP.ShowDialog()
                                ClientDataManage.BasicClientData.sHttpAdress = oSetServerIP.sHTTPAdress
                                ClientDataManage.BasicClientData.sHttpPort = oSetServerIP.sHTTPProt
                            End If
                        End If
                        ' The data objects are rebuilt only now, so they pick up the address and
                        ' port just resolved. After that, the DAL parameters are filled with this
                        ' function ID and unit ID.
                        objClientData = New ClientDataManage.ClientData
                        objPosClientData = New ClientDataManage.PosClientData
                        PSetClientDataDALPara(iFunctionID, SystemShare.ServerMangBasic.iUnitID)
                        If iFunctionID = 80008 Then
                            ClientDataManage.ClientPara.oDSTimeLimit = objPosClientData.PSelectIntoDS("TimeLimit", "*", "")
                        End If
                        If iReadUnitID <> SystemShare.ServerMangBasic.iUnitID Then
                            iReadUnitID = SystemShare.ServerMangBasic.iUnitID
                        End If

                        ' The resolved address doubles as a status. "No" starts registration and
                        ' returns its code, which is always -2. "No1" returns -2. An empty address
                        ' shows message 60154, sets start step 13 and returns -1. A real address
                        ' runs the client and file version checks, except in local trial mode.
                        Select Case ClientDataManage.BasicClientData.sHttpAdress
                            Case Is = "No"
                                iReturn = PRegisterByNetConnect(iFunctionID)
                            Case Is = "No1"
                                iReturn = -2
                            Case Is = ""
                                objmsg.PMsgIDFromXml(60154)
                                ClientDataManage.ClientPara.iStartStep = 13
                                iReturn = -1
                            Case Else
                                If SystemShare.SystemPara.bLocalTry = False Then
                                    objClientData.PChkClientVersion(iFunctionID)
                                    ClientDataManage.ClientPara.iStartStep = 150
                                    objClientData.PChkFileVersion(iFunctionID)
                                End If
                        End Select

                End Select

            Case 80009 ''''智能客户端

                ' For the smart client, the result is whatever is already in DAL parameter slot 0.
                ' That is the account ID, when an earlier call has set it.
                iReturn = iDALPara(0)

        End Select
        Return iReturn
    End Function
    ''' <summary>
    ''' Runs the login for each function ID after PLoginConnectServer has created the data objects.
    ''' It returns PAccountLogin's negative codes unchanged.
    ''' </summary>
    Public Function PGetDataByFunctinID(ByVal iFuncID As Int32, ByVal iAccSetID As Int32, ByVal sUserCode As String, ByVal sPW As String) As Integer
        Dim iReturn As Int32 = 1
        Dim iAccPamID As Int32
        Dim oDSPosParaMerge As DataSet 'posParaMerge
        Dim oSRPosPara As System.IO.StreamReader = Nothing
        Select Case iFuncID

            Case 0, 80013
                ''''账务登录与标准客户端登录''''''针对账套选择相关
                objDataset = objClientData.PSelectFromSrvXml("SAccUnitSet.XML", "JAccountSetID =" & iAccSetID)
                If objDataset Is Nothing Then
                    iReturn = -25232
                Else
                    If objDataset.Tables(0).Rows.Count = 0 Then
                        iReturn = -25232
                    Else
                        ClientDataManage.ClientPara.sAccName = objDataset.Tables(0).Rows(0).Item("JAccountSetName")
                        iAccPamID = objDataset.Tables(0).Rows(0).Item("JAccountSetID")
                        ' The account ID goes into DAL parameter slot 0, which
                        ' PSetClientDataDALPara does not write. The state ID is copied only when
                        ' no trial ID is set.
                        ClientDataManage.BasicClientData.iDALPara(0) = iAccPamID
                        ClientDataManage.ClientPara.iAccID = iAccPamID
                        If SystemShare.SystemPara.iNetTryID = 0 Then
                            ClientDataManage.ClientPara.iJStateID = objDataset.Tables(0).Rows(0).Item("JStateID")
                        End If
                        iReturn = PAccountLogin(iFuncID, sUserCode, sPW)
                        If iReturn < 0 Then
                            Return iReturn
                        Else
                            ' On success, the same client data object is shared with the UI
                            ' classes before the account-specific data is loaded.
                            ClientShare.UISupportForm.objClientData = objClientData
                            UIUser.objClientData = objClientData
                            objClientData.PGetAccPara(iAccPamID)
                            ' POS parameters come from the TPosPara row with the lowest machine
                            ' ID. The DataSet is disposed even if applying those parameters
                            ' throws.
                            oDSPosParaMerge = objClientData.PSelectByFields("TPosPara", " * ", " WHERE JMachineID =(SELECT MIN(JMachineID ) FROM TPosPara )")
                            Try
                                objPosClientData.PSetPosParaValue(oDSPosParaMerge.Tables(0))

                            Finally
                                If Not oDSPosParaMerge Is Nothing Then
                                    oDSPosParaMerge.Dispose()
                                End If
                            End Try


                            ' PGetDataForAllUserDS relies on the user ID set by PAccountLogin
                            ' above.
                            objClientData.PGetOnlineUseSign()
                            PGetDataForAllUserDS()
                            PGetSoftVer()
                            PSetWindowsTimeFormat(iFuncID)
                            PCusField()
                        End If
                    End If
                End If

            Case 80001 ''''账务登录

                iReturn = PAccountLogin(iFuncID, sUserCode, sPW)
                If iReturn < 0 Then
                    Return iReturn
                End If

            Case 80008 ''''POS登录

                Try
                    ' The first line of PosPara.dat is the machine ID and the second is the
                    ' account ID. There is no Catch here, so a missing or unreadable file raises
                    ' an exception to the caller once the reader is closed.
                    oSRPosPara = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\PosPara.dat")
                    ClientDataManage.ClientPara.iMachineID = oSRPosPara.ReadLine
                    iAccPamID = oSRPosPara.ReadLine
                    ClientDataManage.ClientPara.iAccID = iAccPamID
                Finally
                    If oSRPosPara IsNot Nothing Then
                        oSRPosPara.Close()
                    End If
                End Try
                ClientDataManage.BasicClientData.iDALPara(0) = iAccPamID
                ' The machine check can overwrite slot 0 in trial mode. A failed check sets start
                ' step 102 and returns the check's negative code without attempting login.
                iReturn = PChkMachine(iFuncID)
                If iReturn < 0 Then
                    ClientDataManage.ClientPara.iStartStep = 102
                Else
                    iReturn = PAccountLogin(iFuncID, sUserCode, sPW)
                    If iReturn < 0 Then
                        Return iReturn
                    End If
                    objPosClientData.PGetSystemParaDS()
                    ClientShare.UISupportForm.objClientData = objClientData
                    ' Time sync and custom field names are loaded only when the POS object reports
                    ' a connection. Version flags are set either way.
                    If objPosClientData.bIsConnect = True Then

                        PSetWindowsTimeFormat(iFuncID)
                        PCusField()
                    End If

                    PGetSoftVer()

                End If

            Case 80009 ''''智能客户端登录

                iReturn = PAccountLogin(iFuncID, sUserCode, sPW)
                If iReturn < 0 Then
                    Return iReturn
                End If
        End Select
        Return iReturn
    End Function
    ''' <summary>
    ''' Shows the unit-ID registration dialog. The question text is set only for 0 and 80008, and
    ''' the machine code is passed through a shared field. The method returns -2 on every path:
    ''' closed, cancelled, or failed while saving.
    ''' </summary>
    Private Function PRegisterByNetConnect(ByVal iFuncID As Int32) As Integer
        Dim iReturn As Int32 = 1
        oGetUnitIDForm = New SystemShare.GetUnitIDForm
        If iFuncID = 0 Then
            oGetUnitIDForm.sQuestion = "客户机注册："
        ElseIf iFuncID = 80008 Then
            oGetUnitIDForm.sQuestion = "POS注册："
        End If
        SystemShare.GetUnitIDForm.iMachineCode = SystemShare.AboutSoftWare.iUserRegMachine
        oGetUnitIDForm.iSoftType = iFuncID
        oGetUnitIDForm.ShowDialog()


        ' Start step 12 is recorded whatever the user did in the dialog.
        ClientDataManage.ClientPara.iStartStep = 12
        If oGetUnitIDForm.bClose = True Then
            Dim iUnitID As Int32
            Dim oWriter As System.IO.StreamWriter
            Try


                iUnitID = oGetUnitIDForm.iUnitID
                ' Any other unit ID overwrites the station file with that ID alone. A write
                ' failure shows message 60160.
                If iUnitID <> 1008880843 Then
                    oWriter = New System.IO.StreamWriter(System.Windows.Forms.Application.StartupPath & "\AStationPara.dat")
                    oWriter.Write(iUnitID)
                    oWriter.Close()
                End If

            Catch ex As Exception
                objmsg.PMsgIDFromXml(60160)
            Finally
                iReturn = -2
            End Try

        Else
            iReturn = -2
        End If
        Return iReturn
    End Function

    ''' <summary>
    ''' Both branches compute slot 1 with the same call. Slots 2 to 4 receive the registration
    ''' machine code, the function ID and the unit ID. Slot 0 holds the account ID, which the login
    ''' paths set.
    ''' </summary>
    Private Sub PSetClientDataDALPara(ByVal iFuncID As Int32, ByVal iUnitID As Int32)
        If iFuncID = 0 Or iFuncID = 80013 Then
            ClientDataManage.BasicClientData.iDALPara(1) = objSystemLogic.PRightStrToInt("2011.03.20110316")
        Else
            ClientDataManage.BasicClientData.iDALPara(1) = objSystemLogic.PRightStrToInt("2011.03.20110316")
        End If
        ClientDataManage.BasicClientData.iDALPara(2) = SystemShare.AboutSoftWare.iUserRegMachine
        ClientDataManage.BasicClientData.iDALPara(3) = iFuncID
        ClientDataManage.BasicClientData.iDALPara(4) = iUnitID
    End Sub
    Private Function PChkMachine(ByVal iFuncID As Int32) As Integer
        Dim iReturn As Int32 = 1
        Dim sr As System.IO.StreamReader = Nothing
        Try

            ' Reads the fifth line of the station file as the trial ID. Any exception is caught,
            ' so a missing file keeps the previous trial ID.
            sr = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\AStationPara.dat")
            sr.ReadLine()
            sr.ReadLine()
            sr.ReadLine()
            sr.ReadLine()
            SystemShare.SystemPara.iNetTryID = sr.ReadLine()
        Catch ex As Exception

        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If

        End Try
        ' In trial mode, stock, department and machine are forced to 1. Trial IDs 4, 3 and 6
        ' replace the account in slot 0 with 1001, 1002 and 1003. Any other trial ID keeps the
        ' account read from PosPara.dat.
        If SystemShare.SystemPara.iNetTryID > 0 Then

            ClientDataManage.ClientPara.iStockID = 1
            ClientDataManage.ClientPara.iDeptID = 1
            ClientDataManage.ClientPara.iMachineID = 1

            Select Case SystemShare.SystemPara.iNetTryID
                Case 4
                    ClientDataManage.BasicClientData.iDALPara(0) = 1001
                Case 3
                    ClientDataManage.BasicClientData.iDALPara(0) = 1002
                Case 6
                    ClientDataManage.BasicClientData.iDALPara(0) = 1003
            End Select
        End If
        If iFuncID = 80008 Or iFuncID = 80009 Then
            ClientDataManage.ClientPara.oPosDataDS = objPosClientData.PReadPosData()
        End If


        ' POS parameters for the current machine ID. No data or no rows give -25231, and a table
        ' without a JParaOrderID column gives -25236. The values are applied only when neither
        ' error occurs.
        Dim oDataSet As DataSet = objPosClientData.PGetPosParaDS(ClientDataManage.ClientPara.iMachineID)
        If oDataSet Is Nothing Then
            iReturn = -25231
        Else
            If oDataSet.Tables(0).Rows.Count = 0 Then
                iReturn = -25231
            Else
                If Not oDataSet.Tables(0).Columns.Contains("JParaOrderID") Then
                    iReturn = -25236
                Else
                    objPosClientData.PSetPosParaValue(oDataSet.Tables(0))
                End If

            End If
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Resolves the display labels for the color and size fields. The query and the labels depend
    ''' on the version group, computed as iVerID divided by 10 and floored.
    ''' </summary>
    Private Sub PCusField()
        Dim oCusFieldDS As DataSet
        If Int(SystemShare.SystemPara.iVerID / 10) = 6 Then
            ' Group 6 leaves out the JColorID row from the query. The row loop below then picks
            ' labels by system name and sets both ClientPara and SystemLogic. Labels with no
            ' matching row keep their earlier values.
            oCusFieldDS = objClientData.PSelectByOrderFields("TCustomFieldsName", " * ", " where JFieldName <> 'JColorID'", "")
        Else
            oCusFieldDS = objClientData.PSelectByOrderFields("TCustomFieldsName", " * ", "", "")
        End If
        If Int(SystemPara.iVerID / 10) = 6 Then
            For Each oDsRow As DataRow In oCusFieldDS.Tables(0).Rows
                If oDsRow("JSystemName") = "颜色" Then
                    ClientPara.sColor = oDsRow("JCustomName")
                    SystemShare.SystemLogic.sColor = oDsRow("JCustomName")
                End If
                If oDsRow("JSystemName") = "尺码" Then
                    ClientPara.sSize = oDsRow("JCustomName")
                    SystemShare.SystemLogic.sSize = oDsRow("JCustomName")
                End If
            Next
        Else
            ' Outside group 6, the color label comes from the JColorID row's custom name, with a
            ' fixed fallback when that row is missing. The size label is always the fixed default,
            ' and only ClientPara is set.
            Dim oD() As DataRow = oCusFieldDS.Tables(0).Select("JFieldName = 'JColorID'")
            If oD.Length > 0 Then
                ClientPara.sColor = oD(0)("JCustomName")
            Else
                ClientPara.sColor = "颜色"
            End If
            ClientPara.sSize = "尺码"
        End If
    End Sub
End Class
