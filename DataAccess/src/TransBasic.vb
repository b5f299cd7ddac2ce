Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports SystemShare
Imports SystemShare.sysFunction
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

    Protected iDBID As Integer 'BusinessID
    Protected iVID As Integer   'Natural key of an update
    Protected sVTableName As String 'a TableName is defined in one update
    Protected MyDataSet As DataSet
    Protected objRow As DataRow
    Protected UpRow As DataRow
    Protected objCol As DataColumn
    Protected sCmdText As String
    Protected iUpdateType As Integer  '1 add 2 del 3 update

    Protected sCondition As String
    Protected objDataAdapter As New SqlDataAdapter
    Protected objTrans As SqlTransaction
    Protected objConnection As New SqlConnection
    Protected objBuilder As SqlCommandBuilder
    Protected oSystemLogic As New SystemLogic  'SystemLogic的实例
    Protected oTransXml As New TransXml
    Protected SystemPara As SystemPara
    Protected oSysRowColumn As New SysRowColumn
    Protected MiddleLayerPara As MiddleLayerPara
    Protected iCurrYear As Integer 'CurrYear
    Protected iCurrMonth As Integer 'CurrMonth
    Protected sPriceBit As String
    Protected iPriceBitID As Integer 'PriceBit
    Protected iAmtBit As Integer = 2 'AmtBit
    Protected iQtyBitID As Integer 'QtyBit
    Protected iCostMethodID As Integer 'CostMethod
    Protected iCludingTaxID As Integer 'CludingTax
    Protected iVerID As Integer 'VerID
    Protected iColorID As Integer 'ColorID
    Protected iSizeID As Integer 'SizeID
    Protected iBarCodeMethodID As Integer 'BarCodeMethod
    Protected iDeptGoods As Integer 'DeptGoods
    Protected iCompressRecordNum As Integer
    Protected bRepProduct As Boolean
    Protected bOutPCodeWithoutChk As Integer
    Protected iUseInform As Integer
    Protected iClientMachineID As Integer 'Get client ISAdmin ClientComputer
    Private sysFunction As sysFunction
    Protected iSeleTimeOut As Integer = 480

    Public Shared iTransAccID(8) As Integer
    Public Function PTotalTransAccID(ByVal iAccID As Integer) As Integer _
    Implements SystemShare.ITransBasic.PTotalTransAccID
        Return oSystemLogic.PTotalIntInArrayByID(iTransAccID, iAccID)
    End Function

    Protected Function PBuildString(ByVal iDALPara() As Integer) As Integer
        '0=iAccID,1=iClientVer, 2=iClientMachineID, 3=iCallID
        Dim ExX As Exception
        Dim iAccID As Integer
        Dim iMsgID As Integer = 1
        iAccID = iDALPara(0)
        iClientMachineID = iDALPara(2)
        If SystemPara.bLocalTry = True Or SystemPara.iNetTryID > 0 _
        Or SystemPara.iSpecialUserCode = 1009983843 _
        Or SystemPara.iSpecialUserCode = 1009996143 _
        Or SystemPara.iSpecialUserCode = 1009969243 Then
        Else
            '会在一个事务中嵌套调用生成连接字符串函数 PBuildString 因此不获取参数
            Select Case iDALPara(3)
                Case 0, 80013
                    If DataAccess.MiddleLayerPara.iClientVer <> iDALPara(1) Then
                        iMsgID = -25224
                        Return iMsgID
                    End If
                Case 1
                Case 80008
                    If DataAccess.MiddleLayerPara.iPOSVer <> iDALPara(1) Then
                        iMsgID = -25224
                        Return iMsgID
                    End If
            End Select
        End If
        Try
            If SystemPara.bLocalTry = True Then
                DataAccess.MiddleLayerPara.oServerParaDS = oTransXml.PReadXml("SAdminCon.xml")
                objConnection.ConnectionString = PBuildStringFromFile(iAccID)
                oTransXml.PGetTableIDDS()
                If iAccID > 0 Then
                    If iDALPara(3) = 80013 Then
                        PGetCurrDateForFinace()
                    Else
                        PGetCurrDateAndPriceBit()
                    End If
                End If
            Else
                If DataAccess.MiddleLayerPara.oServerParaDS Is Nothing Then
                    DataAccess.MiddleLayerPara.oServerParaDS = oTransXml.PReadXml("SAdminCon.xml")
                End If
                oTransXml.PGetTableIDDS()
                objConnection.ConnectionString = PBuildStringFromFile(iAccID)

                If iAccID > 0 Then
                    If iDALPara(3) = 80013 Then
                        PGetCurrDateForFinace()
                    Else
                        PGetCurrDateAndPriceBit()
                    End If
                End If
            End If
            If (iDALPara(5) > 0 And iDALPara(5) <> iCurrYear * 100 + iCurrMonth) Or _
            (iAccID > 0 And PTotalTransAccID(iAccID) > 0) Then
                iMsgID = -25225
                Return iMsgID
            End If
        Catch ExX
            iDBID = -25017
            iMsgID = iDBID
            PSqlExceptionHandle(ExX.ToString)
        End Try
        Return iMsgID
    End Function


    Protected Function PBuildStringForFinace(ByVal iDALPara() As Integer) As Integer
        '0=iAccID,1=iClientVer, 2=iClientMachineID, 3=iCallID
        Dim ExX As Exception
        Dim iAccID As Integer
        Dim iMsgID As Integer = 1
        iAccID = iDALPara(0)
        iClientMachineID = iDALPara(2)
        If SystemPara.bLocalTry = True Or SystemPara.iNetTryID > 0 _
        Or SystemPara.iSpecialUserCode = 1009983843 _
        Or SystemPara.iSpecialUserCode = 1009996143 _
        Or SystemPara.iSpecialUserCode = 1009969243 Then
        Else
            '会在一个事务中嵌套调用生成连接字符串函数 PBuildString 因此不获取参数
            Select Case iDALPara(3)
                Case 0
                    If DataAccess.MiddleLayerPara.iClientVer <> iDALPara(1) Then
                        iMsgID = -25224
                        Return iMsgID
                    End If
                Case 1
                Case 80008
                    If DataAccess.MiddleLayerPara.iPOSVer <> iDALPara(1) Then
                        iMsgID = -25224
                        Return iMsgID
                    End If
            End Select
        End If
        Try
            If SystemPara.bLocalTry = True Then
                DataAccess.MiddleLayerPara.oServerParaDS = oTransXml.PReadXml("SAdminCon.xml")
                objConnection.ConnectionString = PBuildStringFromFile(iAccID)
                oTransXml.PGetTableIDDS()
                If iAccID > 0 Then
                    PGetCurrDateForFinace()
                End If
            Else
                If DataAccess.MiddleLayerPara.oServerParaDS Is Nothing Then
                    DataAccess.MiddleLayerPara.oServerParaDS = oTransXml.PReadXml("SAdminCon.xml")
                End If
                oTransXml.PGetTableIDDS()
                objConnection.ConnectionString = PBuildStringFromFile(iAccID)

                If iAccID > 0 Then
                    PGetCurrDateForFinace()
                End If
            End If
            If (iDALPara(5) > 0 And iDALPara(5) <> iCurrYear * 100 + iCurrMonth) Or _
            (iAccID > 0 And PTotalTransAccID(iAccID) > 0) Then
                iMsgID = -25225
                Return iMsgID
            End If
        Catch ExX
            iDBID = -25017
            iMsgID = iDBID
            PSqlExceptionHandle(ExX.ToString)
        End Try
        Return iMsgID
    End Function

    Protected Sub PGetCurrDateAndPriceBit()
        Try
            objConnection.Open()
            MyDataSet = PSelectDS("TSystemPara", " Where JID in (41001,41002,41005,41007,41006,41013,41018,41019,41020,41025,41031,41039,41043,41044,41051) order by JID")
            If MyDataSet Is Nothing Then Exit Sub
            If MyDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
            iPriceBitID = MyDataSet.Tables(0).Rows(0)("JPara")
            sPriceBit = oSystemLogic.PSetDecBit(MyDataSet.Tables(0).Rows(0)("JPara"))
            iQtyBitID = MyDataSet.Tables(0).Rows(1)("JPara")
            iUseInform = MyDataSet.Tables(0).Rows(2)("JPara")
            iCurrYear = MyDataSet.Tables(0).Rows(3)("JPara")
            iCurrMonth = MyDataSet.Tables(0).Rows(4)("JPara")
            bOutPCodeWithoutChk = MyDataSet.Tables(0).Rows(5)("JPara")
            iVerID = MyDataSet.Tables(0).Rows(6)("JPara")
            SystemPara.iVerID = iVerID
            iColorID = MyDataSet.Tables(0).Rows(7)("JPara")
            iSizeID = MyDataSet.Tables(0).Rows(8)("JPara")
            iCostMethodID = MyDataSet.Tables(0).Rows(9)("JPara")
            iBarCodeMethodID = MyDataSet.Tables(0).Rows(10)("JPara")
            iCludingTaxID = MyDataSet.Tables(0).Rows(11)("JPara") 'CludingTax
            iDeptGoods = MyDataSet.Tables(0).Rows(12)("JPara")
            iCompressRecordNum = MyDataSet.Tables(0).Rows(13)("JPara")
            bRepProduct = MyDataSet.Tables(0).Rows(14)("JPara")
        Catch Ex As Exception
            Throw Ex
        Finally
            objConnection.Close()
        End Try
    End Sub

    Protected Sub PGetCurrDateForFinace()
        Try
            objConnection.Open()
            MyDataSet = PSelectDS("TFinancePara", " Where JID in (41009,41010,41005,41008,41004) order by JID")
            If MyDataSet Is Nothing Then Exit Sub
            If MyDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
            For Each oRow As DataRow In MyDataSet.Tables(0).Rows
                Select Case Convert.ToInt32(oRow.Item("JID"))
                    Case 41005
                        iPriceBitID = oRow.Item("JPara")  '价格绑扎
                    Case 41009
                        iCurrYear = oRow.Item("JPara")
                    Case 41010
                        iCurrMonth = oRow.Item("JPara")
                    Case 41008
                        iAmtBit = oRow.Item("JPara")
                    Case 41004
                        iQtyBitID = oRow.Item("JPara")
                End Select
            Next

        Catch Ex As Exception
            Throw Ex
        Finally
            objConnection.Close()
        End Try
    End Sub

    Protected Function PBuildStringFromFile(ByVal iAccID As Integer) As String
        Dim sCreateString As String
        Dim sDBName As String 'SqlConnectionString's DBName
        If iAccID = 0 Then
            sDBName = "Master"
        Else
            sDBName = "MELVARIX" & iAccID
        End If
        If DataAccess.MiddleLayerPara.oServerParaDS.Tables(0).Rows(0)("JTallaZoPara2") = 0 Then
            sCreateString = "data source=" & DataAccess.MiddleLayerPara.oServerParaDS.Tables(0).Rows(0)("JServer") & _
            ";initial Catalog=" & sDBName & _
            ";user id=" & DataAccess.MiddleLayerPara.oServerParaDS.Tables(0).Rows(0)("JLogUser") & _
            ";password=" & PGetPassNumber(DataAccess.MiddleLayerPara.oServerParaDS.Tables(0).Rows(0)("JLogPw"))
        Else
            sCreateString = "data source=" & DataAccess.MiddleLayerPara.oServerParaDS.Tables(0).Rows(0)("JServer") & _
            ";integrated security=SSPI" & _
            ";Initial Catalog=" & sDBName
        End If
        Return sCreateString
    End Function

    Protected Sub PSqlExceptionHandle(ByVal ex As String)
        oSystemLogic.PWriteErrorString(ex.ToString)
    End Sub

    ' Rolls objTrans back only while it is open: a failed open or BeginTransaction leaves none, or the last committed one.
    Protected Sub PRollbackTrans()
        If objTrans IsNot Nothing AndAlso objTrans.Connection IsNot Nothing Then objTrans.Rollback()
    End Sub

    Protected Sub PBuildCommand(ByVal bIsTrans As Boolean)
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = Me.objConnection
        If sCondition Is Nothing OrElse sCondition = "" Then
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName
        Else
            objDataAdapter.SelectCommand.CommandText = "SELECT * FROM " & sVTableName & sCondition
        End If
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        If bIsTrans = True Then
            objDataAdapter.SelectCommand.Transaction = objTrans
        End If
        objBuilder = New SqlCommandBuilder(objDataAdapter)
        objDataAdapter.SelectCommand.ExecuteNonQuery()
    End Sub

    Protected Sub OnRowUpdated(ByVal sender As System.Object, ByVal args As SqlRowUpdatedEventArgs)
        iVID = 0
        Dim cmd As New SqlCommand("SELECT @@IDENTITY", objConnection)
        cmd.Transaction = objTrans
        If args.StatementType = StatementType.Insert Then
            Dim x As Object
            x = cmd.ExecuteScalar()
            If IsDBNull(x) Then
                iVID = 0
            Else
                iVID = CInt(x)
            End If
        End If
    End Sub

    Public Function PRunSelectCmd(ByVal sCreStr As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = False) As DataSet _
       Implements ITransBasic.PRunSelectCmd
        'dataaccess 校正日期改动
        Dim objDataSet As New DataSet
        If PBuildString(iDALPara) < 0 Then
            objDataSet = Nothing
        Else
            Try
                objConnection.Open()
                objDataAdapter.SelectCommand = New SqlClient.SqlCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandText = sCreStr
                objDataAdapter.SelectCommand.CommandType = CommandType.Text
                objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(objDataSet)
            Catch sqlExX As sqlclient.SqlException
                iDBID = -25003
                objDataSet = Nothing
                PSqlExceptionHandle(sCreStr + "错误" + sqlExX.ToString)
            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress = True Then
            Return PCompressDataSet(objDataSet)
        Else
            Return objDataSet
        End If
    End Function

    Public Sub PRunSelectCmdNoReturn(ByVal sCreStr As String, ByVal iDALPara() As Integer) Implements SystemShare.ITransBasic.PRunSelectCmdNoReturn
        If PBuildString(iDALPara) < 0 Then
            Exit Sub
        Else
            Try
                objConnection.Open()
                objDataAdapter.SelectCommand = New SqlClient.SqlCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandText = sCreStr
                objDataAdapter.SelectCommand.CommandType = CommandType.Text
                objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
                objDataAdapter.SelectCommand.ExecuteNonQuery()
            Catch sqlExX As sqlclient.SqlException
                iDBID = -25003
                PSqlExceptionHandle(sCreStr + "错误" + sqlExX.ToString)
            Finally
                objConnection.Close()
            End Try
        End If
    End Sub


