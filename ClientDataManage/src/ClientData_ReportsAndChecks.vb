Imports System.DBNull
Imports System
Imports ClientDataManage.ClientPara
Imports BillUserCollection
Imports MShotMsg
Imports SystemShare
Imports System.Security.Cryptography
Partial Public Class ClientData
    Inherits BasicClientData
#Region "报表分析 2010-05-24"
    Public Function PSaleOrderStatusReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer) As DataSet
        Dim blnTemp As Boolean

        Try

            blnTemp = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleOrderStatusReport(iFirstYM, iLastYM, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iTradeVer, iDALPara, True))
        Catch exp As Exception
            blnTemp = True
            RetDataSet = Nothing
        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet


    End Function
    Public Function PSaleStatusReportByTax(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String) As DataSet
        Dim blnTemp As Boolean

        Try

            blnTemp = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleStatusReportByTax(iFirstYM, iLastYM, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, sGroupByID, iDALPara, True))
        Catch exp As Exception
            blnTemp = True
            RetDataSet = Nothing
        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet


    End Function
    Public Function PSaleProfitDeatilReport2(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal iFuncID As Integer) As DataSet
        Dim blnTemp As Boolean

        Try

            blnTemp = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PSaleProfitDeatilReport2(sBeginDate, sEndDate, sSelectCon, sMaxDeptCon, sMaxClassCon, iGoodsID, iFuncID, iDALPara, True))
        Catch exp As Exception
            blnTemp = True
            RetDataSet = Nothing
        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet


    End Function
#End Region
#Region "委托报表分析 2009-09-21"
    Public Function PGetGoodsDailyGenLedgerByFirstIn(ByVal sMyFirstDate As String, ByVal sMyLastDate As String, ByVal sMyAddCon As String) As DataSet
        Dim blnTemp As Boolean

        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            RetDataSet = PDecompressDataSet(objQueryData.PGetGoodsDailyGenLedgerByFirstIn(sMyFirstDate, sMyLastDate, sMyAddCon, iDALPara, True))
        Catch exp As Exception

            RetDataSet = Nothing
        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return RetDataSet

    End Function
#End Region
#Region "检查会员卡补卡是否卡号对应的充值和消费未结算 2010-01-07"
    Public Function PCheckMemberCardReplace(ByVal iJID As Integer) As Integer
        Dim iTemp As Integer
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            iTemp = objTransData.PCheckMemberCardReplace(iJID, ClientPara.iUserID, iDALPara)
        Catch exp As Exception
            objMsg.PMsgString(exp.Message)
            Return -25005

        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        objMsg.PMsgIDFromXml(60027)
        Return iTemp
    End Function
#End Region
#Region "自编条码起始与长度 2009-09-26"
    Public Function PSeleAuxGoodsCode(ByVal sAuxGoodsCode As String) As DataSet
        Dim blnTemp As Boolean
        Dim MyDS As DataSet
        MyDS = Nothing
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            MyDS = objTransData.PSeleAuxGoodsCode(sAuxGoodsCode, iDALPara)
        Catch exp As Exception

        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return MyDS

    End Function
#End Region
#Region "联合确定货品 2009-09-29"
    Public Function PChkGoodsCodeMultiUnique(ByVal myGoodsDS As DataSet, ByVal myMunlitDS As DataSet) As String()
        Dim myStr(2) As String
        Try
            myStr = objTransData.PChkGoodsCodeMultiUnique(myGoodsDS, myMunlitDS, iDALPara)

        Catch exp As Exception
            Throw

        End Try
        Return myStr
    End Function
#End Region
#Region "更新卡消费状态 2009-02-25"
    Public Function PUpdatebyCmd2(ByVal sCmdText1 As String, ByVal sCmdText2 As String) As Boolean
        Dim bTemp As Boolean = False
        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ClientPara.sStatus = "正在连接到数据库......"
            bTemp = objTransBill.PUpdatebyCmd2(sCmdText1, sCmdText2, iDALPara)
        Catch exp As Exception
            RetDataSet = Nothing
        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ClientPara.sStatus = "就绪"
        End Try
        Return bTemp
    End Function
#End Region
#Region "2010 02-22"
    Public Function PReCalPOSIntegral(ByVal iYearMonth As Integer) As Integer
        PReCalPOSIntegral = objTransData.PReCalPOSIntegral(iYearMonth, iDALPara)
    End Function
#End Region
#Region "2010-12-11"
    Public Sub PDescUser()
        Try
            objTransXml.PDecUser(iDALPara)
        Catch exp As Exception
        End Try
    End Sub
#End Region
#Region "2011-06-27 报表 Excel导出"
    Public Function PAccGetExcelReport(ByVal iJID As Integer, ByVal sVSelectCondition As String, ByVal bExportServer As Boolean, Optional ByVal iBeginYear As Integer = 0, Optional ByVal iBeginMonth As Integer = 0, Optional ByVal iEndYear As Integer = 0, Optional ByVal iEndMonth As Integer = 0, Optional ByVal sDeptName As String = "", Optional ByVal iBeginDay As Integer = 0, Optional ByVal iEndDay As Integer = 0, Optional ByVal sGroupByFields As String = "") As Byte()
        Return objQueryData.PAccGetExcelReport(iJID, sVSelectCondition, iDALPara, bExportServer, iBeginYear, iBeginMonth, iEndYear, iEndMonth, sDeptName, iBeginDay, iEndDay, sGroupByFields)
    End Function
#End Region
End Class
