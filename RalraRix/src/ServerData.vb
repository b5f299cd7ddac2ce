Imports DataAccess

''' <summary>
''' 服务器端数据操作：账套管理各窗体经由本类在本进程内调用中间层(DataAccess)，
''' 配置文件走 TransXml，建立/备份/恢复/清除账套走 AccountSet，账套内的查询和更新走 TransData。
''' </summary>
Public Class ServerData
    Private oTransXml As New TransXml
    Private oTransData As New TransData
    Private oAccountSet As AccountSet
    '''<summary>最近一次查询的账套号，PUpdateDS 更新到同一账套</summary>
    Private iAccID As Integer

    '''<summary>账套管理(服务器本机)调用中间层的参数：0=账套号，3=调用号1(不检查客户端版本)</summary>
    Private Function PDALPara(ByVal iAccountID As Integer) As Integer()
        iAccID = iAccountID
        Return New Integer() {iAccountID, 0, 0, 1, 0, 0}
    End Function

    '''<summary>AccountSet 创建时即读取 SAdminCon.xml，所以到用时才创建</summary>
    Private Function PAccountSet() As AccountSet
        If oAccountSet Is Nothing Then oAccountSet = New AccountSet
        Return oAccountSet
    End Function

#Region "配置文件"
    Public Function PReadXML(ByVal sFileName As String) As DataSet
        Return oTransXml.PReadXml(sFileName)
    End Function

    Public Function PWriteXML(ByVal sFileName As String, ByVal oDS As DataSet) As Boolean
        If oDS Is Nothing Then Return False
        oTransXml.PWriteXml(sFileName, oDS)
        Return True
    End Function

    '''<summary>把工作站访问权限(SpermitStation.xml、SpermitStationAcc.xml)交给中间层，未设工作站时不限制</summary>
    Public Sub PReflashPmtStation()
        MiddleLayerPara.oPmtStation = PReadXML("SpermitStation.xml")
        If Not MiddleLayerPara.oPmtStation Is Nothing AndAlso MiddleLayerPara.oPmtStation.Tables(0).Rows.Count = 0 Then MiddleLayerPara.oPmtStation = Nothing
        MiddleLayerPara.oPmtAccStation = PReadXML("SpermitStationAcc.xml")
    End Sub

    '''<summary>中间层以新的服务器参数建立连接</summary>
    Public Sub PGetSerParaDS(ByVal oSerParaDS As DataSet)
        MiddleLayerPara.oServerParaDS = oSerParaDS
    End Sub

    Public Function PTestConnection(ByVal sDBName As String) As Boolean
        Return PAccountSet().PTestConnection(sDBName)
    End Function
#End Region

#Region "账套"
    Public Function PCreAccSet(ByVal sDBName As String, ByVal sPath As String) As Integer
        Dim sError As String = ""
        Return PAccountSet().CreAccSet(sDBName, sPath, sError)
    End Function

    Public Function PSelectIntoDSByAcc(ByVal sTableName As String, ByVal sCondition As String, ByVal iAccountID As Integer) As DataSet
        iAccID = iAccountID
        Return PAccountSet().PSelectIntoDS(sTableName, sCondition, iAccountID)
    End Function

    ''' <summary>
    ''' 保存账套参数(TSystemPara)，并把账套名称写入账套列表 SAccUnitSet.xml。
    ''' 新建账套或启用年月可改时，启用年月同时作为账务的账套年月(TFinancePara 41009/41010)。
    ''' </summary>
    Public Function PUpdateAccPara(ByVal oParaDS As DataSet, ByVal oAccListDS As DataSet, ByVal sAccName As String, ByVal iAccountID As Integer, _
                                   ByVal bNew As Boolean, ByVal bYearEnabled As Boolean, ByVal iYear As Integer, ByVal iMonth As Integer) As Integer
        Dim iResult As Integer
        oParaDS.Tables(0).TableName = "TSystemPara"
        iResult = oTransData.PUpdate(oParaDS, PDALPara(iAccountID))
        If iResult < 0 Then Return iResult
        If bNew Or bYearEnabled Then
            Dim oFinanceDS As DataSet = PSelectIntoDSByAcc("TFinancePara", " Where JID in (41009,41010)", iAccountID)
            If Not oFinanceDS Is Nothing Then
                For Each oRow As DataRow In oFinanceDS.Tables(0).Rows
                    oRow("JPara") = IIf(oRow("JID") = 41009, iYear, iMonth)
                Next
                oTransData.PUpdate(oFinanceDS, PDALPara(iAccountID))
            End If
        End If
        For Each oRow As DataRow In oAccListDS.Tables(0).Select("JAccountSetID = " & iAccountID)
            oRow("JAccountSetName") = sAccName
        Next
        PWriteXML("SAccUnitSet.xml", oAccListDS)
        Return iResult
    End Function

    Public Sub PRunCmd(ByVal sCmd As String, ByVal iAccountID As Integer)
        oTransData.PRunSelectCmdNoReturn(sCmd, PDALPara(iAccountID))
    End Sub

    Public Function PRunSelectCmd(ByVal sCmd As String, ByVal iAccountID As Integer) As DataSet
        Return oTransData.PRunSelectCmd(sCmd, PDALPara(iAccountID))
    End Function

    '''<summary>把修改过的数据集(表名为数据集第一个表名)更新到最近一次查询的账套</summary>
    Public Function PUpdateDS(ByVal oDS As DataSet) As Integer
        Return oTransData.PUpdate(oDS, PDALPara(iAccID))
    End Function

    Public Function PUpdateImportBasicData(ByVal oDS As DataSet, ByVal iFunctionID As Integer, ByVal iAccountID As Integer) As Integer
        Return oTransData.PUpdateImportBasicData(oDS, iFunctionID, PDALPara(iAccountID))
    End Function
