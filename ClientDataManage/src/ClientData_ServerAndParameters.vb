Imports ClientDataManage.ClientPara
Imports SystemShare
Imports SystemShare.SystemPara
Imports SystemShare.sysFunction
Imports System.Data.SqlClient

'PWriteDailyBook的任务类型(中间层TransAccount.PWriteDailyBook: 1登录,2正常退出,3异常退出)
Public Enum EnumDailyAction
    ReplaceUser = 2 '换班:当前用户退出
End Enum

Partial Public Class ClientData
    Inherits BasicClientData


    Private Function PGetIP() As Object
        Dim html As String
        Dim _doc As System.Net.WebRequest
        Dim _res As System.Net.WebResponse
        Dim _rs As System.IO.StreamReader
        Dim str As System.IO.Stream
        Dim s As String = sysFunction.PGetIPAddress()
        str = Nothing
        _rs = Nothing
        Try
            _doc = System.Net.WebRequest.Create(If(System.Configuration.ConfigurationManager.AppSettings("IP2CityUrl"), "http://www.tallazo.com.cn/ip2city.asp")) '地址可由程序.config的appSettings IP2CityUrl指定
            _res = _doc.GetResponse
            str = _res.GetResponseStream
            _rs = New System.IO.StreamReader(str)
            html = _rs.ReadToEnd()
            If Not String.IsNullOrEmpty(html) Then
                s = html
            End If
        Catch ex As Exception

        Finally
            If _rs IsNot Nothing Then
                _rs.Close()
                _rs.Dispose()
            End If

            If str IsNot Nothing Then
                str.Close()
                str.Dispose()
            End If
        End Try
        Return s
    End Function
    '******************************************************************************
    '存储过程名称：ZdyPWriteDailyBook                  
    '功能：存储过程保存日结任务                  
    '参数：iWriteType-任务类型: 1-信息反馈;0-自动日结  
    '      iDeptID-部门                  
    '      iUserID-账号                                              
    '创建时间：2009-1-19 
    '修改时间：2009-1-19             
    '******************************************************************************
    '增加日结保存任务
    Public Function PWriteDailyBook(ByVal iWriteTypeID As Integer, ByVal iDeptID As Integer, ByVal iUserID As Integer) As Boolean
        Dim j As Boolean = False
        Try
            If iWriteTypeID = 1 Then
                If objTransAcc.PWriteDailyBook(iWriteTypeID, iDALPara, iDeptID, iUserID, CType(PGetIP(), String)) > 0 Then j = True
            Else
                If objTransAcc.PWriteDailyBook(iWriteTypeID, iDALPara, iDeptID, iUserID, "0.0.0.0") > 0 Then j = True
            End If
        Catch ex As Exception
        End Try
        Return j
    End Function
  
    '***************************************************************************************
    '启用会计账套
    '功能:
    '输出Bool
    '返回值:
    '日期：20070108 
    '***************************************************************************************
    Public Function PStartAccSet() As Boolean
        Dim bFound As Boolean = False
        Try
            PStartAccSet = False
            bFound = objTransAcc.PUnChkAccSet(iDALPara)
        Catch ex As Exception
            PStartAccSet = True
        End Try
        If bFound = True Then
            '未通过对帐,不允许设定账务系统启用期间
            objMsg.PMsgIDFromXml(60130)
        End If
        Return bFound
    End Function

    Public Function PGetServerSysTime() As Date
        Dim bFound As Boolean
        Dim j As Boolean
        Try
            bFound = True
            j = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransBasic.PRunSelectCmd("Select GetDate() as JNowDate", iDALPara, True))
            If RetDataSet Is Nothing Then
                Return Nothing
            Else
                Return CType(RetDataSet.Tables(0).Rows(0).Item("JNowDate"), Date)
            End If
        Catch ex As Exception
            bFound = False
            j = True
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
    End Function
    '***************************************************************************************
    '批量审核单据
    'myDataSet,多个单据审核内容数据集
    '功能：
    '输出Bool
    '返回值:
    'bValue-成功或者失败
    '日期：20070110 
    '***************************************************************************************
    Public Function PBatchCheckBill(ByVal myDataset As DataSet, ByVal iType As Integer) As Boolean
        PBatchCheckBill = False
        Dim j As Boolean = False
        Dim iCount As Integer = 1
        Try
            j = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sStatus = "正在连接到数据库......"
            iCount = objTransBill.PBatchCheckBill(myDataset, iDALPara, iType)
        Catch ex As Exception
            j = True
            objMsg.PMsgString(ex.Message)
            Return False
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sStatus = "就绪"
        End Try
        If iCount > 0 Then
            Return True
        Else
            objMsg.PMsgIDFromXml(iCount)
        End If
    End Function
    '***************************************************************************************
    '功能:得到单据审核所需要的部门参数
    '输入参数:myDeptID,部门ID
    '日期：20070110 
    '***************************************************************************************
    Public Sub PGetDeptPara(ByVal myDeptID As Integer)
        '查找部门参数
        Dim myDS As DataSet = PSelect("TDeptPara", " Where JDeptID =" & myDeptID)
        If Not myDS Is Nothing Then
            For Each myRow As DataRow In myDS.Tables(0).Rows
                Select Case Convert.ToInt32(myRow.Item("JParaID"))
                    Case 7001 'JID = 1,售方再进价,TRUE-单据录入时帐面成本;False-单据审核时帐面成本
                        bSaveBeforePrinting = myRow.Item("JPara")
                    Case 7002 '允许价格低于成本价,TRUE;False
                        bSaleBillPriceLowCostPrice = myRow.Item("JPara")
                    Case 7003 '进价调整方式01-20，,TRUE-修改购入价;False-不修改购入价,ComID,EditBox
                        iInPriceID = myRow.Item("JPara")
                    Case 7004 '售价－调整方式，,TRUE-修改单位售价;False-不修改单位售,ComID,EditBox
                        iOutPriceID = myRow.Item("JPara")
                    Case 7005 '单据审核时是否修改库存保存,TRUE-修改库存;False-不修改库存
                        bStockManage = myRow.Item("JPara")
                    Case 7006 '允许同时审核或反审核工作流库存帐目,TRUE;False
                        bSameToChk = myRow.Item("JPara")
                    Case 7007 '库存帐目与往来帐目的发生时间是否可以分离,TRUE;False
                        bStockToBill = myRow.Item("JPara")
                    Case 7008 '收方是否允许直接生成销售单,TRUE-允许;False-不允许
                        iDirectPurche = myRow.Item("JPara")
                    Case 7009 '售方是否允许直接生成进货单,TRUE-允许;False-不允许
                        iDirectSale = myRow.Item("JPara")
                    Case 7010 '出库单发货验货时是否可扫描,TRUE-允许;False-不允许,val()
                        bMoveOutInBillBySele = myRow.Item("JPara")
                    Case 7011 '允许在单据审核或反审核的过程中，生成或取消此单据生成的自动日结凭证(true-是 false-否),TRUE;False
                        iSaleCollectDays = myRow.Item("JPara")
                    Case 7012 '是否将内部销售发票单的付款金额调整跟自动日结凭证金额一致（true-是 false-否),TRUE-允;False-不允许许
                        iInnerCollectSeleBill = myRow.Item("JPara")
                    Case 7013 '是否将内部购进发票单的付款金额调整跟自动日结凭证金额一致（true-是 false-否),TRUE-允许;False-不允许
                        iInnerPurchBillSeleBill = myRow.Item("JPara")
                    Case 7014 '销售人员算提成时,最低允许的供货商类别（库存管理系统中已设置）,ComID,EditBox
                        iJoinSaleerSupplyPriceLimit = myRow.Item("JPara")
                    Case 7015 '是否将内部销售单的收款金额调整跟自动日结凭证金额一致（true-是 false-否),TRUE-允许;False-不允许
                        iInnerSaleBillSeleBill = myRow.Item("JPara")
                    Case 7016 '销售人员利润是否计算非往来帐目出库单据,TRUE-是;False-不计算非往来帐目出库单据,ComID,EditBox
                        iJoinSalerUseAllGoods = myRow.Item("JPara")
                    Case 7017 '是否将内部采购发票单的付款金额调整跟自动日结凭证金额一致（true-是 false-否),TRUE-允许;False-不允许
                        iInnerPaySeleBill = myRow.Item("JPara")
                    Case 7018 '是否将内部采购发票收款金额调整,TRUE-调整;False-不调整
                    Case 7019 '销售人员提成是否算收款日期过滤的单据,TRUE-是;False-否,ComID,EditBox
                        bCollectAfrerSale = myRow.Item("JPara")
                    Case 7023 '单位成本是否反算,TRUE-是;False-否
                        iInterInPriceID = myRow.Item("JPara")
                    Case 7024 '订单是否匹配合同,{0-不分离,1-分离1,2-分离2,...}
                        iOrderBillRelaContract = myRow.Item("JPara")
                    Case 7025 '订单单据超期天数,ComID,EditBox
                        iOrderExDay = myRow.Item("JPara")
                    Case 7026 '进销存的单据范围(发票、回单、无发票、订货、入库、发货)
                        iPurchSaleBillType = myRow.Item("JPara") + 3001
                    Case 7027 '订单单据保存前是否需要审核,TRUE;False
                        iOrderBillMustChk = myRow.Item("JPara")
                    Case 7028 '出入库单据保存前是否需要审核,TRUE;False
                        iOutInBillMustChk = myRow.Item("JPara")
                    Case 7029 '出入库单据是否录入责任人,TRUE;False
                        iInterInSalePriceID = myRow.Item("JPara")
                    Case 7030 '是否根据销售自动分摊差价,TRUE;False
                        bMovebySele = myRow.Item("JPara")
                    Case 7031
                        bMustInputOP = myRow.Item("JPara")
                    Case 7032
                        bPrintAfterSaveing = myRow.Item("JPara")
                    Case 7033
                        bPrivacyBill = myRow.Item("JPara")
                    Case 7034
                        bNextStart = myRow.Item("JPara")
                    Case 7035
                        bSameUnChk = myRow.Item("JPara")
                End Select
            Next
        End If
    End Sub
    '***************************************************************************************
    '功能:得到账务服务需要的账务参数
    '输入参数:myAccID,App.ID
    '日期：20070110 
    '***************************************************************************************
    Public Sub PGetAccPara(ByVal myAccID As Integer)
        Dim myDS As DataSet
        Select Case sProcessName
            Case "MELVARIX"
                myDS = PSelectByOrderFields("TSystemPara", " * ", "", "")
                PAccPara(myDS)
            Case "CALDETRO"
                PGetClientSysPara()
                myDS = PSelectByOrderFields("TFinancePara", " * ", "", "")
                PFinaceAccPara(myDS)
        End Select     
    End Sub
    Private Sub PGetClientSysPara()
        Dim iRow As DataRow
        Dim iID As Integer
        Dim sCon As String = " where JID in (41025,41026,41005)"
        Dim iDS As DataSet = PSelectByOrderFields("TSystemPara", " * ", sCon, "")
        For Each iRow In iDS.Tables(0).Rows
            iID = Convert.ToInt32(iRow("JID"))

            If iID = 41025 Then
                iCostMethodID = iRow("JPara")         '成本计算方法TRUE- 先进先出法FALSE-加权平均法
            ElseIf iID = 41026 Then
                iUseAccClrBillID = iRow("JPara")           '只有使用账务系统时，允许结转损益
            ElseIf iID = 41005 Then
                bNetAdvise = iRow("JPara")                   '网上回单支持
            End If

        Next
    End Sub

    Public Sub PCloseRalraRix()
        Try
            objTransXml.PCloseRalraRix()
        Catch ex As Exception

        End Try
    End Sub
    Public Sub PCloseServerComputer()
        Try
            objTransXml.PShutDownWindows()
        Catch ex As Exception

        End Try
    End Sub
    Public Function PGetOnlineUseSign() As Boolean
        SystemPara.bNetUse = objTransXml.PGetOnlineUseSign
        PGetOnlineUseSign = SystemPara.bNetUse
    End Function
    Public Sub PBackUpDataBaseByOnLine()
        Dim myPACK() As Byte
        Dim mySS As StatusForm = Nothing
        Dim mySize As Int32
        Dim mstr As IO.MemoryStream
        Try
            mySS = New StatusForm
            mySS.Show("系统正在备份远程数据库到本地......", Nothing)
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            myPACK = objTransData.PBackUpDataBaseByOnLine(iDALPara, mySize)
            Application.DoEvents()
            If Not myPACK Is Nothing Then
                '如果传输过来的数据量不等于发过去的数据量，则报错
                If myPACK.Length <> mySize Then
                    objMsg.PMsgIDFromXml(60653)
                    Return
                End If
                Dim myFileName As String
                myFileName = Application.StartupPath & "\MELVARIX" & iDALPara(0) & "_" & Format(Now, "yyyyMMdd") & ".TS"
                mstr = New IO.MemoryStream(myPACK)
                
                objSystemLogic.PUnBZip2SharpZipFile(Application.StartupPath, mstr, "MELVARIX" & iDALPara(0) & "_" & Format(Now, "yyyyMMdd") & ".TS")
                objMsg.PMsgBackupDS(myFileName)
            End If
        Catch ex As Exception
            myPACK = Nothing
            MsgBox(ex.ToString)
        Finally
            mySS.Close()
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

        If myPACK Is Nothing Then
            '数据库备份失败
            objMsg.PMsgIDFromXml(25011)
        End If
    End Sub
    Public Sub PSeleGoodsColorSizeAtt(ByVal sCon As String, ByRef MyDS As DataSet)

        Dim iClass1() As DataRow
        Dim iClass2() As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim iDS As DataSet
        Dim iRow As DataRow
        Dim iTable As String() = {"TGoods", "VAuxRelation"}
        Dim iExtractor_Sql(1) As String
        Dim iRows As DataRow

        If MyDS Is Nothing Then
            MyDS = objSystemLogic.PBuildGoodsColorSizeAtt
        End If

        If MyDS.Tables.Count > 0 Then

            If MyDS.Tables.Contains("TGoods") Then
                MyDS.Tables("TGoods").Clear()
            End If

            If MyDS.Tables.Contains("VGoodsAux") Then
                MyDS.Tables("VGoodsAux").Clear()
            End If

        End If

        If Not bAutoAuxCode Then
            PGoodsAttByVer6Input(sCon, MyDS)
            Return

        End If

        iExtractor_Sql(0) = "select JID as JGoodsID,JGoodsCode,JAuxClassID1,JAuxClassID2 from TGoods Where JID in " & sCon
        iExtractor_Sql(1) = "select * from VAuxRelation where JClassID in (select JAuxClassID1 from TGoods Where JID in " & sCon & ") or " & "JClassID in " & "(select JAuxClassID2 from TGoods Where JID in " & sCon & ")"

        iDS = PGetDataToFillOneDSByCon(iExtractor_Sql, iTable)
        If iDS Is Nothing Then
            Return
        End If

        If iDS.Tables.Count > 0 Then
            MyDS.Merge(iDS.Tables("TGoods"))

            For Each iRow In iDS.Tables("TGoods").Rows
                iClass1 = iDS.Tables("VAuxRelation").Select("JClassID =" & iRow("JAuxClassID1"))
                iClass2 = iDS.Tables("VAuxRelation").Select("JClassID =" & iRow("JAuxClassID2"))

                If iRow("JAuxClassID1") > 0 And iRow("JAuxClassID2") > 0 Then
                    If iClass1.Length > 0 And iClass2.Length > 0 Then

                        For i = 0 To iClass1.Length - 1
                            For j = 0 To iClass2.Length - 1
                                iRows = objSystemLogic.PInsertRows(MyDS)
                                objSystemLogic.PClearRows(iRows, 0)

                                iRows("JGoodsID") = iRow("JGoodsID")
                                iRows("JAuxAttID1") = iClass1(i)("JAuxAttID")
                                iRows("JAuxAttID2") = iClass2(j)("JAuxAttID")
                                iRows("JClassCode1") = iClass1(i)("JAuxAttCode")
                                iRows("JClassName1") = iClass1(i)("JAuxAttName")
                                iRows("JClassCode2") = iClass2(j)("JAuxAttCode")
                                iRows("JClassName2") = iClass2(j)("JAuxAttName")
                                iRows("JAuxCode") = iRow("JGoodsCode") & iRows("JClassCode1") & iRows("JClassCode2")
                            Next
                        Next
                        GoTo NestLoop
                    ElseIf iRow("JAuxClassID1") > 0 And iClass1.Length = 0 Then
                        GoTo NestLoop
                    ElseIf iRow("JAuxClassID2") > 0 And iClass2.Length = 0 Then
                        GoTo NestLoop
                    End If
                End If

                If iRow("JAuxClassID1") > 0 And iRow("JAuxClassID2") = 0 Then
                    For i = 0 To iClass1.Length - 1
                        iRows = objSystemLogic.PInsertRows(MyDS)
                        objSystemLogic.PClearRows(iRows, 0)

                        iRows("JGoodsID") = iRow("JGoodsID")
                        iRows("JAuxAttID1") = iClass1(i)("JAuxAttID")
                        iRows("JClassCode1") = iClass1(i)("JAuxAttCode")
                        iRows("JClassName1") = iClass1(i)("JAuxAttName")
                        iRows("JAuxCode") = iRow("JGoodsCode") & iRows("JClassCode1")
                    Next
                ElseIf iRow("JAuxClassID2") > 0 And iRow("JAuxClassID1") = 0 Then
                    For j = 0 To iClass2.Length - 1
                        iRows = objSystemLogic.PInsertRows(MyDS)
                        objSystemLogic.PClearRows(iRows, 0)

                        iRows("JGoodsID") = iRow("JGoodsID")
                        iRows("JAuxAttID2") = iClass2(j)("JAuxAttID")
                        iRows("JClassCode2") = iClass2(j)("JAuxAttCode")
                        iRows("JClassName2") = iClass2(j)("JAuxAttName")
                        iRows("JAuxCode") = iRow("JGoodsCode") & iRows("JClassCode2")
                    Next
                End If
