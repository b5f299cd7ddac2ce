' Runs an Excel sheet on which a layout is set up, in a mode chosen by the number iVstoType and in
' the language sLanguage. Startup reads settings from the command line and from the workbook's
' custom document properties, loads a field list from a file beside the workbook, and adds buttons
' to the cell right-click menu or to the Standard toolbar. The user marks one data row and one
' title row with cell comments, and the right-click handler uses the data-row mark to pick which
' field table the set-data dialog lists. Saving never goes through Excel: BeforeSave, and a Yes at
' close, write the print settings back as properties and save a copy into the folder the workbook
' was opened from. Close and shutdown reset the command bars that startup changed.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.IO
Imports System.Reflection


Partial Public NotInheritable Class Sheet1

    Private oExcelStyle As ExcelStyle
    Private App As Excel.Application
    Private Sheet As Excel.Worksheet
    Private WithEvents Book As Excel.Workbook
    Private iSave As Integer
    Private sPath As String
    Private iJid As Integer
    Private iFunctionID As Integer
    ''' <summary>
    ''' Field list read by PGetGridData in modes 0, 2 and 3. Table 0 is shown for the data row and
    ''' table 1 for any other row.
    ''' </summary>
    Private oGridDS As DataSet
    Private oFrmSetData As frmSetData
    Private oFrmPageSetting As frmPageSetting
    ''' <summary>
    ''' The print settings from iPrintCount down to bMultiUnit are loaded from document properties
    ''' at startup, edited in the print settings dialog, and written back as properties before each
    ''' saved copy.
    ''' </summary>
    Private iPrintCount As Integer
    Private bIsPrintNull As Boolean
    Private iFormatID As Integer
    Private iProduct As Integer
    ''' <summary>
    ''' Read from the command line. It decides which extra properties PAddCustomPropery writes: 60
    ''' adds the format and multi-unit ones, and 30 or 90 adds the product one.
    ''' </summary>
    Private iVer As Integer
    Private bDraft As Boolean
    Private bMultiUnit As Boolean
    ''' <summary>
    ''' Name of the field-list file, read from the command line. PGetGridData resolves it against
    ''' Book.Path.
    ''' </summary>
    Private sGridFilePath As String
    Private sBookPath As String
    Private oAbout As frmAbout
    ''' <summary>
    ''' Mode number from the command line; it is 0 when absent. Mode 0 puts the buttons on the cell
    ''' right-click menu and any other value on the Standard toolbar. Modes 1 and 4 use the formula
    ''' dialog instead of the field list.
    ''' </summary>
    Private iVstoType As Integer
    Private iReportType As Integer
    ''' <summary>
    ''' "CN" and "TC" pick Simplified or Traditional Chinese text, and any other value picks
    ''' English. Many captions only honour it in mode 2.
    ''' </summary>
    Private sLanguage As String
    Private oFormulaExplain As FormulaExplainForm
    ''' <summary>
    ''' Used in place of oGridDS for modes other than 0, 2 and 3, and handed to the formula dialog.
    ''' </summary>
    Private objTreeDS As DataSet
    ''' <summary>
    ''' Saves a copy, with the print options, to sBookPath in place of Excel's own save. Cancel is
    ''' then set so Excel doesn't save the workbook itself, and Saved so it doesn't prompt. When the
    ''' copy throws, the user is told and the workbook stays unsaved.
    ''' </summary>
    Private Sub PSave(ByVal SaveUI As Boolean, ByRef Cancel As Boolean) Handles Book.BeforeSave
        sPath = sBookPath + "\" + Book.Name
        Try
            ' The properties were deleted from the open workbook at startup, so they must be added
            ' back just before the copy for the saved file to keep them.
            PAddCustomPropery()
            Book.SaveCopyAs(sPath)
            Book.Saved = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Cancel = True
    End Sub
    Private Sub PSetComment()
        Dim oComment As Excel.Comment
        For Each oComment In Sheet.Comments
            ' A mark is recognised in any of the three languages, whatever sLanguage is, so a
            ' workbook saved in one language keeps its marks when opened in another. If several
            ' comments match, the last one found wins.
            If oComment.Text() = "该行为标题行！" OrElse oComment.Text() = "title row marker!" OrElse oComment.Text() = StrConv("该行为标题行！", vbTraditionalChinese) Then
                commentTitle = oComment
            ElseIf oComment.Text() = "该行为数据行！" OrElse oComment.Text() = "data row marker!" OrElse oComment.Text() = StrConv("该行为数据行！", vbTraditionalChinese) Then
                commentDataRow = oComment
            ElseIf oComment.Text() = "该行为明细行！" Then
                commentDataRow = oComment
            End If
        Next
    End Sub
    Private Sub PDeleteRecentFiles()
        Dim oFile As Excel.RecentFile
        ' Removes every entry from Excel's recent-file list, not only this workbook's.
        For Each oFile In App.RecentFiles
            oFile.Delete()
        Next
    End Sub
    Private Sub _OnBeforeClose(ByRef Cancel As Boolean) Handles Book.BeforeClose
        Dim sSaveRemind As String

        Select Case sLanguage
            Case "CN"
                sSaveRemind = "是否保存该样式的更改?"
            Case "TC"
                sSaveRemind = StrConv("是否保存该样式的更改?", vbTraditionalChinese)
            Case Else
                sSaveRemind = "style has changed will you want to save?"
        End Select

        If MessageBox.Show(sSaveRemind, "", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            ' PIsInsertDataRow returns False whether the copy succeeded or failed, so Cancel ends
            ' up False and the close goes ahead.
            Cancel = PIsInsertDataRow(False, False)
        Else
            ' Declining does no save and only restores the application UI. This is the same reset
            ' that PIsInsertDataRow and shutdown perform.
            App.DisplayRecentFiles = True
            App.EnableEvents = False
            App.DisplayScrollBars = True
            App.CommandBars("Standard").Reset()
            App.CommandBars("Worksheet Menu Bar").Reset()
            App.CommandBars("Column").Reset()
            App.CommandBars("Row").Reset()
            App.CommandBars("Cell").Reset()
        End If
    End Sub
    Private Sub PGetGridData()
        Dim oGridFIle As GridDataByFile
        ' With no file, both datasets stay Nothing. PSetGridData then fails quietly, and the
        ' set-data dialog keeps whatever table it had.
        If File.Exists(Book.Path + "\" + sGridFilePath) Then
            oGridFIle = New GridDataByFile
            If iVstoType = 0 Or iVstoType = 3 Then
                oGridDS = oGridFIle.PGetGridData(Book.Path + "\" + sGridFilePath)
            ElseIf iVstoType = 2 Then
                oGridDS = oGridFIle.PGetGridData(Book.Path + "\" + sGridFilePath)
            Else
                ' The formula dialog gets the tree data only when the file produced at least one
                ' table.
                objTreeDS = oGridFIle.PGetGridData(Book.Path + "\" + sGridFilePath)
                If Not objTreeDS Is Nothing Then
                    If objTreeDS.Tables.Count > 0 Then
                        oFormulaExplain.objTreeDS = objTreeDS
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PGetCustomPropery()
        Dim obj As Object
        ' Each value is converted implicitly to its field's type. A property that cannot convert
        ' throws out of startup. Found properties are deleted so that the fields alone hold the
        ' settings until PAddCustomPropery writes them again.
        For Each obj In Book.CustomDocumentProperties
            If obj.name = "打印行数" Then
                iPrintCount = obj.value
                obj.delete()
            ElseIf obj.name = "打印空行" Then
                bIsPrintNull = obj.value
                obj.delete()
            ElseIf obj.name = "打印格式" Then
                iFormatID = obj.value
                obj.delete()
            ElseIf obj.name = "序列号" Then
                iProduct = obj.value
                obj.delete()
            ElseIf obj.name = "套打" Then
                bDraft = obj.value
                obj.delete()
            ElseIf obj.name = "打印大单位数量" Then
                bMultiUnit = obj.value
                obj.delete()
            End If
        Next
    End Sub
    Private Sub PAddCustomPropery()
        ' Any failure ends the step silently, leaving whatever was already removed or added.
        Try
            ' Existing properties are removed first so that the Adds below don't meet a name that
            ' is already taken.
            For Each obj As Object In Book.CustomDocumentProperties
                If obj.name = "打印行数" Then
                    obj.delete()
                ElseIf obj.name = "打印空行" Then
                    obj.delete()
                ElseIf obj.name = "打印格式" Then
                    obj.delete()
                ElseIf obj.name = "序列号" Then
                    obj.delete()
                ElseIf obj.name = "套打" Then
                    obj.delete()
                ElseIf obj.name = "打印大单位数量" Then
                    obj.delete()
                End If
            Next

            Dim oDoc As Microsoft.Office.Core.DocumentProperties = Book.CustomDocumentProperties
            ' The count is stored with string type and becomes a number again through the implicit
            ' conversion in PGetCustomPropery.
            oDoc.Add("打印行数", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, iPrintCount)
            oDoc.Add("打印空行", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeBoolean, bIsPrintNull)
            ' For any iVer other than 30, 60 or 90, neither the format, the multi-unit nor the
            ' product property is written.
            If iVer = 60 Then
                oDoc.Add("打印格式", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, iFormatID)
                oDoc.Add("打印大单位数量", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, bMultiUnit)
            ElseIf iVer = 30 Or iVer = 90 Then
                oDoc.Add("序列号", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, iProduct)
            End If
            oDoc.Add("套打", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeBoolean, bDraft)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub PGetCommandLine()
        Dim sCommandLine() As String = System.Environment.GetCommandLineArgs()
        For Each sTemp As String In sCommandLine
            ' Only the text between the first and second colon is kept, so "/JID:12" gives 12 and
            ' "/sGridFilePath:a:b" gives "a". Numeric fields throw if that text is not a number.
            If sTemp.StartsWith("/JID:") Then
                iJid = sTemp.Split(":")(1)
            ElseIf sTemp.StartsWith("/JFunctionID:") Then
                iFunctionID = sTemp.Split(":")(1)
            ElseIf sTemp.StartsWith("/sGridFilePath:") Then
                sGridFilePath = sTemp.Split(":")(1)
            ElseIf sTemp.StartsWith("/iVer:") Then
                iVer = sTemp.Split(":")(1)
            ElseIf sTemp.StartsWith("/iVstoType:") Then
                iVstoType = sTemp.Split(":")(1)
            ElseIf sTemp.StartsWith("/iReportType:") Then
                iReportType = sTemp.Split(":")(1)
            ElseIf sTemp.StartsWith("/sLanguage:") Then
                sLanguage = sTemp.Split(":")(1)
            End If
        Next
    End Sub

    Private Sub Sheet1_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        Try
            ' The name is not prefixed with Book.Path as in PGetGridData, so it is resolved
            ' against the process's current folder. Any error here is ignored.
            Dim oFile As New FileInfo(sGridFilePath)
            oFile.Delete()
        Catch ex As Exception
        End Try
        App.DisplayRecentFiles = True
        App.EnableEvents = False
        ' Every command bar is re-enabled, and the named bars are then reset so the buttons
        ' startup added go away.
        For Each oCmd As CommandBar In App.CommandBars
            oCmd.Enabled = True
        Next
        App.CommandBars("Standard").Reset()

        App.CommandBars("Worksheet Menu Bar").Reset()
        App.CommandBars("Column").Reset()
        App.CommandBars("Row").Reset()
        App.CommandBars("Cell").Reset()

    End Sub

    ''' <summary>
    ''' First cell of the last right-clicked range. Only its row is read, to compare with the
    ''' data-row mark.
    ''' </summary>
    Private FouesCell As Excel.Range
    ''' <summary>
    ''' Runs before the cell menu opens, and mnuAddMacro_Click also calls it. It chooses the field
    ''' table for the set-data dialog and flips the two mark captions between "set" and "cancel".
    ''' Modes 1 and 4 skip all of this, and mode 3 only chooses the table.
    ''' </summary>
    Private Sub Sheet1_BeforeRightClick(ByVal Target As Microsoft.Office.Interop.Excel.Range, ByRef Cancel As Boolean) Handles Me.BeforeRightClick
        FouesCell = Target.Cells(1, 1)
        If iVstoType = 1 Or iVstoType = 4 Then Exit Sub
        If iVstoType = 3 Then
            PSetGridData(False, iFunctionID)
            Exit Sub
        End If
        If Not commentDataRow Is Nothing Then
            Try
                ' Touching the comment throws once its cell or comment has been deleted. The catch
                ' then treats the mark as absent and skips the row comparison by jumping to OUT.
                commentDataRow.Visible = True
                mnuDataRow.Caption = "取消数据行标识"

                ' Outside mode 2 the Chinese caption set just above stays. Case "CN" is empty for
                ' the same reason.
                If iVstoType = 2 Then
                    Select Case sLanguage
                        Case "CN"
                        Case "TC"
                            mnuDataRow.Caption = StrConv("取消数据行标识", vbTraditionalChinese)
                        Case Else
                            mnuDataRow.Caption = "cancel data row marker"
                    End Select
                End If

            Catch ex As Exception
                mnuDataRow.Caption = "设为数据行标识"
                If iVstoType = 2 Then
                    Select Case sLanguage
                        Case "CN"
                        Case "TC"
                            mnuDataRow.Caption = StrConv("设为数据行标识", vbTraditionalChinese)
                        Case Else
                            mnuDataRow.Caption = "set data row marker"
                    End Select
                End If

                PSetGridData(False, iFunctionID)
                GoTo OUT
            End Try


            ' Example: with the data mark on row 5, a right-click on row 5 shows table 0 and one
            ' on row 7 shows table 1.
            If FouesCell.Row = commentDataRow.Parent.Row Then
                PSetGridData(True, iFunctionID)
            Else
                PSetGridData(False, iFunctionID)
            End If
        Else
            mnuDataRow.Caption = "设为数据行标识"
            If iVstoType = 2 Then
                Select Case sLanguage
                    Case "CN"
                    Case "TC"
                        mnuDataRow.Caption = StrConv("设为数据行标识", vbTraditionalChinese)
                    Case Else
                        mnuDataRow.Caption = "set data row marker"
                End Select
            End If

            PSetGridData(False, iFunctionID)
        End If
OUT:
        ' The title mark only changes captions. It plays no part in choosing the table.
        If Not commentTitle Is Nothing Then
            Try
                commentTitle.Visible = True
                mnuTitle.Caption = "取消标题行标识"

                If iVstoType = 2 Then
                    Select Case sLanguage
                        Case "CN"
                        Case "TC"
                            mnuTitle.Caption = StrConv("取消标题行标识", vbTraditionalChinese)
                        Case Else
                            mnuTitle.Caption = "cancel title row marker"
                    End Select
                End If

            Catch ex As Exception
                mnuTitle.Caption = "设为标题行标识"
                If iVstoType = 2 Then
                    Select Case sLanguage
                        Case "CN"
                        Case "TC"
                            mnuTitle.Caption = StrConv("设为标题行标识", vbTraditionalChinese)
                        Case Else
                            mnuTitle.Caption = "set title row marker"
                    End Select
                End If

            End Try
        Else
            mnuTitle.Caption = "设为标题行标识"
            If iVstoType = 2 Then
                Select Case sLanguage
                    Case "CN"
                    Case "TC"
                        mnuTitle.Caption = StrConv("设为标题行标识", vbTraditionalChinese)
                    Case Else
                        mnuTitle.Caption = "set title row marker"
                End Select
            End If

        End If
        ' In mode 0 the cbb fields are the same objects as the menu items, so this sets the menu
        ' items' own tooltips.
        cbbTitle.TooltipText = mnuTitle.Caption
        cbbDataRow.TooltipText = mnuDataRow.Caption
    End Sub
    Private Sub PSetRowAndColHidden()

        ' A:IV and 1:65536 span the whole grid of a 256-column, 65536-row sheet, so everything is
        ' unhidden.
        Columns("A:IV", Missing.Value).hidden = False

        Rows("1:65536", Missing.Value).hidden = False

        Dim iRows As Integer = Sheet.UsedRange.Rows.Count + Sheet.UsedRange.Row + 1
        Dim sColumn As String = PGetColumnText(Sheet.UsedRange.Columns.Count + Sheet.UsedRange.Column + 1)
    End Sub
    Private Function PIsInsertDataRow(ByVal SaveUI As Boolean, ByRef Cancel As Boolean) As Boolean
        Dim bIsSave As Boolean = True
        ' The caller uses the return value, not this ByRef Cancel, as its own cancel flag.
        Cancel = True

        App.DisplayRecentFiles = True
        ' Events stay off from here on, so later Excel events on this workbook no longer reach the
        ' handlers in this class.
        App.EnableEvents = False
        App.DisplayScrollBars = True
        App.CommandBars("Standard").Reset()
        App.CommandBars("Worksheet Menu Bar").Reset()
        App.CommandBars("Column").Reset()
        App.CommandBars("Row").Reset()
        App.CommandBars("Cell").Reset()

        ' AndAlso binds tighter than OrElse. The marks are rewritten when both exist, or when the
        ' data mark exists in mode 1 with report type 1.
        If IsNothing(commentDataRow) = False AndAlso IsNothing(commentTitle) = False OrElse IsNothing(commentDataRow) = False AndAlso iVstoType = 1 AndAlso iReportType = 1 Then
            PModiflyDataRow()
        End If

        ' Writes the print settings back as properties before the copy, in the same way PSave
        ' does.
        PAddCustomPropery()
        sPath = sBookPath + "\" + Book.Name
        Try
            Book.SaveCopyAs(sPath)
        Catch ex As Exception
            ' The close goes on with the workbook unsaved, so Excel itself asks whether to save it.
            MessageBox.Show(ex.Message)
            Return False
        End Try

        ' Mode 1 and modes above 4 save without a message.
        If iVstoType = 0 Or iVstoType = 3 Or iVstoType = 4 Then
            MessageBox.Show("保存成功！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        ElseIf iVstoType = 2 Then
            Select Case sLanguage
                Case "CN"
                    MessageBox.Show("保存成功！", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Case "TC"
                    MessageBox.Show(StrConv("保存成功！", vbTraditionalChinese), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Case Else
                    MessageBox.Show("save succeed!", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End Select
        End If

        ' Marks the open workbook as saved so Excel does not ask again during the close.
        Book.Saved = True
        bIsSave = False
        Cancel = True
        Return bIsSave

    End Function

    Private Sub PModiflyDataRow()
        Dim oSaveComment As Excel.Comment
        Dim oDataRowRange As Excel.Range
        Dim oTitleRange As Excel.Range = Nothing
        ' The marks' cells are captured before PDeleteComment, because after that the comment
        ' objects no longer lead to them.
        oSaveComment = commentDataRow
        If Not commentTitle Is Nothing Then
            oTitleRange = CType(commentTitle.Parent, Excel.Range)
        End If
        oDataRowRange = CType((oSaveComment.Parent()), Excel.Range)
        ' Deletes every comment on the sheet, including ones that are not marks, before the marks
        ' are added back.
        PDeleteComment()
        Dim sInsertDataRow, sInsertTitleRow As String
        sInsertDataRow = "该行为数据行！"
        sInsertTitleRow = "该行为标题行！"
        Select Case sLanguage
            Case "CN"
            Case "TC"
                sInsertDataRow = StrConv("该行为数据行！", vbTraditionalChinese)
                sInsertTitleRow = StrConv("该行为标题行！", vbTraditionalChinese)
            Case Else
                sInsertDataRow = "data row marker!"
                sInsertTitleRow = "title row marker!"
        End Select


        ' In mode 1 with report type 1 or 3, the data mark is written with the detail-row text,
        ' which PSetComment also accepts.
        If iVstoType = 1 AndAlso (iReportType = 1 Or iReportType = 3) Then
            sInsertDataRow = "该行为明细行！"
        End If


        ' Example: a used range of B2:F10 has Column 2 and 5 columns, so its last column is 6. A
        ' data mark in column 6 or to its left moves to column 7 (G) on the same row; a mark
        ' already right of F stays where it is.
        If Sheet.UsedRange.Column + Sheet.UsedRange.Columns.Count - 1 >= oDataRowRange.Column Then
            Dim sDataRowEndColumn As String = PGetColumnText(Sheet.UsedRange.Column + Sheet.UsedRange.Columns.Count)
            Dim oDataRowNewRange As Excel.Range = Sheet.Range(sDataRowEndColumn & oDataRowRange.Row, Missing.Value)
            commentDataRow = oDataRowNewRange.AddComment(sInsertDataRow)
            commentDataRow.Visible = True
            commentDataRow.Shape.Width = 74.25
            commentDataRow.Shape.Height() = 12
            ' The title mark moves into the same new column, on its own row.
            If Not oTitleRange Is Nothing Then
                If oTitleRange.Column <> oDataRowNewRange.Column Then
                    Dim oTitleRowNewRange As Excel.Range = Sheet.Range(sDataRowEndColumn & oTitleRange.Row, Missing.Value)
                    commentTitle = oTitleRowNewRange.AddComment(sInsertTitleRow)
                    commentTitle.Visible = True
                    commentTitle.Shape.Width = 74.25
                    commentTitle.Shape.Height() = 12
                End If
            End If
        Else
            ' The marks already lie right of the used range, so they are written back in their old
            ' cells.
            commentDataRow = oDataRowRange.AddComment(sInsertDataRow)
            commentDataRow.Visible = True
            commentDataRow.Shape.Width = 74.25
            commentDataRow.Shape.Height() = 12
            If Not oTitleRange Is Nothing Then
                commentTitle = oTitleRange.AddComment(sInsertTitleRow)
                commentTitle.Visible = True
                commentTitle.Shape.Width = 74.25
                commentTitle.Shape.Height() = 12
            End If
        End If
    End Sub
    Private Sub PDeleteComment()
        Dim oComment As Excel.Comment
        For Each oComment In Sheet.Comments
            oComment.Delete()
        Next
    End Sub
    Private Sub PSetMenuVisble()

        ' A new ExcelStyle is made on each call, and the application is handed to it.
        oExcelStyle = New ExcelStyle()
        oExcelStyle.PSetMenu(App)
    End Sub
    Private Sub PInit(ByVal bIsShutdown As Boolean)
        ' True lets Excel show its alerts, and False suppresses them.
        App.DisplayAlerts = bIsShutdown
    End Sub

    ''' <summary>
    ''' In mode 0 these are the cell-menu items. In other modes startup points them at the toolbar
    ''' buttons, so the same Click handlers run for both.
    ''' </summary>
    Private WithEvents mnuAddMacro As CommandBarButton
    Private WithEvents mnuDataRow As CommandBarButton
    Private WithEvents mnuPageSetting As CommandBarButton
    Private WithEvents mnuTitle As CommandBarButton
    Private cbbAddMacro As Microsoft.Office.Core.CommandBarButton
    Private cbbDataRow As Microsoft.Office.Core.CommandBarButton
    Private cbbPageSetting As Microsoft.Office.Core.CommandBarButton
    Private cbbTitle As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' The two row marks. Each may still refer to a comment the user has deleted, so each use first
    ''' probes it with Visible = True.
    ''' </summary>
    Private commentDataRow As Excel.Comment
    Private commentTitle As Excel.Comment
    Private menuAbout As Microsoft.Office.Core.CommandBarButton
    Private Sub mnuAddMacro_Click() Handles mnuAddMacro.Click
        If iVstoType = 0 Or iVstoType = 3 Then
            ' Refreshes the field table and captions for the active cell as though it had been
            ' right-clicked, so the dialog lists the fields that suit the row.
            Sheet1_BeforeRightClick(App.ActiveCell, True)
            oFrmSetData.ShowDialog()
            ' An empty result means nothing was chosen, and the cell is left as it was. The field
            ' is cleared so the next showing starts empty.
            If oFrmSetData.sData <> "" Then
                App.ActiveCell.Value2 = oFrmSetData.sData
                oFrmSetData.sData = ""
            End If
        ElseIf iVstoType = 2 Then
            Sheet1_BeforeRightClick(App.ActiveCell, True)
            oFrmSetData.sLanguage = sLanguage
            oFrmSetData.ShowDialog()
            If oFrmSetData.sData <> "" Then
                App.ActiveCell.Value2 = oFrmSetData.sData
                oFrmSetData.sData = ""
            End If
        Else
            ' Modes 1 and 4, and any other value, use the formula dialog, whose result is written
            ' into the active cell.
            oFormulaExplain.ShowDialog()
            If oFormulaExplain.Formula <> "" Then
                App.ActiveCell.Value2 = oFormulaExplain.Formula
                oFormulaExplain.Formula = ""
            End If
        End If
    End Sub
    Private Sub PSetGridData(ByVal bIsDataRow As Boolean, ByVal iFunctionID As Integer)
        Try
            If bIsDataRow Then
                ' Any error is swallowed, for example a missing dataset or one with fewer than two
                ' tables. The dialog then keeps its previous table.
                oFrmSetData.oDT = oGridDS.Tables(0)
            Else
                oFrmSetData.oDT = oGridDS.Tables(1)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuDataRow_Click() Handles mnuDataRow.Click
        ' Last used column. Example: a used range of B2:F10 gives 2 + 5 - 1 = 6, which is "F", and
        ' the mark goes in column F of the active row.
        Dim sLastCol As String = PGetColumnText(Sheet.UsedRange.Column + Sheet.UsedRange.Columns.Count - 1)
        Dim rngLast As Excel.Range = Sheet.Range(sLastCol & App.ActiveCell.Row, Missing.Value)
        ' A deleted mark is cleared here, so the click adds a new one instead of trying to delete
        ' it.
        If Not commentDataRow Is Nothing Then
            Try
                commentDataRow.Visible = True
            Catch ex As Exception
                commentDataRow = Nothing
            End Try

        End If


        Dim sDataRowCaption As String = "该行为数据行！"
        Dim sCancelDataRow As String = "取消数据行标识"
        Dim sSetdataRow As String = "设为数据行标识"
        ' Mode 1 names the row a detail row, in Chinese only.
        If iVstoType = 1 Then
            sDataRowCaption = "该行为明细行！"
            sCancelDataRow = "取消明细行标识"
            sSetdataRow = "设为明细行标识"
        End If
        If iVstoType = 2 Then
            Select Case sLanguage
                Case "CN"
                Case "TC"
                    sDataRowCaption = StrConv("该行为数据行！", vbTraditionalChinese)
                    sCancelDataRow = StrConv("取消数据行标识", vbTraditionalChinese)
                    sSetdataRow = StrConv("设为数据行标识", vbTraditionalChinese)
                Case Else
                    sDataRowCaption = "data row marker!"
                    sCancelDataRow = "cancel data row marker"
                    sSetdataRow = "set data row marker"
            End Select
        End If

        ' Only one data mark exists at a time. If one exists anywhere, the click removes it, even
        ' from another row.
        If commentDataRow Is Nothing Then
            commentDataRow = rngLast.AddComment(sDataRowCaption)
            commentDataRow.Visible = True
            commentDataRow.Shape.Width = 74.25
            commentDataRow.Shape.Height() = 15.75
            mnuDataRow.Caption = sCancelDataRow
            ' The row from column A to the last used column is unmerged and selected, so the
            ' marked row is highlighted.
            Dim rngSelect As Excel.Range = Sheet.Range("A" & CStr(App.ActiveCell.Row) & ":" & sLastCol & CStr(App.ActiveCell.Row), Missing.Value)
            rngSelect.UnMerge()
            rngSelect.Select()
        Else
            commentDataRow.Delete()
            commentDataRow = Nothing
            mnuDataRow.Caption = sSetdataRow
        End If
        cbbDataRow.TooltipText = mnuDataRow.Caption
    End Sub

    Private Sub mnuTitle_Click() Handles mnuTitle.Click
        ' Same placement, toggle and probing as mnuDataRow_Click, but the row is not unmerged and
        ' there is no mode 1 wording.
        Dim sLastCol As String = PGetColumnText(Sheet.UsedRange.Column + Sheet.UsedRange.Columns.Count - 1)
        Dim rngLast As Excel.Range = Sheet.Range(sLastCol & App.ActiveCell.Row, Missing.Value)
        If Not commentTitle Is Nothing Then
            Try
                commentTitle.Visible = True
            Catch ex As Exception
                commentTitle = Nothing
            End Try

        End If
        Dim sTitleRowCaption As String = "该行为标题行！"
        Dim sCancelTitleRow As String = "取消标题行标识"
        Dim sSetTitleRow As String = "设为标题行标识"
        If iVstoType = 2 Then
            Select Case sLanguage
                Case "CN"
                Case "TC"
                    sTitleRowCaption = StrConv("该行为标题行！", vbTraditionalChinese)
                    sCancelTitleRow = StrConv("取消标题行标识", vbTraditionalChinese)
                    sSetTitleRow = StrConv("设为标题行标识", vbTraditionalChinese)
                Case Else
                    sTitleRowCaption = "title row marker!"
                    sCancelTitleRow = "cancel title row marker"
                    sSetTitleRow = "set title row marker"
            End Select
        End If

        If commentTitle Is Nothing Then
            commentTitle = rngLast.AddComment(sTitleRowCaption)
            commentTitle.Visible = True
            commentTitle.Shape.Width = 74.25
            commentTitle.Shape.Height() = 15.75
            mnuTitle.Caption = sCancelTitleRow
            Dim rngSelect As Excel.Range = Sheet.Range("A" & CStr(App.ActiveCell.Row) & ":" & sLastCol & CStr(App.ActiveCell.Row), Missing.Value)
            rngSelect.Select()
        Else
            commentTitle.Delete()
            commentTitle = Nothing
            mnuTitle.Caption = sSetTitleRow
        End If
        cbbTitle.TooltipText = mnuTitle.Caption
    End Sub

    Private Sub mnuPageSetting_Click() Handles mnuPageSetting.Click
        ' iVer and sLanguage go to the dialog for display only and are not read back.
        oFrmPageSetting.iPrintCount = iPrintCount
        oFrmPageSetting.bPrintNull = bIsPrintNull
        oFrmPageSetting.iFormatID = iFormatID
        oFrmPageSetting.iProduct = iProduct
        oFrmPageSetting.iVer = iVer
        oFrmPageSetting.bDraft = bDraft
        oFrmPageSetting.bMultiUnit = bMultiUnit
        oFrmPageSetting.sLanguage = sLanguage
        oFrmPageSetting.ShowDialog()
        ' Cancelling leaves the fields unchanged. Accepted values are kept only in memory until
        ' the next save writes them as properties.
        If oFrmPageSetting.bOK Then
            bMultiUnit = oFrmPageSetting.bMultiUnit
            iPrintCount = oFrmPageSetting.iPrintCount
            bIsPrintNull = oFrmPageSetting.bPrintNull
            iFormatID = oFrmPageSetting.iFormatID
            iProduct = oFrmPageSetting.iProduct
            bDraft = oFrmPageSetting.bDraft
        End If

    End Sub

    Private Function PGetColumnText(ByVal iCol As Integer) As String
        Dim sAll As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' Expects iCol of at least 1, since Mid throws on a start of 0. Columns 1 to 26 map
        ' directly to A to Z.
        If iCol <= 26 Then
            Return Mid(sAll, iCol, 1)
        Else
            ' The exact-division test keeps multiples of 26 in the right group. Example: 52 / 26 =
            ' 2 exactly, giving 1 and 26, which is "AZ". For 27, 1.04 is not exact, giving 1 and
            ' 1, which is "AA". Two letters cover up to 702, which is "ZZ".
            Dim iFirst As Double = iCol / 26
            If iFirst = iCol \ 26 Then
                iFirst = iFirst - 1
            Else
                iFirst = iCol \ 26
            End If
            Dim iSecond As Integer = iCol Mod 26
            If iSecond = 0 Then
                iSecond = 26
            End If
            Return Mid(sAll, CInt(iFirst), 1) + Mid(sAll, iSecond, 1)
        End If

    End Function


    Private Sub PAbout()
        ' A new dialog is made on each call and shown modally.
        oAbout = New frmAbout()
        oAbout.ShowDialog()
    End Sub

    Private Sub Sheet1_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        App = Me.Application
        Book = Globals.ThisWorkbook.InnerObject
        Sheet = Me.InnerObject
        ' PSave writes its copy to the folder the workbook was opened from.
        sBookPath = Book.Path

        oFormulaExplain = New FormulaExplainForm()
        ' Both dialogs are made for every type: the field picker serves types 0, 2 and 3, the print
        ' settings all types (iVstoType is read from the command line only below).
        oFrmSetData = New frmSetData
        oFrmPageSetting = New frmPageSetting

        ' Activated before any mark is read or button is added, so ActiveCell and the menus refer
        ' to this sheet.
        Globals.Sheet1.Activate()

        ' Must run before PGetGridData and the button setup, since both depend on iVstoType and
        ' sGridFilePath.
        PGetCommandLine()

        PGetCustomPropery()
        PGetGridData()
        ' Markers saved in the template are taken up, so the buttons remove them rather than add more.
        PSetComment()

        If iVstoType = 0 Then
            ' Before position 1 puts each new control at the top of the menu, so the four items
            ' appear in reverse order of adding. Temporary True makes Excel drop them when it
            ' quits.
            mnuDataRow = CType(Application.CommandBars("Cell").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            mnuDataRow.Caption = "设为数据行标识"
            mnuDataRow.Style = MsoButtonStyle.msoButtonCaption
            mnuTitle = CType(Application.CommandBars("Cell").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            mnuTitle.Caption = "设为标题行标识"
            mnuTitle.Style = MsoButtonStyle.msoButtonCaption
            mnuAddMacro = CType(Application.CommandBars("Cell").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            mnuAddMacro.Caption = "设置"
            mnuAddMacro.Style = MsoButtonStyle.msoButtonCaption
            mnuPageSetting = CType(Application.CommandBars("Cell").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            mnuPageSetting.Caption = "打印设置"
            mnuPageSetting.Style = MsoButtonStyle.msoButtonCaption
            ' The click and right-click code also sets the tooltips of the toolbar buttons.
            cbbDataRow = mnuDataRow
            cbbTitle = mnuTitle
        Else
            cbbAddMacro = CType(App.CommandBars("Standard").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            cbbAddMacro.Tag = "设置"
            cbbAddMacro.Caption = "设置"
            cbbAddMacro.TooltipText = "设置"
            cbbAddMacro.DescriptionText = "设置"
            ' The same image from ImageList1 serves as the picture and, converted to a bitmap, as
            ' its mask.
            cbbAddMacro.Picture = ImageList1.Images(3)
            cbbAddMacro.Mask = New System.Drawing.Bitmap(ImageList1.Images(3))
            cbbAddMacro.Style = MsoButtonStyle.msoButtonIconAndCaption


            cbbDataRow = CType(App.CommandBars("Standard").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            cbbDataRow.Caption = "设为数据行标识"
            cbbDataRow.Style = MsoButtonStyle.msoButtonCaption

            cbbTitle = CType(App.CommandBars("Standard").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            cbbTitle.Caption = "设为标题行标识"
            cbbTitle.Style = MsoButtonStyle.msoButtonCaption

            cbbPageSetting = CType(App.CommandBars("Standard").Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, 1, True), Microsoft.Office.Core.CommandBarButton)
            cbbPageSetting.Caption = "打印设置"
            cbbPageSetting.Style = MsoButtonStyle.msoButtonCaption
            ' The toolbar buttons take the menu items' part: their clicks and captions.
            mnuAddMacro = cbbAddMacro
            mnuDataRow = cbbDataRow
            mnuTitle = cbbTitle
            mnuPageSetting = cbbPageSetting

        End If
    End Sub
#Region "VSTO Designer Generated Code"

    ''' <summary>
    ''' Left empty. The handlers are tied to their events through Handles clauses instead.
    ''' </summary>
    Private Sub InternalStartup()
    End Sub

#End Region

End Class
