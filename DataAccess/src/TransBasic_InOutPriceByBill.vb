' Fills in the price fields of one bill detail row (oGridRow) based on the kind of its parent bill
' (oBillRow). PGetInOutPriceByBill reads JBillType and picks a branch. Most branches read an
' integer setting for the bill's department from TDeptpara and use it to choose the price source:
' cost price, a supplier or client's last or preset price, one of the price columns returned by
' PGetPriceFromTGoods, or a tax-aware value set by PGetInOutPriceByTax. Results are written
' straight into oGridRow's columns and nothing is returned. Every lookup that can come back empty
' is checked, and in that case the price already in the row is left as it was.
Imports System.Data.OleDb
Imports SystemShare
Imports SystemShare.SystemShare
Imports SystemShare.SystemShare.ToolShare
Imports SystemShare.SystemShare.SystemWideShare
Imports SystemShare.SystemShare.DBCompute
Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic
#Region "价格计算"
    ''' <summary>
    ''' Writes its results into columns of oGridRow, mainly JGridPrice, and also JOldPrice,
    ''' JGridQty, JCostPrice, JDiscedPrice and JDiscRate depending on the bill kind; it returns
    ''' nothing. bTrans is passed on to every query and lookup, so all reads use the same
    ''' transaction choice. dMemberDiscRate is passed ByVal, so setting it to 1 below does not
    ''' change the caller's value. bUsePromoSale is only used on the PurchIn / GoodsSalesReturn
    ''' path.
    ''' </summary>
    Protected Sub PGetInOutPriceByBill(ByVal oBillRow As DataRow, ByRef oGridRow As DataRow, ByVal iMyGoodsID As Integer, ByVal bTrans As Boolean, ByVal dMemberDiscRate As Decimal, Optional ByVal bUsePromoSale As Boolean = False)
        ' Holds the integer read from TDeptpara for the current bill kind; the case numbers below
        ' are compared against this value.
        Dim iPriceSource As Integer
        Dim oTempRow As DataRow = Nothing
        Dim oTempDs As DataSet
        Dim oTempDs1 As DataSet
        Dim sSql As String
        Dim oPara As DataSet
        Dim oPara1 As DataSet
        Dim iCreditClientID As Integer
        Dim iDs As DataSet
        ' JBillType selects the pricing rule. A bill kind that matches no Case leaves oGridRow
        ' unchanged. Only the first matching Case runs, so a kind listed in two Case clauses is
        ' handled by the earlier one.
        Select Case CInt(oBillRow.Item("JBillType"))
            Case eBillKind.BadGoodsUploadBill, eBillKind.BadGoodsUploadConfirm, eBillKind.ReturnBadGoodsBill
                ' The cost-price branches only run when the class-level iCostMethodID is 0; for
                ' any other value the row keeps its current price.
                If iCostMethodID = 0 Then
                    oTempDs = PGetGoodsCostPrice(CInt(oBillRow.Item("JDeptID")), CInt(oBillRow.Item("JStockID")), iMyGoodsID, bTrans)
                    If Not oTempDs Is Nothing Then
                        If Not oTempDs.Tables("VCurCostPrice") Is Nothing Then
                            If oTempDs.Tables("VCurCostPrice").Rows.Count > 0 Then
                                ' Takes the first row of the VCurCostPrice table for the bill's
                                ' department, stock and goods, and formats it with sPriceBit like
                                ' every other price set here.
                                oGridRow.Item("JGridPrice") = Format(oTempDs.Tables("VCurCostPrice").Rows(0).Item("JCostPrice"), sPriceBit)
                                If oGridRow.Table.Columns.Contains("JTransRate") Then
                                    ' Values of 0 and 1 are skipped: 1 would not change the price,
                                    ' and 0 would zero it. Example: a cost price of 2.5 with
                                    ' JTransRate 12 becomes 30 before formatting. The check on
                                    ' Columns.Contains lets grids without a JTransRate column use
                                    ' the plain cost price.
                                    If oGridRow.Item("JTransRate") <> 0 And oGridRow.Item("JTransRate") <> 1 Then
                                        oGridRow.Item("JGridPrice") = Format(oGridRow.Item("JGridPrice") * oGridRow.Item("JTransRate"), sPriceBit)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            ' GoodsGiveBackConfirm returns at once, so its rows keep whatever price they already
            ' carry.
            Case eBillKind.GoodsGiveBackConfirm
                Return
            Case eBillKind.InventoryBal
                ' For inventory balancing, the current cost goes to JOldPrice and not to
                ' JGridPrice, which keeps the earlier value next to the new one.
                oTempDs1 = PGetGoodsCostPrice(CInt(oBillRow.Item("JDeptID")), CInt(oBillRow.Item("JStockID")), iMyGoodsID, bTrans)
                If Not oTempDs1.Tables("VCurCostPrice") Is Nothing Then
                    If oTempDs1.Tables("VCurCostPrice").Rows.Count > 0 Then
                        oGridRow.Item("JOldPrice") = Format(oTempDs1.Tables("VCurCostPrice").Rows(0).Item("JCostPrice"), sPriceBit)
                    End If
                End If
                ' Reads the live stock quantity for this stock location and goods and copies
                ' JNowQty into JGridQty. If no stock row exists, JGridQty is left untouched.
                sSql = " Select JNowQty from VGoodsStock Where JStockID =" & CStr(oBillRow.Item("JStockID")) & " and JGoodsID =" & iMyGoodsID
                oTempDs1 = PSelectWithTrans(sSql, bTrans)
                If Not oTempDs1.Tables(0) Is Nothing Then
                    If oTempDs1.Tables(0).Rows.Count > 0 Then
                        oGridRow.Item("JGridQty") = oTempDs1.Tables(0).Rows(0).Item("JNowQty")
                    End If
                End If
                ' Runs after JOldPrice and JGridQty have been filled, so it receives the row with
                ' the current cost and stock quantity already set.
                PGetCostAdjBillOutQty(oGridRow, CInt(oBillRow.Item("JDeptID")), bTrans)
            ' Same cost-price rule as the bad-goods branch above: it applies only when
            ' iCostMethodID is 0, with the same JTransRate scaling.
            Case eBillKind.GoodsCheckInConfirm, eBillKind.GoodsPurcheckConfirm
                If iCostMethodID = 0 Then
                    oPara = PGetGoodsCostPrice(CInt(oBillRow.Item("JDeptID")), CInt(oBillRow.Item("JStockID")), iMyGoodsID, bTrans)

                    If Not oPara Is Nothing Then
                        If Not oPara.Tables("VCurCostPrice") Is Nothing Then
                            If oPara.Tables("VCurCostPrice").Rows.Count > 0 Then
                                oGridRow.Item("JGridPrice") = Format(oPara.Tables("VCurCostPrice").Rows(0).Item("JCostPrice"), sPriceBit)
                                If oGridRow.Table.Columns.Contains("JTransRate") Then
                                    If oGridRow.Item("JTransRate") <> 0 And oGridRow.Item("JTransRate") <> 1 Then
                                        oGridRow.Item("JGridPrice") = Format(oGridRow.Item("JGridPrice") * oGridRow.Item("JTransRate"), sPriceBit)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                End If
            Case eBillKind.CostAdjBill
                ' The setting is read from the first row of the query result with no row check, so
                ' the bill's department must have a TDeptpara row with JParaID 7023. Otherwise the
                ' call throws instead of falling back to a default.
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7023", bTrans).Tables(0).Rows(0).Item("JPara"))
                ' Case 0 clears the price. Case 1 uses a last price. Cases 2 to 7, 9 and 10 read
                ' one column from a single PGetPriceFromTGoods call (mode 1). Case 8 makes a
                ' separate call in mode 2. Any other value sets nothing.
                Select Case iPriceSource
                    Case 0
                        oGridRow.Item("JGridPrice") = 0
                    Case 1
                        ' For cost adjustment, the counterpart is JSecondDeptID and the flag
                        ' passed is True. The purchase branches below pass JSupClientID with False
                        ' instead.
                        oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSecondDeptID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), True, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    ' Example: a setting of 5 selects JSale3Price and a setting of 9 selects
                    ' JSale6Price. Values 8 and 11 are not part of this group.
                    Case 2, 3, 4, 5, 6, 7, 9, 10
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            Select Case iPriceSource
                                Case 2
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                                Case 3
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JPointSalePrice"), sPriceBit)
                                Case 4
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JWholesalePrice"), sPriceBit)
                                Case 5
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale3Price"), sPriceBit)
                                Case 6
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale4Price"), sPriceBit)
                                Case 7
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale5Price"), sPriceBit)
                                Case 9
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale6Price"), sPriceBit)
                                Case 10
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale7Price"), sPriceBit)
                            End Select
                        End If

                    Case 8
                        ' Calls with mode 2 instead of 1, but still reads JRefCostPrice, the same
                        ' column as case 2.
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 2, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                        End If
                End Select
            Case eBillKind.ClearCostPriceBill
                ' Uses the same department setting (JParaID 7023) as CostAdjBill, but hands the
                ' whole choice to PSetPriceBy1106. The column names JDeptID and JSecondDeptID are
                ' passed in that order; the SurrogateSaleBill branch passes them swapped.
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7023", bTrans).Tables(0).Rows(0).Item("JPara"))
                Call PSetPriceBy1106(iPriceSource, oGridRow, oBillRow, iMyGoodsID, "JDeptID", "JSecondDeptID", bTrans)
            Case eBillKind.CashInit, eBillKind.AssetInitBill
                ' Cash and asset initialisation bills use JParaID 7003, the same setting as the
                ' order and check-in bills below. Here, though, the sale-price cases go through
                ' PGetInOutPriceByTax with a tax column and a non-tax column instead of copying
                ' the non-tax column directly.
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7003", bTrans).Tables(0).Rows(0).Item("JPara"))
                Select Case iPriceSource
                    Case 0
                        oGridRow.Item("JGridPrice") = 0
                    Case 1
                        ' Looks up the last price against the bill's JSupClientID with the flag
                        ' False. A missing result leaves JGridPrice unchanged.
                        oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), False, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    Case 2, 3, 4, 5, 6, 7, 9, 10
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            Select Case iPriceSource
                                Case 2
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                                Case 3
                                    ' Each call names a tax-inclusive and a tax-exclusive column
                                    ' of the same price row; PGetInOutPriceByTax decides how
                                    ' JGridPrice is set from them and from the bill row.
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxPointSalePrice", "JPointSalePrice")
                                Case 4
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxWholesalePrice", "JWholesalePrice")
                                Case 5
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale3Price", "JSale3Price")
                                Case 6
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale4Price", "JSale4Price")
                                Case 7
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale5Price", "JSale5Price")
                                Case 9
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale6Price", "JSale6Price")
                                Case 10
                                    PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale7Price", "JSale7Price")
                            End Select
                        End If
                    Case 8
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 2, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                        End If
                End Select

            ' Orders and check-ins share the 7003 setting and the case layout of CostAdjBill,
            ' except that case 1 uses JSupClientID with the flag False. Sale prices are copied
            ' without tax handling.
            Case eBillKind.GoodsOrder, eBillKind.GoodsCheckIn, eBillKind.GoodsPurcheck
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7003", bTrans).Tables(0).Rows(0).Item("JPara"))
                Select Case iPriceSource
                    Case 0
                        oGridRow.Item("JGridPrice") = 0
                    Case 1
                        oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), False, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    Case 2, 3, 4, 5, 6, 7, 9, 10
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            Select Case iPriceSource
                                Case 2
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                                Case 3
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JPointSalePrice"), sPriceBit)
                                Case 4
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JWholesalePrice"), sPriceBit)
                                Case 5
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale3Price"), sPriceBit)
                                Case 6
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale4Price"), sPriceBit)
                                Case 7
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale5Price"), sPriceBit)
                                Case 9
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale6Price"), sPriceBit)
                                Case 10
                                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale7Price"), sPriceBit)
                            End Select
                        End If

                    Case 8
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 2, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                        End If
                End Select

            Case eBillKind.GoodsAdjBill, eBillKind.GoodsInitBill
                ' Adjustment and initial goods bills use JParaID 7004. This numbering differs from
                ' the 7003/7023 branches: case 1 is the wholesale price and case 3 is the last
                ' price, so the same number means a different source here.
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7004", bTrans).Tables(0).Rows(0).Item("JPara"))
                Select Case iPriceSource
                    Case 0
                        oGridRow.Item("JGridPrice") = 0
                    Case 1
                        ' Cases 1 and 2 call PGetPriceFromTGoods in mode 0, while cases 7 to 12
                        ' use mode 1, so the two groups can read different price rows.
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JWholesalePrice"), sPriceBit)
                        End If
                    Case 2
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JPointSalePrice"), sPriceBit)
                        End If
                    Case 3
                        ' A last price specific to the bill's unit (JMultiunitID) and department.
                        ' Case 6 below uses PGetSupClientLastPrice2, which takes neither unit nor
                        ' department.
                        oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), False, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    Case 4
                    Case 5
                        ' Reads JDefaultPrice from the preset price for this supplier or client,
                        ' goods and unit. A setting of 4 matches the empty case above it and
                        ' leaves the price unchanged.
                        oTempRow = PGetSupClientPreSetPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JDefaultPrice"), sPriceBit)
                        End If
                    Case 6
                        oTempRow = PGetSupClientLastPrice2(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, False, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    Case 7
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale4Price"), sPriceBit)
                        End If
                    Case 8
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale5Price"), sPriceBit)
                        End If
                    Case 9
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale6Price"), sPriceBit)
                        End If
                    Case 10
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JSale7Price"), sPriceBit)
                        End If
                    Case 11
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        ' Passes the price row to PGetSalePriceByClientPriceType together with
                        ' both bill and grid rows, so that method chooses the price. oTempRow is
                        ' passed even when it is Nothing.
                        Call PGetSalePriceByClientPriceType(oBillRow, oGridRow, oTempRow, bTrans)
                    Case 12
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        ' Unlike the cases above, cases 11 and 12 do not check oTempRow for
                        ' Nothing here; the row is handed on as returned.
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale3Price", "JSale3Price")
                End Select
            Case eBillKind.PurchIn, eBillKind.GoodsSalesReturn
                ' Purchase-in and sales-return bills share the 7004 numbering of the adjustment
                ' branch, but most cases go through PGetInOutPriceByTax so the tax setting of the
                ' bill is applied.
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7004", bTrans).Tables(0).Rows(0).Item("JPara"))
                Select Case iPriceSource
                    Case 0
                        oGridRow.Item("JGridPrice") = 0
                    Case 1
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        ' The pairs name the tax-inclusive column first and the tax-exclusive one
                        ' second, e.g. JTaxWholesalePrice then JWholesalePrice.
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxWholesalePrice", "JWholesalePrice")
                    Case 2
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxPointSalePrice", "JPointSalePrice")
                    Case 3
                        oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), False, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    ' Case 4 uses the stock cost price with the same JTransRate scaling as the
                    ' cost branches above. It applies regardless of iCostMethodID.
                    Case 4
                        oPara1 = PGetGoodsCostPrice(CInt(oBillRow.Item("JDeptID")), CInt(oBillRow.Item("JStockID")), iMyGoodsID, bTrans)

                        If Not oPara1 Is Nothing Then
                            If Not oPara1.Tables("VCurCostPrice") Is Nothing Then
                                If oPara1.Tables("VCurCostPrice").Rows.Count > 0 Then
                                    oGridRow.Item("JGridPrice") = Format(oPara1.Tables("VCurCostPrice").Rows(0).Item("JCostPrice"), sPriceBit)
                                    If oGridRow.Table.Columns.Contains("JTransRate") Then
                                        If oGridRow.Item("JTransRate") <> 0 And oGridRow.Item("JTransRate") <> 1 Then
                                            oGridRow.Item("JGridPrice") = Format(oGridRow.Item("JGridPrice") * oGridRow.Item("JTransRate"), sPriceBit)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Case 5
                        ' The preset price is passed as the pair JDefaultTaxPrice / JDefaultPrice
                        ' so tax handling follows the bill.
                        oTempRow = PGetSupClientPreSetPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JDefaultTaxPrice", "JDefaultPrice")
                    Case 6
                        oTempRow = PGetSupClientLastPrice2(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, False, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    Case 7
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale4Price", "JSale4Price")
                    Case 8
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale5Price", "JSale5Price")
                    Case 9
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale6Price", "JSale6Price")
                    Case 10
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale7Price", "JSale7Price")
                    Case 11

                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetSalePriceByClientPriceType(oBillRow, oGridRow, oTempRow, bTrans)
                        ' On a CheckGrid bill, the price set by PGetSalePriceByClientPriceType is
                        ' turned into a pre-tax price. Example: 113 with JTaxRate 0.13 gives 113 /
                        ' 1.13 = 100. This result is not passed through Format with sPriceBit.
                        If oBillRow.Item("JGridType") = eGridType.CheckGrid Then
                            oGridRow.Item("JGridPrice") = oGridRow.Item("JGridPrice") / (1 + oGridRow.Item("JTaxRate"))
                        End If

                    Case 12
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale3Price", "JSale3Price") '售价
                End Select
                '*************************************进出价
                If SystemPara.iVerID = 20 Then
                    ' Runs only when SystemPara.iVerID is 20, after the price has been chosen. A
                    ' rate of 0 means no discount: with JGridPrice 50, a rate of 0 gives
                    ' JDiscedPrice 50 and JDiscRate 1, and a rate of 0.9 gives 45.
                    If dMemberDiscRate = 0 Then
                        dMemberDiscRate = 1
                    End If

                    oGridRow.Item("JDiscedPrice") = oGridRow.Item("JGridPrice") * dMemberDiscRate '会员成本价
                    oGridRow.Item("JDiscRate") = dMemberDiscRate

                End If
                '如果是进货
                If oBillRow.Item("JBillType") = eBillKind.PurchIn Then
                    ' Only for PurchIn and only when the purchase method is SecurityImpresed,
                    ' JCostPrice is set from JRefCostPrice. The call passes unit 0 and mode 0
                    ' instead of the row's own unit, so the cost does not follow the JGridPrice
                    ' unit.
                    If oBillRow.Item("JPurChSaleMethod") = eSalesMethod.SecurityImpresed Then
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, 0, CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JCostPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                        End If
                    End If
                End If
                ' Promotion pricing runs last, after the grid price and the member discount, so it
                ' can replace them. It is given the row's JGoodsID column instead of iMyGoodsID.
                If bUsePromoSale Then
                    PClientPromoSalePrice(oBillRow, oGridRow, CInt(oGridRow.Item("JGoodsID")))
                End If

            Case eBillKind.SurrogateSaleBill, eBillKind.P_SaleBill
                ' Surrogate sale bills read their own setting, JParaID 7029. The layout is close
                ' to the 7023 one, but case 2 goes through the tax helper using JRefCostPrice for
                ' both columns. Cases 3 and 4 use mode 0, and case 11 hands over to the second
                ' department's setting.
                iPriceSource = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JDeptID") & " and JParaID =7029", bTrans).Tables(0).Rows(0).Item("JPara"))
                Select Case iPriceSource
                    Case 0
                        oGridRow.Item("JGridPrice") = 0
                    Case 1
                        ' Same last-price lookup as CostAdjBill: counterpart JSecondDeptID, flag
                        ' True.
                        oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSecondDeptID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), True, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                        End If
                    Case 2 '参考成本价
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        ' Passing JRefCostPrice as both the tax and non-tax column means the same
                        ' stored value is offered whichever way the tax is handled.
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JRefCostPrice", "JRefCostPrice") '参考成本价
                    Case 3
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxPointSalePrice", "JPointSalePrice") '分店标准价
                    Case 4
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxWholesalePrice", "JWholesalePrice")
                    Case 5
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale3Price", "JSale3Price")

                    Case 6
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale4Price", "JSale4Price")
                    Case 7
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale5Price", "JSale5Price")
                    Case 8
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 2, bTrans)
                        If Not oTempRow Is Nothing Then
                            oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                        End If
                    Case 9
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale6Price", "JSale6Price")
                    Case 10
                        oTempRow = PGetPriceFromTGoods(iMyGoodsID, CInt(oGridRow.Item("JMultiUnitID")), CInt(oBillRow.Item("JDeptID")), 1, bTrans)
                        Call PGetInOutPriceByTax(oGridRow, oBillRow, oTempRow, "JTaxSale7Price", "JSale7Price")
                    Case 11
                        ' Reads JParaID 7023 for the bill's JSecondDeptID, not for its own
                        ' department. PSetPriceBy1106 then gets the column names in reverse order
                        ' (JSecondDeptID, JDeptID), so the lookup runs from the other department's
                        ' side. That department must have the parameter row, because Rows(0) is
                        ' read directly.
                        iCreditClientID = CInt(PSelectWithTrans("Select JPara from TDeptpara Where JDeptID = " & oBillRow.Item("JSecondDeptID") & " and JParaID =7023", bTrans).Tables(0).Rows(0).Item("JPara"))
                        PSetPriceBy1106(iCreditClientID, oGridRow, oBillRow, iMyGoodsID, "JSecondDeptID", "JDeptID", bTrans)
                End Select
                ' Unlike the PurchIn branch, this JCostPrice fill applies to both
                ' SurrogateSaleBill and P_SaleBill whenever the method is SecurityImpresed.
                If oBillRow.Item("JPurChSaleMethod") = eSalesMethod.SecurityImpresed Then
                    oTempRow = PGetPriceFromTGoods(iMyGoodsID, 0, CInt(oBillRow.Item("JDeptID")), 0, bTrans)
                    If Not oTempRow Is Nothing Then
                        oGridRow.Item("JCostPrice") = Format(oTempRow.Item("JRefCostPrice"), sPriceBit)
                    End If
                End If

            Case eBillKind.Storager_Pick, eBillKind.DepotIOBill
                ' Stock pick and depot movement bills only get a price when iCostMethodID is 0;
                ' the value 1 branch sets nothing.
                If iCostMethodID = 0 Then
                    ' This branch reads the first table of the result by position and not
                    ' VCurCostPrice by name, and does not check the DataSet itself for Nothing.
                    iDs = PGetGoodsCostPrice(CInt(oBillRow.Item("JDeptID")), CInt(oBillRow.Item("JStockID")), iMyGoodsID, bTrans)
                    If Not iDs.Tables(0) Is Nothing Then
                        If iDs.Tables(0).Rows.Count > 0 Then
                            oGridRow.Item("JGridPrice") = Format(iDs.Tables(0).Rows(0).Item("JCostPrice"), sPriceBit)
                        End If
                    End If
                ElseIf iCostMethodID = 1 Then
                    If oBillRow.Item("JBillType") = eBillKind.Storager_Pick Then
                    End If
                End If
            ' Takes the last price against JSupClientID with the flag False and no department
            ' setting.
            Case eBillKind.GoodsInitBill
                oTempRow = PGetSupClientLastPrice(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item("JDeptID")), False, bTrans)
                If Not oTempRow Is Nothing Then
                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                End If
            ' Asset increase bills always use PGetSupClientLastPrice2 without a department
            ' setting. If no row is found, the price already in the grid row is kept.
            Case eBillKind.AssetIncreaseBill
                oTempRow = PGetSupClientLastPrice2(CInt(oBillRow.Item("JSupClientID")), iMyGoodsID, False, bTrans)
                If Not oTempRow Is Nothing Then
                    oGridRow.Item("JGridPrice") = Format(oTempRow.Item("JLastPrice"), sPriceBit)
                End If
        End Select
    End Sub

#End Region
End Class
