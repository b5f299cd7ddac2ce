' Moves the rows of an imported sheet held in oImportDataSet into a target table of the selected
' account database. PImputDataOperate loads the existing target rows into oTargetDataSet and
' appends new rows to it. Some targets build those rows from lookups in auxiliary class, value and
' relation tables; the rest go through PSetRowToRow, using the column mapping chosen in the combo
' boxes on oPanelCopy. The whole set is then handed to oDataAccess.PUpdateImportBasicData.
' PAddItemByColName must fill those combo boxes first, and PSetGoodsColName checks that no two of
' them point at the same import column.
Imports System.Data.SqlClient

Partial Public Class ImportBasicData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import and reports the outcome. Any iResult above zero counts as success. An
    ''' empty import table, a thrown exception or no selected account unit all end in the failure
    ''' message; in the last case iResult keeps its starting value 0.
    ''' </summary>
    Private Sub PImputDataOperate()
        Dim iResult As Integer
        Dim oStatusForm As StatusForm = Nothing
        If oImportDataSet.Tables(0).Rows.Count = 0 Then
            iResult = -60385
        Else
            Try
                ' The status form is shown before any database work and closed in Finally, so it
                ' disappears even when a lookup or the save throws.
                oStatusForm = New StatusForm
                Dim sMsg As String = ""
                Select Case iLanguage
                    Case 0
                        sMsg = "正在导入数据......"
                    Case 1
                        sMsg = StrConv("正在导入数据......", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        sMsg = "Importing Data"
                End Select
                oStatusForm.iLanguage = iLanguage
                oStatusForm.Show(sMsg)
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' Chooses the filter for loading the existing target rows. sSeleCondition is not
                ' local, so an iFunctionID missing from this list keeps whatever filter the
                ' previous import left. For the four grouped IDs the number itself goes into the
                ' filter, e.g. 30020 gives " Where JFunctionID =30020".
                Select Case iFunctionID
                    Case 30900
                        sSeleCondition = ""
                    Case 30800
                        sSeleCondition = " Where JFunctionID=30800"
                    Case 30700
                        sSeleCondition = " Where JFunctionID=30700"
                    Case 31201
                        sSeleCondition = ""
                    Case 30600
                        sSeleCondition = " Where JFunctionID=30600"
                    Case 30620
                        sSeleCondition = ""
                    Case 30010, 30020, 30030, 30040
                        sSeleCondition = " Where JFunctionID =" & iFunctionID

                    Case 1
                        sSeleCondition = " Where JID=0"
                    Case 2
                        sSeleCondition = " Where JID=0"
                    Case 3
                        sSeleCondition = ""
                End Select
                oImportDataSet.Tables(0).TableName = sTableName
                ' oTargetDataSet starts as the existing rows. New rows are appended to it and the
                ' same set is saved later, so the existing rows also serve as the base for
                ' duplicate checks.
                oTargetDataSet = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, sTableName, "*", sSeleCondition)
                ' Columns created with only a name are String columns. PSetRowToRow tries a column
                ' with the combo box's exact name before trying the name without its last
                ' character. Adding JClassCode1 here therefore makes the JClassCode1 combo fill
                ' this column instead of JClassCode.
                If cmbSeleStock.SelectedIndex = 3 Then
                    Dim oJClassCode1Column As New DataColumn("JClassCode1")
                    oTargetDataSet.Tables(0).Columns.Add(oJClassCode1Column)
                    Dim oJSupClientCode1Column As New DataColumn("JSupClientCode1")
                    oTargetDataSet.Tables(0).Columns.Add(oJSupClientCode1Column)
                    Dim oJAuxClassCode1Column As New DataColumn("JAuxClassCode1")
                    oTargetDataSet.Tables(0).Columns.Add(oJAuxClassCode1Column)
                    Dim oJAuxClassCode2Column As New DataColumn("JAuxClassCode2")
                    oTargetDataSet.Tables(0).Columns.Add(oJAuxClassCode2Column)
                End If

                If cmbSeleStock.SelectedIndex = 5 Then
                    Dim oJClassCode2Column As New DataColumn("JClassCode2")
                    oTargetDataSet.Tables(0).Columns.Add(oJClassCode2Column)
                End If
                If cmbSeleStock.SelectedIndex = 7 Or cmbSeleStock.SelectedIndex = 9 Then
                    Dim oJGroupCodeColumn As New DataColumn("JGroupCode")
                    oTargetDataSet.Tables(0).Columns.Add(oJGroupCodeColumn)
                End If

                ' Called only after every extra column has been added and before any row is
                ' appended.
                PSetColDefaultValue()

                ' The branch is entered on SelectedValue 10 or 11, but the table pair inside is
                ' picked by SelectedIndex. Index 10 uses 30010 classes with 30020 values; any
                ' other index uses 30030 with 30040.
                If cmbSeleStock.SelectedValue = 10 OrElse cmbSeleStock.SelectedValue = 11 Then
                    Dim sWhereClass As String
                    Dim sWhereValue As String
                    If cmbSeleStock.SelectedIndex = 10 Then
                        sWhereClass = " where jfunctionid=30010"
                        sWhereValue = " where jfunctionid=30020"
                    Else
                        sWhereClass = " where jfunctionid=30030"
                        sWhereValue = " where jfunctionid=30040"
                    End If
                    Dim oAuxClassDS As DataSet = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "tauxclass", "*", sWhereClass)
                    Dim oAuxValueDS As DataSet = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "tgoodsauxatt", "*", sWhereValue)
                    Dim oClassCodeRows(), oClasBasicRows() As DataRow
                    Dim iClassID, iBasicID As Integer
                    Dim oNewRow As DataRow
                    ' Every import row adds one target row, with no duplicate check. Codes are
                    ' matched as text with single quotes doubled so the Select filter stays valid,
                    ' e.g. O'Neil becomes 'O''Neil'. Only the first match is used, and an unknown
                    ' code stores ID 0.
                    For Each oImportRow As DataRow In oImportDataSet.Tables(0).Rows
                        oClassCodeRows = oAuxClassDS.Tables(0).Select("JClassCode='" & oImportRow("cmbGroupCode").ToString().Replace("'", "''") & "'")
                        oClasBasicRows = oAuxValueDS.Tables(0).Select("JClassCode='" & oImportRow("cmbCode").ToString().Replace("'", "''") & "'")
                        If oClassCodeRows.Length > 0 Then
                            iClassID = CInt(oClassCodeRows(0)("JID"))
                        Else
                            iClassID = 0
                        End If
                        If oClasBasicRows.Length > 0 Then
                            iBasicID = CInt(oClasBasicRows(0)("JID"))
                        Else
                            iBasicID = 0
                        End If
                        oNewRow = oTargetDataSet.Tables(0).NewRow
                        oNewRow("JClassID") = iClassID
                        oNewRow("JBasicID") = iBasicID
                        oTargetDataSet.Tables(0).Rows.Add(oNewRow)
                    Next

                ElseIf cmbSeleStock.SelectedValue = 12 Then
                    ' All three lookup tables are loaded unfiltered once, then searched in memory
                    ' for each import row.
                    Dim oAuxValueDS As DataSet = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "tgoodsauxatt", "*", "")
                    Dim oGoodsDS As DataSet = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "TGoods", "*", "")
                    Dim oAuxRelationDS As DataSet = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "TAuxRelationManual", "*", "")

                    For Each oImportRow As DataRow In oImportDataSet.Tables(0).Rows
                        Dim oGoodsRows() As DataRow = oGoodsDS.Tables(0).Select(" JGoodsCode='" & oImportRow("cmbGoodsCode").ToString().Replace("'", "''") & "'")
                        Dim oAuxValueRows1() As DataRow = oAuxValueDS.Tables(0).Select(" JFunctionID=30020 and JClassCode='" & oImportRow("cmbGroupCode").ToString().Replace("'", "''") & "'")
                        Dim oAuxValueRows2() As DataRow = oAuxValueDS.Tables(0).Select(" JFunctionID=30040 and JClassCode='" & oImportRow("cmbCode").ToString().Replace("'", "''") & "'")

                        Dim iAuxID1, iAuxID2, iGoodsID As Integer
                        ' A goods code that is not found skips the row entirely, while a missing
                        ' attribute value only falls back to ID 0.
                        If oGoodsRows.Length > 0 Then
                            iGoodsID = CInt(oGoodsRows(0)("JID"))
                        Else
                            Continue For
                        End If
                        If oAuxValueRows1.Length > 0 Then
                            iAuxID1 = CInt(oAuxValueRows1(0)("JID"))
                        Else
                            iAuxID1 = 0
                        End If
                        If oAuxValueRows2.Length > 0 Then
                            iAuxID2 = CInt(oAuxValueRows2(0)("JID"))
                        Else
                            iAuxID2 = 0
                        End If
                        ' A relation is added only if the goods/attribute triple exists neither in
                        ' TAuxRelationManual nor among rows already added in this run. Example:
                        ' goods JID 15, an unmatched group code and code JID 7 give the filter
                        ' JGoodsID=15 and JAuxAttID1=0 and JAuxAttID2=7.
                        If oAuxRelationDS.Tables(0).Select("JGoodsID=" & iGoodsID & " and JAuxAttID1=" & iAuxID1 & " and JAuxAttID2=" & iAuxID2).Length = 0 Then
                            If oTargetDataSet.Tables(0).Select("JGoodsID=" & iGoodsID & " and JAuxAttID1=" & iAuxID1 & " and JAuxAttID2=" & iAuxID2).Length = 0 Then
                                Dim oAuxRelationRow As DataRow = oTargetDataSet.Tables(0).NewRow
                                oAuxRelationRow("JGoodsID") = iGoodsID
                                oAuxRelationRow("JAuxAttID1") = iAuxID1
                                oAuxRelationRow("JAuxAttID2") = iAuxID2
                                oAuxRelationRow("JAuxCode") = oImportRow("cmbBarCode")
                                oTargetDataSet.Tables(0).Rows.Add(oAuxRelationRow)
                            End If
                        End If
                    Next
                Else
                    Dim iCount As Integer
                    For Each oImportRow As DataRow In oImportDataSet.Tables(0).Rows
                        ' An import row is copied only when no target row already has the same
                        ' value in the sCodeCopy column, which must exist under that name in both
                        ' tables. Rows added earlier in this loop are part of the searched table,
                        ' so codes repeated within the sheet are caught too once that column is
                        ' filled.
                        Dim aryDataRow() As DataRow = oTargetDataSet.Tables(0).Select(sCodeCopy & "='" & oImportRow(sCodeCopy).ToString().Replace("'", "''") & "'")
                        If aryDataRow.Length = 0 Then
                            PSetRowToRow(oImportRow)
                        End If
                    Next
                End If
                If cmbSeleAccUnit.SelectedIndex >= 0 Then
                    iResult = oDataAccess.PUpdateImportBasicData(cmbSeleAccUnit.SelectedValue, oTargetDataSet, iFunctionID)
                End If

            Catch ex As Exception
                ' The full exception text is shown first, then the failure message below, because
                ' iResult becomes negative.
                MessageBox.Show(ex.ToString)
                iResult = -25037
            Finally
                If Not (oStatusForm Is Nothing) Then
                    oStatusForm.Close()
                End If
                Cursor.Current = Cursors.Default
            End Try
        End If
        If iResult > 0 Then
            Select Case iLanguage
                Case 0
                    sMsg = "资料导入成功!"
                    sTip = "提示"
                Case 1
                    sMsg = StrConv("资料导入成功!", VbStrConv.TraditionalChinese, 2052)
                    sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    sMsg = "Import successful!"
                    sTip = "Tip"
            End Select
            MessageBox.Show(sMsg, sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Select Case iLanguage
                Case 0
                    sMsg = "资料导入失败!"
                    sTip = "提示"
                Case 1
                    sMsg = StrConv("资料导入失败!", VbStrConv.TraditionalChinese, 2052)
                    sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    sMsg = "Import unsuccessful!"
                    sTip = "Tip"
            End Select
            MessageBox.Show(sMsg, sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Fills JSex only when its combo box maps a column, reading the source column named JSex. Text
    ''' 男 gives 0, 女 gives 1, and null or any other text gives 2.
    ''' </summary>
    Private Sub PSetGoodsSex(ByVal oNewRow As DataRow, ByVal oSourceRow As DataRow)
        If JSex.SelectedIndex > 0 Then
            If oSourceRow("JSex") Is DBNull.Value Then
                oNewRow("JSex") = 2
            ElseIf oSourceRow("JSex") = "男" Then
                oNewRow("JSex") = 0
            ElseIf oSourceRow("JSex") = "女" Then
                oNewRow("JSex") = 1
            Else
                oNewRow("JSex") = 2
            End If
        End If
    End Sub

    Private sBrandAccount As String

    Private Sub PSetGoodsBrand(ByVal oNewRow As DataRow, ByVal oSourceRow As DataRow)
        ' The brand table is loaded on first use and kept for later rows and later imports on this
        ' form until another database is selected.
        If oBrandDS Is Nothing OrElse sBrandAccount <> Convert.ToString(cmbSeleAccUnit.SelectedValue) Then
            oBrandDS = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "TBrand", "JID,JClassCode", "")
            sBrandAccount = Convert.ToString(cmbSeleAccUnit.SelectedValue)
        End If
        ' The brand is matched by comparing its JClassCode with the text in the source JBrandID
        ' column. With no match, the target JBrandID is left as it was.
        Dim aryBrand() As DataRow = oBrandDS.Tables(0).Select("JClassCode='" & oSourceRow("JBrandID").ToString().Replace("'", "''") & "'")
        If aryBrand.Length > 0 Then
            If aryBrand(0).Table.Columns.Contains("JBrandID") Then
                oNewRow("JBrandID") = aryBrand(0)("JBrandID")
            Else
                oNewRow("JBrandID") = aryBrand(0)("JID")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds one target row from an import row and appends it. Fixed values for each iFunctionID
    ''' are written first, so a mapped column with the same name overwrites them.
    ''' </summary>
    Private Sub PSetRowToRow(ByVal oSourceRow As DataRow)
        Dim oNewRow As DataRow = oTargetDataSet.Tables(0).NewRow
        Dim sCol As String
        Select Case iFunctionID
            Case 30900
                oNewRow("JSupClientID") = 0
            Case 30800
                oNewRow("JDeptID") = 1
                oNewRow("JFunctionID") = 30800
            Case 30700
                oNewRow("JDeptID") = 1
                oNewRow("JFunctionID") = 30700
            Case 31201
                oNewRow("JDeptID") = 1
            Case 30600
                oNewRow("JFunctionID") = 30600
            Case 30620
                oNewRow("JDiscRate") = 1
            Case 30010, 30020, 30030, 30040
                oNewRow("JFunctionID") = iFunctionID
        End Select
        For Each oCtrl As Control In oPanelCopy.Controls
            If oCtrl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                Dim oCmb As ComboBox = CType(oCtrl, ComboBox)
                ' Index 0 is the placeholder from PAddItemByColName, so only combos that point at
                ' an import column are copied.
                If oCmb.SelectedIndex > 0 Then

                    ' Example: when the JClassCode1 column is absent, the JClassCode1 combo writes
                    ' to JClassCode. If neither name is a target column, the control is skipped.
                    If oTargetDataSet.Tables(0).Columns.Contains(oCmb.Name) Then
                        sCol = oCmb.Name
                    Else
                        sCol = Microsoft.VisualBasic.Left(oCmb.Name, Len(oCmb.Name) - 1) ' ComboBox名称去掉最后一个字符以对应字段名
                    End If

                    If Not (oTargetDataSet.Tables(0).Columns.Contains(sCol)) Then Continue For
                    ' The source cell is read by the combo's own name. A null cell leaves the
                    ' target column at its default.
                    If Not (IsDBNull(oSourceRow.Item(oCmb.Name))) Then
                        ' The conversion follows the target column's type. Val reads the leading
                        ' number, so "12.5kg" stores 12.5 and text without a number stores 0. CInt
                        ' then rounds, e.g. 1.6 becomes 2.
                        Dim sBCType As String = oTargetDataSet.Tables(0).Columns(sCol).DataType.Name
                        If sBCType = "Decimal" Then
                            oNewRow.Item(sCol) = CDec(Val(oSourceRow.Item(oCmb.Name)))
                        ElseIf sBCType = "Int32" Or sBCType = "Boolean" Then
                            oNewRow.Item(sCol) = CInt(Val(oSourceRow.Item(oCmb.Name)))
                        ElseIf sBCType = "String" Then
                            oNewRow.Item(sCol) = Trim(oSourceRow.Item(oCmb.Name))
                        ElseIf sBCType = "DateTime" Then
                            If IsDate(oSourceRow.Item(oCmb.Name)) Then
                                oNewRow.Item(sCol) = Convert.ToDateTime(oSourceRow.Item(oCmb.Name))
                            End If
                            ' A value that is already a DateTime is rewritten as a yyyy-MM-dd
                            ' string, which the DateTime column converts back, so its time of day
                            ' is dropped.
                            If oSourceRow.Item(oCmb.Name).GetType().ToString() = "System.DateTime" Then
                                oNewRow.Item(sCol) = Format(oSourceRow.Item(oCmb.Name), "yyyy-MM-dd")
                            End If
                        ElseIf sBCType = "Byte[]" Then
                            ' Binary columns are left null, and column types not listed here are
                            ' not filled from the sheet.
                            oNewRow.Item(sCol) = DBNull.Value
                        End If
                        'Column's type check 
                    End If
                End If
            End If

            ' This block and the one below sit inside the control loop, so they run once per panel
            ' control and rewrite the same values each time.
            If iFunctionID = 30900 Then
                PSetGoodsSex(oNewRow, oSourceRow)
                If JBrandID.SelectedIndex > 0 Then
                    PSetGoodsBrand(oNewRow, oSourceRow)
                End If
            End If

            ' For stock index 5, the dates come from the date pickers' text and JFillID from the
            ' check box, the same for every row.
            If cmbSeleStock.SelectedIndex = 5 Then
                If oTargetDataSet.Tables(0).Columns.Contains("JBeginDate") Then
                    oNewRow("JBeginDate") = CDate(dtpJBeginDate.Text)
                End If
                If oTargetDataSet.Tables(0).Columns.Contains("JEndDate") Then
                    oNewRow("JEndDate") = CDate(dtpJEndDate.Text)
                End If
                If oTargetDataSet.Tables(0).Columns.Contains("JBuildDate") Then
                    oNewRow("JBuildDate") = CDate(dtpJBuildDate.Text)
                End If
                If oTargetDataSet.Tables(0).Columns.Contains("JFillID") Then
                    If chkJFillID.Checked Then
                        oNewRow("JFillID") = 1
                    Else
                        oNewRow("JFillID") = 0
                    End If
                End If
                If oTargetDataSet.Tables(0).Columns.Contains("JPassWord") Then
                    ' SelectedIndex below 0 means the user typed a value instead of picking a
                    ' column, so that typed text is stored as a constant. When a column is picked,
                    ' the mapping above has already filled the field.
                    If JPassWord.SelectedIndex < 0 Then
                        oNewRow("JPassWord") = JPassWord.Text
                    End If
                End If
                If oTargetDataSet.Tables(0).Columns.Contains("JOpenQty") Then
                    If JOpenQty.SelectedIndex < 0 Then
                        oNewRow("JOpenQty") = JOpenQty.Text
                    End If
                End If
                If oTargetDataSet.Tables(0).Columns.Contains("JOpenFillAmt") Then
                    If JOpenFillAmt.SelectedIndex < 0 Then
                        oNewRow("JOpenFillAmt") = JOpenFillAmt.Text
                    End If
                End If
            End If
        Next

        ' In-quantity copies the opening quantity, and end quantity is in minus out. Example:
        ' JOpenQty 100 and JCurrentOutQty 30 give JEndQty 70.
        If iFunctionID = 31201 Then
            If oTargetDataSet.Tables(0).Columns.Contains("JCurrentInQty") And oTargetDataSet.Tables(0).Columns.Contains("JOpenQty") Then
                oNewRow("JCurrentInQty") = oNewRow("JOpenQty")
                oNewRow("JEndQty") = oNewRow("JCurrentInQty") - oNewRow("JCurrentOutQty")
            End If
            If oTargetDataSet.Tables(0).Columns.Contains("JStateID") Then
                oNewRow("JStateID") = 3
            End If
            ' JClassCode2 is added for stock index 5; PSetCardClassID runs whenever the table has
            ' that column.
            If oTargetDataSet.Tables(0).Columns.Contains("JClassCode2") Then
                PSetCardClassID(oNewRow)
            End If
        End If


        oTargetDataSet.Tables(0).Rows.Add(oNewRow)
    End Sub

    ''' <summary>
    ''' Fills every combo box on oPanelCopy with a placeholder at index 0 followed by the import
    ''' columns in order, so index k maps to import column k-1. Each box starts on the placeholder.
    ''' </summary>
    Private Sub PAddItemByColName()
        For Each oCtrl As Control In oPanelCopy.Controls
            If oCtrl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                Dim oCmb As ComboBox = CType(oCtrl, ComboBox)
                oCmb.Items.Clear()
                oCmb.Items.Add("无")
                For Each oCol As DataColumn In oImportDataSet.Tables(0).Columns
                    oCmb.Items.Add(oCol.ColumnName)
                Next
                oCmb.SelectedIndex = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records which combo boxes act as the code and name columns. If several are mapped, the last
    ''' in panel order wins. Returns False when two mapped combo boxes point at the same import
    ''' column.
    ''' </summary>
    Private Function PSetGoodsColName() As Boolean
        Dim aryColSelectIndex As New ArrayList
        Dim blnCauseLogic As Boolean = True
        sExcelCode = ""
        sExcelName = ""
        For Each oCtrl As Control In oPanelCopy.Controls
            If oCtrl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                Dim oCmb As ComboBox = CType(oCtrl, ComboBox)
                If oCmb.SelectedIndex > 0 Then
                    Select Case oCmb.Name
                        Case "JGoodsCode", "JSupClientCode", "JEmpCode", "JClassCode"
                            sExcelCode = oCmb.Name
                        Case "JGoodsName", "JSupClientName", "JEmpName", "JClassName"
                            sExcelName = oCmb.Name
                        Case "cmbGroupCode"
                            sExcelCode = oCmb.Name
                        Case "cmbCode"
                            sExcelName = oCmb.Name
                    End Select
                    aryColSelectIndex.Add(oCmb.SelectedIndex)
                End If
            End If
        Next

        Dim i As Integer
        Dim J As Integer
        ' Compares each pair of collected indexes. For [2, 5, 2], positions 0 and 2 match, and the
        ' GoTo leaves both loops with False.
        For i = 0 To aryColSelectIndex.Count - 1
            For J = i + 1 To aryColSelectIndex.Count - 1
                If aryColSelectIndex(i) = aryColSelectIndex(J) _
                And aryColSelectIndex(i) <> 0 Then
                    blnCauseLogic = False
                    GoTo Rtn
                End If
            Next
        Next
Rtn:
        Return blnCauseLogic
    End Function

    #Region " Windows 窗体设计器生成的代码 "

    #End Region

End Class
