Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports SystemShare.SystemPara
Imports SystemShare.BASCompanyPara
Imports SystemShare.FunctionPara
Imports System.Collections.Generic
Imports SystemShare

Partial Public Class QueryData
    Inherits TransBasic
    Implements SystemShare.IQueryData

#Region "分组使用到的表字段"

#End Region


#Region "销售分析"

    ''' <summary>
    ''' 销售分析
    ''' </summary>
    Public Function PSaleStatusReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleStatusReport
        Dim dsReturn As DataSet
        Dim iGroupID As Integer = 0
        Dim Sql As String
        sVTableName = "VSaleAnalyse"
        Dim sTmpMaxDeptID As String
        sGroupByFields = Mid$(sGroupByID, 1, Len(sGroupByID) - 2)
        '按客户/供应商,必须要有显示名称.属于缺省显示,后面不用再显示
        If sGroupByID = "JGoodsID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JModel,JUnit"
            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit," _
             + "JMultiUnit,JSaleQty,JAuxStockText='',JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "
            iGroupID = 1
            If iVerID = 40 Then
                sFields += ",JGoodsAttribute"
                sGroupByFields += ",JGoodsAttribute"
            End If
        ElseIf sGroupByID = "JSupplierID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JSupplyType"
            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID, " + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "ID," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Name,JSupplyType,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "

        Else
            If sGroupByID = "JSupClientID" Then
                sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
                sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "ID," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Name ,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent "

            Else
                If sGroupByID = "JStockID" Then
                    sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
                    sFields = " JID,JBillDate,JBillCode,JBillType,JGoodsID, " + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "ID," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Name,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "
                Else '按辅助属性，GridAmt，TaxAmt字段有变化
                    If sGroupByID = "JAuxAttID1" Or sGroupByID = "JAuxAttID2" Then
                        If sGroupByID = "JAuxAttID1" Then
                            sGroupByFields = "JAuxAttID1,JClassCode1,JAuxAttName1"
                            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID,JAuxAttID1,JClassCode1,JAuxAttName1=JClassName1,JSaleQty=JAuxQty,JAuxStockText='',JSaleAmt=JAuxSaleAmt, JTaxAmt=JAuxTaxAmt,JGridAmt=JAuxGridAmt,JCostAmt=JAuxCostAmt,JGPAmt=JAuxGPAmt,JSingleGPPercent,JSupClientID "
                        Else
                            sGroupByFields = "JAuxAttID2,JClassCode2,JAuxAttName2"
                            sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID,JAuxAttID2,JClassCode2,JAuxAttName2=JClassName2,JSaleQty=JAuxQty,JAuxStockText='',JSaleAmt=JAuxSaleAmt, JTaxAmt=JAuxTaxAmt,JGridAmt=JAuxGridAmt,JCostAmt=JAuxCostAmt,JGPAmt=JAuxGPAmt,JSingleGPPercent,JSupClientID "
                        End If
                        iGroupID = 6
                    Else
                        sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
                        sFields = " JID,JBillDate,JBillCode,JBillType,JStockID,JGoodsID, " + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "ID," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Code," + Mid$(sGroupByID, 1, Len(sGroupByID) - 2) + "Name,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt,JGPAmt,JSingleGPPercent,JSupClientID "

                    End If
                End If

            End If
        End If
        sOrderFields = " order by JBillDate "

        Try
            Select Case iTradeVer
                Case 1, 4, 5, 7, 8
                    '多单位.1999.05.17
                Case 6
                    sFields = Replace(sFields, "JMultiUnit,", "")
                    sFields = Replace(sFields, "JAuxStockText='',", "")
                Case Else
                    sFields = Replace(sFields, "JMultiUnit,", "")
            End Select
            Dim sMaxDeptID As String = ""
            If sMaxDeptCon.Contains("=") Then
                sMaxDeptID = Trim(Mid$(sMaxDeptCon, sMaxDeptCon.IndexOf("=") + 2))
            ElseIf sMaxDeptCon.Contains("(") And sMaxDeptCon.Contains(")") Then
                sTmpMaxDeptID = sMaxDeptCon
                sMaxDeptID = Trim(Mid$(sTmpMaxDeptID, sTmpMaxDeptID.IndexOf("(") + 2, sTmpMaxDeptID.IndexOfAny(")") - sTmpMaxDeptID.IndexOf("(") - 1))
            End If
            sFields = sFields.Replace("'", "''")

            Sql = " exec CSaleStatus @iGroupID=" & iGroupID & ",@sFields='" & sFields & "',@sCon ='" & _
                Replace(sSelectCon, "'", "''") & "',@sOrderCon ='" & sOrderFields & "',@iCostMethod=0,@sDeptID='" & sMaxDeptID & "',@sGoodsID='" & _
                iGoodsID.ToString & "',@sBeginYM='" & iFirstYM & "',@sEndYM='" & iLastYM & "' ,@sMachineCode='" & iDALPara(2) & "'"

            dsReturn = PRunSelectCmd(Sql, iDALPara, False)

            If sMaxDeptCon <> "" Then sCon = sMaxDeptCon
            If sMaxClassCon <> "" Then
                sCon += Replace(sMaxClassCon, "JClassID", "JClassID")
            End If
            If iGoodsID <> 0 Then sCon = sCon + " and JGoodsID = " & iGoodsID.ToString

            PSetContractDescAmt(dsReturn, True, "JSaleAmt", "JCostAmt")
            dsReturn.Tables(0).Columns.Remove("JID")
            dsReturn.Tables(0).Columns.Remove("JBillDate")
            dsReturn.Tables(0).Columns.Remove("JBillCode")
            dsReturn.Tables(0).Columns.Remove("JBillType")
            If sGroupByID <> "JStockID" Then dsReturn.Tables(0).Columns.Remove("JStockID")
            If sGroupByID <> "JGoodsID" Then dsReturn.Tables(0).Columns.Remove("JGoodsID")
            If sGroupByID <> "JSupClientID" Then
                If dsReturn.Tables(0).Columns.Contains("JSupClientID") Then
                    dsReturn.Tables(0).Columns.Remove("JSupClientID")
                End If
            End If
            dsReturn.Tables(0).AcceptChanges()

            Dim sColName As String = ""
            For Each col As DataColumn In dsReturn.Tables(0).Columns
                If col.ColumnName Like "JAtt_*Qty" Then
                    sColName = sColName & "," & col.ColumnName
                End If
            Next
            If Len(sColName) > 0 Then
                sGroupByFields = sGroupByFields & ",JAuxAttID1,JClassName1"
            End If


            dsReturn = oSysRowColumn.PGroupByDataTable2(dsReturn.Tables(0), sGroupByFields, "JSaleQty,JSaleAmt,JTaxAmt,JGridAmt,JCostAmt,JGPAmt" & sColName)

        Catch ex As Exception
            Throw
        End Try
        If bCompress = True Then
            Return PCompressDataSet(dsReturn)
        Else
            Return dsReturn
        End If
    End Function

#End Region

#Region "销售订单分析"

    ''' <summary>
    ''' 销售订单分析
    ''' </summary>
    Public Function PSaleOrderStatusReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, ByVal sGroupByID As String, ByVal iTradeVer As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleOrderStatusReport
        Dim dsReturn As DataSet
        Dim Sql As String
        sVTableName = "VSaleOrderStatus"
        sGroupByFields = Mid$(sGroupByID, 1, Len(sGroupByID) - 2)

        If sGroupByID = "JGoodsID" Then
            If iTradeVer = 6 Then
                sVTableName = "VAuxSaleOrderStatus"

                Dim sTmp As String
                Dim ds As DataSet
                Dim tabName As String

                tabName = "Tmp" & iDALPara(2)
                sTmp = " if exists(select * from sysobjects where name='" & tabName & "') drop table " & tabName
                PRunSelectCmdNoReturn(sTmp, iDALPara)
                sTmp = "select * into " & tabName & " from " & sVTableName & sSelectCon
                Sql = sTmp & " select " & tabName & ".JGoodsID," & tabName & ".JGoodsCode," & tabName & ".JGoodsName," & tabName & ".JModel," & tabName & ".JUnit," & _
                    "JOrderQty=sum(" & tabName & ".JOrderQty),JOrderPrice=case sum(" & tabName & ".JOrderQty) when 0 then 0 else sum(" & tabName & ".JGridAmt)/sum(" & tabName & ".JOrderQty) end," & _
                    "JGridAmt=sum(" & tabName & ".JGridAmt)," & tabName & ".JAuxAttID1," & tabName & ".JAuxAttCode1," & tabName & ".JAuxAttName1"
                ds = PSelectByOrderFields("TGoodsAuxAtt", " JID,JClassName ", " where JFunctionID=30040 and JID in (select JAuxAttID2 from " & sVTableName & sSelectCon & ") ", " order by JAttOrderID,JClassCode ", iDALPara, False)

                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    iSizeID = CType(ds.Tables(0).Rows(i)("JID"), Integer)
                    Sql += ",JOrderQty_" & iSizeID & "=isnull((select sum(JOrderQty) from " & tabName & " as " & tabName & "_" & iSizeID & " where " & tabName & "_" & iSizeID & ".JGoodsID=" & tabName & ".JGoodsID " & "and " & tabName & "_" & _
                        iSizeID & ".JAuxAttID1=" & tabName & ".JAuxAttID1 and " & tabName & "_" & iSizeID & ".JAuxAttID2=" & iSizeID & "),0)"
                Next

                Sql += " from " & tabName & " group by " & tabName & ".JGoodsCode," & tabName & ".JGoodsID," & tabName & ".JGoodsName," & tabName & ".JModel," & tabName & ".JUnit," & tabName & ".JAuxAttCode1," & tabName & ".JAuxAttID1," & tabName & ".JAuxAttName1 "
                Sql += "Drop table " & tabName
                dsReturn = PRunSelectCmd(Sql, iDALPara, False)
                If bCompress = True Then
                    Return PCompressDataSet(dsReturn)
                Else
                    Return dsReturn
                End If
            Else
                If iVerID = 40 Then
                    sGroupByFields = " Group by JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JColorName"
                    sFields = " JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit, JColorName" _
                    + ",sum(JOrderQty) as JOrderQty,JAuxStockText='',JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt "
                Else
                    sGroupByFields = " Group by JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit"
                    sFields = " JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit" _
                    + ",sum(JOrderQty) as JOrderQty,JAuxStockText='',JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt "
                End If
            End If
        ElseIf sGroupByID = "JBillID" Then
            If iVerID = 40 Then
                sGroupByFields = " Group by JID,JBillDate,JBillCode,JBillType,JDeptID,JDeptName,JStockID,JStockName,JSupClientID,JSupClientName,JGoodsID,JGoodsCode,JGoodsName,JBillColorName,JOrderPrice,JTaxOrderPrice,JTaxRate,JDiscRate order by Jbilldate "
                sFields = " JID,JBillDate,JBillCode,JBillType,JDeptID,JDeptName,JStockID,JStockName,JSupClientID,JSupClientName,JGoodsID,JGoodsCode,JGoodsName" _
                    & ",JColorName=JBillColorName, sum(JOrderQty) as JOrderQty,JOrderPrice,JTaxOrderPrice,JTaxRate,JDiscRate,sum(JGridAmt) as JGridAmt "
            Else
                sGroupByFields = " Group by JID,JBillDate,JBillCode,JBillType,JDeptID,JDeptName,JStockID,JStockName,JSupClientID,JSupClientName,JGoodsID,JGoodsCode,JGoodsName,JOrderPrice,JTaxOrderPrice,JTaxRate,JDiscRate order by Jbilldate "
                sFields = " JID,JBillDate,JBillCode,JBillType,JDeptID,JDeptName,JStockID,JStockName,JSupClientID,JSupClientName,JGoodsID,JGoodsCode,JGoodsName" _
                    & ",sum(JOrderQty) as JOrderQty,JOrderPrice,JTaxOrderPrice,JTaxRate,JDiscRate,sum(JGridAmt) as JGridAmt "
            End If
        ElseIf sGroupByID = "JSupplierID" Then
            sGroupByFields = " Group by JSupplierID,JSupplierCode,JSupplierName,JSupplyType,JGoodsID,JGoodsCode,JGoodsName "
            sFields = " JSupplierID,JSupplierCode,JSupplierName,JSupplyType,JGoodsID,JGoodsCode,JGoodsName" _
                    & ",sum(JOrderQty) as JOrderQty,JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt "

        Else
            If sGroupByID = "JSupClientID" Then
                sGroupByFields = "  Group by JSupClientID,JSupClientCode,JSupClientName,JGoodsID,JGoodsCode,JGoodsName "
                sFields = " JSupClientID,JSupClientCode,JSupClientName,JGoodsID,JGoodsCode,JGoodsName" _
                        & ",sum(JOrderQty) as JOrderQty,JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt "

            Else
                If sGroupByID = "JStockID" Then
                    sGroupByFields = "  Group by JStockID,JStockCode,JStockName,JGoodsID,JGoodsCode,JGoodsName "
                    sFields = " JStockID,JStockCode,JStockName,JGoodsID,JGoodsCode,JGoodsName" _
                            & ",sum(JOrderQty) as JOrderQty,JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt  "
                Else
                    If sGroupByID = "JDeptID" Then
                        sGroupByFields = "  Group by JDeptID,JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName "
                        sFields = " JDeptID,JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName" _
                                & ",sum(JOrderQty) as JOrderQty,JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt  "
                    Else
                        sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JGoodsID,JGoodsCode,JGoodsName "
                        sFields = sGroupByFields & ",sum(JOrderQty) as JOrderQty,JOrderPrice=case isnull(sum(JOrderQty),0) when 0  then 0 else sum(JGridAmt)/sum(JOrderQty) end ,sum(JGridAmt) as JGridAmt "
                        sGroupByFields = " Group by " + sGroupByFields
                    End If
                End If
            End If
        End If
        Try
            dsReturn = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sGroupByFields, iDALPara, False)
        Catch ex As Exception
            Throw
        End Try
        If bCompress = True Then
            Return PCompressDataSet(dsReturn)
        Else
            Return dsReturn
        End If
    End Function

#End Region

End Class
