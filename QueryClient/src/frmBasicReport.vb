' A report-layout editor form built on a C1FlexGrid, where toolbars and text boxes change cell
' borders, fonts, row and column sizes, cell contents and cell positions, and the grid can be
' previewed or printed. A cell's borders are stored only in the name of its style: "C" plus five
' digits, giving the top, bottom, left and right line types (0–3) and then an outer-border flag
' (0–2). All such names are registered at load time, merged digit by digit by PCodeNewStyleName,
' and decoded while painting in the owner-draw handler. Row 0 holds column letters and column 0
' holds row numbers; these are rewritten after rows or columns are inserted or deleted, and the
' cell-name box reads them. Sizes are shown in millimetres and stored in grid units at iPointPerMm
' per millimetre. Border, row/column, resize and in-grid edits set bEdit, and only the save button
' clears it.
Imports C1.Win.C1FlexGrid
Public Class frmBasicReport
    Inherits SystemShare.ImeForm
    Protected WithEvents flgReport As New C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Dirty flag set by border, row/column, resize and in-grid edits; only the PSave button resets
    ''' it to False.
    ''' </summary>
    Protected bEdit As Boolean '工具栏修改标识
    ''' <summary>
    ''' Passed to Color.FromName for every border stroke, so it must be a known colour name.
    ''' </summary>
    Private sBorderColorName As String '表格边框线颜色名称
    ''' <summary>
    ''' Grid display units per millimetre; every mm-to-unit conversion and every height/width step
    ''' uses it. With 4, a row height of 18 units shows as 4.5 mm.
    ''' </summary>
    Private iPointPerMm As Integer = 4 '每毫米所占的点数，这个在第一该版本值固定为4，以后可能修改；用于控制粒度

#Region " 窗体加载 "
    Protected Overridable Sub frmBasicReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sBorderColorName = "Black" '设置默认边框线颜色
        ' Registers every border-code style before owner drawing starts, so any code a cell is
        ' given later already exists in flgReport.Styles.
        PAddStyleForGrid() '设置表格所有样式
        flgReport.DrawMode = DrawModeEnum.OwnerDraw '设置每个格子所有者自绘
    End Sub
#End Region

#Region " 表格处理 "
#Region " 处理表格"
    Private Sub flgReport_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles flgReport.OwnerDrawCell
        ' Cells without an assigned style come back as Nothing and are left to the grid's default
        ' painting.
        Dim oCellStyle As CellStyle = flgReport.GetCellStyle(e.Row, e.Col)
        If oCellStyle Is Nothing Then
            '默认，不需要处理格式
        Else
            ' Draws the normal cell content first so the border rectangles painted next land on
            ' top of it.
            e.DrawCell()
            ' The style name must be one of the six-character border codes, because
            ' PDrawCellBorder reads its characters by position.
            PDrawCellBorder(e, sBorderColorName, oCellStyle.Name)
        End If
    End Sub
#End Region
#Region " 设置框线位置 "
    Private Sub tlbBorder_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbBorder.ButtonClick
        Dim sButtonName As String
        ' The button Tag selects the action; tags other than the three fixed ones are a "P" plus a
        ' style code.
        sButtonName = e.Button.Tag.ToString
        Select Case sButtonName
            Case "PC00000"
                Dim oSeleCellRange As CellRange = flgReport.Selection
                ' Clearing the style removes every border from the selected cells; they fall back
                ' to default painting.
                oSeleCellRange.Style = Nothing
                flgReport.Invalidate()
            Case "PC11112"
                ' Frames the selection's outer edge with thin lines; this is the same code as the
                ' tag without its "P".
                PSetBorderStyleName( _
                    flgReport.Selection, 1)
                flgReport.Invalidate()
            Case "PC22222"
                PSetBorderStyleName( _
                    flgReport.Selection, 2)
                flgReport.Invalidate()
            Case Else
                ' Strips the leading "P", so a tag such as "PC10000" applies "C10000" to the
                ' selection.
                PSetCellStyleName(CStr(e.Button.Tag).Substring(1))
        End Select
        bEdit = True
    End Sub
    ''' <summary>
    ''' Gives the selection one code. With no existing style the code is used as is; otherwise it is
    ''' merged so that its zero digits keep the current edges.
    ''' </summary>
    Private Sub PSetCellStyleName(ByVal sStyleName As String)
        Dim oSeleCellRange As CellRange = flgReport.Selection
        Dim oNewStyleName As String
        If oSeleCellRange.Style Is Nothing Then
            oNewStyleName = sStyleName
        Else
            ' The existing name is read from the selection as a whole, and the merged result is
            ' then assigned to every selected cell.
            oNewStyleName = PCodeNewStyleName(oSeleCellRange.Style.Name, sStyleName)
        End If
        oSeleCellRange.Style = flgReport.Styles(oNewStyleName)
        flgReport.Invalidate()
    End Sub
    ''' <summary>
    ''' Creates every border-code name: 4 types for each of the four sides times 3 flag values gives
    ''' 768 styles, from "C00000" to "C33332". The digit order matches what PDrawCellBorder and
    ''' PCodeNewStyleName read.
    ''' </summary>
    Private Sub PAddStyleForGrid()
        Dim iR0 As Integer
        Dim iR1 As Integer
        Dim iR2 As Integer
        Dim iR3 As Integer
        Dim iR4 As Integer
        Dim iMaxNum As Integer = 3
        Dim iMinNum As Integer = 0
        Dim sTemp As String
        For iR0 = iMinNum To iMaxNum
            For iR1 = iMinNum To iMaxNum
                For iR2 = iMinNum To iMaxNum
                    For iR3 = iMinNum To iMaxNum
                        ' The last digit is only the outer-border flag, so it runs 0–2 rather than
                        ' 0–3.
                        For iR4 = 0 To 2
                            sTemp = "C" & iR0.ToString & iR1.ToString & iR2.ToString & iR3.ToString & iR4.ToString
                            flgReport.Styles.Add(sTemp)
                        Next
                    Next
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Decodes a style code and paints each of the cell's four edges. The event args are
    ''' late-bound, so Bounds and Graphics are looked up at run time.
    ''' </summary>
    Private Sub PDrawCellBorder(ByVal oEventArgs As Object, ByVal sColorName As String, ByVal sStyleName As String)
        Dim oRectangle As Rectangle = oEventArgs.Bounds
        Dim oGraphics As Graphics
        Dim bIsAroundLine As Boolean
        Dim iPositionID As Integer
        Dim iLineType As Integer
        oGraphics = oEventArgs.Graphics '返回当前格的图形
        ' Character 5 is the flag: 0 draws inner lines (shifted by one pixel), and any other value
        ' draws lines that grow outward by their width.
        If CDbl(sStyleName.Substring(5, 1)) = 0 Then '1表示外边框
            bIsAroundLine = False
        Else
            bIsAroundLine = True
        End If
        For iPositionID = 1 To 4 '1表示上边，4表示右边
            ' Characters 1–4 are top, bottom, left and right. For example, "C20102" draws a thick
            ' top, nothing at the bottom, a thin left edge and no right edge, all as outer lines.
            iLineType = sStyleName.Substring(iPositionID, 1) '0表示不描；比1少，以后可以能添加其他的线，所以先用这个
            Select Case iLineType
                Case 1 '实线
                    PDrawLine(oGraphics, oRectangle, sColorName, iPositionID, 1, bIsAroundLine)
                Case 2 '粗线
                    PDrawLine(oGraphics, oRectangle, sColorName, iPositionID, 2, bIsAroundLine)
                Case 3 '双实线
                    ' A double line always uses width 1 and the inner placement, whatever the flag
                    ' says.
                    PDrawDoubleLine(oGraphics, oRectangle, sColorName, iPositionID, 1)
            End Select
        Next
    End Sub
