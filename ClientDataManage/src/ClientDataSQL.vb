Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlDataReader
Imports System.Threading

Partial Public Class ClientData
    Inherits BasicClientData

#Region "/*------------- Goods -----------------*/"

    ''' <summary>根据商品编码查询商品信息 应用于POS中</summary>
    ''' <param name="sCode">前6个字符</param>
    ''' <param name="iStockID">0:全部   <>0:指定仓库的有存货的信息</param>
    Public Function PSelectGoodsByProductCode(ByVal sCode As String, ByVal iStockID As Integer) As DataSet
        PSelectGoodsByProductCode = New DataSet
        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = objQueryData.PSelectGoodsByProductCode(sCode, iStockID, iDALPara)
            If RetDataSet IsNot Nothing Then
                If RetDataSet.Tables.Count > 0 Then
                    If RetDataSet.Tables(0).Rows.Count > 0 Then
                        Return RetDataSet
                    End If
                End If
            End If
        Catch ex As Exception
            PSelectGoodsByProductCode = Nothing
        Finally
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Function

#End Region

#Region "/*----------- Pos----------------*/"
    '根据会员卡号获取积分面额
    Public Function PSelectMemIntegral(ByVal sSeleCon As String) As DataSet
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = objTransPos.PGetMemberIntegralByClient(sSeleCon, iDALPara)
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

#End Region

#Region "/*------------商品-------------*/"


    'pc/cs/00200007
    ''' <buWei>商品单据增加时校验商品或编码是否唯一</buWei>
    Public Function PChkGoodsUnique(ByVal myDT As DataTable, ByVal sCode As String) As Integer

        Dim GoodsDr() As DataRow
        Dim sTableName() As String = {"TGoods"}
        Dim sSafeCode As String = Replace(sCode, "'", "''")
        Dim sCondition() As String = {" Where JGoodsCode ='" & sSafeCode & "' or JBarCode ='" & sSafeCode & "'"}

        PChkGoodsUnique = -1



        Dim iGoodsID As Integer

        iGoodsID = PFindRecord(sTableName, sCondition)

        If iGoodsID > 0 Then
            GoodsDr = myDT.Select("JGoodsID =" & iGoodsID)
            If GoodsDr.Length > 0 Then
                PChkGoodsUnique = 1
            End If
        End If


    End Function


#End Region

