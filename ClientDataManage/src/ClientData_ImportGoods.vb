Imports System.Windows.Forms
Imports SystemShare

Partial Public Class ClientData
    Inherits BasicClientData


    ''' <summary>
    ''' 送货单导入盘点机
    ''' </summary>
    ''' <param name="oGridDS"></param>
    ''' <param name="iFuncID"></param>
    ''' <param name="iBillID"></param>

    Public Sub PImportGoodsByInventTable(ByRef oGridDS As DataSet, ByVal iFuncID As Integer, ByVal iBillID As Integer)

        Dim oOldDS As DataSet

        Dim oRowTo As DataRow
        Dim oRowFrom As DataRow

        Try

            oStatusForm = New StatusForm()
            oStatusForm.Show("正在导入数据......", Nothing)
            Cursor.Current = Cursors.WaitCursor


            oOldDS = PSelect("VInventTableGrid", " Where JBillID =" & iBillID & " order by JOrderID")

            oRowTo = oGridDS.Tables(0).Rows(oGridDS.Tables(0).Rows.Count - 1)

            For Each oRowFrom In oOldDS.Tables(0).Rows
                objSystemLogic.PGoodsRowToRowByAtt(oRowTo, oRowFrom, 1) '商品信息自动带出
                objSystemLogic.PProductiveDatenValueByBatchCode(oRowTo, oRowFrom)
                oRowTo("JGridQty") = oRowFrom("JStockQty")

                oRowTo("JPointSalePrice") = oRowFrom("JPointSalePrice")
                oRowTo("JPointSaleAmt") = oRowFrom("JPointSaleStockAmt")
                oRowTo = objSystemLogic.PInsertRows(oGridDS)
                objSystemLogic.PClearRows(oRowTo, iFuncID)
            Next

        Catch e As Exception
            objMsg.PMsgString(e.Message)

        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default

        End Try
    End Sub

    ''按商品分类导入
    ''' <summary>
    ''' 导入指定分类下的商品信息，并过滤掉重复的
    ''' </summary>
    ''' <param name="oGridDS">为明细增加设置</param>
    ''' <param name="iDeptID"></param>
    ''' <param name="iFuncID"></param>
    ''' <param name="sCon"></param>
    ''' <returns>返回1 标示成功,返回零标示失败  </returns>
    ''' <remarks></remarks>
    Public Function PImportGoodsBySort(ByRef oGridDS As DataSet, ByVal iDeptID As Integer, ByVal iFuncID As Integer, ByVal sCon As String, ByVal sEndDate As String, ByVal iStockID As Integer) As Integer
        Dim oReturnDS As DataSet
        PImportGoodsBySort = 0
        Dim oRowND() As DataRow

        Try

            oStatusForm = New StatusForm()
            oStatusForm.Show("正在导入数据......", Nothing)
            Cursor.Current = Cursors.WaitCursor
            If Int(SystemPara.iVerID / 10) = 5 Then
                oReturnDS = PDecompressDataSet(objQueryData.PImportGoodsBySortVer5(sCon, iDeptID, iFuncID, iDALPara, True))

            Else
                oReturnDS = PDecompressDataSet(objTransData.PImportGoodsBySort(sCon, iDeptID, iFuncID, SystemPara.iVerID, sEndDate, iDALPara, iStockID, True))
            End If

            If Not oReturnDS Is Nothing Then
                If oReturnDS.Tables.Count > 0 Then
                    If oReturnDS.Tables(0).Rows.Count > 0 Then
                        oReturnDS.Tables(0).TableName = "VInventTableGrid"
                        oGridDS.Merge(oReturnDS.Tables(0), False, MissingSchemaAction.Ignore)
                        oRowND = oGridDS.Tables(0).Select("JGoodsID =0")
                        If oRowND.Length > 0 Then
                            oRowND(0).Delete()
                        End If
                        Dim row As DataRow
                        If oGridDS.Tables(0).Rows.Count > 0 Then
                            For Each row In oGridDS.Tables(0).Rows
                                If row.Item("JBatchCode") Is DBNull.Value Then row.Item("JBatchCode") = ""
                                If row.Item("JProductiveDaten") Is DBNull.Value Then row.Item("JProductiveDaten") = ""
                                If row.Item("JExpirationDaten") Is DBNull.Value Then row.Item("JExpirationDaten") = ""
                                If row.Item("JPointSalePrice") Is DBNull.Value Then row.Item("JPointSalePrice") = 0

                            Next
                        End If
                        Return 1
                    End If
                End If
            End If
        Catch ex As Exception
        Finally
            oStatusForm.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Function

    '导入盘点机

    Public Function PImportGoodsByInventMachine(ByRef oGridDS As DataSet, ByVal oDS As DataSet, ByVal sErrCode1 As String) As Integer
        Dim oReturnDS As DataSet
        Dim sErrCode As String
        sErrCode = ""
        PImportGoodsByInventMachine = 0
        Dim oRowND() As DataRow

        Try
            If oDS.Tables.Count > 0 Then
                If oDS.Tables(0).Rows.Count > 0 Then
                    oStatusForm = New StatusForm()
                    oStatusForm.Show("正在导入数据......", Nothing)
                    Cursor.Current = Cursors.WaitCursor
                    oReturnDS = PDecompressDataSet(objTransData.PSelectGoodsByInventMachine(oDS, sErrCode, iDALPara, True))


                    If Not oReturnDS Is Nothing Then
                        If oReturnDS.Tables.Count > 0 Then
                            If oReturnDS.Tables(0).Rows.Count > 0 Then


                                oReturnDS.Tables(0).TableName = oGridDS.Tables(0).TableName
                                oGridDS.Merge(oReturnDS.Tables(0), False, MissingSchemaAction.Ignore)
                                oRowND = oGridDS.Tables(0).Select("JGoodsID =0")
                                If oRowND.Length > 0 Then
                                    oRowND(0).Delete()
                                End If
                                Dim row As DataRow
                                If oGridDS.Tables(0).Rows.Count > 0 Then
                                    For Each row In oGridDS.Tables(0).Rows
                                        If row.Item("JBatchCode") Is DBNull.Value Then row.Item("JBatchCode") = ""
                                        If row.Item("JProductiveDaten") Is DBNull.Value Then row.Item("JProductiveDaten") = ""
                                        If row.Item("JExpirationDaten") Is DBNull.Value Then row.Item("JExpirationDaten") = ""
                                        If row.Item("JPointSalePrice") Is DBNull.Value Then row.Item("JPointSalePrice") = 0

                                    Next
                                End If
                                PImportGoodsByInventMachine = 1

                            End If
                        End If
                    End If
                    oStatusForm.Close()
                    Cursor.Current = Cursors.Default
                End If
            End If
            sErrCode1 = sErrCode1 & sErrCode
            If sErrCode1 <> "" Then
                objMsg.PShowMsgFrom("以下条码未能找到匹配项,请检查：", sErrCode1)
            End If

        Catch ex As Exception
            If Not oStatusForm Is Nothing Then
                oStatusForm.Close()
            End If
            Cursor.Current = Cursors.Default

        Finally


        End Try
    End Function


    '''   <summary>
    '''   导入商品数据串口机和盘点机
    ''' </summary>
    ''' <param name="oGridDS">明细数据集</param>
    ''' <param name="oAttDS">属性数据集</param>
    ''' <param name="oDS">导入串口或者盘点机数据集</param>
    ''' <param name="bUseLocalPrice">是否检价</param>
    ''' <returns>返回1 标示成功,返回零标示失败  </returns>
    ''' <remarks> </remarks>

    Public Function PImportGoodsByMachine(ByRef oGridDS As DataSet, ByRef oAttDS As DataSet, ByVal oBillRow As DataRow, ByVal bNegative As Boolean, ByVal oDS As DataSet, ByVal bUseLocalPrice As Boolean, ByVal sErrCode1 As String) As Integer
        Dim sErrCode As String
        sErrCode = ""
        PImportGoodsByMachine = 0
        Dim oRowND() As DataRow

        Try

            If oDS.Tables.Count > 0 Then
                If oDS.Tables(0).Rows.Count > 0 Then

                    oStatusForm = New StatusForm()
                    oStatusForm.Show("正在导入数据......", Nothing)
                    Cursor.Current = Cursors.WaitCursor

                    objTransData.PSelectGoodsByMachine(oDS, oGridDS, oAttDS, oBillRow.Table.DataSet, bNegative, sErrCode, ClientPara.dMemberDiscRate, bUseLocalPrice, iDALPara)

                    oRowND = oGridDS.Tables(0).Select("JGoodsID =0")

                    If oRowND.Length > 0 Then
                        oRowND(0).Delete()
                    End If


                    PImportGoodsByMachine = 1

                End If

            End If
            sErrCode1 = sErrCode1 & sErrCode
            If sErrCode1 <> "" Then
                objMsg.PShowMsgFrom("以下条码未能找到匹配项,请检查：", sErrCode1)
            End If

        Catch ex As Exception
        Finally

            If Not oStatusForm Is Nothing Then
                oStatusForm.Close()
            End If
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' 从Excel表格导入商品到单据
    ''' </summary>
    ''' <param name="oBillRow"></param>
    ''' <param name="oGridDS">明细数据集</param>
    ''' <param name="oImportDS"></param>
    ''' <param name="sRetErrCode"></param>
    ''' <param name="sSeleStandard"></param>
    ''' <param name="bSumQty"></param>
    ''' <returns>返回1 标示成功,返回零标示失败  </returns>
    ''' <remarks></remarks>
    Public Function PImportGoodsByExcel(ByVal oBillRow As DataRow, ByRef oGridDS As DataSet, ByVal oImportDS As DataSet, ByRef sRetErrCode As String, ByVal sSeleStandard() As String, ByVal bSumQty As Boolean, ByVal bTrans As Boolean, ByVal bDeftJUnit As Boolean, ByVal bAutoAddGoodsData As Boolean, ByVal bNegative As Boolean) As Integer
        Dim oReturnDS As DataSet
        PImportGoodsByExcel = 0
        Dim oRowND() As DataRow
        Try
            If oImportDS.Tables.Count > 0 Then
                If oImportDS.Tables(0).Rows.Count > 0 Then

                    oReturnDS = PDecompressDataSet(objTransData.PSelectGoodsByImportExcel(oBillRow.Table.DataSet(), oImportDS, sRetErrCode, sSeleStandard, bSumQty, bTrans, bDeftJUnit, bAutoAddGoodsData, bNegative, ClientPara.dMemberDiscRate, iDALPara, True))
                    If Not oReturnDS Is Nothing Then
                        If oReturnDS.Tables.Count > 0 Then
                            If oReturnDS.Tables(0).Rows.Count > 0 Then

                                oReturnDS.Tables(0).TableName = oGridDS.Tables(0).TableName
                                If oGridDS.Tables(0).TableName = "VOrderGrid" Then
                                    If oGridDS.Tables(0).Columns.Contains("JReceivingInform") Then
                                        oReturnDS.Tables(0).Columns("JMemo").ColumnName = "JReceivingInform"
                                    End If

                                End If
                                oGridDS.Merge(oReturnDS.Tables(0), False, MissingSchemaAction.Ignore)
                                oRowND = oGridDS.Tables(0).Select("JGoodsID =0")
                                If oRowND.Length > 0 Then
                                    oRowND(0).Delete()
                                End If
                                Return 1
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception

        Finally
        End Try
    End Function

    Public Sub PImportMultiUnitCode(ByVal oExcelDS As DataSet)
        Dim iResult As Integer
        Dim sErrItem1 As String = ""
        Dim sErrItem2 As String = ""
        Try
            oStatusForm = New StatusForm()
            oStatusForm.Show("正在导入数据......", Nothing)
            Cursor.Current = Cursors.WaitCursor
            If oExcelDS.Tables.Count > 0 Then
                iResult = objTransData.PUpdateImportMultiUnitCode(oExcelDS, sErrItem1, sErrItem2, iDALPara)
            End If
        Catch ex As Exception
            objMsg.PMsgString(ex.Message)
        Finally
            If Not oStatusForm Is Nothing Then
                oStatusForm.Close()
            End If
            Cursor.Current = Cursors.Default
        End Try
        If iResult > 0 Then
            If sErrItem1 = "" And sErrItem2 = "" Then
                objMsg.PMsgIDFromXml(60461)
            Else
                objMsg.PMsgIDFromXml(60534)
            End If
        End If
        If sErrItem1 <> "" Then objMsg.PShowMsgFrom("以下货品编码未能找到匹配项,请检查：", sErrItem1)
        If sErrItem2 <> "" Then objMsg.PShowMsgFrom("以下条形码存在重复,请检查：", sErrItem2)

    End Sub
    ''' <summary>
    ''' Excel导入商品基础数据
    ''' </summary>
    ''' <param name="UpDataSet"></param>
    ''' <param name="iFunctionID"></param>
    ''' <returns>返回1 标示成功,返回零标示失败  </returns>
    ''' <remarks></remarks>
    Public Function PUpdateImportBasicData(ByVal UpDataSet As DataSet, ByVal iFunctionID As Integer) As Integer
        Dim iResult As Integer
        Try
            Cursor.Current = Cursors.WaitCursor
            iResult = objTransData.PUpdateImportBasicData(UpDataSet, iFunctionID, iDALPara)

        Catch ex As Exception
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Return iResult
    End Function

    '基础资料宏运算
    ''' <summary>
    ''' 根据存储过程的名字，执行存储过程
    ''' </summary>
    ''' <param name="sProcName">存储过程的名字</param>
    ''' <param name="sFields">如：'JTransID desc,JOrderID desc' （传空值时 传空字符串，如 ''）</param>
    ''' <param name="sVSelectCondition">condition传空值时 传空字符串，如 '0=0'</param>
    ''' <returns></returns>
    ''' <remarks>一定要先判断返回值DataSet是否为空，如果不为空，就取DataSeat的Table(0)的Rows(0)item("JRetVal")
    ''' 的值，然后判断返回值，（正数成功，负数失败）</remarks>
    Public Function PRunProc(ByVal sProcName As String, ByVal sFields As String, ByVal sVSelectCondition As String) As DataSet
        Dim sCmd As String
        sCmd = _
        "exec " & sProcName & _
        " @sFields='" & sFields & _
        "',@sCon='" & sVSelectCondition & "'"

        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransBasic.PRunSelectCmd(sCmd, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    Public Sub PChangePosPriceByProc(ByVal sProcName As String, ByVal iAdjustType As Integer, ByVal iBillID As Integer, ByVal iDeptID As Integer)
        Dim sCmd As String
        sCmd = _
        "exec " & sProcName & _
        " @iAdjustType=" & iAdjustType & _
        ",@iBillID=" & iBillID & _
        ",@iDeptID=" & iDeptID
        Dim ex As Exception  ''用于暂时接收异常
        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            objTransBasic.PRunSelectCmdNoReturn(sCmd, iDALPara)
        Catch ex
            objMsg.PMsgString(ex.Message)
            RetDataSet = Nothing
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Sub

    Public Sub PCalcuExpensesBy1101(ByVal iFuncID As Integer, ByVal dExpenses As Decimal, ByVal myGridView As DataView)
        Dim oRow As DataRow
        Dim lRow, iCount As Integer
        Dim sFormat As String = "##,##0.00"
        Dim dSumGoodsQty, dUnitExpenses, dTotalExpesnses, dSumExpenses As Decimal
        Dim oSumDecTemp As Object
        Select Case iFuncID
            Case 1101

                If dExpenses <> 0 And ClientPara.bExpenses Then
                    oSumDecTemp = myGridView.Table.Compute("Sum(JGridQty)", "")  '获取货品的数量
                    If Not IsDBNull(oSumDecTemp) AndAlso CDec(oSumDecTemp) <> 0 Then
                        dUnitExpenses = CDec(Format(dExpenses / CDec(oSumDecTemp), ClientPara.sPriceDecBit))
                        Dim iLastRow As Integer = myGridView.Count - 1
                        Do While iLastRow > 0 AndAlso myGridView.Item(iLastRow).Row.Item("JGoodsID") = 0
                            iLastRow -= 1
                        Loop
                        For lRow = 0 To myGridView.Count - 1
                            oRow = myGridView.Item(lRow).Row
                            If oRow.Item("JGoodsID") = 0 Then
                                Continue For
                            End If
                            If lRow = iLastRow Then
                                oRow.Item("JSharedFeeAmt") = dExpenses - dSumExpenses
                            Else
                                oRow.Item("JSharedFeeAmt") = Format(oRow.Item("JGridQty") * dUnitExpenses, sFormat)
                                dSumExpenses += oRow.Item("JSharedFeeAmt")
                            End If
                        Next
                    End If
                ElseIf dExpenses = 0 And ClientPara.bExpenses Then
                    dSumExpenses = myGridView.Table.Compute("Sum(JSharedFeeAmt)", "")
                    If dSumExpenses <> 0 Then
                        For iCount = 0 To myGridView.Count - 1
                            oRow = myGridView.Item(iCount).Row
                            If oRow.Item("JGoodsID") = 0 Then
                                Continue For
                            End If
                            oRow.Item("JSharedFeeAmt") = 0
                        Next
                    End If
                End If
            Case Else

        End Select
    End Sub


#Region "辅助"
    ''' <summary>
    ''' 设置密码
    ''' </summary>
    ''' <param name="sPw"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PSetPw(ByVal sPw As String) As String
        Dim spwText As String

        spwText = SystemShare.sysFunction.PSetPassNumber(sPw) '对数据进行编码
        Return spwText

    End Function


    ''' <summary>
    ''' 获取密码
    ''' </summary>
    ''' <param name="sPw"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PGetPw(ByVal sPw As String) As String


        Dim spwText As String
        spwText = SystemShare.sysFunction.PGetPassNumber(sPw) '对数据进行解码
        Return spwText

    End Function

#End Region

    Public Function PGetExcelStyleList(ByVal FunctionID As Integer) As ExcelStyleFile()
        Dim oExcelStyleList() As ExcelStyleFile = Nothing

        Dim oStatusForm As New StatusForm
        Try
            oStatusForm.Show("正在获取样式列表，请稍候…", Nothing)
            oExcelStyleList = objTransXml.PGetExcelStyleList(FunctionID)
        Catch ex As Exception
        Finally
            oStatusForm.Close()
            oStatusForm.Dispose()
        End Try
        Return oExcelStyleList
    End Function


    Public Function PDownloadExcelStyle(ByVal stylenames() As String) As ExcelStyle()
        Dim oExcelStyle() As ExcelStyle = Nothing

        Dim oStatusForm As New StatusForm
        Try
            oStatusForm.Show("正在下载样式文件，请稍候…", Nothing)
            oExcelStyle = objTransXml.PDownloadExcelStyle(stylenames)
        Catch ex As Exception
        Finally
            oStatusForm.Close()
            oStatusForm.Dispose()
        End Try
        Return oExcelStyle
    End Function

    Public Function PUploadExcelStyle(ByVal styles() As ExcelStyle) As Boolean
        Dim oStatusForm As New StatusForm
        Dim bln As Boolean = False
        Try
            oStatusForm.Show("正在上传样式文件，请稍候…", Nothing)
            bln = objTransXml.PUploadExcelStyle(styles)


        Catch ex As Exception
        Finally
            oStatusForm.Close()
            oStatusForm.Dispose()
        End Try
        Return bln
    End Function

    '将mnemoniccode表信息转换成xml
    Public Sub PCreateXmlFromSql()
        Dim odsTemp As DataSet

        odsTemp = New DataSet
        odsTemp = PDecompressDataSet(objTransBasic.PSelectIntoDataset1("TMnemonicCode", " Order By JChnChar", iDALPara, True))


        odsTemp.WriteXml(Application.StartupPath & "\TMnemonicCode.xml", XmlWriteMode.WriteSchema)

    End Sub


    '得到冲抵销售退货的数据集
    Public Function PGetReturnBySale(ByVal iSupClientID As Integer, ByVal iBillType As Integer, ByVal dInSelectAmt As Decimal, ByVal sOldIOBillID As String, _
                                       ByVal dClrDate As Date, ByVal dEndDate As Date, ByRef iRetID As Integer) As DataSet

        Dim iRetVal As Integer

        PGetReturnBySale = PDecompressDataSet(objQueryData.PCalculateReturnBySale(iSupClientID, iBillType, dInSelectAmt, sOldIOBillID, dClrDate, dEndDate, iRetID, iDALPara, True))
        iRetVal = iRetID
        If Not SystemLogic.PDSHasRows(PGetReturnBySale) Then
            PGetReturnBySale = Nothing
        End If
        If iRetVal < 0 Then
            objMsg.PMsgIDFromXml(iRetVal)
        End If
    End Function

    Public Function PGetReturnByJoin(ByVal iSupClientID As Integer, ByVal iSettleType As Integer, ByVal iContractBillID As Integer, ByVal dClrDate As DateTime) As DataSet
        Dim iRetVal As Integer
        Try

            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PCalculateReturnByJoin(iSupClientID, iSettleType, iContractBillID, dClrDate, iRetVal, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If iRetVal < 0 Then
            objMsg.PMsgIDFromXml(iRetVal)
        End If
        Return RetDataSet
    End Function

    '得到赠品信息
    Public Function PGetPresentDS(ByVal iPresentJBillID As Integer, ByVal iTimesID As Integer) As DataSet
        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = objTransData.PGetPresentDS(iPresentJBillID, iTimesID, iDALPara)
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

#Region "添加修改删除无参数"


    ''' <summary>
    ''' 插入信息到表TAccount 
    ''' </summary>
    ''' <param name="oUpdateDS">要插入的记录集</param>
    ''' <param name="sAccArray">从Excel插入TAccount需要属性的list</param>
    ''' <returns>返回TRUE</returns>
    ''' <remarks></remarks>
    Public Function PInsertDataFromExcel(ByVal oUpdateDS As DataSet, ByVal sAccArray() As String) As Boolean
        Dim iCount As Integer
        Dim bError As Boolean
        PInsertDataFromExcel = True
        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            iCount = objTransData.PInsertDataFromExcel(oUpdateDS, sAccArray, iDALPara)
        Catch ex As Exception
            bError = True
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        If bError Then
            PInsertDataFromExcel = False
        ElseIf iCount < 0 Then
            objMsg.PMsgIDFromXml(iCount)
            PInsertDataFromExcel = False
        Else
            If iCount > 0 Then iVID = iCount
            PInsertDataFromExcel = True
        End If
    End Function

    Public Function PRunCmdAndUpdateDescAmt(ByVal sSqlCreStr As String, ByVal sTempTableName As String) As Boolean
        Try
            PRunCmdAndUpdateDescAmt = True
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            objTransData.PRunCmdAndUpdateDescAmt(sSqlCreStr, sTempTableName, iDALPara)
        Catch ex As Exception
            PRunCmdAndUpdateDescAmt = False
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Function
#End Region

    '销售状况报表（JSaleStatusReportQuery）
    Public Function PSaleStatusReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, _
ByVal sSelectCon As String, ByVal sMaxDeptCon As String, _
ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
ByVal sGroupByID As String, ByVal iTradeVer As Integer) As DataSet
        Dim bError As Boolean
        Try
            bError = False
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleStatusReport(iFirstYM, iLastYM, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iTradeVer, iDALPara, True))
        Catch ex As Exception
            bError = True
            RetDataSet = Nothing
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        Return RetDataSet
    End Function

End Class
