' Looks up goods for the point-of-sale and pick-list screens, filling rows of template DataSets
' with goods, attribute and price data read from database views and tables. PSelectPOSGoodsByEC is
' the public entry: it copies a cached template, finds the goods row by code, then chooses a price
' from several sources in a fixed order and stops at the first that applies. PSeleGoodsByVer
' splits a scanned code into a goods code plus colour and size suffixes whose lengths come from
' iColorID and iSizeID, and falls back to PFindRecordFromTGoods when that split finds nothing.
' PChkBarCode and PSelectGoodsByProductCode build candidate lists, by barcode and text search and
' by product code with a stock-in price. All queries are built by string concatenation, with
' single quotes doubled in user-supplied codes.
Imports SystemShare
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class TransData : Inherits TransBasic : Implements ITransData

#Region "  Declare "
#End Region

#Region "显示 编辑数据集"
    ''' <summary>
    ''' Price sources are tried in this order: a promotion price, a goods-class discount, the
    ''' department price row, a member-card price, then a client price. When no goods matches, or
    ''' department pricing is required and missing, JGoodsID is left or set to 0 so the caller can
    ''' tell nothing usable was found.
    ''' </summary>
    Public Function PSelectPOSGoodsByEC(ByVal sGoodsCode As String, ByVal iDeptID As Integer, ByVal iMerCardID As Integer, ByVal iSupClientID As Integer, ByVal iUseDeptPrice As Integer, ByVal iUseClientPrice As Integer, ByVal iDALPara() As Integer) As DataSet Implements ITransData.PSelectPOSGoodsByEC

        Dim iGoodsID As Integer
        Dim oRetDS As DataSet
        Dim oDSPrice As DataSet
        Dim orow As DataRow
        Dim oTempRow0 As DataRow
        ' oRetStruDS is built once, given one blank row, and then reused. Each call works on a
        ' Copy, so the template row stays blank for the next call and for the error path.
        If oRetStruDS Is Nothing Then
            oRetStruDS = oSystemLogic.PBiuldVPosGridDS
            oSystemLogic.PInsertRows(oRetStruDS)
            oSystemLogic.PClearRows(oRetStruDS.Tables(0).Rows(0), 0)
        End If
        oRetDS = oRetStruDS.Copy
        ' A negative result from PBuildString returns the blank copy before the connection is
        ' opened.
        If PBuildString(iDALPara) < 0 Then Return oRetDS
        ' Any exception is swallowed, so the caller gets the blank template row. The
        ' connection is closed on every path.
        Try
            objConnection.Open()
            PFindRecordByEC(sGoodsCode, oRetDS, iDeptID, iMerCardID)
            If oRetDS.Tables(0).Rows.Count = 0 Then Exit Try
            orow = oRetDS.Tables(0).Rows(0)
            ' A row whose JGoodsID is 0 is treated as not found, and the blank values are returned
            ' unchanged.
            iGoodsID = orow("JGoodsID")
            If iGoodsID = 0 Then Exit Try
            ' This reads only the base-unit price row (JMultiUnitID 0) for this department and
            ' goods. Its first row is used below as the department price.
            oDSPrice = PSelectDSWithNOTrans("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & iGoodsID & " and JMultiUnitID =0")
            ' With department pricing enforced, a goods that has no price row in this department
            ' is reported as not found by zeroing JGoodsID.
            If iUseDeptPrice > 0 Then
                If oDSPrice.Tables(0).Rows.Count = 0 Then
                    orow("JGoodsID") = 0
                    iGoodsID = 0
                    Exit Try
                End If
            End If

            ' A positive promotion result wins over every later source. JPriceAttID is set to 2,
            ' and only JPointSalePrice is taken from the department row, so the promotional grid
            ' price stays.
            If PGetPromoSalePrice(oRetDS, iDeptID) > 0 Then
                If Not oDSPrice Is Nothing Then
                    If oDSPrice.Tables(0).Rows.Count > 0 Then
                        orow("JPointSalePrice") = oDSPrice.Tables(0).Rows(0)("JPointSalePrice")
                    End If
                End If
                orow("JPriceAttID") = 2
                Exit Try
            End If
            ' A positive class-discount result also ends pricing, before the department row is
            ' applied.
            If PNetGoodsClassDisc(orow, iDeptID, iMerCardID, oDSPrice.Tables(0)) > 0 Then Exit Try
            ' The department price overwrites the point, grid and temp prices. JPriceAttID 1 then
            ' stops member-card and client pricing.
            If oDSPrice.Tables(0).Rows.Count > 0 Then
                oTempRow0 = oDSPrice.Tables(0).Rows(0)
                orow("JPointSalePrice") = oTempRow0("JPointSalePrice")
                orow("JGridPrice") = oTempRow0("JPointSalePrice")
                orow("JTempPrice") = oTempRow0("JPointSalePrice")
                orow("JRetailDiscRate") = oTempRow0("JRetailDiscRate")
                If orow("JPriceAttID") = 1 Then Exit Try
                If iMerCardID > 0 Then
                    ' For a card holder and JPriceAttID 3, the grid price starts from JSale3Price
                    ' before PGetMemberCardPrice adjusts it.
                    If orow("JPriceAttID") = 3 Then orow("JGridPrice") = oTempRow0("JSale3Price")
                    PGetMemberCardPrice(orow, iMerCardID, oTempRow0)
                    Exit Try
                End If
            End If
            ' Client pricing is reached only when there is no department price row, or when there
            ' is no member card. Both conditions are evaluated, because And does not
            ' short-circuit.
            If iUseClientPrice = 1 And iSupClientID > 0 Then
                PNetClientPrice(orow, iSupClientID)
                Exit Try
            End If
        Catch ex As Exception
            ' A fresh template copy replaces oRetDS, so values written before the failure are
            ' discarded.
            oRetDS = oRetStruDS.Copy
        Finally
            objConnection.Close()
        End Try
        Return oRetDS
    End Function
    ''' <summary>
    ''' Appends one row per default component (JDefaultID 1) of the suit whose JSuitID equals
    ''' oTemRow's goods ID. Component rows carry zero prices, and their quantity is negated when
    ''' dQty is negative, so a returned suit returns its parts too.
    ''' </summary>
    Private Function PAddSuitList(ByRef oDS As DataSet, ByVal oTemRow As DataRow, ByVal dQty As Decimal) As Boolean
        Dim oDSSuited As DataSet
        Dim oSuitRow, oRow As DataRow
        If oDS Is Nothing OrElse oDS.Tables(0).Rows.Count <= 0 Then Return False
        oDSSuited = PSelectDS("VGoodsSuitList", " where JDefaultID=1 and JSuitID=" & oTemRow("JGoodsID"))
        If oDSSuited Is Nothing OrElse oDSSuited.Tables(0).Rows.Count <= 0 Then Exit Function
        For Each oSuitRow In oDSSuited.Tables(0).Rows
            oRow = oDS.Tables(0).NewRow
            oSystemLogic.PClearRows(oRow, 0)
            oSystemLogic.PGoodsRowToRowByUnit(oRow, oSuitRow, 1)
            If dQty < 0 Then oRow("JGridQty") = -oRow("JGridQty")
            oRow("JGridPrice") = 0
            oRow("JPointSalePrice") = 0
            oRow("JSuitID") = oSuitRow("JSuitID")
            oDS.Tables(0).Rows.Add(oRow)
        Next
    End Function
    ''' <summary>
    ''' When the client has its own price row for this goods, JDefaultPrice replaces both the point
    ''' and grid prices. Otherwise the row is left as it was.
    ''' </summary>
    Private Function PNetClientPrice(ByRef oCurRow As DataRow, ByVal iSupClientID As Integer) As Boolean
        Dim oDS As DataSet
        oDS = PSelectDSWithNOTrans("TSupClientGoodsPrice", " Where JSupClientID =" & iSupClientID & " and JGoodsID =" & oCurRow("JGoodsID"))
        If Not oDS Is Nothing Then
            If oDS.Tables(0).Rows.Count > 0 Then
                oCurRow("JPointSalePrice") = oDS.Tables(0).Rows(0)("JDefaultPrice")
                oCurRow("JGridPrice") = oDS.Tables(0).Rows(0)("JDefaultPrice")
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns False once the goods is resolved, either by the version-6 input path or by a matched
    ''' auxiliary attribute, and True otherwise. The suffix split below runs only for major version
    ''' 6 with iBarCodeMethodID 0.
    ''' </summary>
    Private Function PSeleGoodsByVer(ByVal sGoodsCode As String, ByRef oDS As DataSet, ByVal iMemCardID As Integer, ByVal bPos As Boolean, Optional ByVal iGoods As Integer = 0, Optional ByVal iMultiUnitID As Integer = 0) As Boolean
        PSeleGoodsByVer = True
        Dim oTempDS, oTempDSAuxRelation As New DataSet
        Dim oRow, oTempRow As DataRow
        Dim sOrderby As String = ""
        Dim sTemAuxID As String = ""
        Dim sQuery As String = ""
        Dim sGoods As String = ""
        Dim sCode1 As String = ""
        Dim sCode2 As String = ""
        Dim sAuxAttCode As String = ""
        Dim iclassID As Integer
        Dim iGoodsID As Integer = 0
        Dim icolor As Integer
        Dim isize As Integer

        Dim iAllLength As Integer
        Dim sStrColor As String
        Dim sStrSize As String

        ' Example with iColorID 2, iSizeID 3 and code "ABC12345" (length 8): sCode1 is "ABC",
        ' sCode2 is "ABC123" and sAuxAttCode is "ABC12". These are tried in that order against
        ' goods code or JPYCode.
        iAllLength = iColorID + iSizeID
        sStrColor = StrDup(iColorID, "0")
        sStrSize = StrDup(iSizeID, "0")
        sGoods = Trim(sGoodsCode)
        Dim len As Integer
        Dim iAuxClassID1, iAuxClassID2 As Integer
        '总长度
        len = sGoods.Length
        ' Int(iVerID / 10) takes the major version, so 63 gives 6. Any other version skips
        ' straight to the plain lookup.
        If Int(iVerID / 10) = 6 Then
            If Me.iBarCodeMethodID = 0 Then
            Else
                'version 6
                iGoodsID = PSeleGoodsByVer6Input(sGoodsCode, oDS, iMemCardID, bPos)
                If iGoodsID > 0 Then PSeleGoodsByVer = False
                GoTo PFindGoodsDS
            End If
        Else
            GoTo PFindGoodsDS
        End If
        If len > iAllLength Then
            sCode1 = Left(sGoods, len - iAllLength)
        Else
            sCode1 = ""
        End If
        If len > iColorID Then
            sCode2 = Left(sGoods, len - iColorID)
        End If
        If len > iSizeID Then
            sAuxAttCode = Left(sGoods, len - iSizeID)
        End If
        If sCode1 <> "" Then
            sQuery = " Where JNoUse=0 and (JGoodsCode = '" & Replace(sCode1, "'", "''") & "' or JPYCode = '" & Replace(sCode1, "'", "''") & "')"
            oTempDS = PSelectDSWithNOTrans("VGoodsForPos", sQuery)
            If oTempDS.Tables(0).Rows.Count > 0 Then
                ' For the sCode1 match in the example, icolor is 3 and isize is 3. The colour
                ' segment is Substring(3, 8-3-3) = "12", and the size segment is the last 3
                ' characters, "345".
                icolor = sCode1.Length
                isize = iSizeID
                GoTo Analysis
            End If
        End If
        If sCode2 <> "" Then
            sQuery = " Where JNoUse=0 and (JGoodsCode = '" & Replace(sCode2, "'", "''") & "' or JPYCode = '" & Replace(sCode2, "'", "''") & "')"
            oTempDS = PSelectDSWithNOTrans("VGoodsForPos", sQuery)
            If oTempDS.Tables(0).Rows.Count > 0 Then
                ' Here isize is 0, so the colour segment runs from the end of sCode2 to the end of
                ' the code.
                icolor = sCode2.Length
                isize = 0
                GoTo Analysis
            End If
        End If
        If sAuxAttCode <> "" Then
            sQuery = " Where JNoUse=0 and (JGoodsCode = '" & Replace(sAuxAttCode, "'", "''") & "' or JPYCode = '" & Replace(sAuxAttCode, "'", "''") & "')"
            oTempDS = PSelectDSWithNOTrans("VGoodsForPos", sQuery)
            If oTempDS.Tables(0).Rows.Count > 0 Then
                ' This match leaves icolor and isize at 0.
                GoTo Analysis
            End If
        End If
Analysis:
        ' If no query ran, oTempDS is still the empty New DataSet with no tables, and the plain
        ' lookup is used.
        If oTempDS Is Nothing OrElse oTempDS.Tables.Count = 0 Then GoTo PFindGoodsDS
        If oTempDS.Tables(0).Rows.Count > 0 Then
            oTempRow = oTempDS.Tables(0).Rows(0)
            iAuxClassID1 = oTempRow("JAuxClassID1")
            iAuxClassID2 = oTempRow("JAuxClassID2")

            ' Only goods with at least one auxiliary class are filled here. Otherwise iGoodsID
            ' stays 0 and the plain lookup runs.
            If iAuxClassID1 > 0 Or iAuxClassID2 > 0 Then

                iGoodsID = oTempRow("JID")
                ' Writes into the first existing row of oDS, which the caller must supply.
                oRow = oDS.Tables(0).Rows(0)
                oSystemLogic.PGoodsRowToRowByBarCode(oRow, oTempRow, 0)
                If bPos Then
                    If oRow.Table.Columns.Contains("JTaxRate") And oTempRow.Table.Columns.Contains("JTaxRate") Then oRow("JTaxRate") = oTempRow("JTaxRate")
                End If
                oRow("JGridPrice") = oTempRow("JPointSalePrice")
                oRow("JPriceAttID") = oTempRow("JPriceAttID")
                If oRow.Table.Columns.Contains("JChangePrice") Then oRow("JChangePrice") = oTempRow("JChangePrice")
                If oRow.Table.Columns.Contains("JRetailDiscRate") And oTempRow.Table.Columns.Contains("JRetailDiscRate") Then oRow("JRetailDiscRate") = oTempRow("JRetailDiscRate")
                oSystemLogic.PRowValueToCostPointPrice(oRow, oTempRow)
                oSystemLogic.PRowValueToBatchCode(Int(iVerID / 10), oRow, oTempRow)
                If oRow.Table.Columns.Contains("JClassID") Then oRow("JClassID") = oTempRow("JClassID")
                If iAuxClassID1 > 0 Then
                    sTemAuxID = sGoods.Substring(icolor, len - isize - icolor)
                    ' The segment is matched as an auxiliary-attribute code within the goods'
                    ' first auxiliary class.
                    sQuery = " Where JAuxAttCode = '" & Replace(sTemAuxID, "'", "''") & "' and JClassID = " & iAuxClassID1 & " and JFunctionID = 30020"
                    oTempDSAuxRelation = PSelectDSWithNOTrans("VAuxRelation", sQuery)
                    If oTempDSAuxRelation.Tables(0).Rows.Count > 0 Then
                        oRow("JAuxAttID1") = oTempDSAuxRelation.Tables(0).Rows(0)("JAuxAttID")
                        oRow("JAuxAttName1") = oTempDSAuxRelation.Tables(0).Rows(0)("JAuxAttName")
                        PSeleGoodsByVer = False
                    Else
                        oRow("JAuxAttID1") = 0
                        oRow("JAuxAttName1") = ""
                        ' iGoodsID is already set at this point, so the jump to PFindGoodsDS does
                        ' no fallback lookup. The row keeps its goods data with an empty
                        ' attribute.
                        GoTo PFindGoodsDS
                    End If
                End If
                If iAuxClassID2 > 0 Then
                    sTemAuxID = Microsoft.VisualBasic.Right(sGoods, iSizeID)
                    sQuery = " Where JAuxAttCode = '" & Replace(sTemAuxID, "'", "''") & "' and JClassID = " & iAuxClassID2 & " and JFunctionID = 30040"
                    oTempDSAuxRelation = PSelectDSWithNOTrans("VAuxRelation", sQuery)
                    If oTempDSAuxRelation.Tables(0).Rows.Count > 0 Then
                        oRow("JAuxAttID2") = oTempDSAuxRelation.Tables(0).Rows(0)("JAuxAttID")
                        oRow("JAuxAttName2") = oTempDSAuxRelation.Tables(0).Rows(0)("JAuxAttName")
                        PSeleGoodsByVer = False
                    Else
                        oRow("JAuxAttID2") = 0
                        oRow("JAuxAttName2") = ""
                        GoTo PFindGoodsDS
                    End If
                End If
                ' Member-card pricing applies only to goods whose JPriceAttID is 0, starting from
                ' JSale3Price.
                If oRow("JPriceAttID") = 0 And iMemCardID > 0 Then
                    oRow("JGridPrice") = oTempRow("JSale3Price")
                    PGetMemberCardPrice(oRow, iMemCardID, oTempRow)
                End If
            End If
        End If
PFindGoodsDS:
        ' The fallback clears the first row and looks up the original, untrimmed code.
        If iGoodsID = 0 Then
            If Not oDS Is Nothing Then
                If oDS.Tables.Count > 0 Then
                    If oDS.Tables(0).Rows.Count > 0 Then oSystemLogic.PClearRows(oDS.Tables(0).Rows(0), 0)
                End If
            End If
            PFindRecordFromTGoods(sGoodsCode, oDS, iMemCardID, bPos, iGoods, iMultiUnitID)
        End If

    End Function

    ''' <summary>
    ''' Replaces every row of oDS with candidates. Exact multi-unit barcode matches come first, then
    ''' substring matches on goods code, barcode, JPYCode or name. A goods matching both queries
    ''' appears twice. With iDeptGoods 1, goods are limited to JShareUse 0 or those listed in
    ''' TDeptGoods for the department.
    ''' </summary>
    Private Sub PChkBarCode(ByVal sGoodsCode As String, ByRef oDS As DataSet, ByVal iDeptID As Integer)
        Dim sSql As String

        Dim oRowTable0, oRow As DataRow

        Dim oTempDS As New DataSet
        ' Quotes are doubled once here and the result is reused in both queries.
        Dim sSafeCode As String = Replace(sGoodsCode, "'", "''")
        oDS.Tables(0).Rows.Clear()

        sSql = "select JID=M.JGoodsID,G.JGoodsName,G.JGoodsCode,M.JBarCode,G.JGoodsAttribute,M.JUnit,G.JModel,JMultiUnitID=M.JID,M.JPointSalePrice,G.JPlace " & _
               " from TMultiUnit M left join TGoods G on M.JGoodsID=G.JID where M.JBarCode='" & sSafeCode & "'"
        If iDeptGoods = 1 Then sSql = sSql & "  and (JShareUse=0 or M.JGoodsID in( select JGoodsID from TDeptGoods where JDeptID=" & iDeptID & ")) "
        oTempDS = PSelectWithConNoTrans(sSql)
        If Not oTempDS Is Nothing Then
            Dim oRowTable As DataRow
            Dim oTempTable As DataTable = oTempDS.Tables(0)
            For Each oRowTable In oTempTable.Rows
                oRow = oDS.Tables(0).NewRow
                oSystemLogic.PGoodsRowToRowByUnit(oRow, oRowTable, 0)
                oDS.Tables(0).Rows.Add(oRow)
            Next
        End If


        sSql = "select JID,JGoodsCode,JGoodsName,JUnit,JModel,JBarCode,JGoodsAttribute,JMultiUnitID=0,JPointSalePrice,JPlace," & _
               "JAuxClassID1,JAuxClassID2,JUseAuxID,JMainProductsMark " & _
               " from VGoodsForPos where JNoUse =0  and (JGoodsCode like'%" & sSafeCode & "%' or JBarCode like '%" & sSafeCode & _
                "%' or JPYCode like'%" & sSafeCode & "%' or JGoodsName like '%" & sSafeCode & "%') "
        If iDeptGoods = 1 Then sSql = sSql & "  and (JShareUse=0 or JID in( select JGoodsID from TDeptGoods where JDeptID=" & iDeptID & ")) "
        oTempDS = PSelectWithConNoTrans(sSql)
        If Not oTempDS Is Nothing Then
            Dim oRowTable As DataRow
            Dim oTempTable As DataTable = oTempDS.Tables(0)
            For Each oRowTable In oTempTable.Rows
                oRow = oDS.Tables(0).NewRow
                oSystemLogic.PClearRows(oRow, 0)
                oSystemLogic.PGoodsRowToRowByUnit(oRow, oRowTable, 0)
                If oRow.Table.Columns.Contains("JMainProductsMark") And oRow.Table.Columns.Contains("JSuitID") Then
                    ' Goods with JMainProductsMark 12 get their own ID as JSuitID, so later code
                    ' can treat them as a suit.
                    If oRow("JMainProductsMark") = 12 Then oRow("JSuitID") = oRowTable("JID")
                End If
                oDS.Tables(0).Rows.Add(oRow)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds a new goods DataSet holding one row per stock entry whose product code contains sCode
    ''' in stock iStockID. Each row is filled from TGoods and priced from the latest matching
    ''' stock-in bill line.
    ''' </summary>
    Private Function PSelectGoodsByProductCode(ByVal sCode As String, ByVal iStockID As Integer) As DataSet
        Dim sSql As String
        Dim oDS As DataSet
        Dim oRowProductCode, oRowTGoods, oRowStockGrid As DataRow
        Dim oDSTemp, oDSTemp1 As DataSet
        Dim oDC As DataColumn
        Dim iSum As Integer
        ' The local starts as Nothing, so every call builds a new DataSet.
        Dim oDSGoodsByProductCode As DataSet = Nothing

        If oDSGoodsByProductCode Is Nothing Then
            oDSGoodsByProductCode = oSystemLogic.PBiuldGoodsDS
        End If
        ' JProductCode defaults to "", so rows added before it is set do not hold DBNull.
        If Not oDSGoodsByProductCode.Tables(0).Columns.Contains("JProductCode") Then
            oDC = New DataColumn
            oDC.ColumnName = "JProductCode"
            oDC.DataType = GetType(System.String)
            oDC.AllowDBNull = True
            oDC.DefaultValue = ""

            oDSGoodsByProductCode.Tables(0).Columns.Add(oDC)
        End If
        sSql = "select * from VProductCodeStock where JStockID =" & iStockID & " and JProductCode like '%" & Replace(sCode, "'", "''") & "%' "
        oDS = PSelectWithConNoTrans(sSql)
        If oDS.Tables(0).Rows.Count > 0 Then
            oDSTemp = New DataSet
            For iSum = 0 To oDS.Tables(0).Rows.Count - 1
                oRowProductCode = oDS.Tables(0).Rows(iSum)
                ' The row returned by PInsertRows is already in the table, and the fields below
                ' are written into it.
                oRowTGoods = oSystemLogic.PInsertRows(oDSGoodsByProductCode)
                oSystemLogic.PClearRows(oRowTGoods, 0)
                oRowTGoods("JGoodsID") = oRowProductCode("JGoodsID")
                oRowTGoods("JProductCode") = oRowProductCode("JProductCode")
                oDSTemp = PSelectWithConNoTrans("Select * from TGoods Where JID =" & oRowTGoods("JGoodsID"))
                If oDSTemp.Tables(0).Rows.Count > 0 Then
                    oSystemLogic.PGoodsRowToRowByBarCode(oRowTGoods, oDSTemp.Tables(0).Rows(0), 0)
                End If

                ' Picks the highest-JID TProductCode row for this exact product code whose bill is
                ' a stock bill of type 1101, 1102 or 1106 with JUseID not negative.
                sSql = "select * from tproductcode where JID =(Select Max(JID) From TProductCode Where JProductCode  = '" & Replace(Convert.ToString(oDS.Tables(0).Rows(iSum)("JProductCode")), "'", "''") & "' " & _
                        "and JBillID in (Select JID From TStockIOBill Where JBillType in (1101,1102,1106) " & _
                          "and JUseID >= 0) )"
                oDSTemp = Nothing
                oDSTemp = PSelectWithConNoTrans(sSql)
                If oDSTemp.Tables(0).Rows.Count > 0 Then
                    oRowStockGrid = oDSTemp.Tables(0).Rows(0)

                    ' The grid price comes from that bill's line for the same goods. With no line
                    ' found, JGridPrice keeps its cleared value.
                    oDSTemp1 = PSelectWithConNoTrans("Select * from TStockIOGrid Where JBillID =" & oRowStockGrid("JBillID") & " and JGoodsID =" & oRowStockGrid("JGoodsID"))
                    If oDSTemp1.Tables(0).Rows.Count > 0 Then
                        oRowTGoods("JGridPrice") = oDSTemp1.Tables(0).Rows(0)("JGridPrice")

                    End If
                End If
            Next iSum
        End If

        ' Returned even when nothing matched, in which case it has no rows but does have the
        ' JProductCode column.
        Return oDSGoodsByProductCode

    End Function
#End Region

#Region "分页找数据集"

#End Region

End Class