#Region " 自定义绘图函数 "
    '其中，bAroundLine属性，对于内部线，将相应的线向内缩，以免缩边；对于左边，向左缩，主要是为了对齐！！
    Private Sub PDrawLine(ByRef oGraphics As Graphics, ByVal oRectangle As Rectangle, ByVal sColorName As String, ByVal iPositionID As Integer, ByVal iLineWide As Integer, ByVal bAroundLine As Boolean)
        ' Draws one edge as a filled rectangle of iLineWide pixels. Outer lines grow the cell box
        ' up and left by the width: a cell at X=10, Top=20, 50x18 with width 2 gets a top bar
        ' (8,18,52,2) and a right bar (58,18,2,20). So top and left bars sit outside the cell,
        ' while bottom and right bars stay inside it.
        Dim iX As Integer
        Dim iY As Integer
        Dim iL As Integer
        Dim iW As Integer
        Dim oSolidBrush As New SolidBrush(Color.FromName(sColorName))
        If bAroundLine Then
            iL = oRectangle.Width + iLineWide
            iW = oRectangle.Height + iLineWide
            iX = oRectangle.X - iLineWide
            iY = oRectangle.Top - iLineWide
        Else
            iL = oRectangle.Width
            iW = oRectangle.Height
            iX = oRectangle.X
            iY = oRectangle.Top
            ' Inner lines add one pixel. For a cell at X=10, Top=20, 50x18, the top bar is
            ' (9,19,51,1), one row above the cell, and the bottom bar is (9,37,51,1), the cell's
            ' last row. Left and right behave the same way horizontally.
            Select Case iPositionID
                Case 1 '上边
                    iL = iL + 1
                    iX = iX - 1
                    iY = iY - 1
                Case 2 '下边
                    iL = iL + 1
                    iX = iX - 1
                Case 3 '左边
                    iW = iW + 1
                    iX = iX - 1
                    iY = iY - 1
                Case 4 '右边
                    iW = iW + 1
                    iY = iY - 1
            End Select
        End If
        Select Case iPositionID
            Case 1 '上边
                oRectangle.X = iX
                oRectangle.Y = iY
                oRectangle.Width = iL
                oRectangle.Height = iLineWide
            Case 2 '下边
                oRectangle.X = iX
                oRectangle.Y = iY + iW - iLineWide
                oRectangle.Width = iL
                oRectangle.Height = iLineWide
            Case 3 '左边
                oRectangle.X = iX
                oRectangle.Y = iY
                oRectangle.Width = iLineWide
                oRectangle.Height = iW
            Case 4 '右边
                oRectangle.X = iX + iL - iLineWide
                oRectangle.Y = iY
                oRectangle.Width = iLineWide
                oRectangle.Height = iW
        End Select
        ' oRectangle is a ByVal structure copy, so reshaping it here does not change the caller's
        ' cell bounds.
        oGraphics.FillRectangle(oSolidBrush, oRectangle)
        oSolidBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same inner line twice, at Y−1 and then Y+1. A top edge of a cell at Top=20
    ''' therefore gets 1-pixel bars at rows 18 and 20 with row 19 left as the gap. Only Y is offset,
    ''' for every position.
    ''' </summary>
    Private Sub PDrawDoubleLine(ByRef oGraphics As Graphics, ByVal oRectangle As Rectangle, ByVal sColorName As String, ByVal iPositionID As Integer, ByVal iLineWide As Integer)
        oRectangle.Y = oRectangle.Y - 1 '修正一点点
        PDrawLine(oGraphics, oRectangle, sColorName, iPositionID, iLineWide, False)
        oRectangle.Y = oRectangle.Y + 2
        PDrawLine(oGraphics, oRectangle, sColorName, iPositionID, iLineWide, False)
    End Sub
#End Region
    ''' <summary>
    ''' Puts a frame of iLineWide around the whole selection. Only perimeter cells change, each
    ''' merged with one code per edge it lies on, so a corner cell gets two edges and a single cell
    ''' gets all four. Every code ends in 2, which marks the edges as outer lines.
    ''' </summary>
    Private Sub PSetBorderStyleName(ByVal oSeleCellRange As CellRange, ByVal iLineWide As Integer)
        Dim iR1 As Integer = oSeleCellRange.r1
        Dim iR2 As Integer = oSeleCellRange.r2
        Dim iC1 As Integer = oSeleCellRange.c1
        Dim iC2 As Integer = oSeleCellRange.c2
        Dim iR As Integer
        Dim iC As Integer
        Dim oCellRange As CellRange
        Dim sNewStyleName As String
        For iR = iR1 To iR2
            For iC = iC1 To iC2
                If iR = iR1 Or iR = iR2 Or _
                    iC = iC1 Or iC = iC2 Then
                    oCellRange = flgReport.GetCellRange(iR, iC)
                    If oCellRange.Style Is Nothing Then
                        ' An empty name makes PCodeNewStyleName return the added code unchanged.
                        ' For a 1x1 selection at width 1, the name builds up as "C10002",
                        ' "C11002", "C11102" and finally "C11112".
                        sNewStyleName = ""
                    Else
                        sNewStyleName = oCellRange.Style.Name
                    End If
                    If iR = iR1 Then
                        sNewStyleName = PCodeNewStyleName(sNewStyleName, "C" & iLineWide.ToString & "0002")
                    End If
                    If iR = iR2 Then
                        sNewStyleName = PCodeNewStyleName(sNewStyleName, "C0" & iLineWide.ToString & "002")
                    End If
                    If iC = iC1 Then
                        sNewStyleName = PCodeNewStyleName(sNewStyleName, "C00" & iLineWide.ToString & "02")
                    End If
                    If iC = iC2 Then
                        sNewStyleName = PCodeNewStyleName(sNewStyleName, "C000" & iLineWide.ToString & "2")
                    End If
                    ' Interior edges already on a perimeter cell survive, because the zero digits
                    ' of each added code keep the old digits.
                    oCellRange.Style = flgReport.Styles(sNewStyleName)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same merge rule as PSetCellStyleName, but for any range, returning the name instead of
    ''' applying it.
    ''' </summary>
    Private Function PGetCellStyleName(ByVal oCellRange As CellRange, ByVal sAddStyleName As String) As String
        Dim sOldStyleName As String
        If oCellRange.Style Is Nothing Then
            Return sAddStyleName
        Else
            sOldStyleName = oCellRange.Style.Name
            Return PCodeNewStyleName(sOldStyleName, sAddStyleName)
        End If
    End Function
    ''' <summary>
    ''' Merges two codes character by character over the old name's length. A non-zero digit in the
    ''' new code replaces the old one and "0" keeps it, so "C12000" merged with "C30002" gives
    ''' "C32002". The added name must be at least as long as the old one, or Substring throws.
    ''' </summary>
    Private Function PCodeNewStyleName(ByVal sOldStyleName As String, ByVal sAddStyleName As String) As String
        Dim iR As Integer
        Dim sStyleLength As String = Nothing
        Dim sNewStyleName As String = Nothing
        Dim sTempOld As String, sTempAdd As String
        sStyleLength = sOldStyleName.Length
        ' With an empty old name the loop does not run, so the added name is returned whole.
        If sStyleLength = 0 Then : sNewStyleName = sAddStyleName : End If
        For iR = 0 To sStyleLength - 1
            sTempOld = sOldStyleName.Substring(iR, 1)
            sTempAdd = sAddStyleName.Substring(iR, 1)
            ' The flag position always takes the new value, even "0", so a single-edge button
            ' turns the cell's existing edges into inner lines.
            If iR = 5 Then
                sNewStyleName = sNewStyleName & sTempAdd '是否外边框，保留最新属性
            ElseIf sTempAdd.Equals("0") Then
                sNewStyleName = sNewStyleName & sTempOld '如果新属性为无，则保留原有属性
            Else
                sNewStyleName = sNewStyleName & sTempAdd '如果新属性非无，则更新
            End If
        Next
        Return sNewStyleName
    End Function
#End Region
#End Region

#Region " 文字属性 "
    Private Sub cmbFontName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontName.SelectedIndexChanged
        PSetFontName()
    End Sub
    Private Sub cmbFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontSize.SelectedIndexChanged
        PSetFontSize()
    End Sub
    Private Sub tlbFont_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbFont.ButtonClick
        Dim sButtonName As String
        Dim iIsFormatButton As Integer
        sButtonName = e.Button.Tag.ToString
        Select Case sButtonName
            Case "PBold", "PItalic", "PUnderline"
                iIsFormatButton = 1
            Case Else
                iIsFormatButton = 0
        End Select
        ' The Integer flag works as a condition here, with 1 as True and 0 as False.
        If iIsFormatButton Then
            PSetFontShape(CStr(e.Button.Tag).Substring(1))
        Else
            Select Case sButtonName
                Case "PLeftCenter", "PCenterCenter", "PRightCenter"
                    iIsFormatButton = 1
                Case Else
                    iIsFormatButton = 0
            End Select
            If iIsFormatButton Then
                PSetTextAlign(CStr(e.Button.Tag).Substring(1))
            End If
        End If
    End Sub
    Private Sub PSetFontName()
        ' A selection with no style yet takes the border-less one (every code is registered), whose font is read.
        Dim oSeleCellRange As CellRange = flgReport.Selection
        ' Reading Style.Font below needs a style, so an unstyled selection first gets the
        ' border-less "C00000".
        If oSeleCellRange.Style Is Nothing Then oSeleCellRange.Style = flgReport.Styles("C00000")
        Dim oSetFont As Font = Nothing
        ' Changes the family only; size and unit are copied from the style's current font.
        oSetFont = New Font( _
            cmbFontName.Text, _
            oSeleCellRange.Style.Font.Size, _
            oSeleCellRange.Style.Font.Unit _
            )
        ' The font is set on the style object, so it reaches every cell whose style has that name.
        oSeleCellRange.Style.Font = oSetFont
    End Sub
    Private Sub PSetFontSize()
        Dim oSeleCellRange As CellRange = flgReport.Selection
        If oSeleCellRange.Style Is Nothing Then oSeleCellRange.Style = flgReport.Styles("C00000")
        Dim oSetFont As Font = Nothing
        oSetFont = New Font( _
            oSeleCellRange.Style.Font.Name, _
            CType(cmbFontSize.Text, Integer), _
            oSeleCellRange.Style.Font.Unit)

        oSeleCellRange.Style.Font = oSetFont
    End Sub
    Private Sub PSetFontShape(ByVal sShapeName As String)
        Dim oSeleCellRange As CellRange = flgReport.Selection
        If oSeleCellRange.Style Is Nothing Then oSeleCellRange.Style = flgReport.Styles("C00000")
        Dim iFontStyle As FontStyle
        ' Receives "Bold", "Italic" or "Underline" (the tag without its "P"); any other name makes
        ' Enum.Parse throw.
        iFontStyle = [Enum].Parse(GetType(FontStyle), sShapeName)
        Select Case sShapeName
            Case "PBold"
                '处理加粗
            Case "PItalic"
                Exit Sub '处理斜体
            Case "PUnderline"
                '处理下划线
        End Select
        ' Xor toggles just this bit. A Bold|Italic font clicked with Bold becomes Italic, and
        ' clicking again restores Bold.
        oSeleCellRange.Style.Font = New Font(oSeleCellRange.Style.Font, oSeleCellRange.Style.Font.Style Xor iFontStyle)
    End Sub
    Private Sub PSetTextAlign(ByVal sAlignName As String)
        flgReport.GetCellRange(5, 5).StyleDisplay.TextAlign() = TextAlignEnum.GeneralCenter
    End Sub
#End Region

#Region " 关于行和列的处理 "
    Private Sub tlbRowCol_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbRowCol.ButtonClick
        Dim sButtonName As String
        Dim iRMax As Integer
        Dim iCMax As Integer
        Dim oSeleCellRange As CellRange
        Dim iR As Integer
        Dim iC As Integer
        Dim iR1 As Integer
        Dim iC1 As Integer
        Dim iR2 As Integer = 0 '表示有多少行
        Dim iC2 As Integer = 0 '表示有多少列
        sButtonName = e.Button.Tag.ToString
        Select Case sButtonName
            Case "PInsRow" '1.插入行
                oSeleCellRange = flgReport.Selection
                ' The row count minus one, so the loop below runs once for each selected row.
                iR2 = oSeleCellRange.r2 - oSeleCellRange.r1
                iR = oSeleCellRange.r1
                For iC1 = 0 To iR2
                    ' Each insert goes in at the same index and pushes earlier inserts down.
                    ' Selecting rows 3–5 leaves three blank rows at 3–5 and moves the old rows to
                    ' 6–8.
                    flgReport.Rows.Insert(iR)
                Next
                ' Row numbers in column 0 change from the first affected row to the end, so they
                ' are rewritten from there.
                PFlushRowID(iR) '刷新后面每行的标识
            Case "PInsCol" '2.插入列
                oSeleCellRange = flgReport.Selection
                iC2 = oSeleCellRange.c2 - oSeleCellRange.c1
                iC = oSeleCellRange.c1
                For iR1 = 0 To iC2
                    flgReport.Cols.Insert(iC)
                Next
                PFlushColID(iC) '刷新后面每列的标识
            Case "PDelRow" '3.删除行
                oSeleCellRange = flgReport.Selection
                iR2 = oSeleCellRange.r2 - oSeleCellRange.r1
                iR = oSeleCellRange.r1
                For iC1 = 0 To iR2
                    ' Removing at the same index three times (rows 3–5 selected) deletes the
                    ' originally selected rows 3, 4 and 5 in turn.
                    flgReport.Rows.Remove(iR)
                Next
                PFlushRowID(iR) '刷新后面每行的标识
            Case "PDelCol" '4.删除列
                oSeleCellRange = flgReport.Selection
                iC2 = oSeleCellRange.c2 - oSeleCellRange.c1
                iC = oSeleCellRange.c1
                For iR1 = 0 To iC2
                    flgReport.Cols.Remove(iC)
                Next
                PFlushColID(iC) '刷新后面每列的标识
            Case "PIncreaHeight" '5.增加行高
                oSeleCellRange = flgReport.Selection
                For iR1 = oSeleCellRange.r1 To oSeleCellRange.r2
                    ' Each click changes the size by one millimetre (iPointPerMm units).
                    flgReport.Rows(iR1).HeightDisplay = flgReport.Rows(iR1).HeightDisplay + iPointPerMm
                Next
            Case "PDecreaHeight" '6.减少行高
                oSeleCellRange = flgReport.Selection
                For iR1 = oSeleCellRange.r1 To oSeleCellRange.r2
                    ' Shrinking stops at 0: a height of 6 goes to 2, and the next click sets it to
                    ' 0 rather than a negative value.
                    If flgReport.Rows(iR1).HeightDisplay - iPointPerMm > 0 Then
                        flgReport.Rows(iR1).HeightDisplay = flgReport.Rows(iR1).HeightDisplay - iPointPerMm
                    Else
                        flgReport.Rows(iR1).HeightDisplay = 0
                    End If
                Next
            Case "PIncreaWidth" '8.增加列宽
                oSeleCellRange = flgReport.Selection
                For iC1 = oSeleCellRange.c1 To oSeleCellRange.c2
                    flgReport.Cols(iC1).WidthDisplay = flgReport.Cols(iC1).WidthDisplay + iPointPerMm
                Next
            Case "PDecreaWidth" '9.减少列宽
                oSeleCellRange = flgReport.Selection
                For iC1 = oSeleCellRange.c1 To oSeleCellRange.c2
                    If flgReport.Cols(iC1).WidthDisplay - iPointPerMm > 0 Then
                        flgReport.Cols(iC1).WidthDisplay = flgReport.Cols(iC1).WidthDisplay - iPointPerMm
                    Else
                        flgReport.Cols(iC1).WidthDisplay = 0
                    End If
                Next
            Case "PCellMoveRight" '10.单元格右移
                Dim iMoveRR1 As Integer
                Dim iMoveRR2 As Integer
                Dim iMoveRC1 As Integer
                Dim iMoveRC2 As Integer
                Dim iSeleCellNum As Integer
                Dim iColCount As Integer
                Dim iC0 As Integer
                Dim iR0 As Integer

                Dim oFromCell As C1.Win.C1FlexGrid.CellRange
                Dim oToCell As C1.Win.C1FlexGrid.CellRange
                oSeleCellRange = flgReport.Selection
                iMoveRR1 = oSeleCellRange.r1
                oSeleCellRange = flgReport.Selection
                iMoveRR2 = oSeleCellRange.r2
                oSeleCellRange = flgReport.Selection
                iMoveRC1 = oSeleCellRange.c1
                oSeleCellRange = flgReport.Selection
                iMoveRC2 = oSeleCellRange.c2
                iColCount = flgReport.Cols.Count
                ' The cells right of the selection shift by the selection's width.
                iSeleCellNum = iMoveRC2 - iMoveRC1 + 1
                For iR0 = iMoveRR1 To iMoveRR2
                    ' Runs right to left so each source is read before it is overwritten. With 10
                    ' columns and columns 3–4 selected, column 9 takes 7, 8 takes 6, and so on
                    ' down to 5 taking 3; the old contents of columns 8 and 9 are lost.
                    For iC0 = (iColCount - 1) To iMoveRC2 + 1 Step -1
                        oToCell = flgReport.GetCellRange(iR0, iC0)
                        oFromCell = flgReport.GetCellRange(iR0, iC0 - iSeleCellNum)
                        ' Style and data move together, so borders and fonts follow the text.
                        oToCell.Style = oFromCell.Style
                        oToCell.Data = oFromCell.Data
                    Next
                Next
                ' Empties the vacated cells, leaving the selected area blank.
                For iR0 = iMoveRR1 To iMoveRR2
                    For iC0 = iMoveRC1 To iMoveRC2
                        oFromCell = flgReport.GetCellRange(iR0, iC0)
                        oFromCell.Style = Nothing
                        oFromCell.Data = Nothing
                    Next
                Next
            Case "PCellMoveDown" '11.单元格下移
                Dim iMoveDR1 As Integer
                Dim iMoveDR2 As Integer
                Dim iMoveDC1 As Integer
                Dim iMoveDC2 As Integer
                Dim iSeleCellNum2 As Integer
                Dim iRowCount As Integer
                Dim iC02 As Integer
                Dim iR02 As Integer
                Dim oFromCell2 As C1.Win.C1FlexGrid.CellRange
                Dim oToCell2 As C1.Win.C1FlexGrid.CellRange
                oSeleCellRange = flgReport.Selection
                iMoveDR1 = oSeleCellRange.r1
                oSeleCellRange = flgReport.Selection
                iMoveDR2 = oSeleCellRange.r2
                oSeleCellRange = flgReport.Selection
                iMoveDC1 = oSeleCellRange.c1
                oSeleCellRange = flgReport.Selection
                iMoveDC2 = oSeleCellRange.c2
                iRowCount = flgReport.Rows.Count
                iSeleCellNum2 = iMoveDR2 - iMoveDR1 + 1
                ' Same shift as the right move, applied downward within the selected columns only,
                ' walking bottom to top so each source row is read before it is overwritten.
                For iR02 = (iRowCount - 1) To iMoveDR2 + 1 Step -1
                    For iC02 = iMoveDC1 To iMoveDC2
                        oToCell2 = flgReport.GetCellRange(iR02, iC02)
                        oFromCell2 = flgReport.GetCellRange(iR02 - iSeleCellNum2, iC02)
                        oToCell2.Style = oFromCell2.Style
                        oToCell2.Data = oFromCell2.Data
                    Next
                Next
                For iR02 = iMoveDR1 To iMoveDR2
                    For iC02 = iMoveDC1 To iMoveDC2
                        oFromCell2 = flgReport.GetCellRange(iR02, iC02)
                        oFromCell2.Style = Nothing
                        oFromCell2.Data = Nothing
                    Next
                Next
            Case Else '不能识别就不动作
        End Select
        ' Refreshes the cell-name, size and content boxes for the new layout; the handler does not
        ' read its event argument.
        flgReport_AfterRowColChange(sender, Nothing)
        ' Set even when the tag matched no case.
        bEdit = True
    End Sub
    Protected Sub PFlushRowID(ByVal iBeginRowID As Integer) '行标识
        Dim iR As Integer
        For iR = iBeginRowID To flgReport.Rows.Count - 1
            ' Column 0 of each row holds that row's own index as text.
            flgReport.Rows(iR)(0) = iR.ToString
        Next
    End Sub
    Protected Sub PFlushColID(ByVal iBeginColID As Integer) '列标识
        Dim iR As Integer
        For iR = iBeginColID To flgReport.Cols.Count - 1
            ' Row 0 holds the letter name from PTransNumToABC, e.g. column 27 shows "AA".
            flgReport.Rows(0)(iR) = PTransNumToABC(iR)
        Next
    End Sub
#End Region

#Region " 行高、列宽、内容 "
    Private Sub flgReport_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flgReport.AfterRowColChange
        Dim iR As Integer
        Dim iC As Integer
        Dim oSeleCellRange As CellRange = flgReport.Selection
        iR = oSeleCellRange.r1
        iC = oSeleCellRange.c1
        ' Combines the letter header and the row-number header into a name such as "C5".
        txtCellName.Text = flgReport.Rows(0)(iC) & flgReport.Rows(iR)(0)
        ' Converts grid units to millimetres rounded to one decimal: 18 units shows as 4.5.
        txtRowHeight.Text = CStr(Math.Round(flgReport.Rows(iR).HeightDisplay / iPointPerMm, 1))
        txtColWidth.Text = CStr(Math.Round(flgReport.Cols(iC).WidthDisplay / iPointPerMm, 1))
        ' Shows the top-left selected cell's data; with a multi-cell selection, the other cells
        ' are not shown.
        txtContext.Text = flgReport.Rows(iR)(iC)
    End Sub
    Private Sub txtContext_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtContext.Leave
        Dim oSeleCellRange As CellRange = flgReport.Selection
        ' Writes back only to the top-left selected cell.
        flgReport.Rows(oSeleCellRange.r1)(oSeleCellRange.c1) = txtContext.Text
    End Sub
    Private Sub txtRowHeight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRowHeight.Leave
        txtRowHeight.Text = txtRowHeight.Text.Trim
        Dim dHeight As Decimal
        Dim iR As Integer
        Dim oSeleCellRange As CellRange = flgReport.Selection
        If IsNumeric(txtRowHeight.Text) Then
            dHeight = Math.Round(CType(txtRowHeight.Text, Decimal), 1)
            txtRowHeight.Text = dHeight.ToString
        Else
            ' Text that is not numeric is replaced by the current height of the first selected
            ' row, and nothing changes.
            txtRowHeight.Text = CStr(Math.Round(flgReport.Rows(oSeleCellRange.r1).HeightDisplay / iPointPerMm, 1))
            Exit Sub
        End If
        For iR = oSeleCellRange.r1 To oSeleCellRange.r2
            ' Typed millimetres are rounded to one decimal, then scaled and rounded to whole
            ' units: "4.56" becomes 4.6, then 18.4, stored as 18 on every selected row.
            flgReport.Rows(iR).HeightDisplay = Convert.ToInt32(dHeight * Me.iPointPerMm)
        Next
    End Sub
    Private Sub txtColWidth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColWidth.Leave
        txtColWidth.Text = txtColWidth.Text.Trim
        Dim dWidth As Decimal
        Dim iC As Integer
        Dim oSeleCellRange As CellRange = flgReport.Selection
        If IsNumeric(txtColWidth.Text) Then
            dWidth = Math.Round(CType(txtColWidth.Text, Decimal), 1)
            txtColWidth.Text = dWidth.ToString
        Else
            txtColWidth.Text = CStr(Math.Round(flgReport.Cols(oSeleCellRange.c1).WidthDisplay / iPointPerMm, 1))
            Exit Sub
        End If
        For iC = oSeleCellRange.c1 To oSeleCellRange.c2
            ' Same conversion as for rows: "12.5" mm becomes 50 units on every selected column.
            flgReport.Cols(iC).WidthDisplay = Convert.ToInt32(dWidth * Me.iPointPerMm)
        Next
    End Sub
    Private Sub flgReport_AfterResizeRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flgReport.AfterResizeRow
        ' Keeps the size boxes in step with a manual drag of a row edge.
        flgReport_AfterRowColChange(sender, Nothing) '主要是慢时用
        bEdit = True
    End Sub
    Private Sub flgReport_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flgReport.AfterResizeColumn
        flgReport_AfterRowColChange(sender, Nothing) '主要是慢时用
        bEdit = True
    End Sub
#End Region

#Region " 内建工具栏 "
    Protected Overridable Sub tlbSystem_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbSystem.ButtonClick
        Dim sButtonName As String
        Dim iFixColWidth As Integer
        Dim iFixRowHeight As Integer
        sButtonName = e.Button.Tag.ToString
        Select Case sButtonName
            Case "PSave"
                '保存
                bEdit = False
            Case "PPreview"
                ' The header sizes are captured before PBeforePrint sets them to zero, so they can
                ' be restored afterwards.
                iFixColWidth = flgReport.Cols(0).WidthDisplay
                iFixRowHeight = flgReport.Rows(0).HeightDisplay
                Try
                    PBeforePrint()
                    flgReport.PrintParameters.PrintPreviewDialog.Document = flgReport.PrintParameters.PrintDocument
                    flgReport.PrintParameters.PrintPreviewDialog.ShowDialog()
                Finally
                    PAfterPrint(iFixRowHeight, iFixColWidth)
                End Try
            Case "PPrint"

                iFixColWidth = flgReport.Cols(0).WidthDisplay
                iFixRowHeight = flgReport.Rows(0).HeightDisplay
                Try
                    PBeforePrint()
                    flgReport.PrintParameters.PrintDocument.Print()
                Finally
                    PAfterPrint(iFixRowHeight, iFixColWidth)
                End Try
            Case "PFormulaExplain"
                ' Opens a new, non-modal FormulaExplainForm on each click.
                Dim frmFormulaExplain As FormulaExplainForm = New FormulaExplainForm
                frmFormulaExplain.Show()
        End Select
    End Sub
#Region " 打印、预览 "
    ''' <summary>
    ''' Makes the printout look like a plain report. System.Drawing margins are in hundredths of an
    ''' inch, so these are 0.4" and 0.6". Grid lines become transparent, the selection highlight is
    ''' made invisible, and the letter/number headers shrink to zero size.
    ''' </summary>
    Private Sub PBeforePrint()
        '打印前
        flgReport.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 40
        flgReport.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Right = 40
        flgReport.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 60
        flgReport.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Bottom = 60
        flgReport.Styles.Normal.Border.Color = Color.Transparent
        flgReport.Styles.Highlight.BackColor = Color.White
        flgReport.Styles.Highlight.ForeColor = Color.Black
        flgReport.Rows(0).HeightDisplay = 0
        flgReport.Cols(0).WidthDisplay = 0
    End Sub
    ''' <summary>
    ''' Restores the headers from the saved sizes. The colours are reset to fixed system colours
    ''' rather than to whatever was set before printing.
    ''' </summary>
    Private Sub PAfterPrint(ByVal iFixRowHeight As Integer, ByVal iFixColWidth As Integer)
        '打印后
        flgReport.Rows(0).HeightDisplay = iFixRowHeight
        flgReport.Cols(0).WidthDisplay = iFixColWidth
        flgReport.Styles.Normal.Border.Color = SystemColors.Control
        flgReport.Styles.Highlight.BackColor = SystemColors.Highlight
        flgReport.Styles.Highlight.ForeColor = SystemColors.HighlightText
    End Sub