#End Region

#Region "备份、恢复、清除"
    Public Function PBackUpDataBase(ByVal sDBName As String, ByVal sFilePath As String, ByVal bWait As Boolean, ByVal sPassword As String) As Integer
        Return PAccountSet().PBackUpDataBase(sDBName, sFilePath, sPassword)
    End Function

    Public Function PReStoreDataBase(ByVal sTagDBName As String, ByVal sSourDBName As String, ByVal sFilePath As String, ByVal sPath As String, ByVal sPassword As String) As Integer
        Return PAccountSet().PReStoreDataBase(sTagDBName, sSourDBName, sFilePath, sPath, sPassword)
    End Function

    ''' <summary>
    ''' 清除数据前先把账套备份到备份路径(数据库名_yyyyMMdd.TS，备份密码取自 SAdminCon.xml)，备份失败则不清除。
    ''' </summary>
    Public Function PClearDBData(ByVal iAccountID As Integer, ByVal iClearType As Integer, ByVal iYearMonth As Integer, ByVal sBackUpPath As String, _
                                 ByVal bDelGoods As Boolean, ByVal sBeginYearMonth As String, ByVal sEndYearMonth As String) As Integer
        Dim iResult As Integer
        If Trim(sBackUpPath) <> "" Then
            Dim sDBName As String = "MELVARIX" & iAccountID
            Dim sPassword As String = SystemShare.sysFunction.PGetPassNumber(CStr(PReadXML("SAdminCon.xml").Tables(0).Rows(0)("JBackupPassword")))
            iResult = PAccountSet().PBackUpDataBase(sDBName, sBackUpPath & sDBName & "_" & Format(Now, "yyyyMMdd") & ".TS", sPassword)
            If iResult < 0 Then Return iResult
        End If
        Return PAccountSet().PClearDBData(iAccountID, iClearType, iYearMonth, bDelGoods, sBeginYearMonth, sEndYearMonth)
    End Function
#End Region
End Class

''' <summary>安装信息(UISer 的 oAboutSetUp)</summary>
Public Class AboutSetup
End Class