#Region "/*--------------报表统计-----------------*/"

    ''' <buWei>销售统计表 按月查询</buWei>
    ''' <returns>月销售统计表窗体</returns>
    Public Function PSaleCountReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer) As DataSet
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleCountReport(iFirstYM, iLastYM, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iTradeVer, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    ''' <buWei>POS销售统计表按天查询</buWei>
    Public Function PPosCountReport(ByVal sJBillDate1 As String, ByVal sJBillDate2 As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String) As DataSet
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PPosCountReport(sJBillDate1, sJBillDate2, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    ''' <buWei>按月销售统计表 含有税率 </buWei>
    ''' <returns>销售统计表 含有税率 窗体</returns>
    Public Function PSaleCountReportByTax(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String) As DataSet
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleCountReportByTax(iFirstYM, iLastYM, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    ''' <buWei>盈亏统计表</buWei>
    ''' <returns>盈亏统计表窗体</returns>

    Public Function PSaleAnalyseReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String) As DataSet

        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleAnalyseReport(iFirstYM, iLastYM, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet

    End Function

    Public Function PSaleProfitDeatilReport(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal iFuncID As Integer) As DataSet


        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleProfitDeatilReport(sBeginDate, sEndDate, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, iFuncID, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet

    End Function
    Public Function PSaleAnalyseDetailReport(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer) As DataSet


        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleAnalyseDetailReport(sBeginDate, sEndDate, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet

    End Function

    ''' <summary>
    ''' 商品收发明细表
    ''' </summary>
    ''' <param name="sCon">表连接</param>
    ''' <param name="iYear">年</param>
    ''' <param name="iMonth">月</param>
    ''' <param name="iStockID">仓库ID 0＝＝所有的仓库</param>
    ''' <param name="iGoodsID">商品ID</param>
    Public Function PGoodsIOSListReport(ByVal sCon As String, ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iStockID As Integer, ByVal iGoodsID As Integer) As DataSet
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PGoodsIOSListReport(sCon, iYear, iMonth, iStockID, iGoodsID, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    ''' <buWei>根据入库数量判断计算成本价(ftp TGoodsCostprice)</buWei>
    Public Function PCurGoodsCostPriceForBill(ByVal dBillDate As DateTime, ByVal iStockID As Integer, ByVal iGoodsID As Integer, ByVal iUseID As Integer, ByVal iBilltype As Integer, ByVal dQty As Decimal) As Decimal

        Dim sCon As String
        Dim iYear As Integer
        Dim iMonth As Integer
        PCurGoodsCostPriceForBill = 0
        iYear = dBillDate.Year
        iMonth = dBillDate.Month
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            sCon = "  where year(JBillDate)*100+month(JBillDate) = " & iYear * 100 + iMonth & " and JStockID = " & iStockID & " and JGoodsID = " & iGoodsID

            PCurGoodsCostPriceForBill = objQueryData.PCurGoodsCostPriceForBill(sCon, dBillDate, iStockID, iGoodsID, iUseID, iBilltype, dQty, iDALPara)

        Catch ex As Exception
            RetDataSet = Nothing
            objMsg.PMsgString(ex.Message)
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try

        Return PCurGoodsCostPriceForBill

    End Function

    ''' <buWei>月初生成</buWei>
    Public Function PCreateCurStockAccQueue(ByVal iCurYear As Integer, ByVal iCurMonth As Integer, ByVal sAddCon As String, ByVal bCreateStockQueueAcc As Boolean) As Integer

        PCreateCurStockAccQueue = -1
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            PCreateCurStockAccQueue = objQueryData.PCreateCurStockAccQueue(iCurYear, iCurMonth, sAddCon, bCreateStockQueueAcc, iDALPara)
        Catch ex As Exception
            PCreateCurStockAccQueue = -1
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return PCreateCurStockAccQueue
    End Function

#End Region

#Region "/*--- basic, Page designer use  ---*/"

    ''' <Remarks>
    '''  判空和排序由调用端处理
    ''' </Remarks>
    Public Overloads Function PSelectByOrderFieldsWithCut(ByVal sVTableName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal sOrderFields As String) As DataSet
        '带分页的查询2008年3月25日
        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSelectByOrderFields(sVTableName, sFields, sVSelectCondition, sOrderFields, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

#End Region

#Region "    /* ------- 小室增加,其它组开发不用,  ---------*/"

    Public Overloads Function PSelectGoodsByAttCode(ByVal sAttCode As String, ByVal iDeptID As Integer, ByVal iStockID As Integer, ByVal iFuncID As Integer) As DataSet
        '通过附加码查询商品2008年12月18日

        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransData.PSelectGoodsByAttCode(sAttCode, iDeptID, iStockID, iFuncID, iDALPara, ClientPara.iDeptID, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    Public Overloads Function PSelectGoodsByAttCode(ByVal sAttCode As String) As DataSet
        '通过附加码查询商品2008年12月18日
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransData.PSelectGoodsByAttCode(sAttCode, iDALPara, ClientPara.iDeptID, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    Public Function PRunSqlArray(ByVal sTName As String, ByVal sSqlText As String()) As DataSet
        'run select command restrict

        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PRunSqlArray(sTName, sSqlText, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    Public Function PRunSelectCmd(ByVal sSqlCreStr As String) As DataSet
        'run select command
        SyncLock oSelectLock '与PSelect同一把锁,一次只让一个线程访问
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransBasic.PRunSelectCmd(sSqlCreStr, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
        End SyncLock
    End Function


    Public Function PRunSelectCmdNoReturn(ByVal sSqlCreStr As String) As Boolean
        'run select command
        Try
            PRunSelectCmdNoReturn = True
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            objTransBasic.PRunSelectCmdNoReturn(sSqlCreStr, iDALPara)
        Catch ex As Exception
            PRunSelectCmdNoReturn = False
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
    End Function


    Public Function PGetDataToFillOneDSByCon(ByVal sSQLQueryStr() As String, ByVal sTName() As String) As DataSet
        'get DataSet for view show
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransBasic.PGetDataToFillOneDSByCon(sSQLQueryStr, sTName, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

    Public Function PRunSelectCmdByTime(ByVal sSqlCreStr As String, ByVal iSeleTime As Integer) As DataSet
        '根据SQL语句返回查询结果集
        Try
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objTransBasic.PRunSelectCmdByTime(sSqlCreStr, iSeleTime, iDALPara, True))
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

#End Region

#Region "Sys System"

    ''' <buWei>获取价格</buWei>
    Public Function PGetPriceFromTGoodsPriceOrTGoods(ByVal iGoodsID As Integer, ByVal iDeptID As Integer, ByVal iGetPriceType As Integer) As DataSet
        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = objQueryData.PGetPriceFromTGoodsPriceOrTGoods(iGoodsID, iDeptID, iGetPriceType, iDALPara)
        Catch ex As Exception
            RetDataSet = Nothing
        Finally
            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet
    End Function

#End Region

    Private Function PFindSchDatset(ByVal sTName As String) As DataSet

        ' run select command
        Dim sSqlCreStr As String
        Dim RetDataSet As DataSet
        Dim RetDR() As DataRow
        Dim sSafeName As String = Replace(sTName, "'", "''")
        PFindSchDatset = Nothing
        RetDataSet = Nothing

        If (ClientPara.oAllSchDS Is Nothing) OrElse (ClientPara.oAllSchDS.Tables(0).Select("tablename ='" & sSafeName & "'").Length = 0) Then
            sSqlCreStr = "select syscolumns.name,syscolumns.isnullable,sysobjects.name as tablename from syscolumns left outer join sysobjects on sysobjects.id=syscolumns.id " & _
                " where sysobjects.name like '" & sSafeName & "'    " & " and isnullable =0 and syscolumns.name <> 'JID' order by sysobjects.name"

            RetDataSet = PRunSelectCmd(sSqlCreStr)

            If RetDataSet IsNot Nothing Then
                RetDataSet.Tables(0).TableName = "AllTable"
                If ClientPara.oAllSchDS Is Nothing Then
                    ClientPara.oAllSchDS = RetDataSet.Clone
                End If
                ClientPara.oAllSchDS.Merge(RetDataSet)
            End If

        End If

        If ClientPara.oAllSchDS Is Nothing Then
            Return PFindSchDatset
        End If
        RetDR = ClientPara.oAllSchDS.Tables(0).Select("tablename ='" & sSafeName & "'")
        If RetDR.Length > 0 Then
            PFindSchDatset = New DataSet
            PFindSchDatset.Merge(RetDR)
            Return PFindSchDatset
        Else
            Return PFindSchDatset
        End If


    End Function

    Private Function PFindNewDatset(ByVal sTName As String) As DataSet

        Dim i As Integer
        ' run select command

        PFindNewDatset = New DataSet

        If ClientPara.oAllNewDS IsNot Nothing Then
            For i = 0 To ClientPara.oAllNewDS.Length - 1
                If ClientPara.oAllNewDS(i).Tables(0).TableName = sTName Then
                    PFindNewDatset = ClientPara.oAllNewDS(i).Clone
                    Exit For
                End If
            Next
        End If

        If PFindNewDatset.Tables.Count = 0 Then

            PFindNewDatset = PRunSelectCmd("select top 0 * from " & sTName)

            If PFindNewDatset IsNot Nothing Then
                PFindNewDatset.Tables(0).TableName = sTName
                If ClientPara.oAllNewDS Is Nothing Then
                    ReDim ClientPara.oAllNewDS(0)
                    ClientPara.oAllNewDS(0) = PFindNewDatset.Clone
                Else
                    ReDim Preserve ClientPara.oAllNewDS(ClientPara.oAllNewDS.Length)
                    ClientPara.oAllNewDS(ClientPara.oAllNewDS.Length - 1) = PFindNewDatset.Clone
                End If
            End If
        End If

        Return PFindNewDatset
    End Function

    Public Function PFindRecord(ByVal sTName() As String, ByVal sCon() As String) As Integer


        Try
            ' 在处理大量数据时显示等待光标
            Cursor.Current = Cursors.WaitCursor

            PFindRecord = objTransBasic.PFindRecord(sTName, sCon, iDALPara)
        Catch

            PFindRecord = 0

        Finally

            ' 加载后将光标恢复到默认值
            Cursor.Current = Cursors.Default
        End Try

    End Function

End Class
