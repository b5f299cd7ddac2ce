' Checks an imported spreadsheet table before it is used, maps its columns to target fields, sets
' defaults on the target table, translates the form's captions and resolves member card class IDs.
' PExcelUnique walks the first table of oImportDataSet, stops at the first row with an empty code
' or name, or with a repeated code, and reports it in the language held in iLanguage.
' PGetSeleColumnName renames source columns to the names of the mapping combo boxes. A language
' change goes from cmbLanguage through PSetControlLanguage, which always ends by calling PBuildDS.
' PSetCardClassID keeps the card class table cached for each selected database.
Partial Public Class ImportBasicData
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The result starts as True and becomes False on each failure path, including any exception.
    ''' Each row runs its own Select over the whole table, so the work grows with the square of the
    ''' row count.
    ''' </summary>
    Private Function PExcelUnique() As Boolean
        PExcelUnique = True
        Try
            Dim i As Integer
            Dim oRow() As DataRow
            Dim oSourceCodeValue As Object
            Dim oSourceNameValue As Object
            For i = 0 To oImportDataSet.Tables(0).Rows.Count - 1
                oSourceCodeValue = oImportDataSet.Tables(0).Rows(i).Item(sExcelCode)
                oSourceNameValue = oImportDataSet.Tables(0).Rows(i).Item(sExcelName)
                ' The message is set for every row, even rows that pass. For an iLanguage outside
                ' 0 to 2, sMsg and sTip keep whatever text they held before.
                Select Case iLanguage
                    Case 0
                        sMsg = "编码或名称列有空值,请检查!"
                        sTip = "提示"
                    Case 1
                        ' StrConv with locale 2052 (Simplified Chinese) turns the Simplified text
                        ' into Traditional characters.
                        sMsg = StrConv("编码或名称列有空值,请检查!", VbStrConv.TraditionalChinese, 2052)
                        sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        sMsg = "Null value in the code or the name column"
                        sTip = "Tip"
                End Select
                ' The DBNull test must come before the Trim test, because Trim on DBNull.Value
                ' throws a cast error. That would send a plain empty cell to the Catch branch
                ' instead.
                If (oSourceCodeValue Is DBNull.Value) Or (oSourceNameValue Is DBNull.Value) Then
                    MessageBox.Show(sMsg, sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PExcelUnique = False
                    Exit For
                End If
                ' Whitespace-only cells count as empty: "  " trims to "". Or evaluates both sides,
                ' which is harmless here because neither side can be DBNull at this point.
                If Trim(oSourceCodeValue) = "" Or Trim(oSourceNameValue) = "" Then
                    MessageBox.Show(sMsg, sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PExcelUnique = False
                    Exit For
                End If
                ' Single quotes are doubled, so a code O'K becomes 'O''K' in the filter. With
                ' codes A1, B2, A1, the first row already matches two rows and the check stops on
                ' A1. The match follows the table's case-sensitivity setting.
                oRow = oImportDataSet.Tables(0).Select(sExcelCode & "='" & Convert.ToString(oSourceCodeValue).Replace("'", "''") & "'")
                If oRow.Length > 1 Then
                    Select Case iLanguage
                        Case 0
                            MsgBox("编码[" & oSourceCodeValue & "]重复,请检查!", MsgBoxStyle.Information, "提示")
                        Case 1
                            MsgBox(StrConv("编码[" & oSourceCodeValue & "]重复,请检查!", VbStrConv.TraditionalChinese, 2052), MsgBoxStyle.Information, "提示")
                        Case 2
                            MsgBox("Code[" & oSourceCodeValue & "]Repeat,Check it please!", MsgBoxStyle.Information, "Tip")
                    End Select
                    PExcelUnique = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any error inside the loop ends here, for example a missing sExcelCode column. The
            ' full exception text is appended to the localized message.
            Select Case iLanguage
                Case 0
                    sMsg = "导入错误,请检查源文件列是否有空值或与列不相符的内容!"
                    sTip = "提示"
                Case 1
                    sMsg = StrConv("导入错误,请检查源文件列是否有空值或与列不相符的内容!", VbStrConv.TraditionalChinese, 2052)
                    sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    sMsg = "Error! incorrect datatype or null value in the datasource!"
                    sTip = "Tip"
            End Select
            MessageBox.Show(sMsg + "  " + ex.ToString, sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
            PExcelUnique = False
        End Try
    End Function
    ''' <summary>
    ''' Gives each imported column the Name of the combo box whose selected text equals that
    ''' column's name, so later steps can address source data by target field. SelectedIndex &gt; 0
    ''' skips both no selection (-1) and the first list item. If two combo boxes pick the same
    ''' column, only the first rename happens, because the old name no longer exists for the second.
    ''' </summary>
    Private Sub PGetSeleColumnName()
        Dim oCon As Control
        Dim oCmb As ComboBox
        For Each oCon In oPanelCopy.Controls
            ' Only exact ComboBox instances that are direct children of oPanelCopy count. Derived
            ' types and boxes nested in other containers are ignored.
            If oCon.GetType Is GetType(ComboBox) Then
                oCmb = CType(oCon, ComboBox)
                If oCmb.SelectedIndex > 0 Then
                    If oImportDataSet.Tables(0).Columns.Contains(oCmb.Text) Then
                        oImportDataSet.Tables(0).Columns(oCmb.Text).ColumnName = oCmb.Name
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies to every column of the first target table except JID. New rows added afterwards
    ''' start with 0, an empty string, a timestamp or DBNull, depending on the column type.
    ''' </summary>
    Private Sub PSetColDefaultValue()
        Dim oColumn As DataColumn
        Dim sType As String
        For Each oColumn In oTargetDataSet.Tables(0).Columns
            If oColumn.ColumnName <> "JID" Then
                sType = oColumn.DataType.Name
                ' The test matches on the type name only. Columns such as Int64 or Double keep
                ' their existing default. For Boolean columns, 0 converts to False.
                If sType = "Decimal" Or sType = "Int32" Or sType = "Boolean" Then
                    oColumn.DefaultValue = 0
                ElseIf sType = "String" Then
                    oColumn.DefaultValue = ""
                ElseIf sType = "DateTime" Then
                    ' Now is read once, here, so every row created later gets this same moment,
                    ' not its own creation time.
                    oColumn.DefaultValue = Now
                ElseIf sType = "Byte[]" Then
                    oColumn.DefaultValue = DBNull.Value
                End If
            End If
        Next
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' The dialog gets the current language, and ShowDialog blocks until the test window is
        ' closed.
        Dim oDlg As New frmTestSQL
        oDlg.iLangeuage = iLanguage
        oDlg.ShowDialog()
    End Sub

    Private Sub btnGetAccount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetAccount.Click
        If oDataAccess.PTestConnection("Master") Then
            ' Only databases whose name starts with melvarix are listed. The selected name is later
            ' passed as the database for queries, for example in PSetCardClassID.
            oDBDS = oDataAccess.PSelectIntoDS("Master", "sysdatabases", "name", " where name like 'melvarix%'")
            ' If the query returns Nothing, the combo box keeps its earlier list. Binding
            ' ValueMember to name makes SelectedValue the database name that PSetCardClassID
            ' reads.
            If oDBDS IsNot Nothing Then
                cmbSeleAccUnit.DataSource = oDBDS.Tables(0)
                cmbSeleAccUnit.DisplayMember = "name"
                cmbSeleAccUnit.ValueMember = "name"
            End If
        Else
            ' Reached when the connection test against Master fails. Only a localized prompt is
            ' shown, and any earlier list stays as it is.
            Select Case iLanguage
                Case 0
                    sMsg = "连接数据库失败，请先进行SQL测试！"
                    sTip = "提示"
                Case 1
                    sMsg = StrConv("连接数据库失败，请先进行SQL测试！", VbStrConv.TraditionalChinese, 2052)
                    sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    sMsg = "Faile to connect the SQL, please test the SQL first!"
                    sTip = "Tip"

            End Select
            MessageBox.Show(sMsg, sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Writes every caption for iLanguage and refills cmbTrade. Case 1 holds no Traditional text of
    ''' its own: it converts whatever Labels and Buttons currently show. For that reason the
    ''' controls must already carry the Simplified captions from case 0. Radio buttons, combo box
    ''' items and the form title are not Labels or Buttons, so case 1 sets them directly.
    ''' </summary>
    Private Sub PSetControlLanguage()
        Select Case iLanguage
            Case 0
                Me.Text = "导入Excel"
                lblMsg.Text = "请选择账套"
                lblJSeleAccUnit.Text = "请选择账套："
                btnTest.Text = "SQL测试"
                btnGetAccount.Text = "获取账套"
                btnPrevious.Text = "上一步"
                btnNext.Text = "下一步"
                btnClose.Text = "关闭"
                lblSeleStock.Text = "选择导入内容："
                lblExcelPath.Text = "文件路径："
                lblSheetName.Text = "工作表名称："
                lblStartToEnd.Text = "标题及数据区域："
                lblMsg1.Text = "如B4:H8"
                lblMsg2.Text = "注：工作表名不能有前导空格"

                lblJClassCode.Text = "编码："
                lblJClassName.Text = "名称："
                lblJEmpCode.Text = "卡号："
                lblJTele2.Text = "联系电话："
                lblJEmpName.Text = "姓名："
                lblJMobileNumber.Text = "手机号码："
                lblJBirthDay.Text = "生日："
                lblJCustomAddress.Text = "地址："
                lblJIdentityCode.Text = "身份证号："
                Label1.Text = "电子邮箱："
                lblJClassCode2.Text = "会员卡分类代码："

                lblJSupClientCode.Text = "编码："
                lblJEmail.Text = "电子邮箱："
                lblJSupClietnName.Text = "名称："
                lblJTele.Text = "电话："
                lblJBankAccount.Text = "账号："
                lblMobileNumber.Text = "手机号码："
                lblJTaxCode.Text = "税号："
                lblJWebSite.Text = " 网址："
                lblJBank.Text = "开户行："
                lblJFax.Text = "传真："
                lblJArtPerson.Text = "法人代表："
                lblJPostCode.Text = "邮政编码："
                lblJContact.Text = "联系人："
                lblJAddress.Text = "公司地址："

                lblJGoodsCode.Text = "编码："
                lblJPointSaelPrice.Text = "零售价："
                lblJGoodsName.Text = "名称："
                lblJWholeSalePrice.Text = "批发价："
                lblJModel.Text = "规格："
                lblJSale3Price.Text = "会员价："
                lblJUnit.Text = "单位："
                lblJRefCostPrice.Text = "参考成本："
                lblJBarCode.Text = "条形码："
                lblJPlace.Text = "产地："

                lblJClassID.Text = "商品分类编码："
                lblJSupClientID.Text = "供应商编码："
                lblJAuxClassCode1.Text = "颜色组编码："
                lblJAuxClassCode2.Text = "尺码组编码："
                lblJSex.Text = "性别："
                lblBrand.Text = "品牌编码："
                lblTrade.Text = "行业："
                lblBuildType.Text = "条码生成方式："
                rdbHand.Text = "手工生成"
                rbdSystem.Text = "系统生成"
                lblGrupCode.Text = "组编码："
                lblCode.Text = "编码："
                lblGoodsCode.Text = "货品编码："
                lblBarCode.Text = "条码："

                ' Item order matters. Index 0 (other trades) hides pnlBuildType in
                ' cmbTrade_SelectedIndexChanged, and index 1 shows it.
                cmbTrade.Items.Clear()
                cmbTrade.Items.Add("其它行业")
                cmbTrade.Items.Add("服装行业")
            Case 1
                Call PConvertStringbyControl(Me)
                cmbTrade.Items.Clear()
                cmbTrade.Items.Add(StrConv("其它行业", VbStrConv.TraditionalChinese, 2052))
                cmbTrade.Items.Add(StrConv("服装行业", VbStrConv.TraditionalChinese, 2052))
                rdbHand.Text = StrConv("手工生成", VbStrConv.TraditionalChinese, 2052)
                rbdSystem.Text = StrConv("系统生成", VbStrConv.TraditionalChinese, 2052)
                Me.Text = StrConv("导入Excel", VbStrConv.TraditionalChinese, 2052)
            Case 2
                Me.Text = "Import Excel"
                lblMsg.Text = "Select account"
                lblJSeleAccUnit.Text = "Please select account:"
                btnTest.Text = "SQL Test"
                btnGetAccount.Text = "Get acct"
                btnPrevious.Text = "Previous"
                btnNext.Text = "Next"
                btnClose.Text = "Close"
                lblSeleStock.Text = "Select importing item:"
                lblExcelPath.Text = "File path:"
                lblSheetName.Text = "Sheet name:"
                lblStartToEnd.Text = "Title and data area:"
                lblMsg1.Text = "Eg B4:H8"
                lblMsg2.Text = "Remark:can't have any space befor the sheet name."

                lblJClassCode.Text = "Code:"
                lblJClassName.Text = "Name:"
                lblJEmpCode.Text = "Card No:"
                lblJTele2.Text = "Phone:"
                lblJEmpName.Text = "Name:"
                lblJMobileNumber.Text = "Mob No:"
                lblJBirthDay.Text = "Birthday:"
                lblJCustomAddress.Text = "Add:"
                lblJIdentityCode.Text = "Id:"
                Label1.Text = "Email:"
                lblJClassCode2.Text = "MemberCard sort code:"

                lblJSupClientCode.Text = "Code:"
                lblJEmail.Text = "Email:"
                lblJSupClietnName.Text = "Name:"
                lblJTele.Text = "Phone:"
                lblJBankAccount.Text = "Acct No:"
                lblMobileNumber.Text = "Mob No:"
                lblJTaxCode.Text = "Tax cert No:"
                lblJWebSite.Text = " Wetsite:"
                lblJBank.Text = "Bank:"
                lblJFax.Text = "Fax:"
                lblJArtPerson.Text = "Legal Person:"
                lblJPostCode.Text = "Post Code:"
                lblJContact.Text = "Linkman:"
                lblJAddress.Text = "Address:"

                lblJGoodsCode.Text = "Code:"
                lblJPointSaelPrice.Text = "Retail price:"
                lblJGoodsName.Text = "Name:"
                lblJWholeSalePrice.Text = "Wholesale price:"
                lblJModel.Text = "Model:"
                lblJSale3Price.Text = "Member price:"
                lblJUnit.Text = "Unit:"
                lblJRefCostPrice.Text = "Reference cost:"
                lblJBarCode.Text = "Barcode:"
                lblJPlace.Text = "Producing area:"

                lblJClassID.Text = "Goods sort code:"
                lblJSupClientID.Text = "Supplier code:"
                lblTrade.Text = "Trade:"
                lblBuildType.Text = "Barcode created by:"
                rdbHand.Text = "Handwork"
                rbdSystem.Text = "System"
                lblGrupCode.Text = "GroupCode:"
                lblCode.Text = "Code:"
                lblGoodsCode.Text = "GoodsCode:"
                lblBarCode.Text = "BarCode:"
                lblJAuxClassCode1.Text = "ColorGroupCode:"
                lblJAuxClassCode2.Text = "SizeGroupCode:"
                lblJSex.Text = "Sex:"
                lblBrand.Text = "BrandCode:"

                cmbTrade.Items.Clear()
                cmbTrade.Items.Add("Other Trade")
                cmbTrade.Items.Add("Costume")
        End Select
        ' Runs for every language value, including -1 when nothing is selected.
        Call PBuildDS(iLanguage)
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first, descending into a control's children before converting
    ''' that control itself. Only controls whose exact type is Label or Button are converted.
    ''' RadioButton, CheckBox and GroupBox captions are left unchanged.
    ''' </summary>
    Private Sub PConvertStringbyControl(ByVal oFromControl As Control)
        Dim oCon As Control
        Dim sType As String
        For Each oCon In oFromControl.Controls
            If oCon.HasChildren Then
                Call PConvertStringbyControl(oCon)
            End If
            sType = oCon.GetType.ToString
            If sType = GetType(Label).ToString Then
                oCon.Text = StrConv(oCon.Text, VbStrConv.TraditionalChinese, 2052)
            ElseIf sType = GetType(Button).ToString Then
                oCon.Text = StrConv(oCon.Text, VbStrConv.TraditionalChinese, 2052)
            End If
        Next
    End Sub

    ''' <summary>
    ''' For Traditional (index 1), iLanguage is set to 0 for a moment so the Simplified captions are
    ''' written first, then restored to 1 so they can be converted. PSetControlLanguage, and with it
    ''' PBuildDS, therefore run twice for that choice.
    ''' </summary>
    Private Sub cmbLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguage.SelectedIndexChanged
        iLanguage = cmbLanguage.SelectedIndex
        If iLanguage = 1 Then
            iLanguage = 0
            Call PSetControlLanguage()
            iLanguage = 1
        End If
        Call PSetControlLanguage()
    End Sub

    Private Sub cmbTrade_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTrade.SelectedIndexChanged
        ' Any index other than 0 shows the barcode panel. That includes -1, which occurs when the
        ' item list is cleared.
        iVer = cmbTrade.SelectedIndex
        pnlBuildType.Visible = iVer <> 0
    End Sub

    ''' <summary>
    ''' Holds the database name oDSCardClass was loaded from, so PSetCardClassID reloads after the
    ''' selection changes.
    ''' </summary>
    Private sCardClassAccount As String

    ''' <summary>
    ''' Looks up the row's JClassCode2 in the JClassCode column of TMemberCardClass and writes the
    ''' JID of the first match into the row's JCardClassID. When no class matches, or the table is
    ''' empty or failed to load, the row is left unchanged.
    ''' </summary>
    Private Sub PSetCardClassID(ByRef oRow As DataRow)
        Dim arrRow() As DataRow
        Dim sAccount As String = Convert.ToString(cmbSeleAccUnit.SelectedValue)
        ' The card class table is loaded once and reused for later rows until another
        ' database is selected. A failed load returns Nothing, so the next call tries
        ' again.
        If oDSCardClass Is Nothing OrElse sCardClassAccount <> sAccount Then
            oDSCardClass = oDataAccess.PSelectIntoDS(cmbSeleAccUnit.SelectedValue, "TMemberCardClass", "*", "")
            sCardClassAccount = sAccount
        End If
        ' Guards the lookup when the load failed, returned no tables or returned an empty table.
        If oDSCardClass Is Nothing OrElse oDSCardClass.Tables.Count = 0 OrElse oDSCardClass.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' A DBNull JClassCode2 becomes "" through Convert.ToString, so only a class with an empty
        ' code would match. Quotes are doubled, for example A'1 becomes 'A''1'.
        arrRow = oDSCardClass.Tables(0).Select("JClassCode='" & Convert.ToString(oRow("JClassCode2")).Replace("'", "''") & "'")
        If arrRow.Length > 0 Then
            oRow("JCardClassID") = arrRow(0).Item("JID")
        End If
    End Sub

End Class
