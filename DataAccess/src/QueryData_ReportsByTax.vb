Option Explicit On
Imports SystemShare
Partial Public Class QueryData
    Inherits TransBasic
    Implements IQueryData

    '按销售税目统计表
    Public Function PSaleStatusReportByTax(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iDALPara() As Integer, _
                                   Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleStatusReportByTax
        sVTableName = "VSaleAnalyse"
        sGroupByFields = Mid(sGroupByID, 1, Len(sGroupByID) - 2)
        If sGroupByID = "JGoodsID" Then
            sGroupByFields &= "Code," & sGroupByFields & "ID," & sGroupByFields & "Name,JModel,JUnit"
            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSaleQty,JAuxStockText='',JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "
            If SystemPara.iVerID = 40 Then
                sFields &= ",JColorName"
                sGroupByFields &= ",JColorName"
            End If
        ElseIf sGroupByID = "JSupplierID" Then
            sGroupByFields &= "Code," & sGroupByFields & "ID," & sGroupByFields & "Name,JSupplyType"
            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID,JSupplierCode,JSupplierID,JSupplierName,JSupplyType,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "
        ElseIf sGroupByID = "JSupClientID" Then
            sGroupByFields &= "Code," & sGroupByFields & "ID," & sGroupByFields & "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID," & sGroupByFields & ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent "
        ElseIf sGroupByID = "JStockID" Then
            sGroupByFields &= "Code," & sGroupByFields & "ID," & sGroupByFields & "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JGoodsID," & sGroupByFields & ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "
        Else
            sGroupByFields &= "Code," & sGroupByFields & "ID," & sGroupByFields & "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID," & sGroupByFields & ",JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "
        End If
        sOrderFields = " order by JBillDate "
        Dim dsResult As DataSet
        Try
            dsResult = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)

            If sMaxDeptCon <> "" Then
                sCon = sMaxDeptCon
            End If
            If sMaxClassCon <> "" Then
                sCon &= Replace(sMaxClassCon, "JClassID", "JClassID")
            End If
            If iGoodsID <> 0 Then
                sCon &= " and JGoodsID = " & iGoodsID.ToString
            End If
            PSetContractDescAmt(dsResult, True, "JSaleAmt", "JCostAmt")

            dsResult.Tables(0).Columns.Remove("JID")
            dsResult.Tables(0).Columns.Remove("JBillDate")
            dsResult.Tables(0).Columns.Remove("JBillCode")
            dsResult.Tables(0).Columns.Remove("JBillType")
            If sGroupByID <> "JStockID" Then
                dsResult.Tables(0).Columns.Remove("JStockID")
            End If
            If sGroupByID <> "JGoodsID" Then
                dsResult.Tables(0).Columns.Remove("JGoodsID")
            End If
            If sGroupByID <> "JSupClientID" Then
                If dsResult.Tables(0).Columns.Contains("JSupClientID") = True Then
                    dsResult.Tables(0).Columns.Remove("JSupClientID")
                End If
            End If
            dsResult.Tables(0).AcceptChanges()
            dsResult = oSysRowColumn.PGroupByDataTable2(dsResult.Tables(0), sGroupByFields, "JSaleQty,JSaleAmt,JTaxAmt,JGridAmt,JCostAmt,JGPAmt")
        Catch er As Exception
            Throw
        End Try

        If bCompress Then
            Return PCompressDataSet(dsResult)
        Else
            Return dsResult
        End If
    End Function
    Public Function PSaleProfitDeatilReport2(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal iFuncID As Integer, ByVal iDALPara() As Integer, _
                                   Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleProfitDeatilReport2
        sVTableName = "VSaleAnalyse"
        If iFuncID = 61209 Then
            sFields = " JID,JDeptID,JDeptCode,JDeptName,JBillDate,JBillCode,JBillType, JSupClientCode,JSupClientName,JGoodsCode,JGoodsName,JGoodsID,JModel,JUnit,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JHandleName,JMemo,JSupClientID "
        Else
            sFields = " JID,JDeptID,JDeptCode,JDeptName,JBillDate,JBillCode,JBillType,JSupClientCode=JSecondDeptCode,JSupClientName=JSecondDeptName,JGoodsCode,JGoodsName,JGoodsID,JModel,JUnit,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JHandleName,JMemo,JSupClientID "
        End If
        If SystemPara.iVerID = 40 Then
            sFields &= ",JColorName"
        End If
        sOrderFields = " order by JBillDate "
        Dim dsResult As DataSet
        Try
            dsResult = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)

            If sMaxDeptCon <> "" Then
                sCon = sMaxDeptCon
            End If
            If sMaxClassCon <> "" Then
                sCon &= sMaxClassCon
            End If
            If iGoodsID <> 0 Then
                sCon &= " and JGoodsID = " & iGoodsID.ToString
            End If
            PSetContractDescAmt(dsResult, True, "JSaleAmt", "JCostAmt")
            If dsResult.Tables(0).Columns.Contains("JSupClientID") = True Then
                dsResult.Tables(0).Columns.Remove("JSupClientID")
            End If
            dsResult.Tables(0).AcceptChanges()
        Catch er As Exception
            Throw
        End Try
        If bCompress Then
            Return PCompressDataSet(dsResult)
        Else
            Return dsResult
        End If
    End Function

End Class
