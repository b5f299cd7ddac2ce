''' <summary>
''' Builds and caches, in a shared DataSet, a lookup table that pairs table names with numeric table
''' IDs, and holds other shared DataSets, version numbers and a flag that every instance of the
''' class sees. PGetTableIDDS fills oTableIDDS only on the first call that finds it Nothing, and
''' later calls reuse that same cached result. It turns a hard-coded two-column string array into
''' one DataTable row per pair. It returns False only when building the table throws, and it then
''' clears the cache so that a later call tries again.
''' </summary>
Public Class MiddleLayerPara
    ''' <summary>
    ''' Shared DataSet with no initializer, so it stays Nothing until something assigns it.
    ''' </summary>
    Public Shared oServerParaDS As DataSet
    Public Shared oPmtStation As DataSet
    Public Shared oPmtAccStation As DataSet
    Public Shared oTableIDDS As DataSet
    ''' <summary>
    ''' Both version numbers are shared Integers that start at 0 until they are assigned.
    ''' </summary>
    Public Shared iClientVer, iPOSVer As Integer
    ''' <summary>
    ''' Shared flag that starts False.
    ''' </summary>
    Public Shared bPOSBillAcc As Boolean = False

    ''' <summary>
    ''' Returns True when the table ID DataSet is already cached or was just built, and False only
    ''' when building it raised an exception.
    ''' </summary>
    Public Function PGetTableIDDS() As Boolean
        ' The return value is set to True up front, so the cached path and the successful build
        ' path both return True, and only the Catch block returns False.
        PGetTableIDDS = True
        ' This lazy check means the table is built once and then shared by every instance, because
        ' oTableIDDS is Shared.
        If oTableIDDS Is Nothing Then
            Dim i As Integer
            Dim ds As New DataSet
            Dim nrow As DataRow
            Dim tb As New DataTable
            ' Each inner pair is {name, ID}, with the ID written as a string. For example,
            ' {"TBillNumber", "100001"} becomes a row with JTableName "TBillNumber" and JTableID
            ' 100001. Names are not unique here ("TBankAcc" maps to both 108004 and 109002), and
            ' IDs are not unique either ("103006" is used for three names), so a lookup by either
            ' column can match more than one row.
            Dim objTableID(,) As String = {{"TBillNumber", "100001"}, {"TProductCode", "101001"}, _
                                             {"TPosCollectGrid", "102001"}, {"TMultiUnit", "103001"}, _
                                             {"TStockAcc", "104001"}, {"TPayCollectAcc", "104002"}, _
                                             {"TInformText", "104003"}, {"TLoanConsAcc", "104004"}, _
                                             {"TStockAuxAcc", "104005"}, {"TStockQueueAcc", "104006"}, _
                                             {"TStockAccHist", "104007"}, {"TPayCollectAccHist", "104008"}, _
                                             {"TPosBillHist", "104009"}, {"TPosGridHist", "104010"}, _
                                             {"TBankAccHist", "104011"}, {"TInOneAccHist", "104012"}, _
                                             {"TLoanConsAccHist", "104013"}, {"TStockAuxAccHist", "104014"}, _
                                             {"TPosCollectGridHist", "104015"}, {"TStockQueueAccHist", "104016"}, _
                                             {"TBillInfo", "105001"}, {"TSettlement", "106001"}, _
                                             {"TDeptPara", "106002"}, {"TSystemPara", "106003"}, _
                                             {"TPosPara", "106004"}, {"TUserDeptFunc", "106005"}, _
                                             {"TBodyCol", "106006"}, {"TBodyLocation", "106007"}, _
                                             {"TInDeAcc", "106008"}, {"TPageSetup", "106009"}, _
                                             {"TopBottom", "106010"}, {"TGoodsAuxAtt", "106011"}, _
                                             {"TAuxClass", "106012"}, {"TClassRelation", "106013"}, _
                                             {"TIntegralInfo1", "106014"}, {"TMemCardConsumeDisc", "106015"}, _
                                             {"TBottomMemo", "106016"}, {"TPosSettlement", "106017"}, _
                                             {"TPurcherPeriod", "106018"}, {"TAutoAllotPara", "106019"}, _
                                             {"TClothingSeason", "106020"}, {"TBrand", "106021"}, _
                                             {"TSaveValue", "106022"}, {"TStockQtyAnalyse", "106023"}, _
                                             {"TGoodsPrice", "106024"}, {"TInformBasic", "106025"}, _
                                             {"TAccAgePara", "106026"}, {"TDeptAllotGoods", "106027"}, _
                                             {"TConstruction", "106028"}, {"TPromoSale", "106029"}, _
                                             {"TUserFunc", "107001"}, {"TUserGroupFunc", "107002"}, _
                                             {"TStockIOGrid", "108001"}, {"TUserLog", "108002"}, _
                                             {"TPosGrid", "108003"}, {"TBankAcc", "108004"}, _
                                             {"TInOneAcc", "108005"}, {"TMemberCard", "108006"}, _
                                             {"TSaveCard", "108007"}, {"TProductCodeStock", "108008"}, _
                                             {"TClient", "109001"}, {"TBankAcc", "109002"}, _
                                             {"TInOneAcc", "109003"}, {"TGoodsAux", "110001"}, _
                                             {"TWarningInform", "106031"}, {"TUserDeptReport", "106032"}, {"TGoodsClassDisc", "106033"}, _
                                             {"TSupplyDept", "103002"}, {"TAccBillClass", "106034"}, _
                                             {"TAccMemo", "106035"}, {"TAccountAuxiliaty", "103003"}, _
                                             {"TAccBillNumber", "100002"}, {"TStockBatchAcc", "104017"}, {"TStockBatchAccHist", "104018"}, _
                                             {"TAuxRelationManual", "110002"}, {"TAccountAcc", "104019"}, {"TSaleTaxSetup", "106036"}, {"TFinancePara", "106037"}, {"TCustomDeskstop", "106038"}, _
                                             {"TSaleTaxHist", "101002"}, {"TAccountAccHist", "104020"}, {"TUserReportGrid", "106039"}, {"TSupClientGoodsPrice", "106040"}, {"TLabelPara", "106041"}, {"TAccForBillTrans", "106042"}, {"TShiftRecordGrid", "106043"}, {"TPosOperGoodsDisc", "106044"}, {"TClientPromoSale", "106045"}, _
                                             {"TPromoSaleMember", "103004"}, {"TPreCollect", "103005"}, {"TInvoiceRelation", "106046"}, {"TEleTicket", "106047"}, {"TAccount", "104021"}, {"TCustomFieldsName", "106048"}, {"TSaveCardClassItemDisc", "103006"}, {"TSaveCardGoodsClassDisc", "103006"}, {"TSaveCardGoodsDisc", "103006"}, {"TServiceProductRelation", "110003"}, {"TYearInCome", "106049"}, {"TPrintStyle", "106050"}, _
                                             {"TMemberLevelRate", "106051"}, {"TIntegralGoods", "110004"}, {"TUserSupClient", "106052"}, {"TDeptGoods", "103001"}, {"TAutoAccBillDefine", "106053"}, {"TAccBillDefineDept", "106054"}, _
                                             {"TRakeoffLevel", "106055"}, {"TAuxMultiUnit", "103007"}, _
                                             {"TUserStockReport", "103008"}, {"TUserGoods", "106059"}, _
                                             {"TFixAssetDept", "106056"}, _
                                             {"TFixAssetWorkload", "106057"}, _
                                             {"TBasicSort", "106058"}, _
                                             {"VFixAssetChangeDeptGrid", "106060"}, _
                                             {"TIncomeExcelBillSet", "106061"}, _
                                             {"TCookMethod", "106062"}, {"TGoodsSuitList", "106063"}, _
                                             {"TDineTableNum", "106064"}, {"TFixAssetDecrease", "106065"}, {"TFixAssetAcc", "104022"}, {"TFixAssetAccHist", "104023"}, _
                                             {"TSMFormat", "108009"}, {"TMemberLevel", "108010"}, {"TMobilePOSFunction", "108011"}, {"TSpecialIntegralRule", "108012"}, {"TPeriodIntegralRule", "108013"}, {"TMemberCardClearIntegral", "108014"}, {"TMetier", "108015"}, {"TGoodsRelation", "106030"}, {"TMemCardClassIntegralInfo1", "108016"}, {"TCheckBill", "108006"}, {"TUnitBankDaily", "106070"}, {"TBankStatement", "106071"}, {"TCasherSettleResult", "106072"}, {"TNetGoodsPara", "106090"}}

            ' If any step fails, the Catch below leaves the cache empty instead of holding a
            ' partly built table.
            Try
                tb.Columns.Add("JTableName", Type.GetType("System.String"))
                ' JTableID is typed Int32, so each string ID is converted when it is assigned to
                ' the row, and a string that cannot convert would throw into the Catch.
                tb.Columns.Add("JTableID", Type.GetType("System.Int32"))
                ds.Tables.Add(tb)

                ' For a two-dimensional array, UBound returns the upper bound of the first
                ' dimension, so i steps through every {name, ID} pair.
                For i = 0 To UBound(objTableID)
                    ' NewRow gives a row with the table's JTableName and JTableID columns, and Add
                    ' then appends it after its values are set.
                    nrow = tb.NewRow
                    nrow.Item("JTableName") = objTableID(i, 0)
                    nrow.Item("JTableID") = objTableID(i, 1)
                    tb.Rows.Add(nrow)
                Next

                ' The cache gets a copy of the finished DataSet and is assigned only after every
                ' row is added, so other callers never see a half-filled table.
                oTableIDDS = ds.Copy

            Catch e As Exception
                ' Resetting to Nothing lets the next call pass the Is Nothing check and rebuild
                ' the table.
                oTableIDDS = Nothing
                Return False
            End Try
        End If
    End Function
End Class
