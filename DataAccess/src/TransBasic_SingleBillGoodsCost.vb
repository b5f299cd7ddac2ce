' Works out the cost of one goods row of a bill. It collects that goods and stock's in/out queue
' rows from the first day of the bill's month up to the bill's date. It also collects the month's
' opening balances. Both tables then go to PCurSaleBillGoodsCost, whose result is returned.
' bWithOpen picks the query path for every read: PRunSelectCmd or PRunProc with iDALPara when
' true, PSelectWithTrans when false.
Imports SystemShare

Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

#Region "TransBasic成本运算函数"

#Region "一.PSingleBillGoodsCost单据商品数量金额计算函数"

    '函数PSingleBillGoodsCost处理单据商品数量金额 计算 行的推算。 oBillGoodsRow是行 bWithOpen是否在事务中的运算 iDALPara运算需要的参数
    Protected Function PSingleBillGoodsCost(ByVal oBillGoodsRow As DataRow, ByVal bWithOpen As Boolean, ByVal iDALPara() As Int32) As Decimal
        Dim iDay As Int32
        '推算的iGoodsID、iStockID、iYear、iMonth，
        '       sRunFirstDate为推算的开始时间,和临时变量
        Dim iGoodsID As Int32, iStockID As Int32, iMonth As Int32 = 0, iYear As Int32 = 0, iGridID As Int32 = 0
        Dim sRunFirstDate As String = "", sWhere As String, sCheckDate As String = ""
        '       sFields为返回的队列行要查到字段名，sTable为表名,sWhere为条件,sSelect为查询语句，sCmd为执行语句.
        '       sKeyValue为返回的标识值
        Dim sFields As String, sTable As String, sWhere1 As String, sSelect As String, sCmd As String, sKeyValue As String, sCheck As String = ""
        Dim iBillType As Int32 = Convert.ToInt32(oBillGoodsRow("JBillType")), BillGoodsDS As DataSet, _
             GoodsIOQueueDS As DataSet, GatherDS As DataSet
        Dim dtBillGoodsTable As DataTable, dtIQTable As DataTable  '单据数量金额单据表，  队列表
        ' For 1103 the date and stock come from the 1203 bill whose JID equals this row's JUseID
        ' and that has a grid line for the same goods. If no such bill is found, year, month and
        ' stock stay 0 and both dates stay empty, yet the queries below still run with those
        ' values.
        If iBillType = 1103 Then
            sSelect = "select TStockIOBill.JBillDate,TStockIOBill.JStockID,TStockIOGrid.JGoodsID" _
                      & " from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" _
                      & " where TStockIOBill.JID = " & oBillGoodsRow("JUseID").ToString() _
                      & " and TStockIOBill.JBillType = 1203 and TStockIOGrid.JGoodsID = " & oBillGoodsRow("JGoodsID").ToString() _
                      & " and TStockIOBill.JUseID>=0"
            If bWithOpen Then
                BillGoodsDS = PRunSelectCmd(sSelect, iDALPara, False)
            Else
                BillGoodsDS = PSelectWithTrans(sSelect)
            End If
            If BillGoodsDS.Tables(0).Rows.Count > 0 Then
                iYear = CDate(BillGoodsDS.Tables(0).Rows(0)("JBillDate")).Year
                iMonth = CDate(BillGoodsDS.Tables(0).Rows(0)("JBillDate")).Month
                iDay = CDate(BillGoodsDS.Tables(0).Rows(0)("JBillDate")).Day
                ' The date window starts on the first day of the bill's month. For example, a bill
                ' dated on the 17th reads queue rows from the 1st through the 17th of that month.
                sRunFirstDate = oSysRowColumn.PFirstDateInMonth(iYear, iMonth, "")
                sCheckDate = CStr(BillGoodsDS.Tables(0).Rows(0)("JBillDate"))
                iStockID = CInt(BillGoodsDS.Tables(0).Rows(0)("JStockID"))
            End If
        Else
            iYear = CDate(oBillGoodsRow("JBillDate")).Year
            iMonth = CDate(oBillGoodsRow("JBillDate")).Month
            iDay = CDate(oBillGoodsRow("JBillDate")).Day
            sRunFirstDate = oSysRowColumn.PFirstDateInMonth(iYear, iMonth, "")
            sCheckDate = CStr(oBillGoodsRow("JBillDate"))
            ' For 1107 the second stock is the one whose queue and balances are read.
            If oBillGoodsRow("JBillType") = 1107 Then
                iStockID = CInt(oBillGoodsRow("JSecondStockID"))
            Else
                iStockID = CInt(oBillGoodsRow("JStockID"))
            End If
        End If
        ' The goods ID always comes from the row itself, even for 1103, which matches the goods
        ' filter on the linked bill's grid.
        iGoodsID = oBillGoodsRow("JGoodsID")

        '1建立一个查询/更新的SQL语句：
        sTable = "CGoodsIOQueue"
        ' Prices are rounded in SQL to iPriceBitID decimal places before the cost routine sees
        ' them.
        sFields = " JID,JBillType,JBillDate,JGridID,JUseID,JStockID,JSecondStockID,JGoodsID,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," & iPriceBitID.ToString & "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," & iPriceBitID.ToString & "),JCurrentOutAmt "
        sWhere = " where (JBillDate >= '" & sRunFirstDate & "' and JBillDate < ='" & sCheckDate & "') and JStockID = " & iStockID.ToString & " and JGoodsID = " & iGoodsID.ToString
        ' The where clause is passed as a string literal to the CGoodsIOQueue procedure. Its
        ' single quotes are doubled so that the date quotes do not close that literal early.
        If bWithOpen Then
            GoodsIOQueueDS = PRunProc(sTable, sFields, Replace(sWhere, "'", "''"), iDALPara, False)
        Else
            sCmd = "exec " & sTable & " @sFields='" & sFields & "',@sCon='" & Replace(sWhere, "'", "''") & "'"
            GoodsIOQueueDS = PSelectWithTrans(sCmd)
        End If
        '2建立一个查询历史结存的SQL语句
        sTable = " VStockQueueAccGather "
        sFields = " JOpenPrice,JOpenQty,JOpenAmt,JQueueID "
        ' Opening balances are keyed by year and month, not by date. Ordering by JQueueID hands
        ' them over in queue order.
        sWhere = " where JYear = " & iYear.ToString & " and JMonth = " & iMonth.ToString & " and JStockID = " & iStockID.ToString & " and JGoodsID = " & iGoodsID.ToString
        If bWithOpen Then
            sSelect = " Select " & sFields & " from " & sTable & sWhere & " order by JQueueID "
            GatherDS = PRunSelectCmd(sSelect, iDALPara, False)
        Else
            sSelect = "select " & sFields & " from " & sTable & sWhere & " order by JQueueID"
            GatherDS = PSelectWithTrans(sSelect)
        End If
        '选择单据类型，推算指定历史成本
        Select Case Convert.ToInt32(oBillGoodsRow("JBillType"))
            Case 1103
                PSingleBillGoodsCost = PCurSaleBillGoodsCost(1203, CInt(oBillGoodsRow("JUseID")), 0, GoodsIOQueueDS.Tables(0), GatherDS.Tables(0), bWithOpen, iDALPara)
            Case 1107
                PSingleBillGoodsCost = PCurSaleBillGoodsCost(1205, CInt(oBillGoodsRow("JID")), CInt(oBillGoodsRow("JGridID")), GoodsIOQueueDS.Tables(0), GatherDS.Tables(0), bWithOpen, iDALPara)
            Case Else
                PSingleBillGoodsCost = PCurSaleBillGoodsCost(CInt(oBillGoodsRow("JBillType")), CInt(oBillGoodsRow("JID")), CInt(oBillGoodsRow("JGridID")), GoodsIOQueueDS.Tables(0), GatherDS.Tables(0), bWithOpen, iDALPara)
        End Select
    End Function

#End Region

#End Region

End Class
