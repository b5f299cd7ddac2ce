' Runs the multi-step import wizard for basic data: pick an account, a trade, a workbook, a sheet
' and cell range, then match Excel columns to database fields and run the import. The current step
' is never stored; btnNext_Click and btnPrevious_Click work it out from which panel is visible and
' switch the panels. oPanelCopy holds the matching panel for the chosen category. It is set by
' cmbSeleStock_SelectedIndexChanged together with sTableName, sCodeCopy and iFunctionID, and read
' later when the matching step is shown or left. PBuildDS must fill oSeleStockDT before
' PSetSeleStockItemByVer removes rows from it, because that removal relies on the baseline that
' PBuildDS accepts.
Imports System.IO
Imports System.text
Imports ExcelDataImport.ExcelOperate

Partial Public Class ImportBasicData
    Inherits System.Windows.Forms.Form

#Region "声明的私有变量"

    ' « 1 » 判断是否是大陆、台湾还是国际                -    0 -简体中文   1 --繁体中文   2 --英文

#End Region

    ''' <summary>
    ''' Fills oSeleStockDT with the basic-data categories for the given language and binds it to
    ''' cmbSeleStock. The source is a two-row string array: row 0 holds the display names and row 1
    ''' the numeric values, one column per category. Callers must pass 0, 1 or 2, because these are
    ''' the only values that choose an array.
    ''' </summary>
    Private Sub PBuildDS(ByVal iLanguage As Integer)

        ' The columns are added only if missing, so calling this again for another language reuses
        ' the table instead of adding duplicate columns.
        If Not Me.oSeleStockDT.Columns.Contains("JComName") Then Me.oSeleStockDT.Columns.Add(New DataColumn("JComName", GetType(String)))
        If Not Me.oSeleStockDT.Columns.Contains("JComValue") Then Me.oSeleStockDT.Columns.Add(New DataColumn("JComValue", GetType(Integer)))

        ' Old rows are cleared so a language switch replaces the list instead of appending to it.
        Me.oSeleStockDT.Rows.Clear()

        Dim sArray(,) As String = Nothing

        Select Case iLanguage
            Case 0
                sArray = sChrField
            Case 1
                sArray = sTraField
            Case 2
                sArray = sEnField
        End Select

        Dim iIndex As Integer

        ' GetLength(1) is the number of categories, so the loop covers every column of the array.
        ' A value of "3" in row 1 is stored as the integer 3 because JComValue is typed Integer.
        For iIndex = 0 To sArray.GetLength(1) - 1
            Dim oRow As DataRow = Me.oSeleStockDT.NewRow
            oRow("JComName") = sArray(0, iIndex)
            oRow("JComValue") = sArray(1, iIndex)
            Me.oSeleStockDT.Rows.Add(oRow)
        Next
        ' AcceptChanges makes the full list the baseline. PSetSeleStockItemByVer later deletes
        ' rows and calls RejectChanges, which brings back exactly this set.
        Me.oSeleStockDT.AcceptChanges()

        ' Clearing old bindings and setting ValueMember/DisplayMember before DataSource makes
        ' SelectedValue return the JComValue integer once the list is bound.
        Me.cmbSeleStock.DataBindings.Clear()
        Me.cmbSeleStock.ValueMember = "JComValue"
        Me.cmbSeleStock.DisplayMember = "JComName"
        Me.cmbSeleStock.DataSource = oSeleStockDT
    End Sub

    ''' <summary>
    ''' Paints the form background as a 45-degree gradient from near-white to a light beige across
    ''' the whole client area.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim oEmptyRect As Rectangle = New Rectangle(0, 0, 0, 0)
        ' When the form is minimised the client rectangle is empty. A LinearGradientBrush cannot
        ' be built on an empty rectangle, so painting is skipped.
        If ClientRectangle <> oEmptyRect Then
            Using oBrush As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.FromArgb(252, 252, 254), Color.FromArgb(236, 233, 216), 45, False)
                e.Graphics.FillRectangle(oBrush, Me.ClientRectangle)
            End Using
        End If
    End Sub

#Region "选择账套及行业，选择excel 表，确定开始、结束位置的状态初始化"
    ''' <summary>
    ''' Sets the first wizard state: only the account panel is shown and the category list is built
    ''' for the current language.
    ''' </summary>
    Private Sub ImportBasicData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PBuildDS(iLanguage)

        Me.pnlSeleAccUnit.Visible = True
        Me.pnlExcelFile.Visible = False
        Me.pnlExcelPara.Visible = False
        Me.pnlMatch.Visible = False
        Me.pnlSup.Visible = False
        Me.pnlEmp.Visible = False

        ' PnlGoodsType is the default matching panel, so oPanelCopy is never Nothing before the
        ' user picks a category.
        Me.oPanelCopy = Me.PnlGoodsType
        Me.oPanelCopy.Visible = False

        ' Setting SelectedIndex raises cmbSeleStock_SelectedIndexChanged, which sets oPanelCopy,
        ' sTableName, sCodeCopy and iFunctionID for the first category. It must therefore come
        ' after PBuildDS has bound the list.
        Me.cmbSeleStock.SelectedIndex = 0
        Me.cmbLanguage.SelectedIndex = 2
    End Sub
#End Region

#Region "选择基础资料大类时，相关状态的初始化"
    ''' <summary>
    ''' Maps the chosen category value to the matching panel, target table, code column and function
    ''' id used by later steps. Categories 6 and 8 share the table TAuxClass, and 7 and 9 share
    ''' TGoodsAuxAtt; the only difference between each pair is iFunctionID.
    ''' </summary>
    Private Sub cmbSeleStock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSeleStock.SelectedIndexChanged
        ' SelectedValue is the JComValue of the bound row, which is why the Case labels compare
        ' against category values rather than list positions.
        Dim iSeleID As Integer = CInt(Me.cmbSeleStock.SelectedValue)
        Select Case iSeleID
            Case 0
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "TBasicSort"
                Me.iFunctionID = 30600
                Me.lblTips.Text = ""

            Case 1, 2 ''客户账期  ''供应商 
                If iSeleID = 1 Then
                    Me.iFunctionID = 30800
                Else
                    Me.iFunctionID = 30700
                End If
                Me.oPanelCopy = pnlSup
                Me.sCodeCopy = "JSupClientCode"
                Me.sTableName = "TSupClient"
                Me.lblTips.Text = ""

            ' Goods is the only category that shows a hint. The hint asks the user to import goods
            ' sorts and suppliers first, and is shown in the current language.
            Case 3 ''商品
                Me.oPanelCopy = pnlMatch
                Me.sCodeCopy = "JGoodsCode"
                Me.sTableName = "TGoods"
                Me.iFunctionID = 30900
                Select Case Me.iLanguage
                    Case 0
                        Me.lblTips.Text = "为确保数据完整,在导入商品资料前,请确定相关的商品分类资料和供应商资料已导入"
                    Case 1
                        ' StrConv with TraditionalChinese converts the simplified text for
                        ' language 1. 2052 is the locale id the conversion is run under.
                        Me.lblTips.Text = StrConv("为确保数据完整,在导入商品资料前,请确定相关的商品分类资料和供应商资料已导入", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.lblTips.Text = "Please import the goods sort and supplier data before importing goods data"
                End Select

            Case 4 ''会员卡分类
                Me.iFunctionID = 30620
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "TMemberCardClass"
                Me.lblTips.Text = ""

            Case 5 ''''会员资料
                Me.iFunctionID = 31201
                Me.oPanelCopy = pnlEmp
                Me.sCodeCopy = "JEmpCode"
                Me.sTableName = "TMembercard"
                Me.lblTips.Text = ""

            Case 6 ''分类辅助属性
                Me.iFunctionID = 30010
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "TAuxClass"
                Me.lblTips.Text = ""

            Case 7 ''分类（颜色）辅助属性值
                Me.iFunctionID = 30020
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "TGoodsAuxAtt"
                Me.lblTips.Text = ""

            Case 8 ''''尺码（颜色）辅助属性
                Me.iFunctionID = 30030
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "TAuxClass"
                Me.lblTips.Text = ""

            Case 9 ''''分类（尺码）辅助属性值
                Me.iFunctionID = 30040
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "TGoodsAuxAtt"
                Me.lblTips.Text = ""

            ' The combination categories do not set sCodeCopy, so it keeps the value from the
            ' previously selected category. They hide the goods-code and barcode pickers on
            ' pnlRelation.
            Case 10, 11 ''''颜色(尺码)组合
                Me.sTableName = "tclassrelation"

                Me.iFunctionID = 2
                Me.lblGoodsCode.Visible = False
                Me.cmbGoodsCode.Visible = False
                Me.lblBarCode.Visible = False
                Me.cmbBarCode.Visible = False
                Me.oPanelCopy = pnlRelation
                Me.lblTips.Text = ""

            ' Manual code matching uses the same pnlRelation as 10/11 but shows the goods-code and
            ' barcode pickers.
            Case 12 '''手工(混批)配码
                Me.sTableName = "TAuxRelationManual"
                Me.iFunctionID = 1
                Me.lblGoodsCode.Visible = True
                Me.cmbGoodsCode.Visible = True
                Me.lblBarCode.Visible = True
                Me.cmbBarCode.Visible = True
                Me.oPanelCopy = pnlRelation
                Me.lblTips.Text = ""

            Case 13 ''''品牌资料
                Me.iFunctionID = 3
                Me.oPanelCopy = PnlGoodsType
                Me.sCodeCopy = "JClassCode"
                Me.sTableName = "tbrand"
                Me.lblTips.Text = ""

        End Select

    End Sub
#End Region

#Region "选择excel文件"
    ''' <summary>
    ''' Lets the user pick an .xls or .xlsx workbook. If the dialog is cancelled, the path already
    ''' in the text box is kept.
    ''' </summary>
    Private Sub btnBrowse_Click_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Me.ofdExcel.Filter = "Excel files 2003 (*.xls)|*.xls|" & "Excel files 2007-2010 (*.xlsx)|*.xlsx"
        If Me.ofdExcel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtExcelPathAndName.Text = Me.ofdExcel.FileName
        End If
    End Sub
#End Region

#Region "点击上一步按钮时，相关状态"
    ''' <summary>
    ''' Steps the wizard back one page, working out the current page from which panel is visible.
    ''' The order of the checks matters: the first visible panel that matches decides the step. The
    ''' first page, the account panel, has nothing before it.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        If Me.pnlSeleAccUnit.Visible Then
            '''如果上一步是账套
            Return

        ElseIf Me.pnlExcelFile.Visible Then
            ' Going back from the file page returns to the trade page and shows the account
            ' buttons again.
            Me.pnlExcelFile.Visible = False
            Me.pnlTrade.Visible = True

            Select Case Me.iLanguage
                Case 0
                    Me.lblMsg.Text = "请选择行业"
                Case 1
                    Me.lblMsg.Text = StrConv("请选择行业", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    Me.lblMsg.Text = "Please Select Trade"
            End Select
            Me.btnGetAccount.Visible = True
            Me.btnTest.Visible = True

        ElseIf Me.oPanelCopy.Visible Then

            ' Going back from the matching page returns to the range and sheet parameters. The
            ' imported data is kept until the next parameter step replaces it.
            Me.oPanelCopy.Visible = False
            Me.pnlExcelPara.Visible = True
            Me.pnlExcelFile.Visible = False

            Select Case Me.iLanguage
                Case 0
                    Me.lblMsg.Text = "请填写导入数据参数"
                Case 1
                    Me.lblMsg.Text = StrConv("请填写导入数据参数", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    Me.lblMsg.Text = "Please Fill In Parameter"
            End Select

        ElseIf Me.pnlTrade.Visible Then

            Me.pnlTrade.Visible = False
            Me.pnlSeleAccUnit.Visible = True

            Select Case Me.iLanguage
                Case 0
                    Me.lblMsg.Text = "请选择账套"
                Case 1
                    Me.lblMsg.Text = StrConv("请选择账套", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    Me.lblMsg.Text = "Please Select Account"
            End Select

        ElseIf Me.pnlExcelPara.Visible Then
            '''’’’如果上一步 是excel导入参数
            Me.pnlExcelPara.Visible = False
            ' Going back from the parameter page hides the matching panel as well, so only the
            ' file page is left visible.
            Me.pnlExcelFile.Visible = True
            Me.oPanelCopy.Visible = False

            Select Case Me.iLanguage
                Case 0
                    Me.lblMsg.Text = "请选择Excel文件"
                Case 1
                    Me.lblMsg.Text = StrConv("请选择Excel文件", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    Me.lblMsg.Text = "Please Select Excel File"
            End Select

        Else
        End If

    End Sub
#End Region

#Region "点击下一步按钮时，相关状态"
    ''' <summary>
    ''' Moves the wizard forward one page, again working out the current page from the visible
    ''' panel. Each step checks its own input, shows a message in the current language and returns
    ''' without moving if the input is invalid.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If Me.pnlSeleAccUnit.Visible Then
            ' A negative index means no account has been fetched or selected yet.
            If Me.cmbSeleAccUnit.SelectedIndex < 0 Then
                Select Case Me.iLanguage
                    Case 0
                        Me.sMsg = "请先获取并选择账套！"
                        Me.sTip = "提示"
                    Case 1
                        Me.sMsg = StrConv("请先获取并选择账套！", VbStrConv.TraditionalChinese, 2052)
                        Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.sMsg = "Please select the account first!"
                        Me.sTip = "Tip"
                End Select

                MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)

                '''获取账口列表切换 选择行业

            Else
                Me.pnlTrade.Visible = True
                Me.pnlSeleAccUnit.Visible = False

                Select Case Me.iLanguage
                    Case 0
                        Me.lblMsg.Text = "请选择行业"
                    Case 1
                        Me.lblMsg.Text = StrConv("请选择行业", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.lblMsg.Text = "Please Select Trade"
                End Select
                Me.cmbSeleStock.SelectedIndex = 0
                Me.btnGetAccount.Visible = False
                Me.btnTest.Visible = False

                Me.cmbTrade.SelectedIndex = 0
                ' The Return is needed because pnlTrade is now visible. Without it, the If below
                ' would run the trade step at once and skip the trade page.
                Return
            End If
        End If

        If Me.pnlTrade.Visible Then
            ' The trade index is stored in iVer; index 1 turns on the industry-only handling in
            ' the parameter step. The radio button sets iBuildType to 1 or 2, which
            ' PSetSeleStockItemByVer uses to choose which categories to drop.
            Me.iVer = Me.cmbTrade.SelectedIndex '''0--标准 ;  1--行业
            Me.pnlExcelFile.Visible = True
            If Me.rdbHand.Checked Then
                Me.iBuildType = 1
            Else
                Me.iBuildType = 2
            End If
            ' The visibility of pnlBuildType decides whether the category list keeps the
            ' industry-only entries (with the 10/11 or 12 choice) or loses all of 6 to 12.
            PSetSeleStockItemByVer(Me.pnlBuildType.Visible)

            Me.pnlTrade.Visible = False
            Select Case Me.iLanguage
                Case 0
                    Me.lblMsg.Text = "请选择Excel文件"
                Case 1
                    Me.lblMsg.Text = StrConv("请选择Excel文件", VbStrConv.TraditionalChinese, 2052)
                Case 2
                    Me.lblMsg.Text = "Please Select Excel File"
            End Select

        ElseIf Me.pnlExcelFile.Visible Then
            If Trim(Me.txtExcelPathAndName.Text) = "" Then
                '''如果上一步是excel文件
                Select Case Me.iLanguage
                    Case 0
                        Me.sMsg = "请选择路径！"
                        Me.sTip = "提示"

                    Case 1
                        Me.sMsg = StrConv("请选择路径！", VbStrConv.TraditionalChinese, 2052)
                        Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)

                    Case 2
                        Me.sMsg = "Please select the path!"
                        Me.sTip = "Tip"

                End Select

                MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                ' The same message is prepared once and used for each of the three failures below:
                ' missing file, no sheet list, and a workbook with no sheets.
                Select Case Me.iLanguage
                    Case 0
                        Me.sMsg = "文件不存在或被损坏或是否已打开。"
                        Me.sTip = "提示"
                    Case 1
                        Me.sMsg = StrConv("文件不存在或被损坏或是否已打开。", VbStrConv.TraditionalChinese, 2052)
                        Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.sMsg = "The file has been shattered or being open."
                        Me.sTip = "Tip"
                End Select

                If Not System.IO.File.Exists(Trim(Me.txtExcelPathAndName.Text)) Then
                    MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return ''''如果选择重新开来
                End If

                ' The sheet names come back as a string array. Nothing and an empty array are both
                ' treated as an unreadable workbook.
                Me.sWorkBooksSheetName = Me.oExcelOperate.PGetWholeSheetName(Trim(Me.txtExcelPathAndName.Text))
                If Me.sWorkBooksSheetName Is Nothing Then
                    System.Windows.Forms.MessageBox.Show(Me.sMsg, Me.sTip, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return
                Else
                    '如果sheet工作表不存在则不进行后面的操作
                    If Me.sWorkBooksSheetName.Length = 0 Then
                        System.Windows.Forms.MessageBox.Show(Me.sMsg, Me.sTip, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        Return
                    Else

                        Me.cmbSheetName.Items.Clear()
                        ' A string array can be passed where Object() is expected because of array
                        ' covariance. The first sheet is pre-selected.
                        Me.cmbSheetName.Items.AddRange(CType(sWorkBooksSheetName, Object()))
                        Me.cmbSheetName.SelectedIndex = 0

                        Me.pnlExcelFile.Visible = False
                        Me.pnlExcelPara.Visible = True
                        Me.oPanelCopy.Visible = False
                        Select Case Me.iLanguage
                            Case 0
                                Me.lblMsg.Text = "请填写导入数据参数"

                            Case 1
                                Me.lblMsg.Text = StrConv("请填写导入数据参数", VbStrConv.TraditionalChinese, 2052)
                            Case 2
                                Me.lblMsg.Text = "Please Fill In Parameter"
                        End Select

                        ' The build type is read again here because the radio button may have
                        ' changed since the trade step.
                        If Me.rdbHand.Checked Then
                            Me.iBuildType = 1
                        Else
                            Me.iBuildType = 2
                        End If

                        Me.txtStartToEnd.Focus()

                    End If
                End If
            End If

        ElseIf Me.pnlExcelPara.Visible Then

            '''如果上一步是excel参数 
            If Trim(Me.txtStartToEnd.Text) = "" Then
                Select Case Me.iLanguage
                    Case 0
                        Me.sMsg = "标题及数据区域不能为空。"
                        Me.sTip = "提示"
                    Case 1
                        Me.sMsg = StrConv("标题及数据区域不能为空。", VbStrConv.TraditionalChinese, 2052)
                        Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.sMsg = "The caption and the data area can't be null."
                        Me.sTip = "Tip"

                End Select

                MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.txtStartToEnd.Focus()
            Else
                ' For the industry edition, the relation panel is set up again from the selected
                ' category, in case the category list was rebuilt after it was last chosen. Colour
                ' and size labels are used for manual matching (12), and generic group and code
                ' labels for combinations (10/11).
                If Me.iVer = 1 Then ''行业版
                    If Me.cmbSeleStock.SelectedValue = 12 Then
                        Me.sTableName = "TAuxRelationManual"
                        Me.iFunctionID = 1
                        Me.lblGoodsCode.Visible = True
                        Me.cmbGoodsCode.Visible = True
                        Me.lblBarCode.Visible = True
                        Me.cmbBarCode.Visible = True

                        Select Case Me.iLanguage
                            Case 0
                                Me.lblGrupCode.Text = "颜色编码："
                                Me.lblCode.Text = "尺码编码："
                            Case 1
                                Me.lblGrupCode.Text = StrConv("颜色编码：", VbStrConv.TraditionalChinese, 2052)
                                Me.lblCode.Text = StrConv("尺码编码：", VbStrConv.TraditionalChinese, 2052)
                            Case 2
                                Me.lblGrupCode.Text = "ColorCode:"
                                Me.lblCode.Text = "SizeCode:"
                        End Select


                    ElseIf Me.cmbSeleStock.SelectedValue = 10 OrElse Me.cmbSeleStock.SelectedValue = 11 Then
                        Me.sTableName = "tclassrelation"
                        Me.iFunctionID = 2
                        Me.lblGoodsCode.Visible = False
                        Me.cmbGoodsCode.Visible = False
                        Me.lblBarCode.Visible = False
                        Me.cmbBarCode.Visible = False

                        Select Case Me.iLanguage
                            Case 0
                                Me.lblGrupCode.Text = "组编码："
                                Me.lblCode.Text = "编码："
                            Case 1
                                Me.lblGrupCode.Text = StrConv("组编码：", VbStrConv.TraditionalChinese, 2052)
                                Me.lblCode.Text = StrConv("编码：", VbStrConv.TraditionalChinese, 2052)
                            Case 2
                                Me.lblGrupCode.Text = "GroupCode:"
                                Me.lblCode.Text = "Code:"
                        End Select


                    End If

                End If

                Dim sStartEnd As String = Trim(Me.txtStartToEnd.Text)
                ' A full-width colon typed with a Chinese input method is turned into an ASCII
                ' colon so the range still parses.
                sStartEnd = Replace(sStartEnd, "：", ":")

                Dim ind As Integer
                Dim uri As Integer
                Dim ure As Integer

                ' ure is the character code of the range's first column letter, and uri is the
                ' code of the letter after the colon. Mid counts from 1 and IndexOf from 0, hence
                ' ind + 2. For "A1:D20", ind = 2, ure = Asc("a") = 97 and uri = Asc("d") = 100.
                ' With no colon, ind is -1 and uri reads the first character again.
                ure = Asc(StrConv(Mid(sStartEnd, 1, 1), VbStrConv.Lowercase))
                ind = sStartEnd.IndexOf(":")
                uri = Asc(StrConv(Mid(sStartEnd, ind + 2, 1), VbStrConv.Lowercase))

                '''导入数据到oldatatable
                Me.oImportDataSet = Me.oExcelOperate.PImportDataFromExcel(CStr(Me.cmbSheetName.SelectedItem), sStartEnd, Trim(Me.txtExcelPathAndName.Text))

                ' Nothing means the sheet or range could not be read. This is reported separately
                ' from a read that returns no rows.
                If Me.oImportDataSet Is Nothing Then
                    Select Case Me.iLanguage
                        Case 0
                            Me.sMsg = "导入数据失败，请检查工作表及数据区域是否正确。"
                            Me.sTip = "提示"
                        Case 1
                            Me.sMsg = StrConv("导入数据失败，请检查工作表及数据区域是否正确。", VbStrConv.TraditionalChinese, 2052)
                            Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                        Case 2
                            Me.sMsg = "Faile to import data, check the worksheet and range please."
                            Me.sTip = "Tip"
                    End Select
                    MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else
                    '''导入dataset为空
                    Select Case Me.iLanguage
                        Case 0
                            Me.sMsg = "没有数据导入。"
                            Me.sTip = "提示"
                        Case 1
                            Me.sMsg = StrConv("没有数据导入。", VbStrConv.TraditionalChinese, 2052)
                            Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                        Case 2
                            Me.sMsg = "No data for importing."
                            Me.sTip = "Tip"
                    End Select
                    If oImportDataSet.Tables.Count = 0 Then
                        MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If oImportDataSet.Tables(0).Rows.Count = 0 Then
                            MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' The copy is taken before any matching step changes oImportDataSet,
                            ' so a failed uniqueness check can restore the data as it was read.
                            Me.oImportDSCopy = Me.oImportDataSet.Copy()
                            Me.PAddItemByColName()
                            '''第二部，配置匹配面板
                            Me.pnlExcelPara.Visible = False
                            Me.oPanelCopy.Visible = True
                            Me.pnlExcelFile.Visible = False

                            Select Case Me.iLanguage
                                Case 0
                                    Me.lblMsg.Text = "请选择匹配字段"
                                Case 1
                                    Me.lblMsg.Text = StrConv("请选择匹配字段", VbStrConv.TraditionalChinese, 2052)
                                Case 2
                                    Me.lblMsg.Text = "Select matching fields"
                            End Select


                        End If
                    End If

                End If

            End If

            '''上一页是匹配excel数据到数据库文件（在选择导入基础资料的组合框中有体现）

        ElseIf Me.oPanelCopy.Visible Then
            ' Leaving the matching page needs a valid field mapping, and the Excel code and name
            ' columns must both be matched before anything is imported.
            If Not Me.PSetGoodsColName() Then
                Select Case Me.iLanguage
                    Case 0
                        Me.sMsg = "字段匹不唯一。"
                        Me.sTip = "提示"
                    Case 1
                        Me.sMsg = StrConv("字段匹不唯一。", VbStrConv.TraditionalChinese, 2052)
                        Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.sMsg = "Please match the code and the name!"
                        Me.sTip = "Tip"
                End Select

                MessageBox.Show(Me.sMsg, Me.sTip, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf Me.sExcelCode = "" Or Me.sExcelName = "" Then
                Select Case Me.iLanguage
                    Case 0
                        Me.sMsg = "必须匹配编码和名称!"
                        Me.sTip = "提示"
                    Case 1
                        Me.sMsg = StrConv("必须匹配编码和名称!", VbStrConv.TraditionalChinese, 2052)
                        Me.sTip = StrConv("提示", VbStrConv.TraditionalChinese, 2052)
                    Case 2
                        Me.sMsg = "Please match the code and the name!"
                        Me.sTip = "Tip"
                End Select

                System.Windows.Forms.MessageBox.Show(Me.sMsg, Me.sTip, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Return
            End If

            ' The selected column names are collected after both checks pass and before the
            ' uniqueness check and the import use them.
            Me.PGetSeleColumnName()

            ' Category 12, manual code matching, skips the uniqueness check, so duplicate codes go
            ' straight to the import.
            If Me.cmbSeleStock.SelectedValue = 12 Then ''手工配码 不纠错
            Else
                If (Not Me.PExcelUnique()) Then
                    Me.oImportDataSet = Me.oImportDSCopy.Copy() '''如果没有定义一个dataset，并对其进行copy的话，那么oimportdataset的值总是最后一次导入的值，不是所需
                    Return
                End If
            End If

            '''*********执行导入数据
            Me.PImputDataOperate()
        Else
        End If

    End Sub
#End Region

#Region "根据选择的行业，控制基础资料大类的不同可选项"
    ''' <summary>
    ''' Removes categories from the bound list that do not apply to the chosen edition or build
    ''' type. When bIsAdd is True, RejectChanges first restores every row deleted since PBuildDS.
    ''' Then it removes 10 and 11 for build type 1, or 12 for build type 2. When bIsAdd is False, it
    ''' removes 6 to 12 without restoring anything first.
    ''' </summary>
    Private Sub PSetSeleStockItemByVer(ByVal bIsAdd As Boolean)
        Dim itemsToDele() As Integer
        If bIsAdd Then '' false 表示移除行业版所独有的基础资料大类，多版本共存
            Me.oSeleStockDT.RejectChanges()

            If iBuildType = 1 Then
                itemsToDele = New Integer() {10, 11}
            Else
                itemsToDele = New Integer() {12}
            End If

        Else
            itemsToDele = New Integer() {6, 7, 8, 9, 10, 11, 12}

        End If

        For Each item As Integer In itemsToDele
            ' Select skips rows that are already deleted, so a category removed on an earlier pass
            ' yields no match and is not deleted twice.
            Dim oRow() As DataRow = Me.oSeleStockDT.Select("JComValue=" & item)
            If oRow.Length > 0 Then
                oRow(0).Delete()
            End If
        Next

        ' The selection is reset because the selected row may just have been deleted. This raises
        ' cmbSeleStock_SelectedIndexChanged, which sets the table and panel for the first category
        ' again.
        Me.cmbSeleStock.SelectedIndex = 0

    End Sub


#End Region

End Class