#Region " DA查询函数 2006年1月12日"
    Public Function PGetDataToFillOneDSByCon(ByVal sCon() As String, ByVal sTName() As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.ITransBasic.PGetDataToFillOneDSByCon
        'dataaccess 校正日期改动
        Dim objDataSet As New DataSet
        Dim iReturn As Integer
        iReturn = PBuildString(iDALPara)

        If iReturn < 0 Then
            objDataSet = Nothing
        Else
            Dim i As Integer
            Try
                objConnection.Open()
                objDataAdapter.SelectCommand = New SqlClient.SqlCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
                objDataAdapter.SelectCommand.CommandType = CommandType.Text

                For i = 0 To sCon.Length - 1
                    If sCon(i) <> "" Then
                        objDataAdapter.SelectCommand.CommandText = sCon(i)
                        objDataAdapter.SelectCommand.ExecuteNonQuery()
                        objDataAdapter.Fill(objDataSet, sTName(i))
                    End If
                Next
            Catch ex As Exception
                iDBID = -25003
                objDataSet = Nothing
                PSqlExceptionHandle(String.Join(" ", sCon) + "错误" + ex.ToString)
            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress = True Then
            Return PCompressDataSet(objDataSet)
        Else
            Return objDataSet
        End If

    End Function

    Public Function PRunSelectCmdByTime(ByVal sCreStr As String, ByVal iSeleTime As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.ITransBasic.PRunSelectCmdByTime
        'dataaccess 校正日期改动
        Dim objDataSet As New DataSet
        If PBuildString(iDALPara) < 0 Then
            objDataSet = Nothing
        Else
            Try
                objConnection.Open()
                objDataAdapter.SelectCommand = New SqlClient.SqlCommand
                objDataAdapter.SelectCommand.Connection = objConnection
                objDataAdapter.SelectCommand.CommandText = sCreStr
                objDataAdapter.SelectCommand.CommandType = CommandType.Text
                objDataAdapter.SelectCommand.CommandTimeout = iSeleTime
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(objDataSet)
            Catch sqlExX As sqlclient.SqlException
                iDBID = -25003
                objDataSet = Nothing
                PSqlExceptionHandle(sCreStr + "错误" + sqlExX.ToString)
            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress = True Then
            Return PCompressDataSet(objDataSet)
        Else
            Return objDataSet
        End If

    End Function
#End Region


#Region "Select"
    Protected Sub PSelect()
        MyDataSet = New DataSet
        Try
            objConnection.Open()
            objDataAdapter.SelectCommand = New SqlClient.SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = sCmdText
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
            objDataAdapter.SelectCommand.ExecuteNonQuery()
            objDataAdapter.Fill(MyDataSet, sVTableName)
        Catch ex As Exception
            iDBID = -25003
            MyDataSet = Nothing
            PSqlExceptionHandle(sCmdText + "错误：" + ex.ToString)
        Finally
            objConnection.Close()
        End Try
    End Sub

    Protected Function PSelectDS(ByVal sVTName As String, ByVal sVCondition As String) As DataSet
        Dim oDS As New DataSet
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select * From " + sVTName + sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(oDS, sVTName)
        Return oDS
    End Function

    Protected Function PSelectDSByTime(ByVal sVTName As String, ByVal sVCondition As String) As DataSet
        Dim oDS As New DataSet
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select * From " + sVTName + sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(oDS, sVTName)
        Return oDS
    End Function

    Protected Function PSelectWithTrans(ByVal sCreStr As String) As DataSet
        Dim objDataSet As New DataSet
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCreStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(objDataSet)
        Return objDataSet
    End Function

    Protected Function PSelectWithTrans(ByVal sCreStr As String, ByVal bUseTrans As Boolean) As DataSet
        'dataaccess 校正日期改动
        Dim objDataSet As New DataSet
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCreStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        If bUseTrans Then objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(objDataSet)
        Return objDataSet
    End Function

    Protected Function PSelectWithConNoTrans(ByVal sCreStr As String) As DataSet
        'dataaccess 校正日期改动
        Dim objDataSet As New DataSet
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCreStr
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(objDataSet)
        Return objDataSet
    End Function

    Protected Function PSelectDSWithNOTrans(ByVal sVTName As String, ByVal sVCondition As String) As DataSet
        Dim oDS As New DataSet
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = "Select * From " + sVTName + sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.ExecuteNonQuery()
        objDataAdapter.Fill(oDS, sVTName)
        Return oDS
    End Function

    Public Function PSelectIntoDataset1(ByVal sVTName As String, ByVal sVSelectCondition As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements ITransBasic.PSelectIntoDataset1
        sVTableName = sVTName
        If PBuildString(iDALPara) > 0 Then
            sCmdText = "Select * From " + sVTableName + sVSelectCondition
            PSelect()
        Else
            MyDataSet = Nothing
        End If
        If bCompress = True Then
            Return PCompressDataSet(MyDataSet)
        Else
            Return MyDataSet
        End If
    End Function

#End Region

    Public Function PCompressPosDataset(ByVal objDataSet As DataSet) As Byte()
        Dim i As Integer = 0
        Dim objNewDataSet As DataSet = objDataSet.Copy

        Dim pbBinDataset As Byte()
        Dim pbBin As Byte() = Nothing
        Dim iNum As Integer
        Dim bf As BinaryFormatter = New BinaryFormatter
        Dim ms As MemoryStream = New MemoryStream

        objNewDataSet.RemotingFormat = SerializationFormat.Binary
        bf.Serialize(ms, objNewDataSet)
        pbBin = ms.ToArray
        iNum = pbBin.Length

        Dim zipped_ms As MemoryStream = New MemoryStream
        Dim zipped As GZipStream = New GZipStream(zipped_ms, CompressionMode.Compress, True)

        zipped.Write(pbBin, 0, iNum)
        zipped.Close()
        zipped_ms.Close()
        ms.Close()

        pbBinDataset = zipped_ms.ToArray
        Return pbBinDataset
    End Function
End Class
