' Computes per-item inventory cost by walking stock movement rows in order against a queue of cost
' layers, each layer holding a quantity, price and amount. Receipts merge into or append after the
' last layer, while issues and negative receipts consume layers from the front. Cost-only
' adjustments spread an amount across layers from the front. After each handled row, the running
' stock quantity, amount and price are read back from the queue and written onto that row; in the
' consuming branches, the row's amount is the change in stock amount since the previous row. The
' layer queue is changed in place and renumbered at the end, then a summary is returned whose
' shape depends on the requested return mode.
Imports System.Data.SqlClient
Imports SystemShare.CommonUtility 

Partial Public Class QueryData
    Inherits TransBasic
#Region " ====仓库核算==== "

    ''' <summary>
    ''' Rows of oCurGoodsQueueDataTable must already be in posting order, since each row's cost
    ''' depends on the queue left by earlier rows; oOpenPriceQueueDataTable needs JOpenQty,
    ''' JOpenPrice, JOpenAmt and JQueueID and is edited in place. iReturnID 0 returns the movement
    ''' table's DataSet with a total row and an opening-balance row added, 1 returns a detached
    ''' total row with average prices, and any other value returns Nothing. iDALPara is only passed
    ''' on to PSingleBillGoodsCost.
    ''' </summary>
    Private Function PGoodsListAccQueue(ByRef oCurGoodsQueueDataTable As DataTable, ByRef oOpenPriceQueueDataTable As DataTable, ByVal iReturnID As Integer, ByVal iDALPara() As Integer) As Object
        '一、计算加权平均单位成本（移动加权请在月底重新计算一遍）
        Dim iLastRow As Integer

        ' iLastRow mirrors the index of the queue's last layer (-1 when empty) and is adjusted on
        ' every add, insert or removal below; the branches choose between multi-layer,
        ' single-layer and empty-queue handling from its value alone.
        iLastRow = oOpenPriceQueueDataTable.Rows.Count - 1

        Dim decOpenQty, decOpenAmt, decTmpQty, decTmpAmt As Decimal

        ' Opening totals are captured before the loop changes the queue and are reused only for
        ' the opening-balance row in mode 0.
        decOpenQty = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty") ''期初余额
        decOpenAmt = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")

        ' decTmpAmt carries the stock amount after the previous handled row, so a row's cost can
        ' be derived as the difference from the new stock amount.
        decTmpAmt = decOpenAmt

        Dim i As Integer
        Dim iCurTmp As Integer
        Dim drCurGoods, drTmp1, drTmp2 As DataRow


        For Each drCurGoods In oCurGoodsQueueDataTable.Rows
            ' Bill types not listed in any case pass through untouched, leaving their stock
            ' columns unset and decTmpAmt unchanged.
            iCurTmp = drCurGoods.Item("JBillType")
            Select Case iCurTmp
                ' Receipt-side bills are driven by JCurrentInQty: a negative value consumes layers
                ' from the front, a positive one adds at the end, and zero changes nothing.
                Case 1102, 1104, 1108, 1101, 1299, 1106, 1103, 1107, 1110, 1111 ''成品入库,成本调整单(加),报溢单,购货入库,返工单(已返)，退货出库单,调拨出库单,销售出库单,报损单
                    '先进先出
                    If drCurGoods.Item("JBillType") = 1103 And drCurGoods.Item("JUseID") > 0 Or drCurGoods.Item("JBillType") = 1107 Then
                        '调拨出 、销售出,先计算成本
                        drCurGoods.Item("JCurrentInAmt") = PSingleBillGoodsCost(drCurGoods, True, iDALPara) '计算成本
                        ' The cost call above runs for 1103 rows with a positive JUseID or for any
                        ' 1107 row, because And binds tighter than Or; the price is skipped for
                        ' zero quantity to avoid a division by zero.
                        If drCurGoods.Item("JCurrentInQty") <> 0 Then
                            drCurGoods.Item("JCurrentInPrice") = Math.Round(drCurGoods.Item("JCurrentInAmt") / drCurGoods.Item("JCurrentInQty"), iPriceBitID)
                        End If
                    End If
                    If drCurGoods.Item("JCurrentInQty") < 0 Then  '退货的事儿,用负数表示的 
                        ' decTmpQty holds the still-unconsumed negative quantity and moves toward
                        ' zero as front layers absorb it.
                        decTmpQty = drCurGoods.Item("JCurrentInQty")
                        Do While decTmpQty < 0
                            ' The branch is chosen on each pass from the current layer count:
                            ' several layers, exactly one, or none.
                            iCurTmp = iLastRow
                            Select Case iCurTmp
                                Case Is > 0
                                    ' With more than one layer the front layer is consumed first:
                                    ' removed whole if the remainder covers it, otherwise reduced
                                    ' and its amount re-priced at its own unit price.
                                    If -decTmpQty >= oOpenPriceQueueDataTable.Rows(0)("JOpenQty") Then  '仅剩余此行
                                        decTmpQty = decTmpQty + oOpenPriceQueueDataTable.Rows(0)("JOpenQty")
                                        oOpenPriceQueueDataTable.Rows.RemoveAt(0)
                                        iLastRow -= 1
                                    Else
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenQty") += decTmpQty
                                        '器战,金额未按计算公式计算所致
                                        '警告,未加入审计
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") = Math.Round(oOpenPriceQueueDataTable.Rows(0)("JOpenQty") * oOpenPriceQueueDataTable.Rows(0)("JOpenPrice"), iAmtBit)
                                        decTmpQty = 0
                                    End If
                                ' The last remaining layer is not removed; it absorbs the whole
                                ' remainder and may go negative, its amount dropping by quantity
                                ' times its price. Example: layer 20 at 6 (120) with remainder -5
                                ' becomes 15 and 90.
                                Case 0
                                    oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") += decTmpQty * oOpenPriceQueueDataTable.Rows(0)("JOpenPrice")
                                    ' A zero-quantity layer has no usable price, so after
                                    ' absorbing the remainder its price is re-derived from amount
                                    ' over the new quantity.
                                    If oOpenPriceQueueDataTable.Rows(0)("JOpenQty") = 0 Then
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenQty") += decTmpQty
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") / decTmpQty, iPriceBitID)
                                    Else
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenQty") += decTmpQty
                                    End If
                                    decTmpQty = 0
                                ' With an empty queue the shortage is recorded as a negative layer
                                ' priced from the current row.
                                Case Is < 0
                                    drTmp1 = oOpenPriceQueueDataTable.NewRow ''新增行
                                    drTmp1("JOpenQty") = decTmpQty
                                    drTmp1("JOpenPrice") = drCurGoods.Item("JCurrentInPrice")
                                    drTmp1("JOpenAmt") = drCurGoods.Item("JCurrentInAmt")
                                    oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                                    iLastRow += 1
                                    decTmpQty = 0
                            End Select   '情况 
                        Loop

                        ' Stock figures are read back from the queue's columns rather than tracked
                        ' incrementally, so they match the layers left after this row.
                        drCurGoods("JStockQty") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty") '转金额
                        drCurGoods("JStockAmt") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                        If Not drCurGoods("JStockQty") = 0 Then
                            drCurGoods("JStockPrice") = Math.Round(drCurGoods("JStockAmt") / drCurGoods("JStockQty"), iPriceBitID)
                        End If
                        ''decTmpAmt转换金额
                        drCurGoods("JCurrentInAmt") = drCurGoods.Item("JStockAmt") - decTmpAmt   '以后 ,此处必道匹配                     
                        ' JCurrentInAmt has just been overwritten with the change in stock amount,
                        ' so the row carries layer cost rather than its bill amount. Example:
                        ' stock 170 from layers 10 at 5 and 20 at 6; a return of -15 removes the
                        ' first layer and 5 from the second, stock becomes 90, giving -80 and a
                        ' price of about 5.33.
                        If Not drCurGoods.Item("JCurrentInQty") = 0 Then
                            drCurGoods.Item("JCurrentInPrice") = Math.Round(drCurGoods.Item("JCurrentInAmt") / drCurGoods.Item("JCurrentInQty"), iPriceBitID)
                        End If
                        ' Saved for the next row's difference.
                        decTmpAmt = drCurGoods("JStockAmt")
                    ElseIf drCurGoods.Item("JCurrentInQty") > 0 Then
                        ' A positive receipt merges into the last layer when that layer's quantity
                        ' is not above zero or its price equals the receipt price; otherwise it
                        ' starts a new layer at the end.
                        If iLastRow >= 0 Then
                            If oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty") <= 0 Or drCurGoods("JCurrentInPrice") = oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenPrice") Then
                                oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty") += drCurGoods("JCurrentInQty")
                                oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenAmt") += drCurGoods("JCurrentInAmt")
                                ' If the merge nets the layer to exactly zero, the receipt price
                                ' is kept instead of dividing by zero.
                                If oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty") = 0 Then
                                    oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenPrice") = drCurGoods("JCurrentInPrice")
                                Else
                                    oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenAmt") / oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty"), iPriceBitID)
                                End If
                            Else
                                drTmp1 = oOpenPriceQueueDataTable.NewRow ''新增行
                                drTmp1("JOpenQty") = drCurGoods.Item("JCurrentInQty")
                                drTmp1("JOpenPrice") = drCurGoods.Item("JCurrentInPrice")
                                drTmp1("JOpenAmt") = drCurGoods.Item("JCurrentInAmt")
                                oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                                iLastRow += 1
                            End If
                        Else
                            ' Empty queue: the receipt becomes the first layer.
                            drTmp1 = oOpenPriceQueueDataTable.NewRow ''新增行
                            drTmp1("JOpenQty") = drCurGoods.Item("JCurrentInQty")
                            drTmp1("JOpenPrice") = drCurGoods.Item("JCurrentInPrice")
                            drTmp1("JOpenAmt") = drCurGoods.Item("JCurrentInAmt")
                            oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                            iLastRow += 1
                        End If

                        drCurGoods("JStockQty") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty") '转金额
                        drCurGoods("JStockAmt") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                        If Not drCurGoods("JStockQty") = 0 Then
                            drCurGoods("JStockPrice") = Math.Round(drCurGoods("JStockAmt") / drCurGoods("JStockQty"), iPriceBitID)
                        End If
                        ' In this branch JCurrentInAmt keeps the bill's amount; only the stock
                        ' columns and decTmpAmt change.
                        decTmpAmt = drCurGoods("JStockAmt")
                    End If

                    ' Relabelling happens after costing, so it changes only the type stored on the
                    ' returned row; the outer Select is not re-evaluated for this row.
                    Select Case CInt(drCurGoods.Item("JBillType"))                              '报损单是内部平衡
                        Case 1107
                            drCurGoods.Item("JBillType") = 1205
                        Case 1110
                            drCurGoods.Item("JBillType") = 1210
                    End Select
                ' Issue-side bills are driven by JCurrentOutQty: a positive value consumes front
                ' layers like a negative receipt, and a negative value returns goods onto the last
                ' layer.
                Case 1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1207, 1210, 1211 '生产入库,领料,返料,耗用,拆卸,调价,价格类调整, 委外收货，委外退货，调整
                    '如果走材料一步法,拆卸,调价要放在"材料挂帐"来计算
                    '算法同领料,不再分开
                    If drCurGoods.Item("JCurrentOutQty") > 0 Then
                        ' decTmpQty here is the positive quantity still to issue.
                        decTmpQty = drCurGoods.Item("JCurrentOutQty")
                        Do While decTmpQty > 0
                            iCurTmp = iLastRow
                            Select Case iCurTmp
                                Case Is > 0

                                    ' The front layer is removed when the remaining issue covers
                                    ' it; otherwise it is reduced and re-priced at its own price.
                                    If decTmpQty >= oOpenPriceQueueDataTable.Rows(0)("JOpenQty") Then  '仅剩余此行
                                        decTmpQty = decTmpQty - oOpenPriceQueueDataTable.Rows(0)("JOpenQty")
                                        oOpenPriceQueueDataTable.Rows.RemoveAt(0)
                                        iLastRow -= 1
                                    Else
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenQty") -= decTmpQty
                                        '器战,金额未按计算公式计算所致 
                                        '警告,未加入审计
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") = Math.Round(oOpenPriceQueueDataTable.Rows(0)("JOpenQty") * oOpenPriceQueueDataTable.Rows(0)("JOpenPrice"), iAmtBit)
                                        decTmpQty = 0
                                    End If
                                ' The single remaining layer takes the rest of the issue and may
                                ' go negative. Example: layer 10 at 5 (50) issuing 4 leaves 6 and
                                ' 30.
                                Case 0
                                    oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") -= decTmpQty * oOpenPriceQueueDataTable.Rows(0)("JOpenPrice")
                                    If oOpenPriceQueueDataTable.Rows(0)("JOpenQty") = 0 Then
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenQty") -= decTmpQty
                                    Else
                                        oOpenPriceQueueDataTable.Rows(0)("JOpenQty") -= decTmpQty
                                    End If
                                    decTmpQty = 0
                                ' Issuing from an empty queue records a negative layer at the
                                ' row's out price and negated out amount.
                                Case Is < 0
                                    drTmp1 = oOpenPriceQueueDataTable.NewRow ''新增行
                                    drTmp1("JOpenQty") = -decTmpQty
                                    drTmp1("JOpenPrice") = drCurGoods.Item("JCurrentOutPrice")
                                    drTmp1("JOpenAmt") = -drCurGoods.Item("JCurrentOutAmt")
                                    oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                                    iLastRow += 1
                                    decTmpQty = 0
                            End Select
                        Loop

                        drCurGoods("JStockQty") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty") '转金额
                        drCurGoods("JStockAmt") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                        If Not drCurGoods("JStockQty") = 0 Then
                            drCurGoods("JStockPrice") = Math.Round(drCurGoods("JStockAmt") / drCurGoods("JStockQty"), iPriceBitID)
                        End If
                        ''decTmpAmt转换金额
                        drCurGoods("JCurrentOutAmt") = decTmpAmt - drCurGoods("JStockAmt")
                        ' The out amount assigned above is the drop in stock amount since the
                        ' previous row; continuing the example, 50 - 30 gives 20 and a price of 5.
                        If Not drCurGoods.Item("JCurrentOutQty") = 0 Then
                            drCurGoods.Item("JCurrentOutPrice") = Math.Round(drCurGoods.Item("JCurrentOutAmt") / drCurGoods.Item("JCurrentOutQty"), iPriceBitID)
                        End If
                        ' Carried to the next row.
                        decTmpAmt = drCurGoods("JStockAmt")
                    ElseIf drCurGoods.Item("JCurrentOutQty") < 0 Then
                        If iLastRow >= 0 Then
                            ' Exit For makes this loop run once, taking the last layer's price;
                            ' the returned quantity is valued at that price, giving a negative
                            ' amount.
                            For i = iLastRow To 0 Step -1
                                drCurGoods.Item("JCurrentOutPrice") = oOpenPriceQueueDataTable.Rows(i)("JOpenPrice") '将第一个新行改放后面.得调入价
                                drCurGoods("JCurrentOutAmt") = drCurGoods("JCurrentOutPrice") * drCurGoods("JCurrentOutQty")
                                Exit For
                            Next
                            ' In the merge, subtracting the negative quantity and amount adds the
                            ' returned goods back onto the last layer.
                            If oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty") <= 0 Or drCurGoods("JCurrentOutPrice") = oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenPrice") Then

                                oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty") -= drCurGoods("JCurrentOutQty")
                                oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenAmt") -= drCurGoods("JCurrentOutAmt")
                                ' A merge netting to zero quantity keeps the row's out price
                                ' instead of dividing.
                                If oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty") = 0 Then '计算单位成本,可能为负，怎么办
                                    oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenPrice") = drCurGoods("JCurrentOutPrice")
                                Else
                                    oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenAmt") / oOpenPriceQueueDataTable.Rows(iLastRow)("JOpenQty"), iPriceBitID)
                                End If
                                '有新价格加新行
                            ElseIf drCurGoods.Item("JBillType") = 1207 AndAlso drCurGoods.Item("JCurrentOutPrice") = 0 Then
                                '材料未挂帐
                            Else
                                drTmp1 = oOpenPriceQueueDataTable.NewRow ''新增行
                                drTmp1("JOpenQty") = -drCurGoods("JCurrentOutQty") '器战
                                drTmp1("JOpenPrice") = drCurGoods.Item("JCurrentOutPrice")
                                drTmp1("JOpenAmt") = -drCurGoods("JCurrentOutAmt")
                                oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                                iLastRow += 1
                            End If
                        Else
                            ' Empty queue: the return becomes a positive layer at the bill's own
                            ' out price and amount, since no layer price is available.
                            drTmp1 = oOpenPriceQueueDataTable.NewRow ''新增行
                            drTmp1("JOpenQty") = -drCurGoods("JCurrentOutQty") '器战
                            drTmp1("JOpenPrice") = drCurGoods.Item("JCurrentOutPrice")
                            drTmp1("JOpenAmt") = -drCurGoods("JCurrentOutAmt")
                            oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                            iLastRow += 1
                        End If

                        drCurGoods("JStockQty") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty") '转金额
                        drCurGoods("JStockAmt") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                        If Not drCurGoods("JStockQty") = 0 Then
                            drCurGoods("JStockPrice") = Math.Round(drCurGoods("JStockAmt") / drCurGoods("JStockQty"), iPriceBitID)
                        End If

                        ' JCurrentOutAmt is not re-derived from the stock difference in this
                        ' branch.
                        decTmpAmt = drCurGoods("JStockAmt")
                    End If

                    iCurTmp = drCurGoods.Item("JBillType")
                    ' 1211 is relabelled to 1110 only after costing.
                    If iCurTmp = 1211 Then
                        drCurGoods.Item("JBillType") = 1110
                    End If
                ' These bills add cost without quantity: JCurrentInQty gives how many layer units
                ' the amount spreads over and JCurrentInPrice is the per-unit increase.
                Case 1401, 1404
                    decTmpQty = drCurGoods.Item("JCurrentInQty")   ''此处待考虑
                    ' decTmpAmt is reused here as the amount still to distribute; it is restored
                    ' to the stock amount at the end of this case.
                    decTmpAmt = drCurGoods.Item("JCurrentInAmt")

                    '市场模式下,发生的暂估收货单(已收货/退货)成本可能随时变动，零售预挂单是销售费用，直销预挂单是库存(未发货)
                    'marketgoods 中已计价成本
                    '市场出库 已发货 ，直销出库 已收款并发货，零售 发生时即出库 ，调拨与仓库无关 
                    If iLastRow >= 0 Then
                        ' If the front layer has no positive quantity, the whole amount is added
                        ' to it and nothing is spread further.
                        If oOpenPriceQueueDataTable.Rows(0)("JOpenQty") <= 0 Then  '器战
                            oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") += decTmpAmt  '加入前面 
                            If oOpenPriceQueueDataTable.Rows(0)("JOpenQty") = 0 Then  '器战
                                oOpenPriceQueueDataTable.Rows(0)("JOpenPrice") = 0
                            Else
                                oOpenPriceQueueDataTable.Rows(0)("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(0)("JOpenAmt") / oOpenPriceQueueDataTable.Rows(0)("JOpenQty"), iPriceBitID)  '不应为负数
                            End If
                            decTmpQty = 0  '金额已完结
                            decTmpAmt = 0
                        Else
                            Dim iTmp As Integer = 0

                            For i = iTmp To iLastRow
                                ' When the remaining quantity is smaller than the layer, the layer
                                ' is split: a new row for the adjusted part, at layer price plus
                                ' increment, goes in front, and the rest absorbs the remaining
                                ' amount so the pair grows by exactly decTmpAmt. Example: layer 10
                                ' at 5 (50), 4 units, amount 8, increment 2: new row 4 at 7 (28),
                                ' layer 6 and 50 + 8 - 28 = 30.
                                If decTmpQty < oOpenPriceQueueDataTable.Rows(i)("JOpenQty") Then   '拆分
                                    drTmp1 = oOpenPriceQueueDataTable.NewRow  '新增行
                                    drTmp1("JOpenQty") = decTmpQty
                                    drTmp1("JOpenPrice") = oOpenPriceQueueDataTable.Rows(i)("JOpenPrice") + drCurGoods("JCurrentInPrice")
                                    drTmp1("JOpenAmt") = drTmp1("JOpenQty") * drTmp1("JOpenPrice")
                                    oOpenPriceQueueDataTable.Rows(i)("JOpenQty") -= decTmpQty
                                    oOpenPriceQueueDataTable.Rows(i)("JOpenAmt") = oOpenPriceQueueDataTable.Rows(i)("JOpenAmt") + decTmpAmt - drTmp1("JOpenAmt")
                                    ' Inserting at i keeps the adjusted part ahead of the rest of
                                    ' the layer in consumption order.
                                    oOpenPriceQueueDataTable.Rows.InsertAt(drTmp1, i)
                                    iLastRow += 1
                                    decTmpQty = 0  '金额已完结
                                    decTmpAmt = 0
                                    Exit For
                                Else
                                    ' A fully covered layer gets the increment on its price and
                                    ' its rounded share of the amount, and both remainders shrink
                                    ' accordingly; if the quantity remainder reaches exactly zero,
                                    ' the next positive layer takes the split path with zero
                                    ' quantity and whatever amount is left.
                                    oOpenPriceQueueDataTable.Rows(i)("JOpenPrice") += drCurGoods("JCurrentInPrice")
                                    oOpenPriceQueueDataTable.Rows(i)("JOpenAmt") = oOpenPriceQueueDataTable.Rows(i)("JOpenAmt") + Math.Round(oOpenPriceQueueDataTable.Rows(i)("JOpenQty") * drCurGoods("JCurrentInPrice"), iAmtBit)
                                    decTmpQty -= oOpenPriceQueueDataTable.Rows(i)("JOpenQty")
                                    decTmpAmt -= Math.Round(oOpenPriceQueueDataTable.Rows(i)("JOpenQty") * drCurGoods("JCurrentInPrice"), iAmtBit)
                                End If
                            Next
                        End If
                    Else    ''空,应创建新行
                    End If
                    ' Quantity left after all layers, or a positive quantity on an empty queue,
                    ' leaves the remaining amount as a zero-quantity layer at the end.
                    If decTmpQty > 0 Then   '有剩余，建立新行
                        drTmp1 = oOpenPriceQueueDataTable.NewRow
                        drTmp1("JOpenQty") = 0
                        drTmp1("JOpenPrice") = 0
                        drTmp1("JOpenAmt") = decTmpAmt
                        oOpenPriceQueueDataTable.Rows.Add(drTmp1)
                        iLastRow += 1

                        decTmpQty = 0
                        decTmpAmt = 0
                    End If
                    ' Zeroing the quantity keeps adjustments out of the receipt-quantity totals
                    ' while their JCurrentInAmt still counts.
                    drCurGoods("JCurrentInQty") = 0 '屏蔽此问题
                    drCurGoods("JStockQty") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty") '转金额
                    drCurGoods("JStockAmt") = oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                    If Not drCurGoods("JStockQty") = 0 Then
                        drCurGoods("JStockPrice") = Math.Round(drCurGoods("JStockAmt") / drCurGoods("JStockQty"), iPriceBitID)
                    End If
                    ' Resets decTmpAmt to the stock amount for the next row.
                    decTmpAmt = drCurGoods("JStockAmt")
            End Select
        Next
        Dim j As Integer = 0
        ' Layers are renumbered from 1 in their final order, since removals and inserts above
        ' leave JQueueID stale or unset.
        For Each drTmp2 In oOpenPriceQueueDataTable.Rows
            j += 1
            drTmp2("JQueueID") = j
        Next
        Select Case iReturnID
            Case 0  '总账
                ' Mode 0: the total row sums in and out columns over the movement rows before the
                ' opening row is inserted, so the opening balance is not counted.
                drTmp1 = oCurGoodsQueueDataTable.NewRow
                drTmp1("JSummary") = "合　计"
                drTmp1("JCurrentInQty") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentInQty")
                drTmp1("JCurrentInAmt") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentInAmt")
                drTmp1("JCurrentOutQty") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentOutQty")
                drTmp1("JCurrentOutAmt") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentOutAmt")
                oCurGoodsQueueDataTable.Rows.Add(drTmp1)

                ' The opening row goes to the top and holds only stock columns, from the totals
                ' captured before the loop.
                drTmp1 = oCurGoodsQueueDataTable.NewRow
                drTmp1("JSummary") = "期初余额"
                drTmp1("JStockQty") = decOpenQty
                drTmp1("JStockAmt") = decOpenAmt
                oCurGoodsQueueDataTable.Rows.InsertAt(drTmp1, 0)

                ' The owning DataSet is returned, not the table itself.
                Return oCurGoodsQueueDataTable.DataSet
            Case 1  '流水
                ' Mode 1: the summary row is created from the table but never added to it.
                drTmp1 = oCurGoodsQueueDataTable.NewRow
                drTmp1("JCurrentInQty") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentInQty")
                drTmp1("JCurrentInAmt") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentInAmt")
                drTmp1("JCurrentOutQty") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentOutQty")
                drTmp1("JCurrentOutAmt") = oSysRowColumn.PSingleColumnSum(oCurGoodsQueueDataTable, "JCurrentOutAmt")
                ' Average prices default to 0 when the summed quantity is zero.
                If drTmp1("JCurrentInQty") = 0 Then
                    drTmp1("JCurrentInPrice") = 0
                Else
                    drTmp1("JCurrentInPrice") = Math.Round(drTmp1("JCurrentInAmt") / drTmp1("JCurrentInQty"), iPriceBitID)
                End If
                If drTmp1("JCurrentOutQty") = 0 Then
                    drTmp1("JCurrentOutPrice") = 0
                Else
                    drTmp1("JCurrentOutPrice") = Math.Round(drTmp1("JCurrentOutAmt") / drTmp1("JCurrentOutQty"), iPriceBitID)
                End If

                Return drTmp1 '......需变化为网格(期初)
            Case Else
                ' Any other mode returns Nothing after the queue and movement rows have already
                ' been updated.
                Return Nothing
        End Select


    End Function

#End Region

End Class