NestLoop:
            Next
        End If

    End Sub
    Private Sub PGoodsAttByVer6Input(ByVal sCon As String, ByRef MyDS As DataSet)
        Dim iRow As DataRow
        Dim i As Integer
        Dim iRows As DataRow

        Dim iTable As String() = {"TGoods", "VAuxRelationManual"}
        Dim iExtractor_Sql(1) As String
        Dim iDS As DataSet
        Dim iClass() As DataRow

        iExtractor_Sql(0) = "select JID as JGoodsID,JGoodsCode,JAuxClassID1,JAuxClassID2 from TGoods Where JID in " & sCon
        iExtractor_Sql(1) = "select * from VAuxRelationManual Where JGoodsID in " & sCon

        iDS = PGetDataToFillOneDSByCon(iExtractor_Sql, iTable)
        If iDS Is Nothing Then
            Return
        End If

        If iDS.Tables.Count > 0 Then
            MyDS.Merge(iDS.Tables(iTable(0)))

            For Each iRow In iDS.Tables(iTable(0)).Rows
                iClass = iDS.Tables(iTable(1)).Select("JGoodsID = " & iRow("JGoodsID"))
                For i = 0 To iClass.Length - 1

                    iRows = objSystemLogic.PInsertRows(MyDS)
                    objSystemLogic.PClearRows(iRows, 0)

                    iRows("JGoodsID") = iRow("JGoodsID")
                    iRows("JAuxAttID1") = iClass(i)("JAuxAttID1")
                    iRows("JAuxAttID2") = iClass(i)("JAuxAttID2")
                    iRows("JClassCode1") = iClass(i)("JAuxAttCode1")
                    iRows("JClassName1") = iClass(i)("JAuxAttName1")
                    iRows("JClassCode2") = iClass(i)("JAuxAttCode2")
                    iRows("JClassName2") = iClass(i)("JAuxAttName2")

                    iRows("JAuxCode") = iClass(i)("JAuxCode")
                Next
                
            Next
        End If

    End Sub
    Public Function PJudgeExistGoodsAtt(ByVal iGoodsID As Integer, ByVal sCon As String) As Boolean

        Dim iDS As DataSet = Nothing

        PJudgeExistGoodsAtt = False

        If Int(iVerID / 10) = 6 Then
            If bAutoAuxCode Then
                PSeleGoodsColorSizeAtt(sCon, iDS)
                PJudgeExistGoodsAtt = objSystemLogic.PFindExistDataRow(iDS.Tables("TGoods"), "(JAuxClassID1 >0 or JAuxClassID2 >0) and JGoodsID=" & iGoodsID)
            Else
                iDS = PSelectByFields("TGoods", " JUseAuxID ", " Where JID =" & iGoodsID)
                If Not iDS Is Nothing Then
                    If iDS.Tables(0).Rows.Count > 0 Then
                        If iDS.Tables(0).Rows(0)("JUseAuxID") > 0 Then
                            PJudgeExistGoodsAtt = True
                        End If
                    End If
                End If
            End If
        End If
    End Function
End Class
