' Replays a product's stock movements in order against a first-in-first-out cost queue and returns
' the cost that one chosen outbound line takes out of stock. PCurSaleBillGoodsCost receives the
' movement rows and the queue by reference and edits both in place. Each queue row holds JOpenQty,
' JOpenPrice and JOpenAmt. Inbound rows add to the back of the queue, outbound rows consume from
' the front, and adjustment rows 1401/1404 spread an amount over the queue. The queue's JOpenAmt
' total is kept after each row, and when the outbound row matching iBillType, iBillJID and iGridID
' is processed, the drop in that total is returned; if none matches, 0 is returned.
Imports SystemShare
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

#Region "计算当前出入库成本"


    ''' <summary>
    ''' 计算当前单据出入库成本-返回一个值：取得的金额-处理单据上商品的金额 
    ''' </summary>
    ''' <param name="iBillType">单据类型</param>
    ''' <param name="iBillJID">进销存单据主表序号</param>
    ''' <param name="iGridID">表体序号</param>
    ''' <param name="oCurGoodsQueueDataTable">当前处理商品队列</param>
    ''' <param name="oOpenPriceQueueDataTable">期初数量单价队列</param>
    ''' <param name="bWithOpen">是否包含期初数量单价</param>
    ''' <param name="iDALPara">数据层参数</param>
    ''' <returns></returns>
    Public Function PCurSaleBillGoodsCost(ByVal iBillType As Integer, ByVal iBillJID As Integer, _
        ByVal iGridID As Integer, ByRef oCurGoodsQueueDataTable As DataTable, _
        ByRef oOpenPriceQueueDataTable As DataTable, ByVal bWithOpen As Boolean, ByVal iDALPara() As Integer) As Decimal
        Dim curUseBeforeID As Integer
        Dim curUseBeforePrice As Decimal
        ' Queue JOpenAmt total before the current movement row; the result is this value minus the
        ' total after the target row.
        Dim curUseBeforeAmt As Decimal
        ' Quantity and amount of a 1401/1404 adjustment still waiting to be spread over queue
        ' rows.
        Dim curInQty As Decimal, curInAmt As Decimal
        ' Quantity still to be taken from the queue (or, for a negative inbound row, removed with
        ' the sign reversed); each loop runs until it reaches zero.
        Dim curOutQty As Decimal, curOutAmt As Decimal
        ' Index of the queue's last row, kept in step with every RemoveAt, Add and InsertAt: -1
        ' means the queue is empty and 0 means exactly one row, cases the loops handle differently
        ' from several rows.
        Dim lEndRow As Integer

        Dim oAppendRow As DataRow
        ' Stays 0 unless a target outbound row is reached.
        Dim curSaleGoodsCost As Decimal

        Dim i As Integer
        Dim lRow As Integer

        Dim curOpenQtyUseAmt As Decimal, curOpenQtyBalance As Decimal, curOpenAmtBalance As Decimal
        lEndRow = oOpenPriceQueueDataTable.Rows.Count - 1
        '计算出期初数量价合计金额
        curOpenQtyUseAmt = Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenQty")
        curOpenAmtBalance = Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
        ' Starting baseline is the JOpenAmt sum of the queue as passed in.
        curUseBeforeAmt = curOpenAmtBalance

        ' Rows are taken in table order, so the caller must supply movements in the order stock
        ' should flow; price and amount columns of these rows may be rewritten here.
        For Each orow As DataRow In oCurGoodsQueueDataTable.Rows
            Select Case CInt(orow.Item("JBillType"))
                ' Inbound bill types: the queue grows at the back, or shrinks at the front for
                ' negative quantities; these rows never end the loop.
                Case 1102, 1104, 1108, 1101, 1299, 1106, 1103, 1107, 1110, 1111  '出入库为入库类单据
                    ' VB And binds tighter than Or, so this means (type 1103 with JUseID above
                    ' zero) or type 1107; for these the inbound amount is recomputed by
                    ' PSingleBillGoodsCost before queueing.
                    If orow.Item("JBillType") = 1103 And orow.Item("JUseID") > 0 Or orow.Item("JBillType") = 1107 Then
                        '入库成本调整类
                        orow.Item("JCurrentInAmt") = _
                            Me.PSingleBillGoodsCost(orow, bWithOpen, iDALPara)
                        ' A zero quantity keeps the existing price, avoiding a division by zero.
                        If orow.Item("JCurrentInQty") <> 0 Then
                            ' Unit price is the recomputed amount over quantity, rounded to
                            ' iPriceBitID decimal places.
                            orow.Item("JCurrentInPrice") = Math.Round(orow.Item("JCurrentInAmt") / orow.Item("JCurrentInQty"), iPriceBitID)
                        End If
                    End If
                    ' A negative inbound quantity removes stock from the front of the queue much
                    ' like an outbound row.
                    If orow.Item("JCurrentInQty") < 0 Then '数量有可能为负数，如：进价调整-只有金额，没有数量
                        curOutQty = orow.Item("JCurrentInQty")
                        Do While curOutQty < 0
                            Select Case lEndRow
                                ' With two or more rows, a front row fully covered by the removal
                                ' is dropped; otherwise its quantity is reduced and its amount
                                ' rebuilt as quantity times price rounded to iAmtBit places.
                                Case Is > 0
                                    If -curOutQty >= oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") Then
                                        curOutQty = curOutQty + oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty")
                                        oOpenPriceQueueDataTable.Rows.RemoveAt(0)
                                        lEndRow = lEndRow - 1
                                    Else '数量不够冲收本笔，退出继续下一笔
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") + curOutQty
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") = Math.Round(oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") * oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice"), iAmtBit) '当前结存金额
                                        curOutQty = 0
                                    End If
                                ' The single remaining row absorbs whatever is left, even below
                                ' zero; its amount changes at its own price without rounding.
                                Case 0
                                    oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") + curOutQty * oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice")
                                    ' A row at zero quantity goes negative by exactly curOutQty,
                                    ' so its new price is its amount over curOutQty.
                                    If oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = 0 Then
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") + curOutQty
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") / curOutQty, iPriceBitID)
                                    Else
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") + curOutQty
                                    End If
                                    curOutQty = 0
                                ' Empty queue: a negative-quantity row is opened carrying this
                                ' movement's price and amount.
                                Case Is < 0
                                    oAppendRow = oOpenPriceQueueDataTable.NewRow() '增加一行
                                    oAppendRow.Item("JOpenQty") = curOutQty
                                    oAppendRow.Item("JOpenPrice") = orow.Item("JCurrentInPrice")
                                    oAppendRow.Item("JOpenAmt") = orow.Item("JCurrentInAmt")
                                    oOpenPriceQueueDataTable.Rows.Add(oAppendRow) '增加新行
                                    lEndRow = lEndRow + 1
                                    curOutQty = 0
                            End Select
                        Loop
                    ElseIf orow.Item("JCurrentInQty") > 0 Then '数量大于0
                        ' Merge into the last row when it holds no stock or has the same price,
                        ' e.g. last row -3 at 5 (amount -15) plus 10 at 6 (amount 60) gives 7
                        ' units, amount 45, price 45/7 rounded to iPriceBitID places; otherwise a
                        ' new row is appended.
                        If lEndRow >= 0 AndAlso (oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") <= 0 Or _
                        orow.Item("JCurrentInPrice") = oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenPrice")) Then
                            '队列最后行的数量、单价与当前处理数量、单价相同则调整数量、金额，再判断对金额列处理原则
                            oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") + orow.Item("JCurrentInQty") '加本笔数量
                            oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenAmt") + orow.Item("JCurrentInAmt")
                            ' When quantities cancel to zero, amount over quantity has no meaning,
                            ' so the incoming price is kept.
                            If oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") = 0 Then  '对金额列处理原则:金额列如果与数量同时为零
                                oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenPrice") = orow.Item("JCurrentInPrice")
                            Else
                                oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenAmt") / oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty"), iPriceBitID)
                            End If
                        Else '队列行的数量或单价不相等,则增加一行至队列中
                            oAppendRow = oOpenPriceQueueDataTable.NewRow() '增加一行
                            oAppendRow.Item("JOpenQty") = orow.Item("JCurrentInQty")
                            oAppendRow.Item("JOpenPrice") = orow.Item("JCurrentInPrice")
                            oAppendRow.Item("JOpenAmt") = orow.Item("JCurrentInAmt")
                            oOpenPriceQueueDataTable.Rows.Add(oAppendRow) '增加新行
                            lEndRow = lEndRow + 1
                        End If
                    End If

                    ' Refresh the baseline so a later target row measures only its own effect.
                    curUseBeforeAmt = Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt") '当前结存金额
                ' Outbound bill types, including returns with negative quantity; only these rows
                ' can be the target that ends the loop.
                Case 1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1207, 1210, 1211 '出入库为出库类单据
                    If orow.Item("JCurrentOutQty") > 0 Then
                        curOutQty = orow.Item("JCurrentOutQty")
                        ' FIFO consumption, e.g. queue 10 at 5 (50) and 20 at 6 (120), out 15: the
                        ' first row is removed leaving 5, then with one row left the amount drops
                        ' by 5*6 to 90 and quantity to 15; the total goes from 170 to 90, a cost
                        ' of 80.
                        Do While curOutQty > 0
                            Select Case lEndRow
                                Case Is > 0
                                    If curOutQty >= oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") Then
                                        curOutQty = curOutQty - oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty")
                                        oOpenPriceQueueDataTable.Rows.RemoveAt(0)
                                        lEndRow = lEndRow - 1
                                    Else '数量不够冲收本笔，退出继续下一笔
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") - curOutQty
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") = Math.Round(oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") * oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice"), iAmtBit) '当前结存金额
                                        curOutQty = 0
                                    End If
                                ' The last row is never removed here; selling beyond stock drives
                                ' its quantity and amount negative at its own price.
                                Case 0
                                    oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") - curOutQty * oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice")
                                    If oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = 0 Then
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") - curOutQty
                                    Else
                                        oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") - curOutQty
                                    End If
                                    curOutQty = 0
                                ' Queue already empty: the oversold quantity becomes a
                                ' negative-quantity row priced at this row's out price, with the
                                ' out amount negated.
                                Case Is < 0
                                    oAppendRow = oOpenPriceQueueDataTable.NewRow() '增加一行
                                    oAppendRow.Item("JOpenQty") = -curOutQty
                                    oAppendRow.Item("JOpenPrice") = orow.Item("JCurrentOutPrice")
                                    oAppendRow.Item("JOpenAmt") = -orow.Item("JCurrentOutAmt")
                                    oOpenPriceQueueDataTable.Rows.Add(oAppendRow) '增加新行
                                    lEndRow = lEndRow + 1
                                    curOutQty = 0
                            End Select
                        Loop
                    ElseIf orow.Item("JCurrentOutQty") < 0 Then '出库数量小于0时，跳转到队列末尾处理
                        ' A negative outbound quantity puts stock back at the back of the queue.
                        If lEndRow >= 0 Then
                            '取得队列末尾成本单价
                            For lRow = lEndRow To 0 Step -1
                                ' The loop exits on its first pass, so the out price is taken from
                                ' the last queue row and the out amount becomes that price times
                                ' the negative quantity.
                                orow.Item("JCurrentOutPrice") = oOpenPriceQueueDataTable.Rows(lRow).Item("JOpenPrice")
                                orow.Item("JCurrentOutAmt") = orow.Item("JCurrentOutPrice") * orow.Item("JCurrentOutQty")
                                Exit For
                            Next lRow
                            ' Subtracting the negative quantity and amount adds them to the last
                            ' row; the zero-quantity and price rules match those used for inbound
                            ' rows.
                            If oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") <= 0 Or _
                            orow.Item("JCurrentOutPrice") = oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenPrice") Then
                                '队列最后行的数量、单价与当前处理数量、单价相同则调整数量、金额，再判断对金额列处理原则
                                oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") - orow.Item("JCurrentOutQty") '减本笔数量
                                oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenAmt") - orow.Item("JCurrentOutAmt")
                                If oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty") = 0 Then  '对金额列处理原则:金额列如果与数量同时为零
                                    oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenPrice") = orow.Item("JCurrentOutPrice")
                                Else
                                    oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenAmt") / oOpenPriceQueueDataTable.Rows(lEndRow).Item("JOpenQty"), iPriceBitID)
                                End If
                            ElseIf orow.Item("JBillType") = 1207 Then '赠品有成本时才写入队列
                                ' For type 1207 a row at zero price is not appended to the queue.
                                If orow.Item("JCurrentOutPrice") <> 0 Then GoTo PointAddRow
                            Else
                                GoTo PointAddRow
                            End If
                        Else
' Reached with an empty queue or by GoTo; quantity and amount are negated so the returned stock
' enters as positive values.
PointAddRow:
                            '队列行的数量或单价不相等,则增加一行至队列中-按负成本处理
                            oAppendRow = oOpenPriceQueueDataTable.NewRow() '增加一行
                            oAppendRow.Item("JOpenQty") = -orow.Item("JCurrentOutQty")
                            oAppendRow.Item("JOpenPrice") = orow.Item("JCurrentOutPrice")
                            oAppendRow.Item("JOpenAmt") = -orow.Item("JCurrentOutAmt")
                            oOpenPriceQueueDataTable.Rows.Add(oAppendRow) '增加新行
                            lEndRow = lEndRow + 1
                        End If
                    End If
                    '判断列处理原则,列可按下述方式变化
                    If iBillType = 1203 And iGridID = 0 Then '判断当前单据处理是否完毕-为零时清除队列金额，用于计算销售成本用
                        ' For a 1203 target with iGridID 0, the first row of that bill ends the
                        ' run whatever its JGridID; otherwise bill type, JID and JGridID must all
                        ' match.
                        If iBillType = orow.Item("JBillType") And iBillJID = orow.Item("JID") Then
                            ' Cost of the target row is the total before it minus the total after
                            ' it, e.g. 170 - 90 = 80 in the example above.
                            curSaleGoodsCost = curUseBeforeAmt - Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                            ' Leaves the loop at once, so later movements do not touch the queue.
                            GoTo EndProcess
                        End If
                    ElseIf iBillType = orow.Item("JBillType") And iBillJID = orow.Item("JID") And iGridID = orow.Item("JGridID") Then
                        curSaleGoodsCost = curUseBeforeAmt - Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                        GoTo EndProcess
                    End If
                    ' Not the target: this row's effect becomes part of the baseline.
                    curUseBeforeAmt = Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
                ' Adjustment rows: curInAmt is spread over queue rows from the front,
                ' JCurrentInPrice being added to their unit price while curInQty counts the units
                ' still to be raised.
                Case 1401, 1404 '库存调整入库(仅有金额有数量)，处理方式同进的第二种进价调整单处理
                    curInQty = orow.Item("JCurrentInQty")
                    curInAmt = orow.Item("JCurrentInAmt")
                    If lEndRow >= 0 Then '有数量时均作成本调整至期初
                        ' If the front row has no positive stock, the whole amount goes to it and
                        ' its price is rebuilt from amount over quantity, or set to 0 at zero
                        ' quantity.
                        If oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") <= 0 Then '存货数量小于等于零时仅调整期初金额
                            oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") + curInAmt
                            If oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty") = 0 Then  '对金额列处理原则:金额列如果与数量同时为零
                                oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice") = 0
                            Else
                                oOpenPriceQueueDataTable.Rows(0).Item("JOpenPrice") = Math.Round(oOpenPriceQueueDataTable.Rows(0).Item("JOpenAmt") / oOpenPriceQueueDataTable.Rows(0).Item("JOpenQty"), iPriceBitID)
                            End If
                            curInQty = 0
                            curInAmt = 0
                        Else
                            ' The loop bound is read once at the start; the insert below is
                            ' followed by Exit For, so the shifted rows are not walked again.
                            For i = 0 To lEndRow
                                ' A row holding more units than remain is split, e.g. row 10 at 5
                                ' (50), adjustment 4 units at price 1 with amount 4: a new front
                                ' row 4 at 6 (24) is made and the old row keeps 6 units with
                                ' amount 50 + 4 - 24 = 30, so the total rises by exactly 4.
                                If curInQty < oOpenPriceQueueDataTable.Rows(i).Item("JOpenQty") Then   '第二步处理方式：取队列第一行，用现出入库调整数量及单价，结果直接写入期初数量单价
                                    '插入一行至第一行
                                    oAppendRow = oOpenPriceQueueDataTable.NewRow() '增加一行
                                    oAppendRow.Item("JOpenQty") = curInQty
                                    oAppendRow.Item("JOpenPrice") = oOpenPriceQueueDataTable.Rows(i).Item("JOpenPrice") + orow.Item("JCurrentInPrice")
                                    oAppendRow.Item("JOpenAmt") = oAppendRow.Item("JOpenQty") * oAppendRow.Item("JOpenPrice")
                                    oOpenPriceQueueDataTable.Rows(i).Item("JOpenQty") = oOpenPriceQueueDataTable.Rows(i).Item("JOpenQty") - curInQty
                                    oOpenPriceQueueDataTable.Rows(i).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(i).Item("JOpenAmt") + curInAmt - oAppendRow.Item("JOpenAmt")
                                    ' The raised part goes in before row i, so those units leave
                                    ' the queue first.
                                    oOpenPriceQueueDataTable.Rows.InsertAt(oAppendRow, i)
                                    lEndRow = lEndRow + 1
                                    curInQty = 0
                                    curInAmt = 0
                                    Exit For
                                Else '调高期初成本单价至本笔差额发生后超出第一行存量，进入下一行时的成本单价（未考虑某行为正其下一行为负的情况）
                                    ' Otherwise the whole row is raised by the per-unit price, and
                                    ' its share, rounded to iAmtBit places, is taken off the
                                    ' quantity and amount still to spread.
                                    oOpenPriceQueueDataTable.Rows(i).Item("JOpenPrice") = oOpenPriceQueueDataTable.Rows(i).Item("JOpenPrice") + orow.Item("JCurrentInPrice")
                                    '老一行的成本金额冲新行金额,老行的成本金额加本笔发生的成本金额
                                    oOpenPriceQueueDataTable.Rows(i).Item("JOpenAmt") = oOpenPriceQueueDataTable.Rows(i).Item("JOpenAmt") + Math.Round(oOpenPriceQueueDataTable.Rows(i).Item("JOpenQty") * orow.Item("JCurrentInPrice"), iAmtBit)
                                    '处理下一行时，上一行发生的金额冲上一行的数量得到的当前的新行数量
                                    curInQty = curInQty - oOpenPriceQueueDataTable.Rows(i).Item("JOpenQty")
                                    curInAmt = curInAmt - Math.Round(oOpenPriceQueueDataTable.Rows(i).Item("JOpenQty") * orow.Item("JCurrentInPrice"), iAmtBit)
                                End If
                            Next i
                        End If
                    Else
                        '直接增加一行至当前末行：期初数量单价，期初金额为当前出入库成本
                    End If
                    ' Units left uncovered, including all of them when the queue was empty, leave
                    ' a zero-quantity row that carries only the leftover amount, so the JOpenAmt
                    ' total still includes it.
                    If curInQty > 0 Then '没有和数量相同的成本，直接写入成本金额
                        oAppendRow = oOpenPriceQueueDataTable.NewRow() '增加一行
                        oAppendRow.Item("JOpenQty") = 0
                        oAppendRow.Item("JOpenPrice") = 0
                        oAppendRow.Item("JOpenAmt") = curInAmt
                        oOpenPriceQueueDataTable.Rows.Add(oAppendRow) '增加新行
                        lEndRow = lEndRow + 1
                        curInQty = 0
                        curInAmt = 0
                    End If
                    ' Baseline for the next movement row.
                    curUseBeforeAmt = Me.oSysRowColumn.PSingleColumnSum(oOpenPriceQueueDataTable, "JOpenAmt")
            End Select
        Next orow
' Reached by the GoTo from a target row or after all rows; curSaleGoodsCost stays 0 if no target
' matched.
EndProcess:
        Return curSaleGoodsCost
    End Function

#End Region
End Class
