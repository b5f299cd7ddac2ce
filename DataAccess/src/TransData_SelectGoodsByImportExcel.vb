' Turns rows imported from a spreadsheet (oDS) into grid lines for the bill in oBillDS and returns
' them as a DataSet, compressed when bCompress is set. When bAutoAddGoods is set, it first inserts
' goods codes that are not yet in TGoods as one transaction. Later, for each matched goods it may
' add a TMultiUnit barcode and then runs CExecGoodsAndMultiUnit. Bill type 1409 takes its own
' path, which only fills the new-price columns of VPosAdjGrid lines. Other bills fill
' VInventTableGrid lines (type 1407) or VStockIOGrid lines with quantity, amount, price and unit.
' Each sheet row is matched through the filter PGetSeleConByExcel builds from the sSeleStandard
' columns, and rows whose goods are not found are listed in sRetErrCode.
Imports SystemShare
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class TransData
    Inherits TransBasic
    Implements SystemShare.ITransData

    ''' <summary>
    ''' Goes through up to three connection sessions in order: auto-adding goods, then either the
    ''' price-adjustment path or the summing path. Each session opens objConnection and closes it in
    ''' a Finally block. sRetErrCode collects the keys of unmatched rows, but any caught exception
    ''' replaces its whole content with the exception text.
    ''' </summary>
    Public Function PSelectGoodsByImportExcel(ByVal oBillDS As DataSet, ByVal oDS As DataSet, ByRef sRetErrCode As String, ByVal sSeleStandard() As String, ByVal bSumQty As Boolean, ByVal bTrans As Boolean, ByVal bDeftJunit As Boolean, ByVal bAutoAddGoods As Boolean, ByVal bNegative As Boolean, ByVal dMemberDiscRate As Decimal, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.ITransData.PSelectGoodsByImportExcel
        ' Stays Nothing when PBuildString fails, so EndFunction then passes Nothing to
        ' PCompressDataSet or returns it as it is.
        Dim oDSRet As DataSet = Nothing
        Dim oDSSingle As DataSet
        Dim oRow As DataRow
        Dim oRowSingle As DataRow
        ' Column and value lists for one TMultiUnit insert. They are reset after each insert so
        ' they never carry values over from one sheet row to the next.
        Dim sInsertMultiUnit As String = ""
        Dim sInsertMultiValue As String = ""
        Dim sMultiCmdText As String = ""

        ' A negative result from PBuildString skips all database work and jumps straight to the
        ' return step.
        If (PBuildString(iDALPara) < 0) Then
            GoTo EndFunction
        End If
        If (bAutoAddGoods) Then
            Dim sInsertGoods As String = ""
            Dim sInsertGoodsColumn As String = ""
            Dim sInsertGoodsValue As String = ""
            ' The inserts are only collected here and run after the loop, so the TGoods lookup
            ' cannot see codes added by earlier sheet rows. This dictionary stops a repeated code
            ' from being inserted twice. Keys are right-trimmed and case-insensitive, so "A01" and
            ' "a01 " count as the same code.
            Dim oNewGoodsCodes As New System.Collections.Generic.Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            ' The transaction is opened before the loop so that every PSelectWithTrans lookup and
            ' the final batch insert run inside it.
            Me.objConnection.Open()
            Me.objTrans = Me.objConnection.BeginTransaction
            Try
                If oDS.Tables(0).Columns.Contains("JGoodsCode") Then
                    For Each oRow In oDS.Tables(0).Rows
                        ' Rows with a blank code are not inserted. They fall through to the
                        ' empty-list check below and are skipped there.
                        If Trim(oRow("JGoodsCode") & "") <> "" Then
                            Dim dsCheckGoods As DataSet = Me.PSelectWithTrans("select * from TGoods where JGoodsCode='" & Replace(oRow("JGoodsCode") & "", "'", "''") & "'")
                            If dsCheckGoods.Tables.Count > 0 Then
                                ' An empty result means the code is not in TGoods yet. A code that
                                ' already exists jumps to the next row through the Else branch.
                                If dsCheckGoods.Tables(0).Rows.Count = 0 AndAlso Not oNewGoodsCodes.ContainsKey(RTrim(oRow("JGoodsCode") & "")) Then
                                    oNewGoodsCodes.Add(RTrim(oRow("JGoodsCode") & ""), True)
                                    For iCols As Integer = 0 To oDS.Tables(0).Columns.Count - 1
                                        Dim sColumnName As String = oDS.Tables(0).Columns(iCols).ColumnName
                                        ' Only sheet columns that also exist in TGoods go into the
                                        ' insert; all other columns are ignored.
                                        If dsCheckGoods.Tables(0).Columns.Contains(sColumnName) = False Then
                                            Continue For
                                        End If
                                        If sColumnName = "JClassID" Then
                                            ' The sheet holds a class code, and the insert needs
                                            ' the matching TBasicSort JID for function 30600. If
                                            ' no class matches, the column is left out of the
                                            ' insert entirely.
                                            Dim dsClass As DataSet = Me.PSelectWithTrans("select JID from TBasicSort where JFunctionID=30600 and JClassCode='" & Replace(Trim(oRow(sColumnName)), "'", "''") & "'")
                                            If dsClass IsNot Nothing AndAlso dsClass.Tables(0).Rows.Count > 0 Then
                                                sInsertGoodsColumn = sInsertGoodsColumn & sColumnName & ","
                                                sInsertGoodsValue = sInsertGoodsValue & dsClass.Tables(0).Rows(0)("JID") & ","
                                                Continue For
                                            End If
                                            Continue For
                                        End If

                                        ' Unlike JClassID, a brand code with no match is not
                                        ' skipped. It falls through to the generic branch below
                                        ' and is inserted as given.
                                        If sColumnName = "JBrandID" Then
                                            Dim dsClass As DataSet = Me.PSelectWithTrans("select JID from TBrand where  JClassCode='" & Replace(Trim(oRow(sColumnName)), "'", "''") & "'")
                                            If dsClass IsNot Nothing AndAlso dsClass.Tables(0).Rows.Count > 0 Then
                                                sInsertGoodsColumn = sInsertGoodsColumn & sColumnName & ","
                                                sInsertGoodsValue = sInsertGoodsValue & dsClass.Tables(0).Rows(0)("JID") & ","
                                                Continue For
                                            End If
                                        End If

                                        ' Works like the brand case: a supplier code with no match
                                        ' in TSupclient falls through and is inserted as raw sheet
                                        ' text.
                                        If sColumnName = "JSupClientID" Then
                                            Dim dsClass As DataSet = Me.PSelectWithTrans("select JID from TSupclient where JFunctionID=30800 and JSupClientCode='" & Replace(Trim(oRow(sColumnName)), "'", "''") & "'")
                                            If dsClass IsNot Nothing AndAlso dsClass.Tables(0).Rows.Count > 0 Then
                                                sInsertGoodsColumn = sInsertGoodsColumn & sColumnName & ","
                                                sInsertGoodsValue = sInsertGoodsValue & dsClass.Tables(0).Rows(0)("JID") & ","
                                                Continue For
                                            End If
                                        End If

                                        ' Columns with "M_" in their name describe a multi-unit
                                        ' and are handled in the second pass, so they are never
                                        ' sent to TGoods.
                                        If sColumnName.Contains("M_") = False Then
                                            sInsertGoodsColumn = sInsertGoodsColumn & sColumnName & ","
                                            If sColumnName = "JUnit" Then
                                                ' The space-stripped unit is also written back into
                                                ' the caller's oDS row. For example, "box 12"
                                                ' becomes "box12" in both the row and the insert.
                                                oRow(sColumnName) = Replace(oRow(sColumnName), " ", "")
                                            End If
                                            ' The TGoods column type decides the quoting. Strings
                                            ' are quoted and have single quotes doubled, so O'Neil
                                            ' becomes 'O''Neil'; other types go through
                                            ' FormatSqlNumber.
                                            If dsCheckGoods.Tables(0).Columns(sColumnName).DataType Is GetType(String) Then
                                                sInsertGoodsValue = sInsertGoodsValue & "'" & Replace(oRow(sColumnName) & "", "'", "''") & "'" & ","
                                            Else
                                                If IsDBNull(oRow(sColumnName)) Then
                                                    ' A null numeric cell is replaced with 0 in the oDS
                                                    ' row itself before it is formatted, so the insert
                                                    ' gets 0 rather than an empty value.
                                                    oRow(sColumnName) = 0
                                                End If
                                                sInsertGoodsValue = sInsertGoodsValue & FormatSqlNumber(oRow(sColumnName)) & ","
                                            End If
                                        End If
                                    Next
                                Else
                                    Continue For
                                End If
                            End If
                        End If

                        ' Removes the trailing comma left by the column and value lists built
                        ' above.
                        If sInsertGoodsColumn.Length > 0 Then
                            sInsertGoodsColumn = Left(sInsertGoodsColumn, sInsertGoodsColumn.Length - 1)
                        End If
                        If sInsertGoodsValue.Length > 0 Then
                            sInsertGoodsValue = Left(sInsertGoodsValue, sInsertGoodsValue.Length - 1)
                        End If
                        If sInsertGoodsColumn = "" Or sInsertGoodsValue = "" Then
                            Continue For
                        Else
                            ' Appends this row's insert to the batch. It adds fixed defaults: zero
                            ' for the four flag columns, an empty JGoodsAttribute, and today's
                            ' date as yyyyMMdd in invariant culture.
                            sInsertGoods = sInsertGoods & " insert into TGoods (" & sInsertGoodsColumn & ",JEditDeptID,JShareUse,JPosIntegral,JSex,JGoodsAttribute,JModifyTime ) values(" _
                                & sInsertGoodsValue & ",0,0,0,0,'','" & Now.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "')"
                            ' sCmdText is given the whole batch collected so far, not just this
                            ' row's statement. That is why a single PUpdateByCmd after the loop
                            ' covers every new goods.
                            sCmdText = sInsertGoods
                            sInsertGoodsColumn = ""
                            sInsertGoodsValue = ""
                        End If
                    Next

                    If Not sCmdText = "" Then
                        Me.PUpdateByCmd()
                    End If

                End If
                ' All goods inserts commit or roll back together. Any failure rolls back the whole
                ' batch, its cause goes into sRetErrCode, and the import continues with the existing
                ' catalogue.
                Me.objTrans.Commit()
            Catch ex As Exception
                ' Any failure here, whether in a lookup or in the batch insert, undoes every goods
                ' insert from this call.
                Me.objTrans.Rollback()
                sRetErrCode = ex.ToString
            Finally
                Me.objConnection.Close()
            End Try
        End If

        If oBillDS.Tables.Count > 0 AndAlso oBillDS.Tables(0).Rows.Count > 0 Then
            ' Bill type 1409 goes down a separate path. This path only copies sheet prices into
            ' the new-price columns and never sums quantities or adds multi-units.
            If oBillDS.Tables(0).Columns.Contains("JBIllType") AndAlso oBillDS.Tables(0).Rows(0)("JBIllType") = 1409 Then
                Try
                    Me.objConnection.Open()
                    ' The JID = -1 filter is used to get the column layout of VPosAdjGrid, which
                    ' every result line is then cloned from.
                    oDSRet = Me.PSelectDSWithNOTrans("VPosAdjGrid", " Where JID =-1")
                    If Not oDSRet.Tables(0).Columns.Contains("JGridOrderID") Then
                        oDSRet.Tables(0).Columns.Add("JGridOrderID", Type.GetType("System.Int32"))
                    End If
                    For Each oRow In oDS.Tables(0).Rows
                        ' Each sheet row is built in its own clone of the result schema and merged
                        ' only once it is complete. Until then, the Select on oDSRet sees only
                        ' lines that are already accepted.
                        oDSSingle = oDSRet.Clone
                        oRowSingle = Me.oSystemLogic.PInsertRows(oDSSingle)
                        Me.oSystemLogic.PClearRows(oRowSingle, 0)
                        Dim dPrice As Decimal = 0
                        Dim sFunction As String
                        sFunction = Me.PGetSeleConByExcel(oDSSingle.Tables(0), oRow, sSeleStandard)
                        ' The same filter string is used both to look for a line already in the
                        ' result and to look up the goods.
                        Dim dr As DataRow() = oDSRet.Tables(0).Select(sFunction)
                        Dim sname As String
                        ' If a line for the same goods is already in the result, the later sheet
                        ' row is dropped without any message.
                        If dr.Length > 0 Then
                        Else
                            Me.PFindAdjPriceGoodsByExcel(sFunction, oDSSingle)
                            ' The test relies on JGoodsID staying at or below zero when
                            ' PFindAdjPriceGoodsByExcel matches nothing.
                            If oRowSingle("JGoodsID") > 0 Then
                                '将oDS中数据赋值到oRowSingle中.
                                Dim oColumn As DataColumn
                                ' Only the eight price columns below are mapped, each into its
                                ' JNew counterpart; every other sheet column is ignored here.
                                For Each oColumn In oRow.Table.Columns
                                    Select Case oColumn.ColumnName
                                        Case "JPointSalePrice" : oRowSingle("JNewPointSalePrice") = oRow(oColumn.ColumnName)
                                        Case "JSale3Price" : oRowSingle("JNewSale3Price") = oRow(oColumn.ColumnName)
                                        Case "JSale4Price" : oRowSingle("JNewSale4Price") = oRow(oColumn.ColumnName)
                                        Case "JSale5Price" : oRowSingle("JNewSale5Price") = oRow(oColumn.ColumnName)
                                        Case "JSale6Price" : oRowSingle("JNewSale6Price") = oRow(oColumn.ColumnName)
                                        Case "JSale7Price" : oRowSingle("JNewSale7Price") = oRow(oColumn.ColumnName)
                                        Case "JWholesalePrice" : oRowSingle("JNewWholeSalePrice") = oRow(oColumn.ColumnName)
                                        Case "JRefCostPrice" : oRowSingle("JNewRefCostPrice") = oRow(oColumn.ColumnName)
                                    End Select
                                Next
                                oDSRet.Merge(oDSSingle)
                            Else
                                ' Builds a key for the unmatched row by joining its sSeleStandard
                                ' values with "_". With the standard {JGoodsCode, JColor} and the
                                ' values A01 and Red, sRetErrCode gets "A01_Red ".
                                sname = ""
                                Dim int As Integer
                                For int = 0 To sSeleStandard.Length - 1
                                    sname = sname & oRow.Item(sSeleStandard(int)) & "_"
                                Next
                                If Len(sname) > 0 Then
                                    sname = Mid(sname, 1, Len(sname) - 1)
                                End If
                                sRetErrCode = sRetErrCode & sname & " "
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An exception replaces any unmatched-row keys collected earlier with the
                    ' exception text.
                    sRetErrCode = ex.ToString
                Finally
                    Me.objConnection.Close()
                End Try
                ' Skips the summing path, so the adjustment lines are returned as they stand.
                GoTo EndFunction
            End If
        End If

        'Sum Rows
        Try
            Me.objConnection.Open()
            ' Bill type 1407 uses the VInventTableGrid layout. All other bill types, and bills
            ' with no JBIllType column, fall back to VStockIOGrid.
            If oBillDS.Tables(0).Columns.Contains("JBIllType") Then
                If oBillDS.Tables(0).Rows(0)("JBIllType") = 1407 Then
                    oDSRet = Me.PSelectDSWithNOTrans("VInventTableGrid", " Where JID =-1")
                    If Not oDSRet.Tables(0).Columns.Contains("JGridOrderID") Then
                        oDSRet.Tables(0).Columns.Add("JGridOrderID", Type.GetType("System.Int32"))
                    End If
                End If
            End If
            If oDSRet Is Nothing Then
                oDSRet = Me.PSelectDSWithNOTrans("VStockIOGrid", " Where JID =-1")
                ' The column is added as Int32 when the view lacks it, so every result line can
                ' carry a grid order value.
                If Not oDSRet.Tables(0).Columns.Contains("JGridOrderID") Then
                    oDSRet.Tables(0).Columns.Add("JGridOrderID", Type.GetType("System.Int32"))
                End If
            End If

            For Each oRow In oDS.Tables(0).Rows
                oDSSingle = oDSRet.Clone
                oRowSingle = Me.oSystemLogic.PInsertRows(oDSSingle)
                Me.oSystemLogic.PClearRows(oRowSingle, 0)
                Dim dPrice As Decimal = 0
                Dim sFunction As String
                sFunction = Me.PGetSeleConByExcel(oDSSingle.Tables(0), oRow, sSeleStandard)
                Dim dr As DataRow() = oDSRet.Tables(0).Select(sFunction)
                Dim sname As String
                ' With bSumQty set, the first sheet row of a goods has already summed every
                ' matching row through drsum, so later duplicates are skipped. Without bSumQty,
                ' each sheet row becomes its own line, even if the same goods repeats.
                If dr.Length > 0 And bSumQty Then
                Else
                    Me.PFindGoodsByExcel(sFunction, oDSSingle)
                    ' Rows whose goods stay unmatched after PFindGoodsByExcel go to the Else
                    ' branch and are listed in sRetErrCode.
                    If oRowSingle("JGoodsID") > 0 Then

                        If bAutoAddGoods Then

                            'Insert Multi Unit
                            If oRow.Table.Columns.Contains("M_JBarCode") And oRow.Table.Columns.Contains("M_JTransRate") Then
                                ' Both cells must be non-null and non-empty before a new
                                ' multi-unit is considered.
                                If Not (oRow("M_JBarCode") Is DBNull.Value) And Not (oRow("M_JTransRate") Is DBNull.Value) Then
                                    If oRow("M_JBarCode") <> "" And oRow("M_JTransRate") <> "" Then
                                        ' When bTrans is off, only a rate that is positive and not
                                        ' 1 is treated as a real extra unit. For example, a rate
                                        ' of 1 jumps to Jump and skips the insert, while a rate of
                                        ' 6 goes on.
                                        If bTrans = False Then
                                            If oRow("M_JTransRate") <> 1 And oRow("M_JTransRate") > 0 Then
                                            Else
                                                GoTo Jump
                                            End If
                                        End If
                                        ' A barcode that already exists in TMultiUnit is never
                                        ' inserted again; only an empty lookup result builds the
                                        ' insert.
                                        Dim dsCheckMultiUnit As DataSet = Me.PSelectDS("TMultiUnit", " where JBarCode='" & Replace(oRow.Item("M_JBarCode") & "", "'", "''") & "'")
                                        If dsCheckMultiUnit.Tables.Count > 0 Then
                                            If dsCheckMultiUnit.Tables(0).Rows.Count = 0 Then
                                                If dsCheckMultiUnit.Tables(0).Columns.Contains("JBarCode") Then
                                                    sInsertMultiUnit = sInsertMultiUnit & "JBarCode" & ","
                                                    sInsertMultiValue = sInsertMultiValue & "'" & Replace(oRow.Item("M_JBarCode") & "", "'", "''") & "'" & ","
                                                End If

                                                If dsCheckMultiUnit.Tables(0).Columns.Contains("JTransRate") Then
                                                    sInsertMultiUnit = sInsertMultiUnit & "JTransRate" & ","
                                                    ' The rate is written as a quoted string, not
                                                    ' through FormatSqlNumber like the point-sale price
                                                    ' below.
                                                    sInsertMultiValue = sInsertMultiValue & "'" & Replace(oRow.Item("M_JTransRate") & "", "'", "''") & "'" & ","
                                                End If

                                                If dsCheckMultiUnit.Tables(0).Columns.Contains("JUnit") Then
                                                    If oRow.Table.Columns.Contains("M_JUnit") Then
                                                        oRow.Item("M_JUnit") = Replace(oRow.Item("M_JUnit"), " ", "")
                                                        sInsertMultiUnit = sInsertMultiUnit & "JUnit" & ","
                                                        sInsertMultiValue = sInsertMultiValue & "'" & Replace(oRow.Item("M_JUnit") & "", "'", "''") & "'" & ","
                                                    End If
                                                End If

                                                If dsCheckMultiUnit.Tables(0).Columns.Contains("JGoodsID") Then
                                                    sInsertMultiUnit = sInsertMultiUnit & "JGoodsID" & ","
                                                    ' The new unit is tied to the goods that were just
                                                    ' matched, which is why this step comes after
                                                    ' PFindGoodsByExcel.
                                                    sInsertMultiValue = sInsertMultiValue & oRowSingle("JGoodsID") & ","
                                                End If

                                                If dsCheckMultiUnit.Tables(0).Columns.Contains("JPointSalePrice") Then
                                                    If oRow.Table.Columns.Contains("M_JPointSalePrice") Then
                                                        sInsertMultiUnit = sInsertMultiUnit & "JPointSalePrice" & ","
                                                        sInsertMultiValue = sInsertMultiValue & FormatSqlNumber(oRow("M_JPointSalePrice")) & ","
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            If sInsertMultiUnit.Length > 0 Then
                                sInsertMultiUnit = Left(sInsertMultiUnit, sInsertMultiUnit.Length - 1)
                            End If
                            If sInsertMultiValue.Length > 0 Then
                                sInsertMultiValue = Left(sInsertMultiValue, sInsertMultiValue.Length - 1)
                            End If

                            If sInsertMultiUnit = "" Or sInsertMultiValue = "" Then
                            Else
                                ' bDeftJunit sets JDefaultUnit to 1 on the new unit; otherwise it
                                ' is inserted as 0.
                                If bDeftJunit Then
                                    sMultiCmdText = sMultiCmdText & " insert into TMultiUnit (" & sInsertMultiUnit & ",JDefaultUnit) values(" & sInsertMultiValue & ",1)"
                                Else
                                    sMultiCmdText = sMultiCmdText & " insert into TMultiUnit (" & sInsertMultiUnit & ",JDefaultUnit) values(" & sInsertMultiValue & ",0)"
                                End If
                                sCmdText = sMultiCmdText
                                sInsertMultiUnit = ""
                                sInsertMultiValue = ""
                                If sMultiCmdText = "" OrElse sCmdText = "" Then
                                Else
                                    Me.PUpdateByCmd()
                                End If
                                ' Both strings are cleared so the next PUpdateByCmd cannot run
                                ' this insert again.
                                sMultiCmdText = ""
                                sCmdText = ""
                            End If

' Reached both after an insert and when the rate check skips it. CExecGoodsAndMultiUnit therefore
' runs for every matched goods whenever bAutoAddGoods is set.
Jump:

                            If oRowSingle.Table.Columns.Contains("JGoodsID") Then
                                If oRowSingle("JGoodsID") IsNot DBNull.Value Then
                                    Me.PSelectByCommand("Exec CExecGoodsAndMultiUnit " & oRowSingle("JGoodsID"))
                                End If
                            End If
                        End If


                        If bSumQty Then
                            ' Collects every sheet row that matches this goods, including the
                            ' current one, and totals them into one line.
                            Dim drsum As DataRow() = oDS.Tables(0).Select(sFunction)
                            If drsum.Length > 0 Then
                                Dim i As Integer
                                For i = 0 To drsum.Length - 1
                                    If oDS.Tables(0).Columns.Contains("JGridQty") Then
                                        If bNegative Then
                                            ' With bNegative set, the quantity is negated in the
                                            ' caller's oDS row itself before it is added to the
                                            ' total.
                                            drsum(i)("JGridQty") = -drsum(i)("JGridQty")
                                        End If
                                        oRowSingle("JGridQty") += drsum(i)("JGridQty")
                                    End If
                                    ' The multi-unit values are read from oRow, the first row of
                                    ' the group, on every pass, not from drsum(i).
                                    If oDS.Tables(0).Columns.Contains("M_JTransRate") And oDS.Tables(0).Columns.Contains("M_JBarCode") Then
                                        If Not (oRow.Item("M_JBarCode") Is DBNull.Value) Then
                                            If bTrans = False Then
                                                If oRow("M_JTransRate") <> 1 And oRow("M_JTransRate") > 0 Then
                                                Else
                                                    GoTo Jump1
                                                End If
                                            End If
                                            ' The barcode must already exist in TMultiUnit. If it
                                            ' does not, the line keeps its base unit and rate.
                                            Dim dsMultUnit As DataSet = Me.PSelectDS("TMultiUnit", " where JBarCode='" & Replace(oRow.Item("M_JBarCode") & "", "'", "''") & "'")
                                            If dsMultUnit Is Nothing OrElse dsMultUnit.Tables(0).Rows.Count <= 0 Then
                                            Else
                                                oRowSingle("JMultiunitID") = dsMultUnit.Tables(0).Rows(0)("JID")
                                                oRowSingle("JTransRate") = dsMultUnit.Tables(0).Rows(0)("JTransRate")
                                                '将oDS中数据赋值到oRowSingle中.
                                                oRowSingle("JUnit") = oRow("M_JUnit")
                                            End If
                                        End If
Jump1:
                                    End If
                                    If oRowSingle.Table.Columns.Contains("JMultiUnitText") And oRowSingle.Table.Columns.Contains("JGridQty") Then
                                        Me.PMultiUnit(oRowSingle, False)
                                    End If

                                    If oDS.Tables(0).Columns.Contains("JGridAmt") Then
                                        ' Null amounts are written back as 0 into the sheet row so
                                        ' the running total stays numeric.
                                        If IsDBNull(drsum(i)("JGridAmt")) Then
                                            drsum(i)("JGridAmt") = 0
                                        End If
                                        oRowSingle("JGridAmt") += drsum(i)("JGridAmt")
                                    End If
                                Next

                            End If
                            ' A zero total means the sheet gave no amount. The price is then taken
                            ' from the bill through PGetInOutPriceByBill, and the amount becomes
                            ' quantity times price; for example, 3 × 2.5 gives 7.5.
                            If oRowSingle.Table.Columns.Contains("JGridAmt") Then
                                If (oRowSingle("JGridAmt") = 0) Then
                                    Me.PGetInOutPriceByBill(oBillDS.Tables(0).Rows(0), oRowSingle, oRowSingle("JGoodsID"), False, dMemberDiscRate, False)
                                    oRowSingle("JGridAmt") = oRowSingle("JGridQty") * oRowSingle("JGridPrice")
                                End If
                            End If
                        Else
                            If oDS.Tables(0).Columns.Contains("JGridQty") Then
                                If bNegative Then
                                    ' Outside summing mode the sign is flipped once per row, and
                                    ' again the change lands in the caller's oDS row.
                                    oRow("JGridQty") = -oRow("JGridQty")
                                End If
                                oRowSingle("JGridQty") = oRow("JGridQty")
                            End If
                            ' Any error in the multi-unit lookup is caught and ignored, so the
                            ' line is still added with its base unit.
                            Try
                                If oDS.Tables(0).Columns.Contains("M_JTransRate") And oDS.Tables(0).Columns.Contains("M_JBarCode") Then
                                    If Not (oRow.Item("M_JBarCode") Is DBNull.Value) Then
                                        If oRow("M_JBarCode") <> "" And oRow("M_JTransRate") <> "" Then
                                            If bTrans = False Then
                                                If oRow("M_JTransRate") <> 1 And oRow("M_JTransRate") > 0 Then
                                                Else
                                                    GoTo Jump2
                                                End If
                                            End If
                                            Dim dsMultUnit As DataSet = Me.PSelectDS("TMultiUnit", " where JBarCode='" & Replace(oRow.Item("M_JBarCode") & "", "'", "''") & "'")
                                            If dsMultUnit Is Nothing OrElse dsMultUnit.Tables(0).Rows.Count <= 0 Then
                                            Else
                                                ' Read before the multi-unit fields are assigned,
                                                ' then written to JUnit.
                                                Dim oMultiUnitName As Object = oRow("M_JUnit")
                                                oRowSingle("JMultiunitID") = dsMultUnit.Tables(0).Rows(0)("JID")
                                                oRowSingle("JTransRate") = dsMultUnit.Tables(0).Rows(0)("JTransRate")
                                                '将oDS中数据赋值到oRowSingle中.
                                                oRowSingle("JUnit") = oMultiUnitName
                                            End If
                                        End If
                                    End If
Jump2:
                                End If
                            Catch ex As Exception
                            End Try
                            If oRowSingle.Table.Columns.Contains("JMultiUnitText") And oRowSingle.Table.Columns.Contains("JGridQty") Then
                                Me.PMultiUnit(oRowSingle, False)
                            End If
                            ' The sheet amount is used only when both tables have a JGridAmt
                            ' column; a null amount becomes 0 and triggers the bill price lookup
                            ' below.
                            If oDS.Tables(0).Columns.Contains("JGridAmt") And oRowSingle.Table.Columns.Contains("JGridAmt") Then
                                If IsDBNull(oRow("JGridAmt")) Then
                                    oRow("JGridAmt") = 0
                                End If
                                oRowSingle("JGridAmt") = oRow("JGridAmt")
                            End If
                            If oRowSingle.Table.Columns.Contains("JGridAmt") Then
                                If oRowSingle("JGridAmt") = 0 Then
                                    Me.PGetInOutPriceByBill(oBillDS.Tables(0).Rows(0), oRowSingle, oRowSingle("JGoodsID"), False, dMemberDiscRate, False)
                                    oRowSingle("JGridAmt") = oRowSingle("JGridQty") * oRowSingle("JGridPrice")
                                End If
                            End If
                        End If
                        ' The unit price is worked back from the amount and formatted with
                        ' sPriceBit. For example, an amount of 10 over a quantity of 4 gives 2.5;
                        ' a zero quantity skips this step to avoid dividing by zero.
                        If oRowSingle("JGridQty") <> 0 And oRowSingle.Table.Columns.Contains("JGridAmt") Then
                            oRowSingle("JGridPrice") = Format(oRowSingle("JGridAmt") / oRowSingle("JGridQty"), sPriceBit)
                        End If
                        ' The pre-discount amount and the discounted price start out equal to the
                        ' grid amount and grid price, so no discount is applied at import.
                        If oDSRet.Tables(0).Columns.Contains("JPreDiscAmt") AndAlso oRowSingle.Table.Columns.Contains("JGridAmt") AndAlso oRowSingle.Table.Columns.Contains("JPreDiscAmt") Then
                            oRowSingle("JPreDiscAmt") = oRowSingle("JGridAmt")
                        End If
                        If oDSRet.Tables(0).Columns.Contains("JDiscedPrice") Then
                            oRowSingle("JDiscedPrice") = oRowSingle("JGridPrice")
                        End If
                        If oDSRet.Tables(0).Columns.Contains("JPointSaleAmt") And oRowSingle.Table.Columns.Contains("JGridAmt") Then
                            oRowSingle("JPointSaleAmt") = oRowSingle("JGridAmt")
                        End If
                        If oDSRet.Tables(0).Columns.Contains("JMemo") And oDS.Tables(0).Columns.Contains("JMemo") Then
                            oRowSingle("JMemo") = oRow("JMemo")
                        End If
                        ' oDSSingle is a clone of oDSRet, so the finished line merges into the
                        ' result with matching columns.
                        oDSRet.Merge(oDSSingle)
                    Else
                        sname = ""
                        Dim int As Integer
                        For int = 0 To sSeleStandard.Length - 1
                            sname = sname & oRow.Item(sSeleStandard(int)) & "_"
                        Next
                        If Len(sname) > 0 Then
                            sname = Mid(sname, 1, Len(sname) - 1)
                        End If
                        sRetErrCode = sRetErrCode & sname & " "
                    End If
                End If
            Next
        Catch ex As Exception
            ' As in the adjustment path, this replaces any unmatched-row keys gathered so far with
            ' the exception text.
            sRetErrCode = ex.ToString
        Finally
            Me.objConnection.Close()
        End Try
' Reached after the summing path, after the 1409 path, and when PBuildString fails.
EndFunction:
        If bCompress Then
            Return Me.PCompressDataSet(oDSRet)
        End If
        Return oDSRet
    End Function

    ''' <summary>
    ''' Formats a value for inline SQL. Nothing, DBNull or blank text gives an empty string.
    ''' </summary>
    Private Function FormatSqlNumber(ByVal oValue As Object) As String
        If oValue Is Nothing OrElse IsDBNull(oValue) OrElse Trim(oValue & "") = "" Then
            Return ""
        End If
        ' Invariant culture keeps "." as the decimal point. For example, 12.5 stays "12.5" rather
        ' than the "12,5" some locales produce, which would split into two values in the
        ' comma-separated list.
        Return Convert.ToDecimal(oValue).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
