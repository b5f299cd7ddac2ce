'客户端与中间层之间的接口（.NET Remoting，tcp://host:port/TSDAL_<类名>）。
'The client/server contract: DataAccess (001) implements each interface, ClientDataManage (006) calls it through BasicClientData.obj*.
'Each member has the signature of the public method of 001 that implements it.
Public Interface ITransBasic
    Function PFindRecord(ByVal sVTName() As String, ByVal sVCondition() As String, ByVal iDALPara() As Integer) As Integer
    Sub PSelectByCommand(ByVal sCreStr As String)
    Function PRunProc(ByVal sProcName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = False) As DataSet
    Function PGetGoodsCostPrice(ByVal iMyDeptID As Integer, ByVal iMyStockID As Integer, ByVal iMyGoodsID As Integer, ByVal bTrans As Boolean) As DataSet
    Sub PMultiUnit(ByRef oCurrRow As DataRow, Optional ByVal bUseTrans As Boolean = False)
    Function PTotalTransAccID(ByVal iAccID As Integer) As Integer
    Function PRunSelectCmd(ByVal sCreStr As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = False) As DataSet
    Sub PRunSelectCmdNoReturn(ByVal sCreStr As String, ByVal iDALPara() As Integer)
    Function PGetDataToFillOneDSByCon(ByVal sCon() As String, ByVal sTName() As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PRunSelectCmdByTime(ByVal sCreStr As String, ByVal iSeleTime As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSelectIntoDataset1(ByVal sVTName As String, ByVal sVSelectCondition As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
End Interface

Public Interface ITransData
    Function PBatchBulidSpellGoods(ByVal sVTName As String, ByVal sFields As String, ByVal sNameSpell As String, ByVal sVCondition As String, ByVal iDALPara() As Integer) As Boolean
    Function PInsertDataFromExcel(ByVal UpDataSet As DataSet, ByVal sAccArray() As String, ByVal iDALPara() As Integer) As Integer
    Sub PRunCmdAndUpdateDescAmt(ByVal sSqlCreStr As String, ByVal sTempTableName As String, ByVal iDALPara() As Integer)
    Function PCheckMemberCardReplace(ByVal iJID As Integer, ByVal iChkrID As Integer, ByVal iDALPara() As Integer) As Integer
    Function PBackUpDataBaseByOnLine(ByVal iDALPara() As Integer, ByRef iTotalByte As Integer) As Byte()
    Function PClearCardIntegral(ByVal sCondition() As String, ByVal iDeptID As Integer, ByVal iDALPara() As Integer, ByVal iUserID As Integer) As Boolean
    Function PReCalPOSIntegral(ByVal iYearMonth As Integer, ByVal iDALPara() As Integer) As Integer
    Function PBatchUpdateShiftRecord(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iDALPara() As Integer) As Integer
    Function PUpdatePerSalePer(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iDALPara() As Integer) As Integer
    Function PUpdate2(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal iDALPara() As Integer) As Integer
    Function PUpdate3(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal iDALPara() As Integer) As Integer
    Function PUpdate4(ByVal UpDataSet1 As System.Data.DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal iDALPara() As Integer, Optional ByVal UpDataSet5 As DataSet = Nothing) As Integer
    Function PUpdate(ByVal UpDataSet As DataSet, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer
    Function PUpdateImportBasicData(ByVal MyUpDataSet As System.Data.DataSet, ByVal iFunctionID As Integer, ByVal iDALPara() As Integer) As Integer
    Function PUpdateImportMultiUnitCode(ByVal MyUpDataSet As System.Data.DataSet, ByRef sErrGoodsCode As String, ByRef sErrBarCode As String, ByVal iDALPara() As Integer) As Integer
    Function PClearMemberIntegral(ByVal sDeptID As String, ByVal iDALPara() As Integer) As Boolean
    Function PChkGoodsCodeMultiUnique(ByVal myGoodsDS As DataSet, ByVal myMultiDS As DataSet, ByVal iDALPara() As Integer) As String()
    Function PClientChkMsg(ByVal iDALPara() As Integer, ByVal iUserID As Integer) As DataSet
    Function PSelectPOSGoodsByVer39(ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iStockID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal dPrice As Decimal, ByVal dQty As Decimal, ByVal iUseDeptPrice As Integer, ByVal iUseClientPrice As Integer, ByRef iRetID As Integer, ByVal oExistDS As DataSet, ByVal iDALPara() As Integer, Optional ByVal iGoodsID As Integer = 0, Optional ByVal iMultiUnitID As Integer = 0, Optional ByRef iGiveOne As Integer = 0) As DataSet
    Function PGetPresentDS(ByVal iPresentJBillID As Integer, ByVal iTimesID As Integer, ByVal iDALPara() As Integer) As DataSet
    Function PSelectPOSGoods(ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal dPrice As Decimal, ByVal dQty As Decimal, ByVal iUseDeptPrice As Integer, ByVal iUseClientPrice As Integer, ByVal iDALPara() As Integer, Optional ByVal iGoods As Integer = 0, Optional ByVal iMultiUnitID As Integer = 0, Optional ByRef iGiveOne As Integer = 0, Optional ByVal iStockID As Integer = 0, Optional ByRef iRetID As Integer = 0, Optional ByVal bSaleStock As Boolean = False) As DataSet
    Function PSelectPOSGoodsByEC(ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal iUseDeptPrice As Integer, ByVal iUseClientPrice As Integer, ByVal iDALPara() As Integer) As DataSet
    Function PSelectGoodsByAttCode(ByVal sAttCode As String, ByVal iDALPara() As Integer, ByVal iDeptID As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSelectGoodsByAttCode(ByVal sAttCode As String, ByVal iDeptID As Integer, ByVal iStockID As Integer, ByVal iFuncID As Integer, ByVal iDALPara() As Integer, ByVal iUseDeptID As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSelectGoodsByInventMachine(ByVal oDS As DataSet, ByRef sRetErrCode As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Sub PSelectGoodsByMachine(ByVal oDS As DataSet, ByRef oGridDS As DataSet, ByRef oAttDS As DataSet, ByVal oBillDS As DataSet, ByVal bNegative As Boolean, ByRef sRetErrCode As String, ByVal dMemberDiscRate As Decimal, ByVal bUseLocalPrice As Boolean, ByVal iDALPara() As Integer)
    Function PSeleAuxGoodsCode(ByVal sAuxGoodsCode As String, ByVal iDALPara() As Integer) As DataSet
    Function PImportGoodsBySort(ByVal sCon As String, ByVal iDeptID As Integer, ByVal iFuncID As Integer, ByVal iVerID As Integer, ByVal sEndDate As String, ByVal iDALPara() As Integer, ByVal iStockID As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSelectGoodsByImportExcel(ByVal oBillDS As DataSet, ByVal oDS As DataSet, ByRef sRetErrCode As String, ByVal sSeleStandard() As String, ByVal bSumQty As Boolean, ByVal bTrans As Boolean, ByVal bDeftJunit As Boolean, ByVal bAutoAddGoods As Boolean, ByVal bNegative As Boolean, ByVal dMemberDiscRate As Decimal, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PBatchUpdatePOSBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal iDALPara() As Integer) As Integer
End Interface

Public Interface IQueryData
    Function PAccGetExcelReport(ByVal iJID As Integer, ByVal sVSelectCondition As String, ByVal iDALPara() As Integer, ByVal bExportServer As Boolean, Optional ByVal iBeginYear As Integer = 0, Optional ByVal iBeginMonth As Integer = 0, Optional ByVal iEndYear As Integer = 0, Optional ByVal iEndMonth As Integer = 0, Optional ByVal sDeptName As String = "", Optional ByVal iBeginDay As Integer = 0, Optional ByVal iEndDay As Integer = 0, Optional ByVal sGroupByFields As String = "") As Byte()
    Function PCreateCurStockAccQueue(ByVal iCurYear As Int32, ByVal iCurMonth As Int32, ByVal sAddCon As String, ByVal bCreateStockQueueAcc As Boolean, ByVal iDALPara() As Int32) As Int32
    Function PSaleCountReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PPosCountReport(ByVal sJBillDate1 As String, ByVal sJBillDate2 As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleCountReportByTax(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleAnalyseReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleProfitDeatilReport(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal iFuncID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleAnalyseDetailReport(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PGoodsIOSListReport(ByVal sCon As String, ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iStockID As Integer, ByVal iGoodsID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PCurGoodsCostPriceForBill(ByVal sCon As String, ByVal dBillDate As Date, ByVal iStockID As Integer, ByVal iGoodsID As Integer, ByVal iUseID As Integer, ByVal iBilltype As Integer, ByVal dQty As Decimal, ByVal iDALPara() As Integer) As Decimal
    Function PGetPYMnemonicCode(ByVal sSourText As String, ByVal iDALPara() As Integer) As String
    Function PStockBatchReport(ByVal sCondition As String, ByVal sBatchCode As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PImportGoodsBySortVer5(ByVal sCon As String, ByVal iDeptID As Integer, ByVal iFuncID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PGetLastRecordByPos(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iBillCode As Integer, ByVal iMachineID As Integer, ByVal iDALPara() As Integer) As DataSet
    Function PSaleStatusReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleOrderStatusReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleStatusReportByTax(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSaleProfitDeatilReport2(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal iFuncID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PGetGoodsDailyGenLedgerByFirstIn(ByVal sMyFirstDate As String, ByVal sMyLastDate As String, ByVal sMyAddCon As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PIniAllDataSet(ByVal iDALPara As Integer()) As System.Data.DataSet()
    Function PReadSchema(ByVal sVTName As String, ByVal iDALPara As Integer()) As System.Data.DataSet
    Function PSelectIntoID(ByVal sVTName As String, ByVal sVSelectCondition As String, ByVal iDALPara As Integer()) As Integer
    Function PGetPriceFromTGoodsPriceOrTGoods(ByVal iGoodsID As Integer, ByVal iDeptID As Integer, ByVal iGetPriceType As Integer, ByVal iDALPara As Integer()) As DataSet
    Sub PGetInOutBillPriceForClient(ByRef oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal dMemberDiscRate As Decimal, ByVal bUsePromoSale As Boolean, ByVal iDALPara() As Int32)
    Sub PGetCostPriceBillForClient(ByRef oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal sJGoodsCode As String, ByVal dGridPrice As Decimal, ByVal iDALPara() As Int32)
    Function PCalculateReturnByJoin(ByVal iSupClientID As Integer, ByVal iSettleType As Integer, ByVal iContractBillID As Integer, ByVal dClrDate As Date, ByRef iRetID As Integer, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As System.Data.DataSet
    Function PSelectByFields(ByVal sVTName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSelectByOrderFields(ByVal sVTName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal sOrderFields As String, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PSelectGoodsByProductCode(ByVal sCode As String, ByVal iStockID As Integer, ByVal iDALPara() As Int32) As DataSet
    Function PRunSqlArray(ByVal sTName As String, ByVal sSqlText() As String, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As DataSet
    Function PBuildSchema(ByVal sVTName As String, ByVal iDALPara() As Int32) As DataSet
    Function PIniDataSet(ByVal iOperationID() As Int32, ByVal sVTName() As String, ByVal iDALPara() As Int32) As DataSet()
    Function PIniSchDataSet(ByVal iDALPara() As Int32) As DataSet
    Function PCalculateReturnBySale(ByVal iSupClientID As Integer, ByVal iBillType As Integer, ByVal dInSelectAmt As Decimal, ByVal sOldIOBillID As String, ByVal dClrDate As Date, ByVal dEndDate As Date, ByRef iRetID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet
    Sub PGetInventBillPrice(ByRef oBillDS As DataSet, ByVal oInventDS As DataSet, ByRef oGridDS As DataSet, ByVal iUseID As Integer, ByVal iDALPara() As Integer)
End Interface

Public Interface ITransBill
    Function PBatchCheckBill(ByVal UpDataSet As DataSet, ByVal iDALPara() As Integer, ByVal iType As Integer) As Integer
    Function PUpdateBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer
    Function PUpdateBillWithAux(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByVal iDALPara() As Integer) As Integer
    Function PUpdateBillWithDS4(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal UpDataSet4 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByRef sMyErrCode As String, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer
    Function PUpdateBillWithCode(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByRef sMyErrCode As String, ByVal iDALPara() As Integer, Optional ByVal iOperationID As Integer = 0) As Integer
    Function PToPurchOrderBill(ByVal iInputrID As Integer, ByVal sBillDate As String, ByVal oGridDS As DataSet, ByVal iSupclientID As Integer, ByVal iDALPara() As Integer) As Integer
    Function PToPurchOrderBill(ByVal iInputrID As Integer, ByVal sCon As String, ByVal iBuildType As Integer, ByVal iDALPara() As Integer) As Integer
    Function PSaleToOrderBill(ByVal iInputrID As Integer, ByVal iJDeptID As Integer, ByVal iJStockID As Integer, ByVal dBuildDate As Date, ByVal oBuildDS As DataSet, ByVal iDALPara() As Integer) As Integer
    Function PAutobuildRepairBill(ByVal iInputrID As Integer, ByVal iDALPara() As Integer, ByVal bChkrID As Boolean) As Integer
    Function PAutoSaleOrderBillToRepairBill(ByVal oGridDS As DataSet, ByVal iInputrID As Integer, ByVal dBillDate As Date, ByVal iDALPara() As Integer) As Integer
    Function PGroupRepairBillToParentRepairBill(ByVal oGridDS As DataSet, ByVal iInputrID As Integer, ByVal dBillDate As Date, ByVal iDeptID As Integer, ByVal iSecondDeptID As Integer, ByRef sBillCode As String, ByVal iFunctionID As Integer, ByVal iDALPara() As Integer) As Integer
    Function PAutobuildAllotBill(ByVal iInputrID As Integer, ByVal iDALPara() As Integer) As Integer
    Function PToInnerSaleBill(ByVal iInputrID As Integer, ByVal sCon As String, ByVal iDALPara() As Integer) As Integer
    Function PCancelBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer
    Function PDeleteBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer
    Function PCompleteBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer
    Function PUpdatebyCmd2(ByVal sCmdText1 As String, ByVal sCmdText2 As String, ByVal iDALPara() As Integer) As Boolean
End Interface

Public Interface ITransAccount
    Function PUnChkAccSet(ByVal iDALPara() As Integer) As Boolean
    Function PCarryOverAcc(ByVal iDALPara() As Integer, ByRef sRetError As String) As String
    Function PCarryOverAccByFirstIn(ByVal iDALPara() As Integer, ByRef sRetError As String) As String
    Function PCarryOverFinanceAcc(ByRef sRetError As String, ByVal iDALPara() As Integer) As Integer
    Function PBackCarryOverAcc(ByVal iDALPara() As Integer, ByRef sRetError As String) As Integer
    Function PBackCarryOverAccByFirstIn(ByVal iDALPara() As Integer, ByRef sRetError As String) As Integer
    Function PBackCarryOverFinaceAcc(ByVal iDALPara() As Integer) As Integer
    Function PWriteDailyBook(ByVal iWriteType As Integer, ByVal iDALPara() As Integer, ByVal iDeptID As Integer, ByVal iUserID As Integer, Optional ByVal strIP As String = "0.0.0.0") As Integer
End Interface

Public Interface ITransAccBill
    Function PUpdateAccBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, ByVal iDALPara() As Integer) As Integer
    Function PChargeAccount(ByVal iDALPara() As Integer, ByVal bMark As Boolean, ByVal iMarkerID As Integer) As Integer
    Function PAutoCarryOverProfitBill(ByVal iDeptID() As Integer, ByVal iBillTypeID As Integer, ByVal iYearProfitID As Integer, ByVal iInputID As Integer, ByVal sRetBillCode As String, ByVal iDALPara() As Integer) As Integer
    Function PAutoTransferAccBill(ByVal iDeptID As Integer, ByVal sTransCode As String, ByVal iInputID As Integer, ByRef sRetBillCode As String, ByVal iDALPara() As Integer, ByVal sIncludeNoMarkBill As String) As Integer
    Function PAutoAccBillByFixAsset(ByVal iDeptID As Integer, ByVal iBuildType As Integer, ByVal iBillClassID As Integer, ByVal iInputID As Integer, ByVal dBuildDate As Date, ByVal iJID As Integer, ByVal iYearMonth As Integer, ByRef sError As String, ByVal iDALPara() As Integer) As Integer
    Function PAutoTransAccBill(ByVal sTransTableName As String, ByVal sBillTableName As String, ByVal sIDs As String, ByVal iBillType As Integer, ByVal iClipPages As Integer, ByVal sBillDate As String, ByVal sMemo As String, ByVal iTransMethodID As Integer, ByVal iInputrID As Integer, ByVal bSetAccBillID As Boolean, ByVal iFunctionID As Integer, ByVal iCostMethodID As Integer, ByVal sAmtDecBit As String, ByVal iDALPara() As Integer) As Integer
    Function PAutoTransAccBillForUF(ByVal sTransTableName As String, ByVal sBillTableName As String, ByVal sIDs As String, ByVal iBillType As Integer, ByVal iClipPages As Integer, ByVal sBillDate As String, ByVal sMemo As String, ByVal iTransMethodID As Integer, ByVal sInputrName As String, ByVal iFunctionID As Integer, ByVal bSetAccBillID As Boolean, ByVal iDALPara() As Integer) As DataSet
    Function PAutoTransAccBillForUF2(ByVal sTransTableName As String, ByVal sBillTableName As String, ByVal sIDs As String, ByVal iBillType As Integer, ByVal iClipPages As Integer, ByVal sBillDate As String, ByVal sMemo As String, ByVal iTransMethodID As Integer, ByVal sInputrName As String, ByVal bSetAccBillID As Boolean, ByVal iFunctionID As Integer, ByVal iCostMethodID As Integer, ByVal sAmtDecBit As String, ByVal iDALPara() As Integer) As DataSet
    Function PReOrderBillCode(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal oDeptDS As DataSet, ByVal iBillType As Integer, ByVal iDALPara() As Integer) As Integer
End Interface

Public Interface ITransOnlyBill
    Function PUpdateOnlyBill(ByVal UpDataSet1 As DataSet, ByVal iDALPara() As Integer) As Integer
    Function PCancelOnlyBill(ByVal sVTN As String, ByVal iJid As Integer, ByVal iDALPara() As Integer) As Integer
End Interface

Public Interface ITransPosAccount
    Function PPOSBillAcc(ByVal iDALPara() As Integer) As Integer
    Function PGetMemberIntegralByClient(ByVal sSeleCon As String, ByVal iDALPara() As Integer) As DataSet
End Interface

Public Interface ITransXml
    Function PCloseRalraRix() As Integer
    Function PShutDownWindows() As Integer
    Function PDownloadByStream(ByVal sFileName As String) As Byte()
    Function PReadClientAccVer2(ByVal iDALPara() As Int32, ByVal iAccountSetID As Int32) As Boolean
    Function PReadClientVer2(ByVal iDALPara() As Int32, ByRef iRefWrongMsgID As Int32) As String
    Function PReadXml(ByVal sFileName As String) As DataSet
    Sub PWriteXml(ByVal sFileName As String, ByVal WtDataSet As DataSet)
    Function PSelectFromSrvXml(ByVal sFileName As String, ByVal sCondition As String) As DataSet
    Function PUpdateSrvXml(ByVal sFileName As String, ByVal UpDataSet As DataSet) As Boolean
    Function PGetTableIDDS() As Boolean
    Function PGetOnlineUseSign() As Boolean
    Function PCompFileVersion(ByVal sFileName() As String, ByVal sVersion() As String) As String
    Function PGetExcelStyleList(ByVal FunctionID As Integer) As ExcelStyleFile()
    Function PUploadExcelStyle(ByVal styles() As ExcelStyle) As Boolean
    Function PDownloadExcelStyle(ByVal stylenames() As String) As ExcelStyle()
    Sub PDecUser(ByVal iNO() As Int32)
End Interface

Public Interface ITransAccess
    Sub PCloseCon()
    Function PSelectIntoDS(sDBName As String, sTableName As String, Optional ByVal sFields As String = " * ", Optional ByVal sCondition As String = "", Optional ByVal sDBPassword As String = "") As DataSet
    Function PSelectByArrayQueryText(ByVal sDBName As String, ByVal sTbName() As String, ByVal sText() As String, Optional ByVal sDBPassword As String = "") As DataSet
    Function PUpdate(ByVal sDBName As String, ByVal oUpdateDS As System.Data.DataSet, Optional ByVal sTableName As String = "", Optional ByVal sDBPassword As String = "") As Boolean
    Function PUpdate3(ByVal sDBName As String, ByVal oUpdateDS As DataSet, ByVal oUpdateDS2 As DataSet, ByVal oUpdateDS3 As DataSet, Optional ByVal sDBPassword As String = "") As Boolean
    Function PRunSqlCmd(ByVal sDBName As String, ByVal sSqlCmd As String, Optional ByVal sDBPassword As String = "") As Boolean
    Function PRunSqlCmdByTrans(ByVal sDBName As String, ByVal sRunText() As String, Optional ByVal sDBPassword As String = "") As Boolean
End Interface

Public Interface IDeleLogic
    Function PDeleWithChk(ByVal iFunctionID As Integer, ByVal sField As String, ByVal Tablename As String, ByVal iDeleID As Integer, ByVal iDALPara As Integer()) As Integer
    Function PDelete(ByVal sVTableName As String, ByVal sVDeleteCondition As String, ByVal iDALPara As Integer()) As Boolean
    Function PDelePreChk(ByVal iFunctionID As Integer, ByVal iDeleID As Integer) As Boolean
End Interface

Public Interface ISingleInstance
    Function PGetAllDataForPOS(ByVal iMachineID As Integer, ByVal iDeptID As Integer, ByVal iDALPara() As Integer, ByVal iDeptGoods As Integer) As Byte()
    Function PGetAllDataForPOSByXml(ByVal iMachineID As Integer, ByVal iDeptID As Integer, ByVal iDALPara() As Integer) As Byte()
End Interface

