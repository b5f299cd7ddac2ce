Imports SystemShare
Imports System.Data.SqlClient


Partial Public Class TransData
    Inherits TransBasic
    Implements ITransData


    ''' <summary>
    ''' 得到促销价--不考虑会员价(采购和销售可以共用）（促销价或会员价）
    ''' </summary>
    Private Function PGetPromoSalePrice(ByRef oDS As DataSet, ByVal iDeptID As Integer) As Integer
        Dim iFlag As Integer = 0
        Dim dtExecDate As Date = Now
        Dim strExecDate As String = Format(dtExecDate, "yyyy-MM-dd HH:mm:ss")
        Dim strExecTime As String = Format(dtExecDate, "HH:mm:ss")
        Dim bIsNeedPromo As Boolean = False
        Dim MyRow As DataRow = oDS.Tables(0).Rows(0)
        Dim strSaleCon As String = " Where JDeptID in(" & iDeptID & ",0)"
        strSaleCon = strSaleCon + " and JGoodsID =" & CStr(MyRow("JGoodsID"))
        strSaleCon = strSaleCon + " and JMultiUnitID =" & CStr(MyRow("JMultiUnitID")) & " order by JDeptID desc"
        Dim oSaleDS As DataSet = PSelectDSWithNOTrans("TPromoSale", strSaleCon)
        If oSaleDS.Tables(0).Rows.Count > 0 Then
            Dim oRow As DataRow = oSaleDS.Tables(0).Rows(0)
            If oRow("JIsPeriod") = 0 Then
                If (strExecDate >= oRow("JBeginTime")) And (strExecDate <= oRow("JEndTime")) Then
                    iFlag = 1
                    MyRow("JGridPrice") = oRow("JPromoSalePrice")
                    MyRow("JTempPrice") = oRow("JPromoSalePrice")
                End If
            Else
                Dim strPeriod As String = oRow("JPeriodDay")
                Select Case strPeriod.Chars(0)
                    Case "E"c
                        bIsNeedPromo = True
                    Case "W"c
                        If strPeriod.IndexOf(SystemLogic.PGetTodayStr("W")) > 0 Then
                            bIsNeedPromo = True
                        End If
                    Case "M"c
                        If strPeriod.IndexOf(SystemLogic.PGetTodayStr("M")) > 0 Then
                            bIsNeedPromo = True
                        End If
                    Case Else

                End Select
                If bIsNeedPromo Then
                    If (strExecTime >= Format(oRow("JBeginTime"), "HH:mm:ss")) And (strExecTime <= Format(oRow("JEndTime"), "HH:mm:ss")) Then
                        iFlag = 1
                        MyRow("JGridPrice") = oRow("JPromoSalePrice")
                        MyRow("JTempPrice") = oRow("JPromoSalePrice")
                    End If
                End If
            End If
        End If

        Return iFlag
    End Function

    ''' <summary>
    ''' 先查特价，再从档案中查零售价（零售价或会员价）
    ''' </summary>
    Private Function PGetPerSalePrice(ByRef oDS As DataSet, ByVal iDeptID As Integer, ByVal dQty As Decimal) As Integer
        Dim iFlag As Integer = 0
        Dim dtExecDate As Date = Now
        Dim strExecDate As String = Format(dtExecDate, "yyyy-MM-dd HH:mm:ss")
        Dim iGoodsID As Integer = oDS.Tables(0).Rows(0)("JGoodsID")
        Dim iMultiUnitID As Integer = oDS.Tables(0).Rows(0)("JMultiUnitID")

        Dim strSaleCon As String = " Where JGoodsID =" & iGoodsID
        strSaleCon = strSaleCon + " and JMultiUnitID =" & iMultiUnitID
        strSaleCon = strSaleCon + " and JDeptID =" & iDeptID
        strSaleCon = strSaleCon + " and '" & strExecDate & "' >= JBeginDate and '"
        strSaleCon = strSaleCon + strExecDate & "' <= JEndDate and "
        strSaleCon = strSaleCon & dQty & " >= JGridQty"

        Dim oSaleDS As DataSet = PSelectDSWithNOTrans("TPerSalePresentBill", strSaleCon)
        If oSaleDS.Tables(0).Rows.Count > 0 Then
            Dim oRow As DataRow = oSaleDS.Tables(0).Rows(0)
            If oRow("JGridQty") = 0 Then Return iFlag
            iFlag = 1
            oDS.Tables(0).Rows(0)("JGridPrice") = oRow("JGridPrice")
            oDS.Tables(0).Rows(0)("JPriceAttID") = 5
            '根据促销数量、申请数量和赠品数量得到赠品数量
            Dim iTimes As Integer = Int(dQty / oRow("JGridQty"))
            Dim oPerDS As DataSet = PSelectDSWithNOTrans("VPerSalePresentGrid", " Where JBillID =" & CStr(oRow("JID")))
            For Each myRow As DataRow In oPerDS.Tables(0).Rows
                Dim oNewRow As DataRow = oSystemLogic.PInsertRows(oDS)
                oSystemLogic.PClearRows(oNewRow, 0)
                oSystemLogic.PGoodsRowToRowByUnit(oNewRow, myRow, 1)
                oNewRow("JPriceAttID") = 6
                oNewRow("JGridQty") = myRow("JPresentQty") * iTimes
                oNewRow("JGridPrice") = myRow("JPresentPrice")
                PGetPointSalePriceNoTrans(oNewRow, iDeptID)
            Next
        End If

        Return iFlag
    End Function
    '取得指定单位的商品各单价
    Private Sub PGetPointSalePriceNoTrans(ByRef myRow As DataRow, ByVal iDeptID As Integer)
        Dim oPriceDS As DataSet = PSelectDSWithNOTrans("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & CStr(myRow("JGoodsID")) & " and JMultiUnitID =" & CStr(myRow("JMultiUnitID")))
        If oPriceDS.Tables(0).Rows.Count > 0 Then
            myRow("JPointSalePrice") = oPriceDS.Tables(0).Rows(0)("JPointSalePrice")
        Else
            If myRow("JMultiUnitID") > 0 Then
                oPriceDS = PSelectDSWithNOTrans("TMultiUnit", " Where JGoodsID =" & CStr(myRow("JGoodsID")) & " and JID =" & CStr(myRow("JMultiUnitID")))
            Else
                oPriceDS = PSelectDSWithNOTrans("TGoods", " Where JID =" & CStr(myRow("JGoodsID")))
            End If
            If oPriceDS.Tables(0).Rows.Count > 0 Then
                myRow("JPointSalePrice") = oPriceDS.Tables(0).Rows(0)("JPointSalePrice")
            End If
        End If
    End Sub
    ''' <summary>
    ''' 查询商品类匀折（零售价或会员价）
    ''' </summary>
    Private Function PNetGoodsClassDisc(ByRef myRow As DataRow, ByVal iDeptID As Integer, ByVal iMemberID As Integer, ByVal oDeptPriceDT As DataTable) As Integer
        Dim iFlag As Integer = 0
        If oDeptPriceDT.Rows.Count > 0 Then
            myRow("JPointSalePrice") = oDeptPriceDT.Rows(0)("JPointSalePrice")
            myRow("JGridPrice") = myRow("JPointSalePrice")
            myRow("JTempPrice") = myRow("JPointSalePrice")
        End If
        Dim iClassID As Integer
        Dim oGoodsDS As DataSet = PSelectDSWithNOTrans("TGoods", " Where JID =" & myRow("JGoodsID"))
        If oGoodsDS.Tables(0).Rows.Count > 0 Then
            iClassID = oGoodsDS.Tables(0).Rows(0)("JClassID")
        End If

        If iClassID > 0 Then
            Dim oClassDistDS As DataSet = PSelectDSWithNOTrans("TGoodsClassDisc", " Where JChooseID =1 and JClassID =" & iClassID _
                                                                & " and JDeptID in (0," & iDeptID & ") and JBeginDate <='" & Now.Date.ToString _
                                                                & "' and JEndDate >='" & Now.Date.ToString & "' order by JDeptID desc")
            If oClassDistDS.Tables(0).Rows.Count > 0 Then
                iFlag = 1
                Dim myClassRow As DataRow = oClassDistDS.Tables(0).Rows(0)
                myRow("JGridPrice") = myRow("JPointSalePrice") * myClassRow("JDiscRate")
                myRow("JTempPrice") = myRow("JPointSalePrice") * myClassRow("JDiscRate")
                myRow("JPriceAttID") = 10
                ''根据会员卡的商品类折扣参数进行处理
                If iMemberID > 0 And myClassRow("JMemberJoin") = True Then
                    PGetCardPriceByGoodsClass(myRow, iMemberID)
                End If
            End If
        End If
        Return iFlag
    End Function

    ''' <summary>
    ''' 根据会员卡类别的折扣方式处理价格
    ''' </summary>
    Private Sub PGetCardPriceByGoodsClass(ByRef oMyRow As DataRow, ByVal iMemCardID As Integer)
        Dim oCardDS As DataSet = PSelectDSWithNOTrans("TMemberCardClass", " where JID =(Select JCardClassID From TMemberCard Where JID =" & iMemCardID & ")")
        Dim oCardRow As DataRow
        If oCardDS.Tables(0).Rows.Count > 0 Then
            oCardRow = oCardDS.Tables(0).Rows(0)
            Select Case Convert.ToInt32(oCardRow("JDiscID"))
                Case 0
                    oMyRow("JGridPrice") = oMyRow("JGridPrice") * oCardRow("JDiscRate")
                Case 1
                Case 2
            End Select
        End If
    End Sub

    Private Sub PGetStockQty(ByRef myRow As DataRow, ByVal iDeptID As Integer, ByVal iStockID As Integer)
        Dim oDS As DataSet
        Dim strTableName As String = "VAuxGoodsStock"
        Dim strCon As String
        oDS = New DataSet
        strCon = " Where JDeptID =" & iDeptID & " and JStockID =" & iStockID & " and JGoodsID =" & myRow("JGoodsID") & " and JAuxAttID1 =" & myRow("JAuxAttID1") & " and JAuxAttID2 =" & myRow("JAuxAttID2")
        oDS = PSelectDSWithNOTrans(strTableName, strCon)
        If Not oDS Is Nothing Then
            If oDS.Tables(0).Rows.Count > 0 Then
                myRow("JGridQty") = oDS.Tables(0).Rows(0)("JNowQty")
            Else
                myRow("JGridQty") = 0
            End If
        Else
            myRow("JGridQty") = 0
        End If
    End Sub

    Public Function PImportGoodsBySort(ByVal sCon As String, ByVal iDeptID As Integer, ByVal iFuncID As Integer, ByVal iVerID As Integer, _
                                       ByVal sEndDate As String, ByVal iDALPara() As Integer, ByVal iStockID As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements ITransData.PImportGoodsBySort '按排序导入商品（零售导入销售商品-实盘和序时盈亏导入、零售单导入可退数量的销售商品）
        Dim oRet As DataSet = Nothing
        Dim oCloneTable As DataSet = Nothing
        Dim strGoodsQty As String = ""
        Dim strFields, strCon, sSql As String
        If PBuildString(iDALPara) >= 0 Then
            If iFuncID = 1403 Or iFuncID = 1411 Then
                strGoodsQty = "JStockQty"
            ElseIf iFuncID = 1407 Then
                strGoodsQty = "JGridQty"
            End If
            If Int(iVerID / 10) = 6 Then
                '按商品分类导入服饰商品及数量
                strFields = " JGoodsID,JGoodsCode,JGoodsName,JBarCode,JModel,JUnit,JAuxAttID1,JAuxAttID2,JAuxAttCode1,JAuxAttCode2,JAuxAttName1,JAuxAttName2,JMultiunitID=0,JTransRate=1.0,JMultiUnitText='''',JNowQty as " + strGoodsQty
                strCon = sCon & ",JAuxAttCode1,JAttOrderID"
                sSql = "exec " & "CAuxGoodsStock2" & " @sEndDate='" & Replace(sEndDate, "'", "''") & "',@sFields='" & strFields & "',@sCon='" & strCon & "'"
            Else
                '按商品分类导入非服饰商品及数量
                strFields = " JGoodsID,JGoodsCode,JGoodsName,JBarCode,JModel,JUnit,JColorName,JAuxAttID1=0,JAuxAttID2=0,JMultiunitID=0,JTransRate=1.0,JMultiUnitText='''',JAuxAttCode1='''',JAuxAttCode2='''',JAuxAttName1='''',JAuxAttName2='''',JNowQty as " + strGoodsQty
                strCon = sCon
                sSql = "exec " & "CGoodsStock2" & " @sEndDate='" & Replace(sEndDate, "'", "''") & "',@sFields='" & strFields & "',@sCon='" & strCon & "',@iStockID=" & iStockID.ToString
            End If
            Try
                objConnection.Open()
                oRet = PSelectWithConNoTrans(sSql)
                If Not oRet.Tables(0).Columns.Contains("JPointSalePrice") Then
                    oRet.Tables(0).Columns.Add("JPointSalePrice", Type.GetType("System.Decimal"))
                End If
                If Not oRet.Tables(0).Columns.Contains("JPointSaleStockAmt") Then
                    oRet.Tables(0).Columns.Add("JPointSaleStockAmt", Type.GetType("System.Decimal"))
                End If
                If Not oRet.Tables(0).Columns.Contains("JPointSaleAmt") Then
                    oRet.Tables(0).Columns.Add("JPointSaleAmt", Type.GetType("System.Decimal"))
                End If
                oCloneTable = oRet.Clone()
                For Each myRow As DataRow In oRet.Tables(0).Rows
                    Dim mdr As DataRow = oSystemLogic.PInsertRows(oCloneTable)
                    oSystemLogic.PClearRows(mdr, 0)
                    mdr.ItemArray = myRow.ItemArray
                    sSql = "Select JPointSalePrice from TGoodsPrice where JDeptID =" & iDeptID.ToString & " and JGoodsID =" & myRow("JGoodsID").ToString
                    Dim oDS As DataSet = PSelectWithConNoTrans(sSql)
                    If Not oDS Is Nothing Then
                        If oDS.Tables(0).Rows.Count > 0 Then
                            mdr("JPointSalePrice") = oDS.Tables(0).Rows(0)("JPointSalePrice")
                            mdr("JPointSaleAmt") = mdr(strGoodsQty) * mdr("JPointSalePrice")
                            If (oCloneTable.Tables(0).Columns.Contains("JPointSaleStockAmt")) Then
                                mdr("JPointSaleStockAmt") = mdr(strGoodsQty) * mdr("JPointSalePrice")
                            End If
                            Continue For
                        End If
                    End If
                    sSql = "Select JPointSalePrice from TGoods where JID =" & myRow("JGoodsID").ToString
                    oDS = PSelectWithConNoTrans(sSql)
                    If Not oDS Is Nothing Then
                        If oDS.Tables(0).Rows.Count > 0 Then
                            mdr("JPointSalePrice") = oDS.Tables(0).Rows(0)("JPointSalePrice")
                        End If
                    End If
                    If IsDBNull(mdr("JPointSalePrice")) Then
                        mdr("JPointSalePrice") = 0
                    End If
                    If mdr.Table.Columns.Contains("JMultiUnitText") Then
                        PMultiUnit(mdr, False)
                    End If
                    If mdr.Table.Columns.Contains("JMultiUnitID") Then
                        mdr("JMultiUnitID") = 0
                    End If
                    If mdr.Table.Columns.Contains("JTransRate") Then
                        mdr("JTransRate") = 1
                    End If
                    mdr("JPointSaleStockAmt") = mdr(strGoodsQty) * mdr("JPointSalePrice")
                    mdr("JPointSaleAmt") = mdr(strGoodsQty) * mdr("JPointSalePrice")
                Next
            Catch ex As Exception
                oCloneTable = Nothing
            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress Then
            Return PCompressDataSet(oCloneTable)
        Else
            Return oCloneTable
        End If
    End Function

End Class
