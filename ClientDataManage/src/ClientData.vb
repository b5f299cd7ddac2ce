Imports SystemShare.iniFile
Imports SystemShare.sysFunction
Imports System.Windows.Forms
Imports ClientDataManage.ClientPara
Imports SystemShare.SystemConst
Imports SystemShare.SystemLogic
Imports SystemShare.sysConvert
Partial Public Class ClientData
    Inherits BasicClientData

    Dim RetDataSet As DataSet
    Protected oStatusForm As StatusForm
    Dim oSystemLogic As New SystemLogic()
    Dim sysFunction As SystemShare.sysFunction
    Dim sRetTemp As String
    Private Shared ReadOnly oSelectLock As New Object()

    Public Sub PChkFileVersion(ByVal iFuncID As Integer)
        Dim sNewVer As String
        Dim sFiles() As String = {"AccEdit.dll", "BasicEdit.dll", "ClientDataManage.dll", "ClientShare.dll", "QueryClient.dll", "SystemShare.dll", "UseControlLibrary.dll", "UserManage.dll"}
        Try
            If iFuncID = 0 Then
                ReDim Preserve sFiles(sFiles.Length) : sFiles.SetValue("MELVARIX.exe", sFiles.Length - 1)
            ElseIf iFuncID = 80008 Then
                ReDim Preserve sFiles(sFiles.Length) : sFiles.SetValue("TSPOS.exe", sFiles.Length - 1)
            ElseIf iFuncID = 80013 Then
                ReDim Preserve sFiles(sFiles.Length) : sFiles.SetValue("CALDETRO.exe", sFiles.Length - 1)
            End If
            Dim aVer() As String = oSystemLogic.PFileVersion(sFiles)
            If aVer.Length > 0 Then
                sNewVer = objTransXml.PCompFileVersion(sFiles, aVer)
                If sNewVer.Length > 0 Then
                    Try
                        oStatusForm = New StatusForm()
                        oStatusForm.Show("正在下载启网软件新版本，如果网速较慢将会花费较长时间，请等待。", Nothing)
                        Cursor.Current = Cursors.WaitCursor
                        Dim sBytes() As Byte
                        sBytes = PReadStreamFile("iSetup.exe")

                        Dim path As String = Application.StartupPath + "\" + "iSetup.exe"
                        Dim fs As New IO.FileStream(path, IO.FileMode.Create)
                        Dim bw As New IO.BinaryWriter(fs)
                        bw.Write(sBytes)
                        bw.Close()
                        fs.Close()
                        Dim myprocess As New Process()
                        System.Diagnostics.Process.Start(path, iFuncID & "," & sNewVer)
                        oStatusForm.Close()
                        Cursor.Current = Cursors.Default
                    Catch ex As Exception
                        objMsg.PMsgIDFromXml(25207)
                    Finally
                        Dim sProcessName As String
                        Select Case iFuncID
                            Case 0
                                sProcessName = "MELVARIX"
                            Case 80013
                                sProcessName = "CALDETRO"
                            Case Else
                                sProcessName = "TSPOS"
                        End Select
                        For Each oP As Process In Process.GetProcessesByName(sProcessName)
                            oP.Kill()
                        Next
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub PChkClientVersion(ByVal iFuncID As Integer)
        Dim sNewVer As String
        Dim sCurVer As String = PReadClientVer()
        If iFuncID = 0 Or iFuncID = 80013 Then
            sNewVer = "2011.03.20110316"
        Else
            sNewVer = "2011.03.20110316"
        End If

        If sNewVer = sCurVer Or (iFuncID = 80008 And sCurVer = "") Then Exit Sub
        Try
            oStatusForm = New StatusForm()
            oStatusForm.Show("正在下载启网软件新版本(从V" & sCurVer & " 升级到V" & sNewVer & ")，如果网速较慢将会花费较长时间，请等待。", Nothing)
            Cursor.Current = Cursors.WaitCursor
            Dim sBytes() As Byte
            sBytes = PReadStreamFile("iSetup.exe")

            Dim path As String = Application.StartupPath + "\" + "iSetup.exe"
            Dim fs As New IO.FileStream(path, IO.FileMode.Create)
            Dim bw As New IO.BinaryWriter(fs)
            bw.Write(sBytes)
            bw.Close()
            fs.Close()
            Dim myprocess As New Process()
            System.Diagnostics.Process.Start(path, iFuncID)
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        Catch
            objMsg.PMsgIDFromXml(25207)
        Finally
            Dim sProcessName As String
            Select Case iFuncID
                Case 0
                    sProcessName = "MELVARIX"
                Case 80013
                    sProcessName = "CALDETRO"
                Case Else
                    sProcessName = "TSPOS"
            End Select
            For Each oP As Process In Process.GetProcessesByName(sProcessName)
                oP.Kill()
            Next
        End Try
    End Sub
    Public Function PReadClientAccVer(ByVal iJAccountSetID As Integer) As Boolean
        Return objTransXml.PReadClientAccVer2(iDALPara, iJAccountSetID)
    End Function
    Private Function PReadClientVer() As String
        Dim bIsConnErr As Boolean
        Dim iCurVerID As Integer = 0
        sRetTemp = ""

        Do While True
            Try
                bIsConnErr = False
                If iDALPara(3) = 0 Or iDALPara(3) = 80013 Then
                    sRetTemp = objTransXml.PReadClientVer2(iDALPara, iCurVerID)
                    If sRetTemp = "" Then
                        objMsg.PMsgShowClientVerID(iCurVerID, iDALPara(2))
                        Process.GetProcessesByName(sProcessName)(0).Kill()
                    End If
                Else
                    sRetTemp = objTransXml.PReadClientVer2(iDALPara, iCurVerID)
                End If
            Catch objException As Exception
                bIsConnErr = True
            End Try
            If bIsConnErr And (iDALPara(3) = 0 Or iDALPara(3) = 80013) Then
                If objMsg.PMsgReTryConnect() Then Continue Do
                Process.GetProcessesByName(sProcessName)(0).Kill()
            End If
            Exit Do
        Loop
        Return sRetTemp
    End Function

    Public Function PSelectFromSrvXml(ByVal sFileName As String, ByVal sCondition As String) As DataSet
        Dim bIsConnErr As Boolean
        Do While True
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                If sCondition = "" Then
                    RetDataSet = objTransXml.PReadXml(sFileName)
                Else
                    RetDataSet = objTransXml.PSelectFromSrvXml(sFileName, sCondition)
                End If
            Catch objException As Exception
                RetDataSet = Nothing
                bIsConnErr = False
            Finally
                Cursor.Current = Cursors.Default
                sStatus = "就绪"
            End Try
            If RetDataSet Is Nothing Then
                If objMsg.PMsgReTryConnect(bIsConnErr) Then Continue Do
                Process.GetProcessesByName(sProcessName)(0).Kill()
            End If
            Exit Do
        Loop
        Return RetDataSet
    End Function

    Public Function PUpdateSrvXml(ByVal sFileName As String, ByVal UpDataSet As DataSet) As Boolean
        Dim bRetValue As Boolean
        Dim bIsConnErr As Boolean
        Do While True
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                bRetValue = objTransXml.PUpdateSrvXml(sFileName, UpDataSet)
            Catch objException As Exception
                bRetValue = False
                bIsConnErr = False
            Finally
                Cursor.Current = Cursors.Default
                sStatus = "就绪"
            End Try
            If Not bRetValue Then
                If objMsg.PMsgReTryConnect(bIsConnErr) Then Continue Do
                Process.GetProcessesByName(sProcessName)(0).Kill()
            End If
            Exit Do
        Loop
        Return bRetValue
    End Function

    Public Function PBuildDataSet(ByVal sVTableName As String) As DataSet
        Try
            Cursor.Current = Cursors.Default
            RetDataSet = PFindNewDatset(sVTableName)
        Catch objException As Exception
            RetDataSet = Nothing
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Return RetDataSet
    End Function

    Public Function PBuild2DS(ByVal sTName() As String) As DataSet()
        Dim oDS(sTName.Length - 1) As DataSet
        Try
            Cursor.Current = Cursors.Default
            For I As Integer = 0 To sTName.Length - 1
                oDS(I) = PFindNewDatset(sTName(I))
            Next I
        Catch objException As Exception
            oDS = Nothing
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Return oDS
    End Function

    Public Function PReturnParentID(ByVal oParentDS As DataSet, ByVal iJParentID As Integer) As String
        Dim oRow As DataRow
        Dim oFindRow() As DataRow
        Dim sReturnStr As String
        sReturnStr = iJParentID.ToString
        oFindRow = oParentDS.Tables(0).Select("JParentID = " & iJParentID.ToString)
        For Each oRow In oFindRow
            iJParentID = CInt(oRow("JID"))
            sReturnStr = sReturnStr & "," & PReturnParentID(oParentDS, iJParentID)
        Next
        Return sReturnStr
    End Function

    Public Function PReturnID(ByVal oParentDS As DataSet, ByVal iJParentID As Integer) As String
        Dim iReturnID As Integer
        iReturnID = iJParentID
        Dim oFindRow() As DataRow
        oFindRow = oParentDS.Tables(0).Select("JID = " & iJParentID.ToString)
        If oFindRow(0)("JDeptType") = 2 Then
            iReturnID = PReturnID(oParentDS, CInt(oFindRow(0)("JParentID")))
        Else
            iReturnID = oFindRow(0)("JID")
        End If
        Return iReturnID
    End Function

    Public Sub PRead2DS(ByVal sTName() As String)
        Dim bIsConnErr As Boolean
        Dim iInit(1) As Integer
        Dim retDS() As DataSet
        iInit(0) = 2
        iInit(1) = 2
        Do While True
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                retDS = objQueryData.PIniDataSet(iInit, sTName, iDALPara)
            Catch objException As Exception
                retDS = Nothing
                bIsConnErr = False
            Finally
                Cursor.Current = Cursors.Default
                sStatus = "就绪"
            End Try
            If retDS Is Nothing Then
                If objMsg.PMsgReTryConnect(bIsConnErr) Then Continue Do
                Process.GetProcessesByName(sProcessName)(0).Kill()
            Else
                oSchDataset = retDS(0)
                oSchDataset2 = retDS(1)
            End If
            Exit Do
        Loop
    End Sub

    Public Sub PReadAllSchDS()
        Dim bIsConnErr As Boolean
        Do While True
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                oAllSchDS = objQueryData.PIniSchDataSet(iDALPara)
            Catch ex As Exception
                oAllSchDS = Nothing
                bIsConnErr = False
            Finally
                Cursor.Current = Cursors.Default
                sStatus = "就绪"
            End Try
            If oAllSchDS Is Nothing Then
                If objMsg.PMsgReTryConnect(bIsConnErr) Then Continue Do
                Process.GetProcessesByName(sProcessName)(0).Kill()
            End If
            Exit Do
        Loop
    End Sub
    Public Sub PBuildAllNewDS()
        Dim bIsConnErr As Boolean
        Try
            bIsConnErr = True
            Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"
            oAllNewDS = objQueryData.PIniAllDataSet(iDALPara)
        Catch ex As Exception
            bIsConnErr = False
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
    End Sub
    Public Function PSelect(ByVal sVTableName As String, ByVal sVSelectCondition As String) As DataSet
        SyncLock oSelectLock
        Dim bIsConnErr As Boolean
        Do While True
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                RetDataSet = PDecompressDataSet(objTransBasic.PSelectIntoDataset1(sVTableName, sVSelectCondition, iDALPara, True))
            Catch objException As Exception
                RetDataSet = Nothing
                bIsConnErr = False
            Finally
                Cursor.Current = Cursors.Default
                sStatus = "就绪"
            End Try
            If RetDataSet Is Nothing Then
                If objMsg.PMsgReTryConnect(bIsConnErr) Then Continue Do
                Process.GetProcessesByName(sProcessName)(0).Kill()
            End If
            Exit Do
        Loop
        Return RetDataSet
        End SyncLock
    End Function
    Public Shared Function PDecompressPosDataSet(ByVal bRecByte() As Byte) As DataSet
        Dim objDataSet As DataSet = Nothing
        Try
            Dim bSendByte As Byte() = bRecByte
            Dim MS As New IO.MemoryStream()
            MS.Write(bSendByte, 0, bSendByte.Length)
            MS.Position = 0 'Add Line To Reset MemoryStream Position
            Dim GZS As New IO.Compression.GZipStream(MS, IO.Compression.CompressionMode.Decompress, True)
            Dim OutMS As New IO.MemoryStream
            Dim Data(4096) As Byte
            Dim Read As Int32 = -1
            Read = GZS.Read(Data, 0, Data.Length)
            Do While Read > 0
                OutMS.Write(Data, 0, Read)
                Read = GZS.Read(Data, 0, Data.Length)
            Loop

            Dim bReturnByte() As Byte
            bReturnByte = OutMS.ToArray
            GZS.Close()
            OutMS.Close()
            MS.Close()
            Dim ms2 As New System.IO.MemoryStream(bReturnByte)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Binder = New DataSetBinder
            Dim returnobj As Object = formatter.Deserialize(ms2)
            objDataSet = CType(returnobj, DataSet)
            Return objDataSet
        Catch ex As Exception

        End Try
        Return objDataSet
    End Function
    Public Overloads Function PBatchBulidSpellGoods(ByVal sVTName As String, ByVal sField As String, ByVal sSellName As String, ByVal sVCondition As String) As Object
        Dim bIsConnErr As Boolean
        Try
            bIsConnErr = True
            Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"
            bIsConnErr = objTransData.PBatchBulidSpellGoods(sVTName, sField, sSellName, sVCondition, iDALPara)
        Catch objException As Exception
            bIsConnErr = False
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        Return bIsConnErr
    End Function
    Public Overloads Function PSelectToID(ByVal sVTableName As String, ByVal sVSelectCondition As String) As Integer
        Try
            Dim bIsConnErr As Boolean
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                iVID = objQueryData.PSelectIntoID(sVTableName, sVSelectCondition, iDALPara)
            Catch objException As Exception
                iVID = -1
                bIsConnErr = False
            End Try
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        Return iVID
    End Function
    Public Overloads Function PSelectByFields(ByVal sVTableName As String, ByVal sFields As String, ByVal sVSelectCondition As String) As DataSet
        Try
            Dim bIsConnErr As Boolean
            Try
                bIsConnErr = False
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                RetDataSet = PDecompressDataSet(objQueryData.PSelectByFields(sVTableName, sFields, sVSelectCondition, iDALPara, True))
            Catch objException As Exception
                RetDataSet = Nothing
                bIsConnErr = True
            End Try
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function
    Public Overloads Function PSelectByFieldsWithCut(ByVal sVTableName As String, ByVal sFields As String, ByVal sVSelectCondition As String) As DataSet
        Try
            Dim bIsConnErr As Boolean
            Try
                bIsConnErr = True
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                RetDataSet = PDecompressDataSet(objQueryData.PSelectByFields(sVTableName, sFields, sVSelectCondition, iDALPara, True))
            Catch objException As Exception
                bIsConnErr = False
                RetDataSet = Nothing
            End Try
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function
    Public Overloads Function PSelectByOrderFields(ByVal sVTableName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal sOrderFields As String) As DataSet
        Try
            Dim bIsConnErr As Boolean
            Try
                bIsConnErr = False
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                RetDataSet = PDecompressDataSet(objQueryData.PSelectByOrderFields(sVTableName, sFields, sVSelectCondition, sOrderFields, iDALPara, True))
            Catch objException As Exception
                bIsConnErr = True
                RetDataSet = Nothing
            End Try
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function
    Public Sub PGetInOutBillPriceForClient(ByVal oBillDS As DataSet, ByRef oGridRow As DataRow, ByVal bUsePromoSale As Boolean)
        Dim oGridDS As New DataSet
        Dim oDT As New DataTable
        Dim oDR As DataRow
        oDT = oGridRow.Table.Clone
        oDR = oDT.NewRow
        oDR.ItemArray = oGridRow.ItemArray
        oDT.Rows.Add(oDR)
        oGridDS.Tables.Add(oDT)

        If oGridDS IsNot Nothing Then
            If oGridDS.Tables(0).Rows.Count > 0 Then
                objQueryData.PGetInOutBillPriceForClient(oBillDS, oGridDS, dMemberDiscRate, bUsePromoSale, iDALPara)
            End If
        End If
        oGridRow.ItemArray = oGridDS.Tables(0).Rows(0).ItemArray

    End Sub
    Public Sub PGetInOutForClientPrice(ByVal oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal bUsePromoSale As Boolean)
        If oGridDS IsNot Nothing Then
            If oGridDS.Tables(0).Rows.Count > 0 Then
                objQueryData.PGetInOutBillPriceForClient(oBillDS, oGridDS, dMemberDiscRate, bUsePromoSale, iDALPara)
            End If
        End If
    End Sub
    Public Sub PGetCostPriceBillForClient(ByVal oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal sJGoodsCode As String, ByVal dGridPrice As Decimal)
        objQueryData.PGetCostPriceBillForClient(oBillDS, oGridDS, sJGoodsCode, dGridPrice, iDALPara)
    End Sub
    Public Sub PGetInvnetBillPrice(ByVal oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal oFindRow() As DataRow, ByVal iUseID As Integer)
        Dim Tmp_ds As New DataSet
        Tmp_ds.Merge(oFindRow)
        objQueryData.PGetInventBillPrice(oBillDS, Tmp_ds, oGridDS, iUseID, iDALPara)
    End Sub
    Public Overloads Function PStockBatchReport(ByVal sSeleCon As String, ByVal sBatchCode As String) As DataSet
        Try
            Dim bIsConnErr As Boolean
            Try
                bIsConnErr = False
                Cursor.Current = Cursors.WaitCursor
                sStatus = "正在连接到数据库......"
                RetDataSet = PDecompressDataSet(objQueryData.PStockBatchReport(sSeleCon, sBatchCode, iDALPara, True))
            Catch objException As Exception
                bIsConnErr = True
                RetDataSet = Nothing
            End Try
        Finally
            Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function
    Public Function PGetPYMnemonicCode(ByVal sSourText As String) As String
        Dim Str_PYCode As String = ""
        Try
            Str_PYCode = objQueryData.PGetPYMnemonicCode(sSourText, iDALPara)
        Catch ex As Exception
        End Try
        Return Str_PYCode
    End Function

End Class
