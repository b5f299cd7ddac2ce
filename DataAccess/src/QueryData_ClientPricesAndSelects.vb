Imports SystemShare
Imports SystemShare.QueryData

Partial Public Class QueryData : Inherits TransBasic : Implements IQueryData

    Public Sub PGetInOutBillPriceForClient(ByRef oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal dMemberDiscRate As Decimal, ByVal bUsePromoSale As Boolean, ByVal iDALPara() As Int32) Implements SystemShare.IQueryData.PGetInOutBillPriceForClient
        Dim I As Int32
        Dim iRetID As Int32 = PBuildString(iDALPara)
        If iRetID < 0 Then
            I = iRetID
        Else
            Try
                objConnection.Open()
                Dim oRow As DataRow
                For Each oRow In oGridDS.Tables(0).Select
                    PGetInOutPriceByBill(oBillDS.Tables(0).Rows(0), oRow, oRow.Item("JGoodsID"), False, dMemberDiscRate, bUsePromoSale)
                Next
            Catch ex As Exception
                Throw
            Finally
                objConnection.Close()
            End Try
        End If
    End Sub

    Public Sub PGetCostPriceBillForClient(ByRef oBillDS As DataSet, ByRef oGridDS As DataSet, ByVal sJGoodsCode As String, ByVal dGridPrice As Decimal, ByVal iDALPara() As Int32) Implements IQueryData.PGetCostPriceBillForClient
        Dim dLowestCostPrice As Decimal = 0
        Dim iDeptType As Integer
        Dim iDeptID As Int32
        Dim iRetValue As Int32
        Dim iRetID As Int32 = PBuildString(iDALPara)
        If iRetID < 0 Then
            iRetValue = iRetID
        Else
            Try
                objConnection.Open()
                Dim sGoodsCode As String = Replace(sJGoodsCode, "'", "''")
                Dim oGoodsData As DataSet = PSelectDSWithNOTrans("VGoods", " where JGoodsCode='" & sGoodsCode & "' or JPyCode='" & sGoodsCode & "' or JGoodsName='" & sGoodsCode & "' or JBarCode='" & sGoodsCode & "'")
                If oGoodsData Is Nothing OrElse oGoodsData.Tables(0).Rows.Count = 0 Then
                    iRetValue = 60588
                    oGridDS = Nothing
                    Return
                End If
                Dim oGoodsRow As DataRow = oGoodsData.Tables(0).Rows(0)
                iDeptID = oBillDS.Tables(0).Rows(0).Item("JDeptID")

                Dim oDeptData As DataSet = PSelectDSWithNOTrans("TDepartment", " ")
                iDeptType = oDeptData.Tables(0).Select("JID=" & iDeptID)(0).Item("JDeptType")
                Dim oParentData As DataSet
                Dim sParentID As String
                If iDeptType = 2 Then
                    Dim iIDeptID As Int32 = oDeptData.Tables(0).Select("JID=" & iDeptID)(0).Item("JIndieDeptID")
                    oParentData = oDeptData.Clone
                    oParentData.Merge(oDeptData.Tables(0).Select("JDeptType=2"))
                    sParentID = PReturnParentID(oParentData, iIDeptID)
                Else
                    oParentData = oDeptData.Clone
                    oParentData.Merge(oDeptData.Tables(0).Select("JDeptType=2"))
                    sParentID = PReturnParentID(oParentData, iDeptID)
                End If
                Dim oCostPriceDS As DataSet = PGetGoodsCostPrice(iDeptID, 0, oGoodsRow.Item("JID"), False)
                If Not oCostPriceDS.Tables("VCurCostPrice") Is Nothing Then
                    If oCostPriceDS.Tables("VCurCostPrice").Rows.Count > 0 Then
                        dLowestCostPrice = Format(oCostPriceDS.Tables("VCurCostPrice").Rows(0).Item("JCostPrice"), sPriceBit)
                    End If
                End If

                Dim sSql As String = "select JGoodsID,JStockID,JStockCode=JClassCode,JStockName=JClassName,JCurrentInQty=sum(JCurrentInQty) from " _
                            & "(Select JGoodsID,JStockID,JCurrentInQty=JOpenQty from TStockAcc where JGoodsID= " & oGoodsRow.Item("JID") & " and JDeptID in(" & sParentID & ")  union all " _
                            & " select JGoodsID,JStockID,JCurrentInQty from VGoodsIOSList where jbilltype not in(1103,1107,1205)" _
                            & " and year(jbilldate) =(select jpara from tsystempara where jid=41006) " _
                            & " and month(jbilldate)=(select jpara from tsystempara where jid=41007) and JGoodsID=" & oGoodsRow.Item("JID") & " and JDeptID in(" & sParentID & ")) as a " _
                            & "left outer join Tstock on tStock.JID =JStockID " _
                            & " group by JGoodsID,JStockID,JClassCode,JClassName"
                Dim oDs As DataSet = PSelectWithConNoTrans(sSql)
                '获取当月指定仓库普通采购、馈赠入库数量累计，普通销售、领用、组装出库数量累计
                If Not oDs Is Nothing Then
                    Dim oRow As DataRow
                    For Each oRow In oDs.Tables(0).Select
                        If oRow.Item("JCurrentInQty") <> 0 Then
                            Dim oGridRow As DataRow = oSystemLogic.PInsertRows(oGridDS)
                            oSystemLogic.PClearRows(oGridRow, 1401)
                            oSystemLogic.PGoodsRowToRowByBarCode(oGridRow, oGoodsRow, 0)
                            oSystemLogic.PRowValueToBatchCode(CInt(Int(SystemPara.iVerID / 10)), oGridRow, oGoodsRow)
                            oSystemLogic.PRowValueToCostPointPrice(oGridRow, oGoodsRow)
                            oGridRow.Item("JoldPrice") = dLowestCostPrice
                            oGridRow.Item("JGridPrice") = dGridPrice
                            oGridRow.Item("JGridQty") = oRow.Item("JCurrentInQty")
                            oGridRow.Item("JGridStockID") = oRow.Item("JStockID")
                            oGridRow.Item("JStockName") = oRow.Item("JStockName")
                            oGridRow.Item("JGridAmt") = oGridRow.Item("JGridQty") * (oGridRow.Item("JGridPrice") - oGridRow.Item("JoldPrice"))
                        End If

                    Next
                End If
            Catch ex As Exception
                oGridDS = Nothing
            Finally
                objConnection.Close()
            End Try
        End If
    End Sub

    Private Function PReturnParentID(ByVal oParentDS As DataSet, ByVal iJParentID As Integer) As String
        Dim sString As String = iJParentID.ToString
        Dim oParentRows() As DataRow = oParentDS.Tables(0).Select("JParentID = " & iJParentID.ToString)
        Dim oParentRow As DataRow
        For Each oParentRow In oParentRows
            iJParentID = oParentRow.Item("JID")
            sString = sString & "," & PReturnParentID(oParentDS, iJParentID)
        Next
        Return sString
    End Function

    Private Function PReturnID(ByVal oParentDS As DataSet, ByVal iJParentID As Integer) As String
        Dim iID As Integer = iJParentID
        Dim oParentRows() As DataRow = oParentDS.Tables(0).Select("JID = " & iJParentID.ToString)
        If oParentRows(0).Item("JDeptType") = 2 Then
            iID = PReturnID(oParentDS, oParentRows(0).Item("JParentID"))
        Else
            iID = oParentRows(0).Item("JID")
        End If
        Return iID
    End Function

    Public Function PCalculateReturnByJoin(ByVal iSupClientID As Integer, ByVal iSettleType As Integer, ByVal iContractBillID As Integer, ByVal dClrDate As Date, ByRef iRetID As Integer, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As System.Data.DataSet Implements SystemShare.IQueryData.PCalculateReturnByJoin
        'Returns Null as ErrCode Value
        Dim dDateBegin, dDateEnd As Date
        Dim dJointDiscRate As Decimal
        Dim oReturnJoinDS As DataSet = Nothing
        If PBuildString(iDALPara) >= 0 Then
            Try
                Dim oDS As DataSet
                Dim oRows() As DataRow
                Dim oSelectRow As DataRow
                Dim oReturnContractGridDS As DataSet = Nothing
                Dim oBillAcc As DataSet
                Dim oBillAccRow As DataRow
                Dim sSqlText As String

                objConnection.Open()
                oDS = PSelectDSWithNOTrans("TContractBill", " Where JID =" & iContractBillID)
                If oDS.Tables(0).Rows.Count > 0 Then
                    dDateBegin = oDS.Tables(0).Rows(0).Item("JBeginDate")
                    dDateBegin = CDate(dDateBegin.ToShortDateString)
                    dDateEnd = oDS.Tables(0).Rows(0).Item("JEndDate")
                    dDateEnd = CDate(dDateEnd.AddDays(1).ToShortDateString)
                End If

                oReturnJoinDS = PSelectDSWithNOTrans("VSettleJointSaleGrid", " Where JID =-1")
                Select Case iSettleType
                    Case 0
                        oReturnContractGridDS = PSelectDSWithNOTrans("TReturnContractJoinGrid", " Where JBillID =" & iContractBillID)
                    Case 1
                        oReturnContractGridDS = PSelectDSWithNOTrans("TReturnContractGrid", " Where JBillID =" & iContractBillID)
                End Select

                Select Case iSettleType 'Caution 1,联销则用退货率即一次销，非联销则用结算率
                    Case 0
                    Case 1
                        If SystemLogic.PDSHasRows(oReturnContractGridDS) Then
                            dJointDiscRate = oReturnContractGridDS.Tables(0).Rows(0).Item("JReturnSalePer")
                        End If
                End Select
                '取出发生期在会计期内，没有结算过的客户采购数据集；
                sSqlText = ""
                Select Case iSettleType
                    Case 0
                        sSqlText = "Select TPosGridHist.JID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),JSequenceID), " _
                                 & "        JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JGridPrice =case JGridQty when 0 then 0 else JGridAmt/JGridQty end,JBillAmt=JGridAmt	from TPosGridHist  	" _
                                 & "LEFT OUTER JOIN TPosBillHist on TPosGridHist.JBillID = TPosBillHist.JBillID  " _
                                 & "        LEFT OUTER JOIN TGoods on TPosGridHist.JGoodsID = TGoods.JID  " _
                                 & "        Where JBillDate <'" & dClrDate.AddDays(1).ToShortDateString & "' and (JBillDate >='" & dDateBegin & "' and JBilldate <'" & dDateEnd & "')" _
                                 & " and TPosGridHist.JID not in (Select JUseID from TSettleJointSaleGrid Where JUseBillType =1207) " _
                                 & " and JGoodsID in (Select JGoodsID from TReturnContractJoinGrid Where JBillID = " & iContractBillID & ")" _
                                 & "         union all " _
                                 & " Select TStockIOGrid.JID,JBillType,JBillDate,JBillCode, " _
                                 & "        JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JGridPrice,JBillAmt=JGridAmt 	" _
                                 & "from TStockIOGrid  	" _
                                 & "LEFT OUTER JOIN TStockIOBill on TStockIOGrid.JBillID = TStockIOBill.JID  	" _
                                 & "LEFT OUTER JOIN TGoods on TStockIOGrid.JGoodsID = TGoods.JID  " _
                                 & "        Where JBillType in (1201,1199) and JBillDate <'" & dClrDate.AddDays(1).ToShortDateString & "' and (JBillDate >='" & dDateBegin & "' and JBillDate <'" & dDateEnd & "')" _
                                 & " and TStockIOBill.JUseID >=0  " _
                                 & "        and TStockIOGrid.JID not in (Select JUseID from TSettleJointSaleGrid Where JUseBillType in (1201,1199))" _
                                 & " and JGoodsID in (Select JGoodsID from TReturnContractJoinGrid Where JBillID =  " & iContractBillID & ") "

                    Case 1
                        sSqlText = "Select TPosGridHist.JID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),JSequenceID), " _
                                 & "        JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JGridPrice =case JGridQty when 0 then 0 else JGridAmt/JGridQty end,JBillAmt=JGridAmt	from TPosGridHist  	" _
                                 & "LEFT OUTER JOIN TPosBillHist on TPosGridHist.JBillID = TPosBillHist.JBillID  " _
                                 & "        LEFT OUTER JOIN TGoods on TPosGridHist.JGoodsID = TGoods.JID  " _
                                 & "        Where JBillDate <'" & dClrDate.AddDays(1).ToShortDateString & "' and (JBillDate >='" & dDateBegin & "' and JBilldate <'" & dDateEnd & "') " _
                                 & " and TPosGridHist.JID not in (Select JUseID from TSettleJointSaleGrid Where JUseBillType =1207)  " _
                                 & "and TPosGridHist.JSupClientID = " & iSupClientID
                End Select

                oBillAcc = PSelectWithConNoTrans(sSqlText)
                For Each oBillAccRow In oBillAcc.Tables(0).Rows

                    oSelectRow = oSystemLogic.PInsertRows(oReturnJoinDS)
                    oSystemLogic.PClearRows(oSelectRow, 0)

                    oSelectRow.Item("JUseID") = oBillAccRow.Item("JID")
                    oSelectRow.Item("JUseBillType") = oBillAccRow.Item("JBillType")
                    oSelectRow.Item("JBillCode") = oBillAccRow.Item("JBillCode")
                    oSelectRow.Item("JBillDaten") = oBillAccRow.Item("JBillDate")
                    oSelectRow.Item("JGoodsID") = oBillAccRow.Item("JGoodsID")
                    oSelectRow.Item("JGoodsCode") = oBillAccRow.Item("JGoodsCode")
                    oSelectRow.Item("JGoodsName") = oBillAccRow.Item("JGoodsName")
                    oSelectRow.Item("JModel") = oBillAccRow.Item("JModel")
                    oSelectRow.Item("JUnit") = oBillAccRow.Item("JUnit")
                    oSelectRow.Item("JGridQty") = oBillAccRow.Item("JGridQty")
                    oSelectRow.Item("JGridPrice") = oBillAccRow.Item("JGridPrice")
                    oSelectRow.Item("JBillAmt") = oBillAccRow.Item("JBillAmt")

                    Select Case iSettleType
                        Case 0
                            oRows = oReturnContractGridDS.Tables(0).Select("JGoodsID =" & oBillAccRow.Item("JGoodsID"))
                            If oRows.Length > 0 Then
                                oSelectRow.Item("JJointDisc") = oRows(0).Item("JReturnRate")
                                oSelectRow.Item("JReturnAmt") = oBillAccRow.Item("JBillAmt") * oRows(0).Item("JReturnRate") / 100

                            End If
                        Case 1
                            oSelectRow.Item("JJointDisc") = dJointDiscRate / 100
                            oSelectRow.Item("JReturnAmt") = oBillAccRow.Item("JBillAmt") * dJointDiscRate / 100

                    End Select

                Next
                If oBillAcc.Tables(0).Rows.Count = 0 Then iRetID = SystemShare.EnumErr.ErrNotExistName

            Catch ex As Exception
                oReturnJoinDS = Nothing

            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress Then
            Return PCompressDataSet(oReturnJoinDS)
        Else
            Return oReturnJoinDS
        End If
    End Function

    Public Function PSelectByFields(ByVal sVTName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSelectByFields
        sVTableName = sVTName
        If PBuildString(iDALPara) > 0 Then
            sCmdText = "Select " & sFields & " From " & sVTableName & sVSelectCondition
            PSelect()
        Else
            MyDataSet = Nothing
        End If
        If bCompress Then Return PCompressDataSet(MyDataSet) Else Return MyDataSet
    End Function

    Public Function PSelectByOrderFields(ByVal sVTName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal sOrderFields As String, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSelectByOrderFields
        sVTableName = sVTName
        If PBuildString(iDALPara) > 0 Then
            sCmdText = "Select " & sFields & " From " & sVTableName & sVSelectCondition & sOrderFields
            PSelect()
        Else
            MyDataSet = Nothing
        End If
        If Not bCompress Then
            Return MyDataSet
        Else
            MyDataSet = PCompressDataSet(MyDataSet)
            Return MyDataSet
        End If
    End Function

    Public Function PSelectGoodsByProductCode(ByVal sCode As String, ByVal iStockID As Integer, ByVal iDALPara() As Int32) As DataSet Implements IQueryData.PSelectGoodsByProductCode
        Dim oReturnGridDS As DataSet = Nothing
        Dim sType As String
        Dim oReturnGridRow As DataRow
        Dim oProductCodeRow, oReturnTempRow As DataRow
        Dim oReturnTempDs As DataSet

        Dim oProductCodeDS, oBillRowDs As DataSet
        Dim i As Integer

        If PBuildString(iDALPara) < 0 Then Return Nothing
        If oReturnGridDS Is Nothing Then
            oReturnGridDS = oSystemLogic.PBiuldGoodsDS()
        End If
        If Not oReturnGridDS.Tables(0).Columns.Contains("JProductCode") Then
            Dim oColumn As New DataColumn
            oColumn.ColumnName = "JProductCode"
            oColumn.DataType = GetType(String)
            oColumn.AllowDBNull = True
            oColumn.DefaultValue = ""
            oReturnGridDS.Tables(0).Columns.Add(oColumn)
        End If
        Try
            objConnection.Open()
            sType = "select * from VProductCodeStock where JStockID =" & iStockID & " and JProductCode like '%" & Replace(sCode, "'", "''") & "%' "
            oProductCodeDS = PSelectWithConNoTrans(sType)

            If oProductCodeDS.Tables(0).Rows.Count > 0 Then
                oReturnTempDs = New DataSet
                For i = 0 To oProductCodeDS.Tables(0).Rows.Count - 1
                    oProductCodeRow = oProductCodeDS.Tables(0).Rows(i)
                    oReturnGridRow = oSystemLogic.PInsertRows(oReturnGridDS)
                    oSystemLogic.PClearRows(oReturnGridRow, 0)
                    oReturnGridRow.Item("JGoodsID") = oProductCodeRow.Item("JGoodsID")
                    oReturnGridRow.Item("JProductCode") = oProductCodeRow.Item("JProductCode")
                    oReturnTempDs = PSelectWithConNoTrans("Select * from TGoods Where JID =" & oReturnGridRow.Item("JGoodsID"))

                    If oReturnTempDs.Tables(0).Rows.Count > 0 Then
                        oSystemLogic.PGoodsRowToRowByBarCode(oReturnGridRow, oReturnTempDs.Tables(0).Rows(0), 0)
                    End If

                    sType = "select * from tproductcode where JID =(Select Max(JID) From TProductCode Where JProductCode  = '" & Replace(oProductCodeDS.Tables(0).Rows(i).Item("JProductCode").ToString, "'", "''") & "' " & "and JBillID in (Select JID From TStockIOBill Where JBillType in (1101,1102,1106) and JUseID >= 0) )"
                    oReturnTempDs = Nothing
                    oReturnTempDs = PSelectWithConNoTrans(sType)

                    If oReturnTempDs.Tables(0).Rows.Count > 0 Then
                        oReturnTempRow = oReturnTempDs.Tables(0).Rows(0)
                        oBillRowDs = PSelectWithConNoTrans("Select * from TStockIOGrid Where JBillID =" & oReturnTempRow.Item("JBillID") & " and JGoodsID =" & oReturnTempRow.Item("JGoodsID"))


                        If oBillRowDs.Tables(0).Rows.Count > 0 Then
                            oReturnGridRow.Item("JGridPrice") = oBillRowDs.Tables(0).Rows(0).Item("JGridPrice")
                        End If

                    End If
                Next
            End If
        Catch
            oReturnGridDS = Nothing
        Finally
            objConnection.Close()

        End Try
        Return oReturnGridDS
    End Function

    Public Function PRunSqlArray(ByVal sTName As String, ByVal sSqlText() As String, ByVal iDALPara() As Int32, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PRunSqlArray
        Dim iLength As Int32 = sSqlText.Length
        Dim i As Int32
        Dim sColumn() As DataColumn
        Dim oDS As New DataSet
        ReDim sColumn(1)
        If iLength = 0 Then
            oDS = Nothing
        Else
            sVTableName = sTName
            If PBuildString(iDALPara) > 0 Then
                For i = 0 To iLength - 1
                    sCmdText = sSqlText(i)
                    PSelect()
                    If MyDataSet Is Nothing Then oDS = Nothing : Exit For
                    If i = 0 Then
                        oDS = MyDataSet.Copy
                        sColumn(0) = oDS.Tables(0).Columns("JGoodsID")
                        oDS.Tables(0).PrimaryKey = sColumn
                    Else
                        sColumn(0) = MyDataSet.Tables(0).Columns("JGoodsID")
                        MyDataSet.Tables(0).PrimaryKey = sColumn
                        oDS.Merge(MyDataSet, False, MissingSchemaAction.Add)
                    End If
                Next
            End If
        End If
        If bCompress Then Return PCompressDataSet(oDS) Else Return oDS

    End Function

    Public Function PBuildSchema(ByVal sVTName As String, ByVal iDALPara() As Int32) As DataSet Implements SystemShare.IQueryData.PBuildSchema
        sVTableName = sVTName
        If PBuildString(iDALPara) > 0 Then
            sCmdText = "SELECT TOP 0 * FROM " & sVTName
            PSelect()
        Else
            MyDataSet = Nothing
        End If
        Return MyDataSet
    End Function

    Public Function PIniDataSet(ByVal iOperationID() As Int32, ByVal sVTName() As String, ByVal iDALPara() As Int32) As DataSet() Implements IQueryData.PIniDataSet
        Dim iArrayLen, iCount As Int32
        Dim arrDS(iOperationID.Length - 1) As DataSet
        iArrayLen = iOperationID.Length
        If iArrayLen = 0 Then
            arrDS = Nothing
        Else
            If PBuildString(iDALPara) < 0 Then
                arrDS = Nothing
            Else
                For iCount = 0 To iArrayLen - 1
                    sVTableName = sVTName(iCount)
                    If iOperationID(iCount) = EnumBillOP.ADD Then
                        sCmdText = "SELECT TOP 0 * FROM " & sVTableName
                        PSelect()
                    Else
                        sCmdText = "Select name, isnullable From syscolumns where id = (select id from sysobjects where name= '" & sVTableName & "')"
                        PSelect()
                    End If
                    If MyDataSet Is Nothing Then arrDS = Nothing : Exit For
                    arrDS(iCount) = MyDataSet
                Next
            End If
        End If
        Return arrDS
    End Function

    Public Function PIniSchDataSet(ByVal iDALPara() As Int32) As DataSet Implements SystemShare.IQueryData.PIniSchDataSet
        Dim sSqlText As String = "select syscolumns.name,syscolumns.isnullable,sysobjects.name as tablename  from syscolumns" _
                                    & " left outer join sysobjects on sysobjects.id=syscolumns.id" _
                                    & " where (sysobjects.name like 'T%' or sysobjects.name in ('VOrderGrid', 'VAdjGrid', 'VInventTableGrid', 'VStockIOGrid', 'VIncomeExpensesGrid', 'VInOneAccGrid', 'VPayCollectGrid', 'VPromoSale','VClientPromoSale', 'VPayCollectAcc', 'VStockAcc', 'VLoanConsAcc', 'VStockQtyAnalyse', 'VStockIOGridAux','VOrderGridAux','VInventTableGridAux','VPurchSalePlanGrid', 'VPayCollectGoodsGrid','VPayCollectAccGrid', 'VConstruction','VConstructionGrid','VGoodsClassDisc','VQuotationGrid','VInvoiceGrid','VSettleConReturnGrid','VSettleRelationGrid','VSettleJointSaleGrid','VMemberCardIssueGrid'))  and isnullable =0 and syscolumns.name <> 'JID' order by sysobjects.name"

        If PBuildString(iDALPara) < 0 Then
            MyDataSet = Nothing
        Else
            sCmdText = sSqlText
            sVTableName = "AllTable"
            PSelect()
        End If
        Return MyDataSet

    End Function
End Class
