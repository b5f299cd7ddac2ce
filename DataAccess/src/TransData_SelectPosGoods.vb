' Looks up goods for a point-of-sale line and returns them as a DataSet of grid rows, or Nothing
' when no usable row is found or an error occurs. PSelectPOSGoodsByVer39 first tries to match the
' scanned code as the tail of a stocked product code. For each match, or otherwise for the plain
' code, it calls PSelectPOSGoods, checks can-out stock under system parameter 41015, and fans the
' row out into one copy per supplier found in bills. PSelectPOSGoods copies a cached empty row
' structure, resolves the code, and applies department, stock and price rules while holding the
' class connection open. PGetPresentDS scales present quantities, and PGetiFaintly refreshes the
' iFaintly field that PSelectPOSGoods reads.
Imports System.Data.SqlClient
Imports SystemShare
Imports SystemShare.SystemLogic

Partial Public Class TransData
    Inherits TransBasic
    Implements ITransData


#Region "POS"

    ''' <summary>
    ''' Returns a merged DataSet of candidate rows, each carrying a supplier ID and name, or Nothing
    ''' when no row survives or an exception is raised. iRetID is written only on stock failures:
    ''' 60605 when no positive can-out row exists, 60608 when the can-out quantity is below dQty. It
    ''' is never reset, so in the product-code loop a code set by one skipped row remains even when
    ''' later rows succeed.
    ''' </summary>
    Public Function PSelectPOSGoodsByVer39(ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iStockID As Integer, _
                                  ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, _
                                  ByVal dPrice As Decimal, ByVal dQty As Decimal, _
                                  ByVal iUseDeptPrice As Integer, ByVal iUseClientPrice As Integer, _
                                  ByRef iRetID As Integer, ByVal oExistDS As DataSet, _
                                  ByVal iDALPara() As Integer, _
                                  Optional ByVal iGoodsID As Integer = 0, _
                                  Optional ByVal iMultiUnitID As Integer = 0, Optional ByRef iGiveOne As Integer = 0) As DataSet Implements SystemShare.ITransData.PSelectPOSGoodsByVer39

        ' Left as Nothing when iGoodsID is nonzero; the product-code query below is issued only
        ' for a zero goods ID.
        Dim dsBack As DataSet = Nothing

        ' Collects rows from every branch through DataSet.Merge; an empty result is turned into
        ' Nothing before returning.
        Dim dsRetStru As New DataSet

        Try
            If iGoodsID = 0 Then
                ' Matches sGoodsCode as a suffix of the product code (LIKE '%code'), limited to
                ' the given stock and to codes with a positive JProductCodeQty; doubling single
                ' quotes keeps the code inside the SQL literal. Example: scanning 1234 can match
                ' product codes A1234 and B1234, giving two rows that are each looked up and
                ' merged.
                dsBack = PRunSelectCmd("select JGoodsID,JGoodsCode,JGoodsName,JProductCode,JCurQty,JProductCodeQty from VProductCodeStock where JStockID = " & iStockID & " and JProductCodeQty > 0 and JProductCode like '%" & Replace(sGoodsCode, "'", "''") & "'", iDALPara, False)
            End If

            If PDSHasRows(dsBack) Then   '合格证
                Dim iUseAddZero As Integer
                ' A non-positive quantity sets iUseAddZero to 1, which skips the can-out check for
                ' every product-code row. Otherwise parameter 41015 decides; when that parameter
                ' row is absent, iUseAddZero keeps its default of 0 and the check runs.
                If dQty <= 0 Then
                    iUseAddZero = 1
                Else
                    Dim dsTmp As DataSet
                    dsTmp = PRunSelectCmd("select JPara from tsystempara where jid = 41015", iDALPara, False)
                    If PDSHasRows(dsTmp) Then
                        iUseAddZero = dsTmp.Tables(0).Rows(0)("JPara")
                    End If
                End If

                ' Each product-code row is handled on its own: a row that fails the stock check is
                ' skipped with Continue For, and the remaining rows are still looked up and
                ' merged.
                For Each oRow As DataRow In dsBack.Tables(0).Rows
                    Dim dsCanOut As DataSet

                    Dim sGoodsCodeQua As String
                    sGoodsCodeQua = oRow("JGoodsCode")

                    ' Goods whose JMainProductsMark is 10 or 11 bypass the can-out check. For
                    ' other goods, a missing positive can-out row gives 60605 and a can-out
                    ' quantity below dQty gives 60608. Example: JCanOutQty 3 with dQty 5 skips the
                    ' row with 60608.
                    If iUseAddZero = 0 Then
                        dsCanOut = PRunSelectCmd("select JID from TGoods where JMainProductsMark in (10,11) and JID  =  " & oRow("JGoodsID"), iDALPara, False)
                        If Not PDSHasRows(dsCanOut) Then
                            Dim ds As DataSet
                            ds = PRunSelectCmd("select JCanOutQty from VGoodsStockQty where JStockID = " & iStockID & " and JCanOutQty > 0 " & " and JID  = " & oRow("JGoodsID"), iDALPara, False)
                            If PDSHasRows(ds) Then
                                If ds.Tables(0).Rows(0)("JCanOutQty") < dQty Then
                                    iRetID = 60608
                                    Continue For
                                End If
                            Else
                                iRetID = 60605
                                Continue For
                            End If
                        End If
                    End If


                    Dim dsInfo As DataSet
                    ' Looks up by the goods code taken from the product-code row, not by the
                    ' scanned text. No goods ID, unit, stock or stock-check flag is passed, so
                    ' only PSelectPOSGoods's own code matching and pricing apply.
                    dsInfo = PSelectPOSGoods(sGoodsCodeQua, iDeptID, iMerCardID, iSupClientID, dPrice, dQty, iUseDeptPrice, iUseClientPrice, iDALPara)

                    If PDSHasRows(dsInfo) Then
                        ' The product code is written only into the first row of the returned
                        ' table; the column is added first when the grid structure lacks it.
                        If Not dsInfo.Tables(0).Columns.Contains("JProductCode") Then
                            dsInfo.Tables(0).Columns.Add("JProductCode", System.Type.GetType("System.String"))
                        End If

                        dsInfo.Tables(0).Rows(0).Item("JProductCode") = oRow("JProductCode")

                        If Not dsInfo.Tables(0).Columns.Contains("JSupClientID") Then
                            dsInfo.Tables(0).Columns.Add("JSupClientID", System.Type.GetType("System.Int32"))
                        End If
                        If Not dsInfo.Tables(0).Columns.Contains("JSupClientName") Then
                            dsInfo.Tables(0).Columns.Add("JSupClientName", System.Type.GetType("System.String"))
                        End If

                        Dim dsGoodsSupClient As DataSet
                        ' First choice of supplier: inbound bills of types 1101 or 1102 with
                        ' JUseID >= 0 that are linked through TProductCode to this goods and this
                        ' exact product code. Only the first returned supplier is copied onto the
                        ' row.
                        dsGoodsSupClient = PRunSelectCmd("select JSupClientID,JSupClientName from TStockIOBill  " & _
                                                         " Left outer join TSupClient on TSupClient.JID = TStockIOBill.JSupClientID" & _
                                                         " where TStockIOBill.JID in (select JBillID from TProductCode where  JGoodsID = " & oRow("JGoodsID") & " and JProductCode='" & Replace(oRow("JProductCode").ToString(), "'", "''") & "') and JBillType in (1101,1102) and JUseID >= 0", iDALPara, False)
                        If PDSHasRows(dsGoodsSupClient) Then
                            dsInfo.Tables(0).Rows(0).Item("JSupClientID") = dsGoodsSupClient.Tables(0).Rows(0).Item("JSupClientID")
                            dsInfo.Tables(0).Rows(0).Item("JSupClientName") = dsGoodsSupClient.Tables(0).Rows(0).Item("JSupClientName")
                        Else
                            ' Fallback when the product code has no linked bill: every distinct
                            ' supplier on bills of types 1101 or 1102 that contain this goods in
                            ' their grid.
                            dsGoodsSupClient = PRunSelectCmd("select JSupClientID,JSupClientName from TStockIOBill   " & _
                                                             " Left outer join TSupClient on TSupClient.JID = TStockIOBill.JSupClientID " & _
                                                             " where TStockIOBill.JID in (select JBillID from tstockiogrid where JGoodsID = " & oRow("JGoodsID") & " and JBillID in(select JID from TStockIOBill where JBillType in (1101,1102))) " & _
                                                             "and JBillType in (1101,1102) and JUseID >= 0 group by JSupClientID,JSupClientName", iDALPara, False)
                            If PDSHasRows(dsGoodsSupClient) Then
                                ' dsInfo is cleared and rebuilt from a copy. Each pass overwrites
                                ' the copy's first row with the next supplier and merges the copy
                                ' back, so dsInfo receives one merged copy per supplier.
                                ' DataSet.Merge appends rows unless a primary key matches an
                                ' existing row.
                                Dim dsTmp As DataSet = dsInfo.Copy
                                dsInfo.Tables(0).Clear()
                                For Each oClientRow As DataRow In dsGoodsSupClient.Tables(0).Rows
                                    dsTmp.Tables(0).Rows(0).Item("JSupClientID") = oClientRow.Item("JSupClientID")
                                    dsTmp.Tables(0).Rows(0).Item("JSupClientName") = oClientRow.Item("JSupClientName")

                                    dsInfo.Merge(dsTmp)
                                Next
                            Else
                                ' With no supplier found, the row gets supplier ID 0 and an empty
                                ' name rather than nulls.
                                dsInfo.Tables(0).Rows(0).Item("JSupClientID") = 0
                                dsInfo.Tables(0).Rows(0).Item("JSupClientName") = ""
                            End If
                        End If
                    End If

                    ' Rows from every product-code match accumulate into the result in loop order.
                    dsRetStru.Merge(dsInfo)
                Next
            Else
                Dim dsGoodsInfo As DataSet
                ' Plain lookup by the scanned code. iGoodsID and iMultiUnitID are passed as the
                ' replacement goods and unit, and iGiveOne comes back as 1 when PSelectPOSGoods
                ' applies a per-sale price.
                dsGoodsInfo = PSelectPOSGoods(sGoodsCode, iDeptID, iMerCardID, iSupClientID, dPrice, dQty, iUseDeptPrice, iUseClientPrice, iDALPara, iGoodsID, iMultiUnitID, iGiveOne)

                If Not dsGoodsInfo Is Nothing Then
                    If dsGoodsInfo.Tables.Count > 0 Then
                        ' Several candidate rows with no per-sale price go straight back to the
                        ' caller for selection, without stock checks or supplier columns. Example:
                        ' a barcode shared by two goods returns both rows as they are.
                        If (dsGoodsInfo.Tables(0).Rows.Count > 1) And (iGiveOne = 0) Then
                            dsRetStru = dsGoodsInfo.Copy
                            Return dsRetStru
                        End If
                    End If
                End If

                '合格证商品中没有的商品新增到库存走合格证流程
                If PDSHasRows(dsGoodsInfo) Then
                    Dim dsCanOut As DataSet
                    ' Same stock rule as the product-code path, but with a different default. Here
                    ' the check runs only when parameter 41015 exists and equals 0, and a failure
                    ' returns Nothing at once instead of skipping a row.
                    If dQty > 0 Then
                        Dim dsTmp As DataSet
                        dsTmp = PRunSelectCmd("select JPara from tsystempara where jid = 41015", iDALPara, False)
                        If PDSHasRows(dsTmp) Then
                            If dsTmp.Tables(0).Rows(0)("JPara") = 0 Then
                                Dim ds As DataSet
                                dsCanOut = PRunSelectCmd("select JID from TGoods where JMainProductsMark in (10,11) and JID  =  " & dsGoodsInfo.Tables(0).Rows(0)("JGoodsID"), iDALPara, False)
                                If Not PDSHasRows(dsCanOut) Then
                                    ds = PRunSelectCmd("select JCanOutQty from VGoodsStockQty where JStockID = " & iStockID & " and JCanOutQty > 0 " & " and JID  = " & dsGoodsInfo.Tables(0).Rows(0)("JGoodsID"), iDALPara, False)
                                    If PDSHasRows(ds) Then
                                        If PDSHasRows(oExistDS) Then    'POS修改明细,减去本单
                                            ' When an existing bill is passed, the quantity of
                                            ' this goods already on it is subtracted from the
                                            ' can-out figure. Example: JCanOutQty 10, existing
                                            ' grid rows for the goods summing to 4, dQty 7: 10 - 4
                                            ' = 6 < 7, so iRetID becomes 60608 and Nothing is
                                            ' returned.
                                            Dim iOutQty As Decimal = oSystemLogic.PGetGridSum(oExistDS.Tables(0), "sum(JGridQty)", "JGoodsID = " & dsGoodsInfo.Tables(0).Rows(0)("JGoodsID"))
                                            If (ds.Tables(0).Rows(0)("JCanOutQty") - iOutQty) < dQty Then
                                                iRetID = 60608
                                                Return Nothing
                                            End If
                                        Else
                                            If ds.Tables(0).Rows(0)("JCanOutQty") < dQty Then
                                                iRetID = 60608
                                                Return Nothing
                                            End If
                                        End If
                                    Else
                                        iRetID = 60605
                                        Return Nothing
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Only the first row's goods ID drives the supplier lookup, even if
                    ' dsGoodsInfo holds more than one row.
                    Dim iGoodsID1 As Integer = dsGoodsInfo.Tables(0).Rows(0)("JGoodsID")
                    Dim dsCheckMark As DataSet
                    dsCheckMark = PRunSelectCmd("select JMainProductsMark from TGoods where JID = " & iGoodsID1, iDALPara, False)    '通过供应商和goodsid的关系匹配
                    If PDSHasRows(dsCheckMark) Then
                        Dim dsSupClient As DataSet
                        ' Goods marked 11 take suppliers from contract bills of type 1311 with
                        ' contract type 3, linked through TReturnContractJoinGrid. All other goods
                        ' take them from bills of types 1101 or 1102 with JUseID >= 0. If the
                        ' goods ID has no TGoods row, neither query runs, nothing is added and the
                        ' method returns Nothing.
                        If dsCheckMark.Tables(0).Rows(0)("JMainProductsMark") = 11 Then
                            dsSupClient = PRunSelectCmd("select Distinct JSupClientID,TSupClient.JSupClientName from TContractBill " & _
                                                        " left outer join TSupClient on TSupClient.JID = TContractBill.JSupClientID" & _
                                                        " where TContractBill.JID in (select JBillID from TReturnContractJoinGrid where JGoodsID = " & iGoodsID1 & ") " & _
                                                        " and JBillType = 1311 and JContractType = 3 ", iDALPara, False)

                        Else
                            dsSupClient = PRunSelectCmd("select TStockIOGrid.JGoodsID,TStockIOBill.JSupClientID ,TSupClient.JSupClientName from TStockIOGrid" & _
                                                         " Left outer join TStockIOBill on TStockIOGrid.JBillID = TStockIOBill.JID" & _
                                                         " Left outer join TSupclient on TStockIOBill.JSupClientID = TSupClient.JID" & _
                                                         " where TStockIOBill.JBillType in (1101,1102) and  JGoodsID = " & iGoodsID1 & " and TStockIOBill.JUseID >= 0 group by TStockIOBill.JSupClientID,JGoodsID,JSupClientName", iDALPara, False)
                        End If

                        If PDSHasRows(dsSupClient) Then
                            ' Each supplier gets a fresh DataSet built by merging dsGoodsInfo, so
                            ' the supplier written into its first row does not carry into the next
                            ' pass; every copy is then merged into the result.
                            For Each dr As DataRow In dsSupClient.Tables(0).Rows
                                Dim oTmpDS As New DataSet
                                oTmpDS.Merge(dsGoodsInfo)
                                If Not oTmpDS.Tables(0).Columns.Contains("JSupClientID") Then
                                    oTmpDS.Tables(0).Columns.Add("JSupClientID", System.Type.GetType("System.Int32"))
                                End If
                                If Not oTmpDS.Tables(0).Columns.Contains("JSupClientName") Then
                                    oTmpDS.Tables(0).Columns.Add("JSupClientName", System.Type.GetType("System.String"))
                                End If
                                oTmpDS.Tables(0).Rows(0).Item("JSupClientID") = dr.Item("JSupClientID")
                                oTmpDS.Tables(0).Rows(0).Item("JSupClientName") = dr.Item("JSupClientName")
                                dsRetStru.Merge(oTmpDS)
                            Next
                        Else    '找不到关系的GOODSID，说明是老商品
                            ' Goods with no supplier relation still produce one result, with
                            ' supplier ID 0 and an empty name.
                            Dim oTmpDS As New DataSet

                            oTmpDS.Merge(dsGoodsInfo)
                            If Not oTmpDS.Tables(0).Columns.Contains("JSupClientID") Then
                                oTmpDS.Tables(0).Columns.Add("JSupClientID", System.Type.GetType("System.Int32"))
                            End If
                            If Not oTmpDS.Tables(0).Columns.Contains("JSupClientName") Then
                                oTmpDS.Tables(0).Columns.Add("JSupClientName", System.Type.GetType("System.String"))
                            End If
                            oTmpDS.Tables(0).Rows(0).Item("JSupClientID") = 0
                            oTmpDS.Tables(0).Rows(0).Item("JSupClientName") = ""
                            dsRetStru.Merge(oTmpDS)
                        End If
                    End If
                End If

            End If

            ' An empty result becomes Nothing, so callers get the same value whether the cause was
            ' skipped rows, a missing TGoods row or no lookup hit.
            If Not PDSHasRows(dsRetStru) Then
                dsRetStru = Nothing
            End If

        Catch ex As Exception
            ' Any exception, including one from a query helper or a conversion of a database
            ' value, is reported only as Nothing; iRetID keeps whatever it held.
            dsRetStru = Nothing
        Finally
        End Try

        Return dsRetStru
    End Function

    ''' <summary>
    ''' Returns the present lines of one present bill with their quantities scaled by iTimesID, or
    ''' Nothing when the bill has no lines or an error occurs.
    ''' </summary>
    Public Function PGetPresentDS(ByVal iPresentJBillID As Integer, ByVal iTimesID As Integer, ByVal iDALPara() As Integer) As DataSet Implements SystemShare.ITransData.PGetPresentDS
        Dim dsRet As DataSet

        Try
            ' The left outer join keeps present lines whose goods row is missing; their goods
            ' code, name, model and unit come back as DBNull.
            dsRet = PRunSelectCmd("select TPerSalePresentGrid.JID,TPerSalePresentGrid.JBillID, TPerSalePresentGrid.JGoodsID,TPerSalePresentGrid.JMultiUnitID, TPerSalePresentGrid.JPresentQty, TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel,TGoods.JUnit from TPerSalePresentGrid Left outer join TGoods on TPerSalePresentGrid.JGoodsID = TGoods.JID where TPerSalePresentGrid.JBillID = " & iPresentJBillID, iDALPara, False)
            If Not PDSHasRows(dsRet) Then Return Nothing

            For Each oRow As DataRow In dsRet.Tables(0).Rows
                ' Scales in place on the returned rows. Example: JPresentQty 2 with iTimesID 3
                ' becomes 6; an iTimesID of 0 zeroes every line.
                oRow.Item("JPresentQty") = oRow.Item("JPresentQty") * iTimesID
            Next
            Return dsRet
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Refreshes the iFaintly field from system parameter 41041; when the parameter row is missing,
    ''' the field keeps its previous value. PSelectPOSGoods calls this on each lookup before
    ''' deciding whether to run the barcode check.
    ''' </summary>
    Private Sub PGetiFaintly()
        Dim ds As DataSet = PSelectDSWithNOTrans("Tsystempara", " where JID=41041")
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    iFaintly = ds.Tables(0).Rows(0).Item("JPara")
                End If
            End If
        End If
    End Sub
    'POS商品查询
    '@sGoodsCode             代码
    '@iDeptID                营业部门
    '@iMerCardID             会员卡(0=未使用,>0)
    '@iSupClientID           供应商ID
    '@dPrice                 进入价格
    '@dQty                   购买数量
    '@iUseDeptPrice          是否启用部门价格体系 1.启用 0.不启用
    '@iUseClientPrice        是否启用供应商价格体系1.启用 0.不启用
    '@iDALPara               参数
    '@iGoods                 商品是否替换>0替换
    '@iMultiUnitID           多计量单位ID
    '@iGiveOne               是否执行时间和买几赠一(1表示赠1)
    '@iStockID               库存ID
    '@bSaleStock             是否检查销售库存
    Public Function PSelectPOSGoods(ByVal sGoodsCode As String, ByVal iDeptID As Integer, _
                                  ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, _
                                  ByVal dPrice As Decimal, ByVal dQty As Decimal, _
                                  ByVal iUseDeptPrice As Integer, ByVal iUseClientPrice As Integer, _
                                  ByVal iDALPara() As Integer, _
                                  Optional ByVal iGoods As Integer = 0, _
                                  Optional ByVal iMultiUnitID As Integer = 0, Optional ByRef iGiveOne As Integer = 0, _
                                  Optional ByVal iStockID As Integer = 0, Optional ByRef iRetID As Integer = 0, _
                                  Optional ByVal bSaleStock As Boolean = False) As DataSet Implements SystemShare.ITransData.PSelectPOSGoods
        '---返回结构----
        '@商品ID        
        '@商品名
        '@商品编号
        '@规格
        '@产地
        '@单位
        '@对象
        '@供应商
        '@销售数量(系统返回值)
        '@零售单价
        '@清空时间
        '---返回结构----

        Dim iGoodsID As Integer
        Dim dsRet As DataSet

        ' The empty grid structure is built once and kept in oRetStruDS with one cleared row. Each
        ' call works on a copy, so changes to dsRet do not reach the template.
        If oRetStruDS Is Nothing Then
            oRetStruDS = oSystemLogic.PBiuldVPosGridDS()        '--建立空表结构--
            oSystemLogic.PInsertRows(oRetStruDS)
            oSystemLogic.PClearRows(oRetStruDS.Tables(0).Rows(0), 0)
        End If
        ' A negative PBuildString result returns this copy, one cleared row, before the connection
        ' is opened.
        dsRet = oRetStruDS.Copy

        '---检查参数--                                    
        If PBuildString(iDALPara) < 0 Then Return dsRet
        '10) 在TGoodsPrice中;  查询零售价,会员价

        Try
            ' The class connection is opened here and closed in Finally, so every Exit Try and
            ' exception below still closes it.
            objConnection.Open()

            ' Reloading iFaintly here means a change to parameter 41041 takes effect on the next
            ' lookup. The barcode check runs only when no replacement goods ID is given.
            PGetiFaintly()
            If (iGoods = 0) And (iFaintly = 1) Then
                PChkBarCode(sGoodsCode, dsRet, iDeptID)
            End If

            ' Reset before any early exit, so a ByRef caller sees 1 only when a per-sale price is
            ' applied further down.
            iGiveOne = 0

            ' More than one row from the barcode check is returned unpriced for the caller to
            ' choose from.
            If dsRet.Tables(0).Rows.Count > 1 Then
                Exit Try
            End If
            ' For iVerID 60, an empty barcode result is reset to the template copy. A single row
            ' with a positive aux attribute ID has both IDs zeroed when iBarCodeMethodID is 0, and
            ' is then returned as is, skipping the code lookup, stock and price steps.
            If SystemPara.iVerID = 60 Then
                If dsRet.Tables(0).Rows.Count = 0 Then
                    dsRet = oRetStruDS.Copy
                ElseIf dsRet.Tables(0).Rows.Count = 1 Then
                    Dim oRecRow As DataRow
                    oRecRow = dsRet.Tables(0).Rows(0)
                    If IsDBNull(oRecRow.Item("JAuxAttID1")) And IsDBNull(oRecRow.Item("JAuxAttID2")) Then
                    Else
                        If iBarCodeMethodID = 0 Then
                            If (Not IsDBNull(oRecRow.Item("JAuxAttID1")) AndAlso oRecRow.Item("JAuxAttID1") > 0) Or (Not IsDBNull(oRecRow.Item("JAuxAttID2")) AndAlso oRecRow.Item("JAuxAttID2") > 0) Then
                                oRecRow.Item("JAuxAttID1") = 0
                                oRecRow.Item("JAuxAttID2") = 0
                                Exit Try
                            End If
                        End If
                    End If
                End If
            End If

            '10.1)通过iGoods确定查询条码还是代码
            PSeleGoodsByVer(sGoodsCode, dsRet, iMerCardID, True, iGoods, iMultiUnitID)

            '10.2)小票挂出的商品 还是按照条码查询到的为准
            If dsRet.Tables(0).Rows.Count > 1 Then
                Exit Try       '--条码查询结果多记录时必须返回进行商品选择--
            ElseIf dsRet.Tables(0).Rows.Count = 0 Then
                ' An empty table is returned when the code lookup finds nothing.
                Exit Try
            End If

            ' Goods not carried by the department are removed, leaving an empty table rather than
            ' Nothing.
            If Not PChkGoodsIDinDeptGoods(dsRet, iDeptID) Then
                dsRet.Tables(0).Rows.RemoveAt(0)
                Exit Try
            End If

            Dim oRow As DataRow
            oRow = dsRet.Tables(0).Rows(0)

            '10.5.1)检查商品是否停用
            iGoodsID = oRow.Item("JGoodsID")
            ' A zero goods ID ends the lookup with the row unpriced and JGridQty unset.
            If iGoodsID = 0 Then
                Exit Try
            End If


            '11) 检查库存,销售单检查可销售数量
            If bSaleStock Then
                Dim dsTmp As DataSet
                Dim iCurQty As Integer
                ' Runs only when bSaleStock is set; iCurQty serves purely as a found or not-found
                ' flag for the VGoodsStock row.
                dsTmp = PSelectWithConNoTrans("select JStockQty from VGoodsStock where JStockID=" & iStockID & " and JGoodsID=" & iGoodsID)
                If (dsTmp Is Nothing) OrElse (dsTmp.Tables(0).Rows.Count <= 0) Then
                    iCurQty = 0
                Else
                    iCurQty = 1
                End If

                If iCurQty = 0 Then
                    dsRet = Nothing
                    iRetID = 60605
                    Exit Try
                Else
                    ' With a JTransRate column, the required stock is dQty times the rate, and a
                    ' rate of 0 is stored back as 1. Example: dQty 2 at rate 12 needs 24, so
                    ' JStockQty 20 gives 60608 and Nothing. On success iRetID receives the stock
                    ' quantity itself, not a status code.
                    If oRow.Table.Columns.Contains("JTransRate") Then
                        If oRow.Item("JTransRate") = 0 Then
                            oRow.Item("JTransRate") = 1
                        End If
                        If dsTmp.Tables(0).Rows(0).Item("JStockQty") < dQty * oRow.Item("JTransRate") Then
                            dsRet = Nothing
                            iRetID = 60608
                            Exit Try
                        Else
                            iRetID = dsTmp.Tables(0).Rows(0).Item("JStockQty")
                        End If
                    Else
                        If dsTmp.Tables(0).Rows(0).Item("JStockQty") < dQty Then
                            dsRet = Nothing
                            iRetID = 60608
                            Exit Try
                        Else
                            iRetID = dsTmp.Tables(0).Rows(0).Item("JStockQty")
                        End If
                    End If
                End If
            End If

            ' From here on, every exit returns the row with JGridQty set to dQty.
            oRow.Item("JGridQty") = dQty

            '11.1)新增套装 销售
            If oRow.Item("JSuitID") > 0 Then
                PAddSuitList(dsRet, oRow, dQty)  '--套装的组成清单--
            End If

            '11.2)进入价
            If dPrice > 0 Then
                ' A positive incoming price overrides every lookup: no department, promotion,
                ' member or supplier price is consulted.
                oRow.Item("JGridPrice") = dPrice
                oRow.Item("JPriceAttID") = 12   '进入优化

            Else
                Dim dsPrice As DataSet
                ' Price row for this department, goods and the row's multi-unit ID; every pricing
                ' branch below reads it.
                dsPrice = PSelectDSWithNOTrans("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & iGoodsID & " and JMultiUnitID =" & oRow.Item("JMultiUnitID"))

                '营业部门有价格体系,此部门生成对应商品，就一定有显示价，哪怕是零，不能重取
                If iUseDeptPrice > 0 Then
                    ' With department pricing on, goods without a price row are blanked by setting
                    ' JGoodsID to 0, and the row is returned that way.
                    If dsPrice.Tables(0).Rows.Count = 0 Then   '没有部门价格的话,清空商品
                        iGoodsID = 0
                        oRow.Item("JGoodsID") = 0
                        Exit Try
                    End If
                End If

                ' Price attribute 1 takes the department point-sale price directly and skips
                ' promotions; without a price row, the row keeps its existing prices.
                If oRow.Item("JPriceAttID") = 1 Then
                    If dsPrice.Tables(0).Rows.Count > 0 Then
                        oRow.Item("JPointSalePrice") = dsPrice.Tables(0).Rows(0).Item("JPointSalePrice")
                        oRow.Item("JGridPrice") = oRow.Item("JPointSalePrice")
                    End If

                Else
                    '11.3)促销价
                    If PGetPerSalePrice(dsRet, iDeptID, dQty) > 0 Then
                        ' A per-sale price is tried before a promotion price, and only the
                        ' per-sale branch sets iGiveOne. Both branches copy JPointSalePrice from
                        ' the department row when one exists and mark the attribute as 5 or 2.
                        iGiveOne = 1
                        If Not dsPrice Is Nothing Then
                            If dsPrice.Tables(0).Rows.Count > 0 Then oRow.Item("JPointSalePrice") = dsPrice.Tables(0).Rows(0).Item("JPointSalePrice")
                        End If
                        oRow.Item("JPriceAttID") = 5
                    ElseIf PGetPromoSalePrice(dsRet, iDeptID) > 0 Then
                        If Not dsPrice Is Nothing Then
                            If dsPrice.Tables(0).Rows.Count > 0 Then oRow.Item("JPointSalePrice") = dsPrice.Tables(0).Rows(0).Item("JPointSalePrice")
                        End If
                        oRow.Item("JPriceAttID") = 2

                    Else
                        ' A positive result from the class discount ends pricing, so department,
                        ' member and supplier prices are not applied.
                        If PNetGoodsClassDisc(oRow, iDeptID, iMerCardID, dsPrice.Tables(0)) > 0 Then
                            Exit Try
                        End If
                        ' Base case: the department point-sale price becomes the grid price, along
                        ' with its retail discount rate.
                        If dsPrice.Tables(0).Rows.Count > 0 Then
                            With dsPrice.Tables(0).Rows(0)
                                oRow.Item("JPointSalePrice") = .Item("JPointSalePrice")
                                oRow.Item("JGridPrice") = .Item("JPointSalePrice")
                                oRow.Item("JRetailDiscRate") = .Item("JRetailDiscRate")

                                '11.4)部门零售价
                                If oRow.Item("JPriceAttID") = 1 Then Exit Try
                                '11.5)会员价
                                If iMerCardID > 0 Then
                                    ' Members start from JSale3Price, then PGetMemberCardPrice
                                    ' adjusts the row, and supplier pricing is skipped.
                                    oRow.Item("JGridPrice") = .Item("JSale3Price")
                                    PGetMemberCardPrice(oRow, iMerCardID, dsPrice.Tables(0).Rows(0))
                                    Exit Try
                                End If
                            End With
                        End If

                        '11.6)供应商价格
                        If iUseClientPrice = 1 And iSupClientID > 0 Then
                            ' Supplier pricing applies only when iUseClientPrice is exactly 1 and
                            ' a supplier is given. It is also reached when no department price row
                            ' exists.
                            PNetClientPrice(oRow, iSupClientID)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors yield Nothing, and Finally still closes the connection.
            dsRet = Nothing
        Finally
            objConnection.Close()
        End Try

        ' dsRet may be Nothing after a failed stock check or an error, an empty table, a single row
        ' with goods ID 0, several candidates, or one priced row.
        Return dsRet
    End Function

#End Region

End Class
