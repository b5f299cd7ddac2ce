' Resolves a scanned or typed goods code into a populated goods row for point-of-sale entry,
' including its two auxiliary attribute values, multi-unit packaging and member-card prices.
' PSelectGoodsByVer6 and PSeleGoodsByVer6Input resolve codes that carry auxiliary attributes,
' either by splitting the code or through the VAuxRelationManual mapping. PFindRecordFromTGoods
' and PFindRecordByEC fill the caller's DataSet from multi-unit, plain goods or exact-code
' lookups. Every path that sees a member card ends in PGetMemberCardPrice, which overwrites
' JGridPrice and JPriceAttID. The SQL is built by string concatenation, with single quotes doubled
' in text values.
Imports SystemShare.SysLogic
Partial Public Class TransData
    Inherits TransBasic
#Region " Pos"

    ''' <summary>
    ''' Returns a DataSet whose first TGoods row has JAuxAttID1/2, JAuxAttCode1/2 and JAuxAttName1/2
    ''' filled. It returns Nothing when an auxiliary lookup fails or any exception occurs.
    ''' </summary>
    Private Function PSelectGoodsByVer6(ByVal sAuxGoodsCode As String) As DataSet
        Dim oRowTGoods As DataRow
        Dim oGoodsDS, objMyDS As New DataSet
        Dim sSql, sCode, sGoodsCode, sColorCode, sSizeCode, sAuxColorCode, sAuxSizeCode, sAdd, sStrC, sStrS As String
        Dim iAllLen, iLenIC, iLenIS, iCodeLen As Int32
        Dim iClassID1, iClassID2 As Int32
        ' iColorID and iSizeID are the character lengths of the trailing colour and size parts of
        ' a code, so iAllLen is the length of both suffixes together.
        iAllLen = iColorID + iSizeID
        objMyDS = New DataSet
        sCode = "" : sGoodsCode = "" : sColorCode = "" : sSizeCode = ""
        ' sStrC and sStrS are zero-filled strings of those lengths.
        sStrC = StrDup(iColorID, "0") : sStrS = StrDup(iSizeID, "0")
        sAuxColorCode = "" : sAuxSizeCode = ""
        Try
            ' Method 0 splits the code by fixed suffix lengths. Any other value resolves the whole
            ' code through the VAuxRelationManual mapping table in the Else branch.
            If iBarCodeMethodID = 0 Then
                sCode = sAuxGoodsCode.Trim
                iCodeLen = Len(sAuxGoodsCode.Trim)
                ' Example with iColorID=2, iSizeID=2 and code "ABC1234" (length 7):
                ' sGoodsCode="ABC", sColorCode=Left(7-2)="ABC12" and sSizeCode=Left(7-2)="ABC12".
                If iCodeLen > iAllLen Then
                    sGoodsCode = Left(sCode, iCodeLen - iAllLen)
                Else
                    sGoodsCode = ""
                End If
                ' Each candidate is only taken when the code is longer than the suffix being
                ' removed; otherwise it stays empty and its lookup is skipped.
                If iCodeLen > iColorID Then sColorCode = Left(sCode, iCodeLen - iColorID)
                If iCodeLen > iSizeID Then sSizeCode = Left(sCode, iCodeLen - iSizeID)

                ' Candidates are tried from shortest to longest prefix, and the first one that
                ' matches an active TGoods row wins.
                If sGoodsCode <> "" Then
                    sAdd = " Where JNoUse =0 " & _
                    " and JMainProductsMark <>51 and JGoodsCode = '" & Replace(sGoodsCode, "'", "''") & "'"
                    ' The constant columns JAuxAttID1=0 through JAuxAttName2='' are added so the
                    ' returned row already has these fields for the assignments below.
                    sSql = "select TGoods.*," & _
                            "JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2=''" & _
                            " from TGoods " & sAdd
                    objMyDS = PSelectWithConNoTrans(sSql)
                    If objMyDS.Tables(0).Rows.Count > 0 Then
                        ' iLenIC is where the colour part starts and iLenIS is the length of the
                        ' trailing size part. Both feed the Substring call under GetDS.
                        iLenIC = sGoodsCode.Length : iLenIS = iSizeID
                        GoTo GetDS
                    End If
                End If
                If sColorCode <> "" Then
                    sAdd = " Where JNoUse =0 " & _
                    " and JMainProductsMark <>51 and JGoodsCode = '" & Replace(sColorCode, "'", "''") & "'"
                    sSql = "select TGoods.*," & _
                    "JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2=''" & _
                     " from TGoods " & sAdd
                    objMyDS = PSelectWithConNoTrans(sSql)
                    If objMyDS.Tables(0).Rows.Count > 0 Then
                        ' With this match the size suffix is treated as absent, so the colour part
                        ' runs to the end of the code. For "ABC1234" matched as "ABC12", it is
                        ' Substring(5, 2) = "34".
                        iLenIC = sColorCode.Length : iLenIS = 0
                        GoTo GetDS
                    End If
                End If
                If sSizeCode <> "" Then
                    sAdd = " Where JNoUse =0 " & _
                    " and JMainProductsMark <>51 and JGoodsCode = '" & Replace(sSizeCode, "'", "''") & "'"
                    sSql = "select TGoods.*," & _
                    "JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2=''" & _
                     " from TGoods " & sAdd
                    objMyDS = PSelectWithConNoTrans(sSql)
                    If objMyDS.Tables(0).Rows.Count > 0 Then
                        ' A match here leaves iLenIC and iLenIS at their initial 0.
                        GoTo GetDS
                    End If
                End If
