Imports System.Runtime.Remoting.Channels
Imports SystemShare

Public Class BasicClientData
    '定义物理账独立对象
    Public Shared objTransAcc As ITransAccount
    Public Shared objTransData As ITransData
    Public Shared objTransBill As ITransBill
    Public Shared objDeleLogic As IDeleLogic
    Public Shared objQueryData As IQueryData
    Public Shared objTransXml As ITransXml
    Public Shared objTransPos As ITransPosAccount
    Public Shared objTransOnlyBill As ITransOnlyBill
    Public Shared objTransSingleInstance As ISingleInstance
    Public Shared objTransAccBill As ITransAccBill
    Public Shared objTransAccess As ITransAccess
    <CLSCompliant(False)> Public Shared chan As Tcp.TcpChannel
    Public Shared objTransBasic As ITransBasic
    Public Shared sHttpAdress As String
    Public Shared sHttpPort As String
    Public Shared iDALPara(5) As Integer
    Public Shared bThreadSucceed As Boolean = False
    Protected SystemPara As SystemPara
    Protected ClientPara As ClientPara
    Protected oSchDataset As DataSet
    Protected oSchDataset2 As DataSet
    Protected bNetErr As Boolean = False
    Protected objSystemLogic As SystemLogic = New SystemLogic
    Protected objMsg As MsgShow = New MsgShow
    Public sRetBillCode As String
    Public iVID As Integer

    Public Sub New()

        If chan Is Nothing Then
            chan = New Tcp.TcpChannel
            ChannelServices.RegisterChannel(chan, False)
        End If

        If objTransData Is Nothing Then
            objTransData = _
                CType(Activator.GetObject(GetType(ITransData), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransData"), ITransData)
        End If
        If objTransBill Is Nothing Then
            objTransBill = _
                CType(Activator.GetObject(GetType(ITransBill), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransBill"), ITransBill)
        End If
        If objDeleLogic Is Nothing Then
            objDeleLogic = _
               CType(Activator.GetObject(GetType(IDeleLogic), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_DeleLogic"), IDeleLogic)
        End If

        If objTransAcc Is Nothing Then
            objTransAcc = _
                CType(Activator.GetObject(GetType(ITransAccount), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransAccount"), ITransAccount)

        End If

        If objQueryData Is Nothing Then
            objQueryData = _
                CType(Activator.GetObject(GetType(IQueryData), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_QueryData"), IQueryData)

        End If

        If objTransXml Is Nothing Then
            objTransXml = _
               CType(Activator.GetObject(GetType(ITransXml), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransXml"), ITransXml)
        End If

        If objTransPos Is Nothing Then
            objTransPos = _
               CType(Activator.GetObject(GetType(ITransPosAccount), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransPosAccount"), ITransPosAccount)
        End If

        If objTransOnlyBill Is Nothing Then
            objTransOnlyBill = _
                CType(Activator.GetObject(GetType(ITransOnlyBill), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransOnlyBill"), ITransOnlyBill)
        End If
        If objTransSingleInstance Is Nothing Then
            objTransSingleInstance = _
                CType(Activator.GetObject(GetType(ISingleInstance), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_SingleInstance"), ISingleInstance)
        End If
        If objTransAccBill Is Nothing Then
            objTransAccBill = _
               CType(Activator.GetObject(GetType(ITransAccBill), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransAccBill"), ITransAccBill)
        End If
        If objTransBasic Is Nothing Then
            objTransBasic = _
               CType(Activator.GetObject(GetType(ITransBasic), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransBasic"), ITransBasic)
        End If
        If objTransAccess Is Nothing Then
            objTransAccess = _
               CType(Activator.GetObject(GetType(ITransAccess), "tcp://" & sHttpAdress & ":" & sHttpPort & "/TSDAL_TransAccess"), ITransAccess)
        End If

    End Sub
    Public Sub PSetPosParaValue(ByVal sTable As DataTable) '对POS机的一些参数赋初值(客户端)
        Dim oItem As DataRow
        For Each oItem In sTable.Rows
            Select Case Convert.ToInt32(oItem.Item("JParaOrderID"))

                Case 1 '--商品存盘
                    ClientPara.iStockID = oItem.Item("JPara")

                Case 2 '--本地打印
                    ClientPara.iPOSPrnID = oItem.Item("JPara")

                Case 3 '--本地钱箱
                    ClientPara.iPOSCashID = oItem.Item("JPara")

                    ClientPara.sCashName = Mid(oItem.Item("JParaText"), 5)
                Case 4 'Com端口
                    ClientPara.iPOSCutomDispID = oItem.Item("JPara")
                    If oItem.Item("JParaText") = "COM1" Then
                        ClientPara.iComID = 1
                    ElseIf oItem.Item("JParaText") = "COM2" Then
                        ClientPara.iComID = 2
                    ElseIf oItem.Item("JParaText") = "COM3" Then
                        ClientPara.iComID = 3
                    ElseIf oItem.Item("JParaText") = "COM4" Then
                        ClientPara.iComID = 4
                    End If

                Case 5 '打印格式
                    ClientPara.iBillFormatID = oItem.Item("JPara")

                Case 6 '工作部门
                    ClientPara.iDeptID = oItem.Item("JPara")
                Case 7 '自定义标签1
                    ClientPara.sCaption1 = Mid(oItem.Item("JParaText"), 3)

                Case 8 '自定义标签2
                    ClientPara.sCaption2 = Mid(oItem.Item("JParaText"), 3)
                Case 9 '小票备注
                    ClientPara.sMemo1 = Mid(oItem.Item("JParaText"), 3)
                Case 10
                    ClientPara.sMemo2 = Mid(oItem.Item("JParaText"), 3)
                Case 11
                    ClientPara.sMemo3 = Mid(oItem.Item("JParaText"), 3)
                Case 12
                    ClientPara.iPOSBillPracticeID = oItem.Item("JPara")
                Case 13
                    ClientPara.sWindowsCaption = Mid(oItem.Item("JParaText"), 3)

                Case 14
                    ClientPara.iPOSClrCashID = oItem.Item("JPara")
                    If oItem.Item("JPara") = 5 Then
                        If IsNumeric(oItem.Item("JParaText")) Then
                            ClientPara.dPOSClrCashRestrict = CInt(CType(oItem.Item("JParaText"), Decimal))
                        Else
                            ClientPara.dPOSClrCashRestrict = 0
                        End If
                    Else
                        ClientPara.dPOSClrCashRestrict = 0
                    End If
                Case 15 'POS机默认存盘仓库(客户端)
                    ClientPara.iDownStockID = oItem.Item("JPara")
                Case 16 '折扣方式
                    ClientPara.iDiscMethod = oItem.Item("JPara")
                Case 17 '是否采用特价
                    ClientPara.iUseSpecialPriceID = oItem.Item("JPara")
                Case 18 '是否直接打印
                    ClientPara.iPrnMethod = oItem.Item("JPara")
                Case 19 '使用电子秤
                    ClientPara.iUseECBalance = oItem.Item("JPara")
                Case 20 '电子秤条码标识
                    ClientPara.sEcBarCodeMark = oItem.Item("JParaText")
                Case 21 '电子秤商品起始编号
                    ClientPara.iECGoodsCodeStart = oItem.Item("JPara")
                Case 22 '电子秤商品结束编号
                    ClientPara.iECGoodsCodeEnd = oItem.Item("JPara")
                Case 23 '电子秤重量起始位
                    ClientPara.iECWeightStart = oItem.Item("JPara")
                Case 24 '电子秤重量结束位
                    ClientPara.iECWeightEnd = oItem.Item("JPara")
                Case 25 '电子秤重量精度
                    ClientPara.iECWeightBit = oItem.Item("JPara")
                Case 26 '自定义打印1
                    ClientPara.sCustomPrnTxt1 = oItem.Item("JParaText")
                    ClientPara.iCustomPrnTxtLen1 = oItem.Item("JPara")
                Case 27 '自定义打印2
                    ClientPara.sCustomPrnTxt2 = oItem.Item("JParaText")
                    ClientPara.iCustomPrnTxtLen2 = oItem.Item("JPara")
                Case 28 '电子秤金额起始位
                    ClientPara.iECAmtStart = oItem.Item("JPara")
                Case 29 '电子秤金额结束位
                    ClientPara.iECAmtEnd = oItem.Item("JPara")
                Case 30 '电子秤金额精度
                    ClientPara.iECAmtBit = oItem.Item("JPara")
                Case 31 'pos机Qty之和
                    ClientPara.bPOSQtySum = oItem.Item("JPara")
                Case 32 '组付款
                    ClientPara.dTeamRate = oItem.Item("JPara") / 100
                Case 33 '部门商品价格
                    ClientPara.iUseDeptPrice = oItem.Item("JPara")

                Case 34 '折扣下限
                    ClientPara.iDiscLowerLimit = oItem.Item("JPara")
                Case 35 '是否自动删除0数量
                    ClientPara.iAutoDeleZero = oItem.Item("JPara")

                Case 36 '宽屏显示
                    ClientPara.sScreenTxt = oItem.Item("JParaText")
                Case 37 '是否启用班次
                    ClientPara.iUseShift = oItem.Item("JPara")
                Case 38 '是否启用客户价格
                    ClientPara.iUseClientPrice = oItem.Item("JPara")
                Case 39 '最低售价限制方式
                    ClientPara.iLowestPriceLimit = oItem.Item("JPara")
                Case 40 '是否使用连续纸火票据打印机
                    ClientPara.iCutPaper = oItem.Item("JPara")
                Case 41 '票据数量是否可控制为0
                    ClientPara.iBillCrlZero = oItem.Item("JPara")
                Case 42 '修改后是否马上重打印票据
                    ClientPara.bModifyAndPrint = oItem.Item("JPara")
                Case 43 '采用实时库存提货
                    ClientPara.bTakeMethod = oItem.Item("JPara")
                Case 44
                    ClientPara.bAllowSeleStock = oItem.Item("JPara")
                Case 45
                    ClientPara.iSeleMulitGoods = oItem.Item("JPara")
                Case 46 '自定义打印3
                    ClientPara.sCustomPrnTxt3 = oItem.Item("JParaText")
                    ClientPara.iCustomPrnTxtLen3 = oItem.Item("JPara")
                Case 47 '售价是否包含税额
                Case 48 '折扣商品是否消费积分
                Case 49 '小票打印内容
                    ClientPara.iPrintCount = oItem.Item("JPara")
                Case 50
                    ClientPara.iPwdPadID = oItem.Item("JPara")
                    If oItem.Item("JParaText").ToString = "" Then
                        oItem.Item("JParaText") = "COM1"
                    End If
                    ClientPara.iPwdPadCOM = oItem.Item("JParaText").ToString.Substring(3, 1)
                Case 52 '允许使用会员
                    ClientPara.bMemberAllow = oItem.Item("JPara")
                Case 53
                    ClientPara.sComText = oItem.Item("JParaText")
                Case 54 '发送日志
                    ClientPara.sSendText = oItem.Item("JParaText")
                Case 55 '显示采购员
                    ClientPara.iBuyerDisplay = oItem.Item("JPara")
                Case 56 'POS禁止折扣
                    ClientPara.bNoDisc = oItem.Item("JPara")
                Case 57 '允许使用仓库
                    ClientPara.bSaleStock = oItem.Item("JPara")
            End Select
        Next
    End Sub
    Protected Sub PAccPara(ByVal oAccParaDS As DataSet)
        Dim oItem As DataRow, i As Integer
        If Not oAccParaDS Is Nothing Then
            For Each oItem In oAccParaDS.Tables(0).Rows
                Select Case Convert.ToInt32(oItem.Item("JID")) - 41000

                    Case 1 '售价小数位
                        ClientPara.sPriceDecBit = objSystemLogic.PSetDecBit(oItem.Item("JPara"))

                    Case 2 '数量小数位
                        ClientPara.sQtyDecBit = objSystemLogic.PSetDecBit(oItem.Item("JPara"))

                    Case 4 '是否允许修改票据编号
                        ClientPara.bModityBillCode = oItem.Item("JPara")
                    Case 5 '是否从网络接收预警信息
                        ClientPara.bNetAdvise = oItem.Item("JPara")
                    Case 6 '当前年份
                        ClientPara.iCurYear = oItem.Item("JPara")
                    Case 7 '当前月份
                        ClientPara.iCurMonth = oItem.Item("JPara")
                    Case 8 '使用单位
                        ClientPara.sUnitName = oItem.Item("JParaText")
                    Case 11 '相同商品相同价格是否允许记录到一张票据中
                        ClientPara.bSameGoodsToBill = oItem.Item("JPara")
                    Case 12 '是否允许修改已审核票据
                        ClientPara.bModifyBill = oItem.Item("JPara")
                    Case 13 '成本是否允许客户端自定义
                        ClientPara.bOutProduct = oItem.Item("JPara")
                    Case 14 '是否允许客户端模糊查找商品
                        ClientPara.bGoodsClientFuzzySeek = oItem.Item("JPara")
                    Case 15 '是否允许库存不足出库
                        ClientPara.iAllowShortStock = oItem.Item("JPara")

                    Case 16 '在同时查询商品信息情况下，是否在得到商品信息的同时得到该商品的现存量
                        ClientPara.bDisplayStockQty = oItem.Item("JPara")

                    Case 17 '在结算时是否允许客户端确认
                        ClientPara.bDisplaySureBill = oItem.Item("JPara")

                    Case 18 '软件执行版本
                        SystemPara.iVerID = oItem.Item("JPara")
                    Case 19 '是否使用商品颜色
                        ClientPara.iColorBitID = oItem.Item("JPara")
                        ClientPara.sColorBit = StrDup(oItem.Item("JPara"), "0")
                    Case 20 '是否使用商品尺码
                        ClientPara.iSizeBitID = oItem.Item("JPara")
                        ClientPara.sSizeBit = StrDup(oItem.Item("JPara"), "0")
                    Case 21 '是否使用商品附加颜色
                        ClientPara.bUseGoodsClr = oItem.Item("JPara")
                    Case 22 '是否使用客户信用度
                        ClientPara.iUseClientCredID = oItem.Item("JPara")

                    Case 23 '最低售价控制
                        ClientPara.iLowestPriceID = oItem.Item("JPara")
                    Case 24 '调出单据类型选择
                        ClientPara.iMoveOutBillSeleID = oItem.Item("JPara")
                    Case 25 '成本计算方式
                        ClientPara.iCostMethodID = oItem.Item("JPara")
                    Case 26 '是否使用关账单据
                        ClientPara.iUseAccClrBillID = oItem.Item("JPara")
                    Case 27 '是否使用拼音码查询
                        ClientPara.iUsePYCodeID = oItem.Item("JPara")
                    Case 31
                        '是否自动生成辅码(微机自己的)  0为自动生成(false) 1为手动(ture)
                        If oItem.Item("JPara") = 0 Then
                            ClientPara.bAutoAuxCode = True
                        Else
                            ClientPara.bAutoAuxCode = False
                        End If
                    Case 32 '是否自动增加备注
                        If oItem.Item("JPara") = 0 Then
                            ClientPara.bReportAutoMemo = False
                        Else
                            ClientPara.bReportAutoMemo = True
                        End If


                    Case 33 '保存QC参数
                        ClientPara.bUseQC = oItem.Item("JPara")
                    Case 35
                        ClientPara.bUsePresent = oItem.Item("JPara") '是否使用赠送  
                    Case 36
                        ClientPara.bUseSort = oItem.Item("JPara") '是否使用理货 
                    Case 37
                        ClientPara.dTaxRate = oItem.Item("JParaText")
                    Case 38
                        ClientPara.iCardType = oItem.Item("JPara")
                        '微机端刷卡参数存储
                        If ClientPara.iCardType = 4 Then
                            Select Case oItem.Item("JParaText")
                                Case "COM1"
                                    ClientPara.iCardCom = 0
                                Case "COM2"
                                    ClientPara.iCardCom = 1
                                Case "COM3"
                                    ClientPara.iCardCom = 2
                                Case "COM4"
                                    ClientPara.iCardCom = 3
                            End Select
                        Else
                            ClientPara.sCardPwd = oItem.Item("JPara")
                        End If

                    Case 39
                        ClientPara.bTaxVisible = oItem.Item("JPara")
                    Case 40
                        ClientPara.iCurrency = oItem.Item("JPara") '币种
                    Case 41
                        ClientPara.iFaintly = oItem.Item("JPara") '微机端自动弹出商品选择
                    Case 42
                        ClientPara.iCutBarCode = oItem.Item("JPara") '截取条码尾数
                        If oItem.Item("JParaText") = "" Then
                            ClientPara.iCutBarCodeBit = 0
                        Else
                            ClientPara.iCutBarCodeBit = oItem.Item("JParaText")
                        End If
                    Case 43
                        ClientPara.iDeptGoods = oItem.Item("JPara") '部门商品销售
                    Case 45
                        ClientPara.bExpenses = oItem.Item("JPara") '是否收费
                    Case 46
                        ClientPara.bUseGoodsConfirm = oItem.Item("JPara") '单据是否开启确认
                    Case 47
                        ClientPara.bGenericBillType = oItem.Item("JPara") '通用单据类型
                    Case 48
                        ClientPara.bSendSupClient = oItem.Item("JPara") '供应商与客户独立
                    Case 52
                        ClientPara.bchkShortStock = oItem.Item("JPara") '允许库存不足出库
                    Case 53
                        ClientPara.bUseSaveCard = oItem.Item("JPara") '发卡密码

                End Select
            Next
            ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            iDALPara(5) = ClientPara.iCurrYearMonth

        End If
    End Sub
    Protected Sub PFinaceAccPara(ByVal oAccParaDS As DataSet)
        Dim oItem As DataRow, oID As String
        If Not oAccParaDS Is Nothing Then
            For Each oItem In oAccParaDS.Tables(0).Rows
                oID = oItem.Item("JID").ToString
                If oID = 41004 Then '数量小数位
                    ClientPara.sQtyDecBit = objSystemLogic.PSetDecBit(oItem.Item("JPara"))
                ElseIf oID = 41005 Then '售价小数位
                    ClientPara.sPriceDecBit = objSystemLogic.PSetDecBit(oItem.Item("JPara"))
                ElseIf oID = 41008 Then '金额小数位
                    ClientPara.sAmtDecbit = objSystemLogic.PSetDecBit(oItem.Item("JPara"))
                ElseIf oID = 41009 Then '当前年份
                    ClientPara.iCurYear = oItem.Item("JPara")
                ElseIf oID = 41010 Then '当前月份
                    ClientPara.iCurMonth = oItem.Item("JPara")
                End If
            Next
            ClientPara.iCurrYearMonth = ClientPara.iCurYear * 100 + ClientPara.iCurMonth
            iDALPara(5) = ClientPara.iCurrYearMonth
        End If
    End Sub

    Public Function PReadXmlData(ByVal sFilePath As String) As DataSet
        Dim oSchDataset As New DataSet
        Try
            oSchDataset.ReadXml(sFilePath, XmlReadMode.ReadSchema)
        Catch ex As Exception
            oSchDataset = Nothing
        End Try

        Return oSchDataset
    End Function
    Public Function PUpdateAndCreateXml(ByVal UpDataSet As DataSet, ByVal sFilePath As String) As Boolean
        Try
            UpDataSet.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Function PInsertXml(ByVal oInsertDataSet As DataSet, ByVal sFilePath As String) As Boolean
        Dim oSelectDataSet As DataSet
        Try
            oSelectDataSet = PReadXmlData(sFilePath)
            oSelectDataSet.Merge(oInsertDataSet)
            oSelectDataSet.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Function PInsertXml(ByVal oInsertDataSet As DataSet, ByVal sFilePath As String, ByVal sPrimaryKey As String) As Boolean
        Dim oSelectDataSet As DataSet
        Try
            oSelectDataSet = PReadXmlData(sFilePath)
            oSelectDataSet.Tables(0).PrimaryKey = New DataColumn() {oSelectDataSet.Tables(0).Columns(sPrimaryKey)}
            oInsertDataSet.Tables(0).PrimaryKey = New DataColumn() {oInsertDataSet.Tables(0).Columns(sPrimaryKey)}
            oSelectDataSet.Merge(oInsertDataSet, False, MissingSchemaAction.Add)

            oSelectDataSet.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Function PInsertXml(ByVal oInsertDataSet As DataSet, ByVal sFilePath As String, ByVal bAddSchema As Boolean) As Boolean
        Dim oSelectDataSet As DataSet
        Try
            oSelectDataSet = PReadXmlData(sFilePath)
            If bAddSchema = True Then
                oSelectDataSet.Merge(oInsertDataSet)
            Else
                oSelectDataSet.Merge(oInsertDataSet, False, MissingSchemaAction.Ignore)
            End If

            oSelectDataSet.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    Private bCutThread As Boolean = False
    Protected Sub PThreadSleep(ByVal iSeconds As Integer)
        Dim oTimer As Timers.Timer
        iTimerLoop = iSeconds * 10
        bCutThread = False
        oTimer = New Timers.Timer(100)
        AddHandler oTimer.Elapsed, AddressOf OnTimed_Event
        oTimer.Enabled = True
        oTimer.Start()
        While bCutThread = False

        End While
        oTimer.Stop()

    End Sub
    Private iTimerLoop As Integer
    Private Sub OnTimed_Event(ByVal source As Object,
     ByVal e As System.Timers.ElapsedEventArgs)
        If bThreadSucceed = True Or bNetErr = True Or iTimerLoop < 1 Then
            bCutThread = True
        End If
        iTimerLoop -= 1
    End Sub
    ''' <summary>
    ''' 读取客户下载的文件（客户端）
    ''' </summary>
    ''' <param name="sFileName">文件在服务器端的路径</param>
    Public Function PReadStreamFile(ByVal sFileName As String) As Byte()
        Dim bNet As Boolean
        Dim bDownloadDatas As Byte() = Nothing
        Try
            bNet = False
            bDownloadDatas = objTransXml.PDownloadByStream(sFileName)

        Catch ex As Exception
            bNet = True
        End Try

        Return bDownloadDatas

    End Function
    ''' <summary>
    ''' 解压缩数据集
    ''' </summary>
    ''' <param name="CompressDataSet">压缩数据</param>
    ''' <returns>解压结果</returns>
    Public Function PDecompressDataSet(ByVal CompressDataSet As DataSet) As DataSet
        If Not CompressDataSet Is Nothing Then
            Dim bCompress As Integer
            If CompressDataSet.Tables("Compress") Is Nothing OrElse _
               CompressDataSet.Tables("Compress").Rows.Count <= 0 Then
                bCompress = 0
            Else
                bCompress = 1
            End If
            If bCompress Then
                Try
                    '----获取上传时的压缩数据，在服务器端也不是很大
                    '----在客户端解压缩即可，否则客户端也要担负压缩工作
                    Dim MyUnCompressStream As System.IO.Compression.GZipStream
                    Dim MyBytes As Byte()
                    Dim MyCompressByte As Byte() = CType(CompressDataSet.Tables("Compress").Rows(0).Item(0), Byte())
                    CompressDataSet.Tables.Clear()

                    Dim cms1 As New IO.MemoryStream
                    cms1.Write(MyCompressByte, 0, MyCompressByte.Length)
                    cms1.Position = 0
                    MyUnCompressStream = New System.IO.Compression.GZipStream(cms1, _
                    System.IO.Compression.CompressionMode.Decompress, True)


                    Dim MyMemoryStream As New System.IO.MemoryStream
                    Dim SourceBuffer(4096) As Byte
                    Dim bytesRead As Integer = -1

                    bytesRead = MyUnCompressStream.Read(SourceBuffer, 0, SourceBuffer.Length)
                    Do While bytesRead > 0
                        MyMemoryStream.Write(SourceBuffer, 0, bytesRead)
                        bytesRead = MyUnCompressStream.Read(SourceBuffer, 0, SourceBuffer.Length)
                    Loop
                    MyBytes = MyMemoryStream.ToArray()


                    MyUnCompressStream.Close()
                    MyMemoryStream.Close()
                    cms1.Close()


                    '---解压缩后的内存--
                    Dim m As New IO.MemoryStream(MyBytes)
                    ' DeCode the Object Block
                    Dim b As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                    b.Binder = New DataSetBinder
                    Dim DsObj As Object = b.Deserialize(m)

                    CompressDataSet = CType(DsObj, DataSet)

                    Return CompressDataSet

                Catch ex As Exception
                    objMsg.PMsgString(ex.ToString)
                End Try
            End If
        End If
        Return CompressDataSet
    End Function
End Class
