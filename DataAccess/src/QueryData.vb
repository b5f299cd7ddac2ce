' Builds DataSets from SQL Server system catalogs and from individual tables for callers of
' IQueryData. Each method first passes iDALPara to PBuildString. Most work goes through state
' shared with the base class: a method sets sCmdText and sVTableName, calls PSelect, and then
' reads MyDataSet at once, because the next PSelect replaces it. Each method returns Nothing, or
' the PBuildString status, when that setup step does not succeed.
Imports System.Data
Imports SystemShare

Partial Public Class QueryData
    Inherits TransBasic
    Implements IQueryData

#Region "常规方法"

    ''' <summary>
    ''' 从SQL中获取所有表的数据格式
    ''' </summary>
    ''' <remarks>
    ''' 此方法主要解决数据库NuliI问题
    ''' </remarks>
    Public Function PIniAllDataSet(ByVal iDALPara As Integer()) As System.Data.DataSet() Implements IQueryData.PIniAllDataSet
        ' A negative PBuildString result stops the method here, but zero still goes on, while
        ' PReadSchema and PSelectIntoID need a positive result.
        If PBuildString(iDALPara) < 0 Then Return Nothing
        Dim dsTempTable() As DataSet
        ' Gets the names of objects that start with T plus a fixed list of views, sorted by name,
        ' so the returned array indexes follow that order.
        sCmdText = "select name from sysobjects " & _
         "where name like 'T%' or name in ('VOrderGrid', 'VAdjGrid', 'VInventTableGrid', 'VStockIOGrid', 'VIncomeExpensesGrid', " & _
         "'VInOneAccGrid', 'VPayCollectGrid', 'VPromoSale','VClientPromoSale', 'VPayCollectAcc',  'VStockAcc', 'VLoanConsAcc', " & _
         "'VStockQtyAnalyse','VStockIOGridAux','VOrderGridAux','VInventTableGridAux','VPurchSalePlanGrid','VPayCollectGoodsGrid'," & _
         "'VPayCollectAccGrid','VConstruction','VConstructionGrid','VGoodsClassDisc','VQuotationGrid','VSettleConReturnGrid'," & _
         "'VSettleRelationGrid','VSettleJointSaleGrid','VMemberCardIssueGrid','VShiftRecordGrid','VPosAdjGrid','VProductCodeReplaceGrid','VRepairGrid') order by name"
        sVTableName = "AllTable"
        PSelect()
        If MyDataSet Is Nothing Then Return Nothing
        ' The list is copied because each PSelect in the loop overwrites MyDataSet.
        Dim dsTemp As DataSet = MyDataSet.Copy
        ' One slot per name; when the query returns no rows, the bound is -1 and the array is
        ' empty.
        ReDim dsTempTable(dsTemp.Tables(0).Rows.Count - 1)
        Try
            If Not dsTemp Is Nothing Then
                If dsTemp.Tables(0).Rows.Count > 0 Then
                    For i As Integer = 0 To dsTemp.Tables(0).Rows.Count - 1 Step 1
                        sVTableName = dsTemp.Tables(0).Rows(i).Item("name")
                        ' TOP 0 returns no rows, only the columns, so each element holds the empty
                        ' structure of one table or view.
                        sCmdText = "SELECT TOP 0 * FROM " & sVTableName
                        PSelect()
                        ' If any single query returns nothing, the whole result becomes Nothing,
                        ' not a partial array.
                        If MyDataSet Is Nothing Then
                            dsTempTable = Nothing
                            Exit For
                        End If
                        dsTempTable(i) = MyDataSet
                    Next
                End If
            End If
        Catch ex As Exception
            ' Any exception is dropped, and the array is returned as filled so far.
            ex.ToString()
        End Try
        Return dsTempTable
    End Function


    Public Function PReadSchema(ByVal sVTName As String, ByVal iDALPara As Integer()) As System.Data.DataSet Implements IQueryData.PReadSchema
        sVTableName = sVTName
        If PBuildString(iDALPara) > 0 Then
            ' Reads each column's name and nullable flag. Single quotes are doubled so the name
            ' stays inside the SQL literal.
            sCmdText = "Select name, isnullable From syscolumns where id = " & _
               "(select id from sysobjects where name= '" & Replace(sVTName, "'", "''") & "')"
            PSelect()
        Else
            MyDataSet = Nothing
        End If
        Return MyDataSet
    End Function

    Public Function PSelectIntoID(ByVal sVTName As String, ByVal sVSelectCondition As String, ByVal iDALPara As Integer()) As Integer Implements IQueryData.PSelectIntoID
        Dim iSelectIntoID As Integer = 0
        Dim iResult As Integer
        iResult = PBuildString(iDALPara)
        sVTableName = sVTName

        ' A zero or negative PBuildString status is returned in place of a record ID.
        If iResult > 0 Then
            iSelectIntoID = PFindRecord(sVTName, sVSelectCondition)
        Else
            iSelectIntoID = iResult
        End If

        Return iSelectIntoID
    End Function

    Public Function PGetPriceFromTGoodsPriceOrTGoods(ByVal iGoodsID As Integer, ByVal iDeptID As Integer, ByVal iGetPriceType As Integer, ByVal iDALPara As Integer()) As DataSet Implements IQueryData.PGetPriceFromTGoodsPriceOrTGoods
        Dim bN As Boolean
        Dim dsTemp As DataSet = Nothing
        bN = False
        If PBuildString(iDALPara) < 0 Then Return Nothing
        Try
            ' One connection is opened for the selects below and closed in Finally, even after an
            ' error.
            objConnection.Open()
            Select Case iGetPriceType
                ' Type 0 prefers the department's row in TGoodsPrice. For example, department 3
                ' and goods 10 with no such row fall back to the TGoods row where JID = 10.
                Case 0 '判断是否存在商品的个性化价格
                    dsTemp = PSelectDSWithNOTrans("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & iGoodsID) '优先查找个性化价格
                    If dsTemp.Tables(0).Rows.Count = 0 Then
                        bN = True
                    End If
                    If bN = True Then dsTemp = PSelectDSWithNOTrans("TGoods", " Where JID =" & iGoodsID)
                Case 1
                    dsTemp = PSelectDSWithNOTrans("TGoods", " Where JID =" & iGoodsID)
                Case 2
                    dsTemp = PSelectDSWithNOTrans("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & iGoodsID)
            End Select
        Catch ex As Exception

        Finally
            objConnection.Close()
        End Try
        ' This is Nothing when iGetPriceType is not 0, 1 or 2, or when a select throws before
        ' dsTemp is assigned.
        Return dsTemp
    End Function

#End Region

End Class