' If no candidate matched, objMyDS has no usable first row. The Rows(0) access below then throws,
' and the Catch returns Nothing.
GetDS:
                ' The goods row is edited in place inside objMyDS, so the values written below
                ' reach the caller through the returned DataSet.
                oRowTGoods = objMyDS.Tables(0).Rows(0)
                iClassID1 = CInt(oRowTGoods("JAuxClassID1"))
                iClassID2 = CInt(oRowTGoods("JAuxClassID2"))
                ' JAuxClassID1 and JAuxClassID2 say which attribute classes the goods uses. A
                ' class of 0 leaves the matching placeholder columns at 0 and ''.
                If iClassID1 > 0 Or iClassID2 > 0 Then
                    If iClassID1 > 0 Then
                        ' For "ABC1234" matched as "ABC", iLenIC=3 and iLenIS=2, so the colour
                        ' code is Substring(3, 7-2-3) = "12".
                        sAuxColorCode = sCode.Substring(iLenIC, iCodeLen - iLenIS - iLenIC)
                        sAdd = " Where JAuxAttCode = '" & Replace(sAuxColorCode, "'", "''") & "' and JClassID = " & _
                                iClassID1 & " and JFunctionID = 30020"
                        oGoodsDS = PSelectDSWithNOTrans("VAuxRelation", sAdd)
                        If oGoodsDS.Tables(0).Rows.Count > 0 Then
                            ' Only the first VAuxRelation match is used when several rows share
                            ' the code and class.
                            oRowTGoods("JAuxAttID1") = oGoodsDS.Tables(0).Rows(0)("JAuxAttID")
                            oRowTGoods("JAuxAttCode1") = oGoodsDS.Tables(0).Rows(0)("JAuxAttCode")
                            oRowTGoods("JAuxAttName1") = oGoodsDS.Tables(0).Rows(0)("JAuxAttName")
                        Else
                            ' An attribute value that is not registered for the goods' class
                            ' rejects the whole code. The Finally block still runs.
                            Return Nothing
                        End If
                    End If
                    If iClassID2 > 0 Then
                        ' The size code is always the last iSizeID characters, whichever candidate
                        ' matched; for "ABC1234" this is "34".
                        sAuxSizeCode = Right(sCode, iSizeID)
                        sAdd = " Where JAuxAttCode = '" & Replace(sAuxSizeCode, "'", "''") & "' and JClassID = " & _
                                iClassID2 & " and JFunctionID = 30040"
                        oGoodsDS = PSelectDSWithNOTrans("VAuxRelation", sAdd)
                        If oGoodsDS.Tables(0).Rows.Count > 0 Then
                            oRowTGoods("JAuxAttID2") = oGoodsDS.Tables(0).Rows(0)("JAuxAttID")
                            oRowTGoods("JAuxAttCode2") = oGoodsDS.Tables(0).Rows(0)("JAuxAttCode")
                            oRowTGoods("JAuxAttName2") = oGoodsDS.Tables(0).Rows(0)("JAuxAttName")
                        Else
                            Return Nothing
                        End If
                    End If
                End If
            Else
                ' The manual mapping row supplies both the goods ID and ready-made attribute
                ' values, so no code splitting is needed.
                oGoodsDS = PSelectDSWithNOTrans("VAuxRelationManual", " Where JAuxCode = '" & Replace(sAuxGoodsCode, "'", "''") & "'")
                If oGoodsDS IsNot Nothing Then
                    If oGoodsDS.Tables(0).Rows.Count > 0 Then
                        ' If the mapping has no row, objMyDS stays the table-less DataSet created
                        ' at the top, and that DataSet is returned.
                        sAdd = " Where JID = " & oGoodsDS.Tables(0).Rows(0)("JGoodsID")
                        sSql = "select TGoods.*," & _
                              "JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2=''" & _
                               " from TGoods " & sAdd
                        objMyDS = PSelectWithConNoTrans(sSql)
                        If objMyDS.Tables(0).Rows.Count > 0 Then
                            oRowTGoods = objMyDS.Tables(0).Rows(0)

                            ' All six attribute fields are copied from the mapping row over the
                            ' placeholder columns of the TGoods row.
                            oRowTGoods("JAuxAttID1") = oGoodsDS.Tables(0).Rows(0)("JAuxAttID1")
                            oRowTGoods("JAuxAttCode1") = oGoodsDS.Tables(0).Rows(0)("JAuxAttCode1")
                            oRowTGoods("JAuxAttName1") = oGoodsDS.Tables(0).Rows(0)("JAuxAttName1")
                            oRowTGoods("JAuxAttID2") = oGoodsDS.Tables(0).Rows(0)("JAuxAttID2")
                            oRowTGoods("JAuxAttCode2") = oGoodsDS.Tables(0).Rows(0)("JAuxAttCode2")
                            oRowTGoods("JAuxAttName2") = oGoodsDS.Tables(0).Rows(0)("JAuxAttName2")

                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including the empty lookup result reaching GetDS, is reported to the
            ' caller as Nothing.
            Return Nothing
        Finally
            ' Exceptions above are not rethrown; Nothing is returned instead. The connection is
            ' closed on every path.
            objConnection.Close()

        End Try
        ' In the manual branch, a mapped goods ID with no active TGoods row yields a DataSet whose
        ' table has zero rows.
        Return objMyDS
    End Function
    ''' <summary>
    ''' Fills row 0 of oMyDS from a manual auxiliary-code mapping and the VGoodsForPos view. It
    ''' returns the mapped goods ID, or 0 when the code has no mapping. oMyDS must already hold at
    ''' least one row.
    ''' </summary>
    Private Function PSeleGoodsByVer6Input(ByVal sGoodsCode As String, _
            ByRef oMyDS As DataSet, ByVal iMemCardID As Int32, ByVal bPos As Boolean) As Int32
        Dim ORetDS As DataSet
        Dim oRowAuxDS As DataRow
        Dim oRowMyDS As DataRow
        Dim iGoodsID As Int32
        Dim sSql As String

        iGoodsID = 0
        ' Only the attribute IDs and names are copied from the mapping; the attribute codes in
        ' oMyDS are left as they were.
        sSql = " Where JAuxCode = '" & Replace(sGoodsCode, "'", "''") & "'"
        ORetDS = PSelectDSWithNOTrans("VAuxRelationManual", sSql)

        If ORetDS IsNot Nothing Then
            If ORetDS.Tables(0).Rows.Count > 0 Then
                oRowAuxDS = ORetDS.Tables(0).Rows(0)
                oRowMyDS = oMyDS.Tables(0).Rows(0)
                ' The goods ID is returned even when the VGoodsForPos lookup below finds nothing,
                ' so a nonzero result does not guarantee a fully filled row.
                iGoodsID = oRowAuxDS("JGoodsID")
                oRowMyDS("JAuxAttID1") = oRowAuxDS("JAuxAttID1")
                oRowMyDS("JAuxAttName1") = oRowAuxDS("JAuxAttName1")
                oRowMyDS("JAuxAttID2") = oRowAuxDS("JAuxAttID2")
                oRowMyDS("JAuxAttName2") = oRowAuxDS("JAuxAttName2")
            End If
        End If

        ' The view query also requires JUseAuxID > 0, so only goods flagged for auxiliary
        ' attributes are loaded.
        If iGoodsID > 0 Then
            sSql = " Where JNoUse =0 and JID = " & iGoodsID.ToString & _
                " and JUseAuxID > 0"
            ORetDS = PSelectDSWithNOTrans("VGoodsForPos", sSql)
            If ORetDS IsNot Nothing Then
                If ORetDS.Tables(0).Rows.Count > 0 Then

                    oRowAuxDS = ORetDS.Tables(0).Rows(0)
                    oRowMyDS = oMyDS.Tables(0).Rows(0)
                    ' After the general copy, the price, cost, batch and optional columns are
                    ' overwritten field by field. Optional columns are only touched when the
                    ' target table has them.
                    oSystemLogic.PGoodsRowToRowByBarCode(oRowMyDS, oRowAuxDS, 0)
                    If bPos = True Then
                        If oRowMyDS.Table.Columns.Contains("JTaxRate") = True And _
                                    oRowAuxDS.Table.Columns.Contains("JTaxRate") Then

                            oRowMyDS("JTaxRate") = oRowAuxDS("JTaxRate")
                        End If
                    End If
                    oRowMyDS("JPriceAttID") = oRowAuxDS("JPriceAttID")
                    oRowMyDS("JGridPrice") = oRowAuxDS("JPointSalePrice")
                    oSystemLogic.PRowValueToCostPointPrice(oRowMyDS, oRowAuxDS)
                    ' iVerID/10 is truncated by Int, so for example 63 passes 6.
                    oSystemLogic.PRowValueToBatchCode(CInt(Int(iVerID / 10)), oRowMyDS, oRowAuxDS)
                    If oRowMyDS.Table.Columns.Contains("JChangePrice") Then
                        oRowMyDS("JChangePrice") = oRowAuxDS("JChangePrice")
                    End If
                    If oRowMyDS.Table.Columns.Contains("JRetailDiscRate") = True And _
                            oRowAuxDS.Table.Columns.Contains("JRetailDiscRate") Then
                        oRowMyDS("JRetailDiscRate") = oRowAuxDS("JRetailDiscRate")
                    End If
                    If oRowMyDS.Table.Columns.Contains("JClassID") Then
                        oRowMyDS("JClassID") = oRowAuxDS("JClassID")
                    End If
                    If oRowMyDS.Table.Columns.Contains("JWeigh") Then
                        oRowMyDS("JWeigh") = oRowAuxDS("JWeigh")
                    End If
                    ' A member card only changes the price when no price attribute is set yet.
                    ' JSale3Price becomes the base, and PGetMemberCardPrice may then replace it.
                    If oRowMyDS("JPriceAttID") = 0 And iMemCardID > 0 Then
                        oRowMyDS("JGridPrice") = oRowAuxDS("JSale3Price")
                        PGetMemberCardPrice(oRowMyDS, iMemCardID, oRowAuxDS)
                    End If
                End If
            End If
        End If
        ' The ID is 0 both when there is no mapping and when the mapping holds a zero goods ID.
        Return iGoodsID
    End Function

    ''' <summary>
    ''' Treats row 0 of oDS as a template and replaces it with one row per matching goods or
    ''' multi-unit entry. Multi-unit barcodes or IDs are tried first; plain goods lookup is the
    ''' fallback.
    ''' </summary>
    Private Sub PFindRecordFromTGoods(ByVal sGoodsCode As String, _
       ByRef oDS As DataSet, ByVal iMemCardID As Int32, ByVal bPos As Boolean, Optional ByVal iGoods As Int32 = 0, Optional ByVal iMultiUnitID As Int32 = 0)
        Dim ORetDS, oMultUnitDS As DataSet
        Dim oRowTGoods, oRowRet, oRowGoods, oRowMyDS, oMyRow As DataRow
        ' Quotes are doubled once here, and every text comparison below reuses the escaped value.
        Dim sSafeCode As String = Replace(sGoodsCode, "'", "''")
        oMultUnitDS = New DataSet
        ORetDS = New DataSet
        ' An empty oDS has no template row, so nothing is searched.
        If oDS.Tables(0).Rows.Count = 0 Then Exit Sub
        ' The template is taken from a copy because the original row 0 is deleted next, and its
        ' values are still needed for every new row.
        Dim oMyDS As DataSet = oDS.Copy
        oMyRow = oMyDS.Tables(0).Rows(0)
        ' Deleting row 0 means the results replace the template instead of sitting beside it.
        oDS.Tables(0).Rows(0).Delete()
        ' With iGoods = 0 the code is looked up as a multi-unit barcode; otherwise the explicit
        ' iMultiUnitID selects the unit row.
        If iGoods = 0 Then
            oMultUnitDS = PSelectDSWithNOTrans("TMultiUnit", " Where JBarCode ='" & sSafeCode & "'")
        Else
            oMultUnitDS = PSelectDSWithNOTrans("TMultiUnit", " Where JID =" & iMultiUnitID)
        End If
        If oMultUnitDS IsNot Nothing AndAlso oMultUnitDS.Tables.Count > 0 Then

            If oMultUnitDS.Tables(0).Rows.Count > 0 Then
                ' Each multi-unit row adds one result row. Its price, unit and conversion come
                ' from the unit row, and tax, class and price attribute come from the goods row.
                For Each oRowGoods In oMultUnitDS.Tables(0).Rows
                    oRowRet = oRowGoods
                    ' Multi-unit rows whose goods are disabled or missing are skipped without a
                    ' result row.
                    ORetDS = PSelectDSWithNOTrans("VGoodsForPos", " Where JNoUse =0 and JID =" & oRowRet("JGoodsID"))
                    If ORetDS.Tables(0).Rows.Count > 0 Then
                        oRowTGoods = ORetDS.Tables(0).Rows(0)
                        oRowMyDS = oDS.Tables(0).NewRow
                        ' Each new row starts as a copy of the template's values, so fields that
                        ' no lookup fills keep the caller's values.
                        oRowMyDS.ItemArray = oMyRow.ItemArray
                        oSystemLogic.PGoodsRowToRowByBarCode(oRowMyDS, oRowTGoods, 0)
                        If bPos Then
                            If oRowMyDS.Table.Columns.Contains("JTaxRate") And _
                                   oRowTGoods.Table.Columns.Contains("JTaxRate") Then
                                oRowMyDS("JTaxRate") = oRowTGoods("JTaxRate")
                            End If
                        End If

                        oRowMyDS("JPriceAttID") = oRowTGoods("JPriceAttID")
                        ' JGridPrice and JMultiUnitID come from the multi-unit row, so a pack
                        ' barcode is priced per pack.
                        oRowMyDS("JGridPrice") = oRowRet("JPointSalePrice")
                        oRowMyDS("JMultiUnitID") = oRowRet("JID")
                        oRowMyDS("JUnit") = oRowRet("JUnit")
                        If oRowMyDS.Table.Columns.Contains("JTransRate") And _
                            oRowRet.Table.Columns.Contains("JTransRate") Then
                            oRowMyDS("JTransRate") = oRowRet("JTransRate")
                        End If
                        If oRowMyDS.Table.Columns.Contains("JRetailDiscRate") And _
                           oRowRet.Table.Columns.Contains("JRetailDiscRate") Then
                            oRowMyDS("JRetailDiscRate") = oRowRet("JRetailDiscRate")
                        End If
                        oSystemLogic.PRowValueToCostPointPrice(oRowMyDS, oRowRet)
                        oSystemLogic.PRowValueToBatchCode(CInt(Int(iVerID / 10)), oRowMyDS, oRowRet)
                        If oRowMyDS.Table.Columns.Contains("JChangePrice") Then
                            oRowMyDS("JChangePrice") = oRowTGoods("JChangePrice")
                        End If
                        If oRowMyDS.Table.Columns.Contains("JClassID") Then
                            oRowMyDS("JClassID") = oRowTGoods("JClassID")
                        End If
                        ' The member-card price is computed from the multi-unit row's prices, not
                        ' the base goods row.
                        If oRowMyDS("JPriceAttID") = 0 And iMemCardID > 0 Then
                            oRowMyDS("JGridPrice") = oRowRet("JSale3Price")
                            PGetMemberCardPrice(oRowMyDS, iMemCardID, oRowRet)
                        End If
                        oDS.Tables(0).Rows.Add(oRowMyDS)
                    End If
                Next
                ' Once any multi-unit rows are found, plain goods lookup is skipped, even if none
                ' of their goods matched.
                Exit Sub
            End If
        End If
        ' A nonzero iMultiUnitID that matched no unit row clears the result set, so oDS ends with
        ' only the deleted template.
        If iMultiUnitID = 0 Then
            If iGoods = 0 Then
                ' With iFaintly = 1 the text is matched as a substring of code, barcode, JPYCode
                ' or name, which can return many rows. Otherwise each field must match exactly.
                If iFaintly = 1 Then
                    oMultUnitDS = PSelectDSWithNOTrans("VGoodsForPos", " Where JNoUse =0 and (" & _
                                            "JGoodsCode like '%" & sSafeCode & "%' or JBarCode like '%" & sSafeCode & "%' or " & _
                                            "JPYCode like'%" & sSafeCode & "%' or JGoodsName like'%" & sSafeCode & "%') ")
                Else
                    oMultUnitDS = PSelectDSWithNOTrans("VGoodsForPos", " Where JNoUse =0 " & _
                                " and (JGoodsCode ='" & sSafeCode & "' or JBarCode ='" & sSafeCode & "' or " & _
                                "JPYCode ='" & sSafeCode & "' or JGoodsName='" & sSafeCode & "') ")
                End If
            Else
                ' An explicit goods ID bypasses text matching and ignores JNoUse.
                oMultUnitDS = PSelectDSWithNOTrans("VGoodsForPos", " Where JID= " & iGoods)
            End If
        Else
            ' Rows.Clear on the empty multi-unit result leaves nothing for the loop below to add.
            oMultUnitDS.Tables(0).Rows.Clear()
        End If
        If oMultUnitDS IsNot Nothing Then
            If oMultUnitDS.Tables(0).Rows.Count > 0 Then
                For Each oRowGoods In oMultUnitDS.Tables(0).Rows
                    oRowTGoods = oRowGoods
                    oRowMyDS = oDS.Tables(0).NewRow
                    oRowMyDS.ItemArray = oMyRow.ItemArray
                    oSystemLogic.PGoodsRowToRowByBarCode(oRowMyDS, oRowTGoods, 0)
                    If bPos Then
                        If oRowMyDS.Table.Columns.Contains("JTaxRate") And _
                               oRowTGoods.Table.Columns.Contains("JTaxRate") Then
                            oRowMyDS("JTaxRate") = oRowTGoods("JTaxRate")
                        End If
                    End If
                    oRowMyDS("JPriceAttID") = oRowTGoods("JPriceAttID")
                    oRowMyDS("JGridPrice") = oRowTGoods("JPointSalePrice")
                    If oRowMyDS.Table.Columns.Contains("JRetailDiscRate") And _
                           oRowTGoods.Table.Columns.Contains("JRetailDiscRate") Then
                        oRowMyDS("JRetailDiscRate") = oRowTGoods("JRetailDiscRate")
                    End If
                    oSystemLogic.PRowValueToCostPointPrice(oRowMyDS, oRowTGoods)
                    oSystemLogic.PRowValueToBatchCode(CInt(Int(iVerID / 10)), oRowMyDS, oRowTGoods)
                    If oRowMyDS.Table.Columns.Contains("JChangePrice") Then
                        oRowMyDS("JChangePrice") = oRowTGoods("JChangePrice")
                    End If
                    If oRowMyDS.Table.Columns.Contains("JClassID") Then
                        oRowMyDS("JClassID") = oRowTGoods("JClassID")
                    End If
                    ' For combination goods, JSuitID records the goods' own JID on the result row.
                    If oRowTGoods("JMainProductsMark") = eMainProductsMark.Combination_Goods AndAlso _
                        oRowMyDS.Table.Columns.Contains("JSuitID") Then
                        oRowMyDS("JSuitID") = oRowTGoods("JID")
                    End If
                    ' The DBNull check keeps the comparison with 0 from running on an empty price
                    ' attribute.
                    If (IsDBNull(oRowMyDS("JPriceAttID")) = False AndAlso oRowMyDS("JPriceAttID") = 0) And iMemCardID > 0 Then
                        ' When SystemPara.iVerID is 10, member cards do not change prices on this
                        ' path.
                        If SystemShare.SystemPara.iVerID <> 10 Then
                            oRowMyDS("JGridPrice") = oRowTGoods("JSale3Price")
                            PGetMemberCardPrice(oRowMyDS, iMemCardID, oRowTGoods)
                        End If
                    End If
                    If oRowMyDS.Table.Columns.Contains("JMainProductsMark") Then
                        oRowMyDS("JMainProductsMark") = oRowTGoods("JMainProductsMark")
                    End If
                    ' Rows are appended after the deleted template, one per match, in the view's
                    ' order.
                    oDS.Tables(0).Rows.Add(oRowMyDS)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills row 0 of oDS in place from an exact TGoods code match. Goods with either auxiliary
    ''' class set are excluded; oDS must already hold a row.
    ''' </summary>
    Private Sub PFindRecordByEC(ByVal sGoodsCode As String, ByRef oDS As DataSet, ByVal iDeptID As Int32, ByVal iMemberCardID As Int32)
        Dim oMyDS As DataSet
        Dim oRowTGoods, oRowMyDs As DataRow
        Dim sSql As String
        ' Only goods without auxiliary attribute classes can match here.
        sSql = " Where JNoUse =0 and JAuxClassID1=0 and JAuxClassID2=0 and (JGoodsCode ='" & Replace(sGoodsCode, "'", "''") & "') "
        ' With department goods enabled, a goods row qualifies if JShareUse is 0 or if it is
        ' assigned to iDeptID in TDeptGoods.
        If iDeptGoods = 1 Then
            sSql = sSql & "  and (JShareUse=0 or JID in( select JGoodsID from TDeptGoods where JDeptID=" & iDeptID & "))"
        End If
        oMyDS = PSelectDSWithNOTrans("TGoods", sSql)
        If oMyDS IsNot Nothing Then
            If oMyDS.Tables(0).Rows.Count > 0 Then
                oRowTGoods = oMyDS.Tables(0).Rows(0)
                ' Only the first match is used; a code matching no goods leaves the caller's row
                ' unchanged.
                oRowMyDs = oDS.Tables(0).Rows(0)
                oSystemLogic.PGoodsRowToRowByBarCode(oRowMyDs, oRowTGoods, 0)
                If oRowMyDs.Table.Columns.Contains("JTaxRate") And _
                           oRowTGoods.Table.Columns.Contains("JTaxRate") Then
                    oRowMyDs("JTaxRate") = oRowTGoods("JTaxRate")
                End If
                ' JPriceAttID is fixed at 7 on this path before any member-card pricing.
                oRowMyDs("JPriceAttID") = 7
                oRowMyDs("JGridPrice") = oRowTGoods("JPointSalePrice")
                oRowMyDs("JPointSalePrice") = oRowTGoods("JPointSalePrice")
                If oRowMyDs.Table.Columns.Contains("JChangePrice") Then
                    oRowMyDs("JChangePrice") = oRowTGoods("JChangePrice")
                End If
                If oRowMyDs.Table.Columns.Contains("JRetailDiscRate") Then
                    oRowMyDs("JRetailDiscRate") = oRowTGoods("JRetailDiscRate")
                End If
                If oRowMyDs.Table.Columns.Contains("JClassID") Then
                    oRowMyDs("JClassID") = oRowTGoods("JClassID")
                End If
                ' JTempPrice starts at the point-sale price, like JGridPrice and JPointSalePrice.
                If oRowMyDs.Table.Columns.Contains("JTempPrice") Then
                    oRowMyDs("JTempPrice") = oRowTGoods("JPointSalePrice")
                End If
                ' With a card, PGetMemberCardPrice is always called and may replace JGridPrice and
                ' JPriceAttID.
                If iMemberCardID > 0 Then
                    If oRowMyDs("JPriceAttID") = 3 Then
                        oRowMyDs("JGridPrice") = oRowTGoods("JSale3Price")
                    End If
                    PGetMemberCardPrice(oRowMyDs, iMemberCardID, oRowTGoods)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reprices oMyRow for the member card's discount type. Fixed price levels set JPriceAttID to
    ''' 3, and percentage discounts set it to 4. A JDiscID matching no case leaves the row
    ''' unchanged.
    ''' </summary>
    Private Sub PGetMemberCardPrice(ByRef oMyRow As DataRow, ByVal iMemCardID As Integer, ByVal oGoodsRow As DataRow)

        Dim oMemberCardDS, oSaleIntegralDS, oCurcSaleIntegralDS As DataSet
        Dim oCardRow As DataRow
        Dim curYearSupplyIntegral, curGivenIntegral As Decimal

        ' The card must exist, since row 0 is read without a check.
        oMemberCardDS = PSelectDSWithNOTrans("VMemberCard", " Where JID =" & iMemCardID)
        oCardRow = oMemberCardDS.Tables(0).Rows(0)

        ' The price-level cases copy a price column from oGoodsRow. The percentage cases scale the
        ' row's own JPointSalePrice, not the goods row's.
        Select Case CInt(oCardRow("JDiscID"))

            ' The Sale_1Price case takes JSale3Price from the goods row.
            Case eMemDisc.Sale_1Price
                oMyRow("JGridPrice") = oGoodsRow("JSale3Price")
                oMyRow("JPriceAttID") = 3
            Case eMemDisc.PointSale_Price
                oMyRow("JGridPrice") = oGoodsRow("JPointSalePrice")
                oMyRow("JPriceAttID") = 3
            Case eMemDisc.PuReturn_Price
                oMyRow("JGridPrice") = oGoodsRow("JWholesalePrice")
                oMyRow("JPriceAttID") = 3
            Case eMemDisc.Sale_4Price
                oMyRow("JGridPrice") = oGoodsRow("JSale4Price")
                oMyRow("JPriceAttID") = 3
            Case eMemDisc.Sale_5Price
                oMyRow("JGridPrice") = oGoodsRow("JSale5Price")
                oMyRow("JPriceAttID") = 3
            Case eMemDisc.Sale_6Price
                oMyRow("JGridPrice") = oGoodsRow("JSale6Price")
                oMyRow("JPriceAttID") = 3
            Case eMemDisc.Sale_7Price
                oMyRow("JGridPrice") = oGoodsRow("JSale7Price")
                oMyRow("JPriceAttID") = 3
            ' Example: a JPointSalePrice of 100 with a JDiscRate of 0.85 gives a JGridPrice of 85.
            Case eMemDisc.Discount
                oMyRow("JGridPrice") = oMyRow("JPointSalePrice") * oCardRow("JDiscRate")
                oMyRow("JPriceAttID") = 4

            ' The percentage comes from the consumption tier the card's yearly spend has reached.
            Case eMemDisc.MemSaleIntegral

                ' The default multiplier of 1 leaves the point-sale price unchanged when no tier
                ' applies.
                curGivenIntegral = 1
                ' The card ID is sent wrapped in parentheses inside a quoted string. If the
                ' procedure returns no row, the yearly amount stays 0 and no tier with a
                ' non-negative JTotalConsumeAmt qualifies.
                oSaleIntegralDS = PSelectWithConNoTrans("EXEC CMembercardIntegralBalance @CardID='(" & iMemCardID & ")'")
                If oSaleIntegralDS IsNot Nothing AndAlso oSaleIntegralDS.Tables(0).Rows.Count > 0 Then
                    curYearSupplyIntegral = oSaleIntegralDS.Tables(0).Rows(0)("JYearCustomAmt")
                End If

                ' This picks the highest tier whose JTotalConsumeAmt is below the card's yearly amount. For
                ' example, an amount of 5000 and a tier with JDiscount 0.9 turn 100 into 90.
                oCurcSaleIntegralDS = PSelectWithConNoTrans("SELECT Top 1 * FROM TMemCardConsumeDisc WHERE JTotalConsumeAmt <" & curYearSupplyIntegral & " ORDER BY JTotalConsumeAmt DESC")
                If oCurcSaleIntegralDS IsNot Nothing AndAlso oCurcSaleIntegralDS.Tables(0).Rows.Count > 0 Then
                    curGivenIntegral = oCurcSaleIntegralDS.Tables(0).Rows(0)("JDiscount")
                End If

                ' The tier multiplier is applied the same way as the card discount rate above.
                oMyRow("JGridPrice") = oMyRow("JPointSalePrice") * curGivenIntegral
                oMyRow("JPriceAttID") = 4
        End Select

    End Sub

    ''' <summary>
    ''' Returns False only when department goods are enabled, the goods in oRetDS's first row has
    ''' JShareUse = 1, and it has no TDeptGoods entry for iDeptID. Otherwise it returns True.
    ''' </summary>
    Private Function PChkGoodsIDinDeptGoods(ByVal oRetDS As DataSet, ByVal iDeptID As Int32) As Boolean
        Dim bRet As Boolean = True
        ' With department goods disabled, every goods row passes.
        If iDeptGoods = 1 Then
            ' The goods row must exist, because row 0 of the TGoods result is read without a
            ' check.
            If PSelectDS("TGoods", " where JID=" & oRetDS.Tables(0).Rows(0)("JGoodsID")).Tables(0).Rows(0)("JShareUse") = 1 Then
                If PSelectDS("TDeptGoods", " where JGoodsID = " & oRetDS.Tables(0).Rows(0)("JGoodsID") & " and JDeptID=" & iDeptID).Tables(0).Rows.Count = 0 Then
                    bRet = False
                End If
            End If
        End If
        ' JShareUse values other than 1 pass without checking TDeptGoods.
        Return bRet
    End Function
#End Region
End Class