#End Region
#End Region

#Region " 通用函数 "
    ''' <summary>
    ''' Turns a 1-based column index into letters using bijective base 26: 1 is "A", 26 is "Z", 27
    ''' is "AA" and 52 is "AZ". At most two letters come out, so 702 ("ZZ") is the last proper
    ''' value; 0 comes out as "Z".
    ''' </summary>
    Protected Function PTransNumToABC(ByVal iNumber As Integer) As String
        Dim iFirst As Integer
        Dim iLast As Integer
        Dim sValue As String = Nothing
        iFirst = iNumber Mod 26
        iLast = (iNumber - iFirst) / 26
        ' A remainder of 0 means the last letter is Z, so one is borrowed from the leading letter:
        ' 52 gives iLast 2−1=1 and iFirst 26, i.e. "AZ".
        If iFirst = 0 Then
            iLast = iLast - 1
            iFirst = 26
        End If
        If iLast > 0 Then
            sValue = Chr(iLast + 64)
        End If
        sValue = sValue & Chr(iFirst + 64)
        Return sValue
    End Function
    ''' <summary>
    ''' The reverse of PTransNumToABC. After reversal each letter is weighted by a power of 26, so
    ''' "AA" is 1+1·26=27. It expects uppercase A–Z only, because the value comes from Asc minus 64.
    ''' </summary>
    Protected Function PTransABCToNum(ByVal sMyABC As String) As Integer
        Dim iABC As Integer
        Dim iR As Integer
        sMyABC = StrReverse(sMyABC)
        For iR = 0 To sMyABC.Length - 1
            iABC = iABC + (Asc(sMyABC.Substring(iR, 1)) - 64) * (26 ^ iR)
        Next
        Return iABC
    End Function
#End Region

    Private Sub flgReport_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flgReport.AfterEdit
        ' Covers text typed directly into grid cells, which the content box path does not mark.
        bEdit = True
    End Sub
End Class
