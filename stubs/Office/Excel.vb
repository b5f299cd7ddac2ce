' Stand-in for Microsoft.Office.Interop.Excel (Excel's object model reached over COM), which can't be had here.
' Only the members the parts call. Workbooks are real .xls files, read and written through NPOI (HSSF);
' formulas are worked out by NPOI's evaluator. Deleting or inserting a part of a row moves whole rows.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Microsoft.Office.Interop.Excel

    Public Delegate Sub WorkbookEvents_BeforeSaveEventHandler(ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean)
    Public Delegate Sub WorkbookEvents_BeforeCloseEventHandler(ByRef Cancel As Boolean)
    Public Delegate Sub DocEvents_BeforeRightClickEventHandler(ByVal Target As Range, ByRef Cancel As Boolean)

    Public Class Application
        Public Property DisplayAlerts As Boolean = True
        Public Property AskToUpdateLinks As Boolean = True
        Public Property Visible As Boolean
        Public Property EnableEvents As Boolean = True
        Public Property DisplayRecentFiles As Boolean = True
        Public Property DisplayScrollBars As Boolean = True
        Public ReadOnly Property Workbooks As Workbooks
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property RecentFiles As New RecentFiles
        Friend oActiveCell As Range

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        ''' <summary>The cell last selected, else A1 of the first sheet of the first workbook.</summary>
        Public ReadOnly Property ActiveCell As Range
            Get
                If oActiveCell Is Nothing AndAlso Workbooks.Count > 0 Then Return Workbooks(1).Worksheets(1).Range("A1")
                Return oActiveCell
            End Get
        End Property

        Public Sub Quit()
            Workbooks.oList.Clear()
        End Sub
    End Class

    ''' <summary>What New Excel.ApplicationClass and CreateObject("Excel.Application") make.</summary>
    <ProgId("Excel.Application"), ComVisible(True)>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly oApp As Application
        Friend ReadOnly oList As New List(Of Workbook)

        Friend Sub New(ByVal app As Application)
            oApp = app
        End Sub

        Public Function Open(ByVal Filename As String) As Workbook
            Dim oBook As Workbook
            ' Windows paths (StartupPath & "\Tmp\x.xls") are taken as this machine's, so that Path and Name come out right.
            Filename = System.IO.Path.GetFullPath(Filename.Replace("\"c, System.IO.Path.DirectorySeparatorChar))
            Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
                oBook = New Workbook(oApp, New HSSFWorkbook(fs), Filename)
            End Using
            oList.Add(oBook)
            oApp.RecentFiles.oList.Add(New RecentFile(oApp, oBook.FullName))
            Return oBook
        End Function

        ''' <summary>A new workbook with one sheet, saved where Save or SaveCopyAs says.</summary>
        Public Function Add() As Workbook
            Dim wb As New HSSFWorkbook
            wb.CreateSheet("Sheet1")
            Dim oBook As New Workbook(oApp, wb, System.IO.Path.Combine(Environment.CurrentDirectory, "Book" & (oList.Count + 1) & ".xls"))
            oList.Add(oBook)
            Return oBook
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then Return oList.Find(Function(b) String.Equals(b.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return oList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Worksheets As Sheets
        Public ReadOnly Property CustomDocumentProperties As New Microsoft.Office.Core.DocumentProperties
        Public Property Saved As Boolean = True
        Public Property FullName As String
        Friend ReadOnly oBook As HSSFWorkbook
        Public Event BeforeSave As WorkbookEvents_BeforeSaveEventHandler
        Public Event BeforeClose As WorkbookEvents_BeforeCloseEventHandler

        Friend Sub New(ByVal app As Application, ByVal wb As HSSFWorkbook, ByVal sFullName As String)
            Application = app
            oBook = wb
            FullName = sFullName
            Worksheets = New Sheets(Me)
            Dim dsi = wb.DocumentSummaryInformation
            If dsi IsNot Nothing AndAlso dsi.CustomProperties IsNot Nothing Then
                For Each sName As String In dsi.CustomProperties.NameSet()
                    CustomDocumentProperties.oList.Add(New Microsoft.Office.Core.DocumentProperty(CustomDocumentProperties, sName, dsi.CustomProperties(sName)))
                Next
            End If
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(FullName)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return System.IO.Path.GetDirectoryName(FullName)
            End Get
        End Property

        ''' <summary>Runs BeforeSave; unless it cancels, writes the file.</summary>
        Public Sub Save()
            Dim bCancel As Boolean
            RaiseEvent BeforeSave(False, bCancel)
            If bCancel Then Exit Sub
            SaveCopyAs(FullName)
            Saved = True
        End Sub

        Public Sub SaveCopyAs(ByVal Filename As String)
            Dim oProps As New NPOI.HPSF.CustomProperties
            For Each p As Microsoft.Office.Core.DocumentProperty In CustomDocumentProperties
                If TypeOf p.Value Is Boolean Then
                    oProps.Put(p.Name, CBool(p.Value))
                Else
                    oProps.Put(p.Name, CStr(p.Value))
                End If
            Next
            ' NPOI takes the properties in when they are set, so they are set once filled.
            Dim dsi = NPOI.HPSF.PropertySetFactory.CreateDocumentSummaryInformation()
            dsi.CustomProperties = oProps
            oBook.DocumentSummaryInformation = dsi
            Using fs As New FileStream(Filename, FileMode.Create, FileAccess.Write)
                oBook.Write(fs)
            End Using
        End Sub

        ''' <summary>Runs BeforeClose; unless it cancels, saves when SaveChanges is True and leaves Workbooks.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            Dim bCancel As Boolean
            RaiseEvent BeforeClose(bCancel)
            If bCancel Then Exit Sub
            If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then Save()
            Application.Workbooks.oList.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly oBook As Workbook
        Private ReadOnly oList As New List(Of Worksheet)

        Friend Sub New(ByVal book As Workbook)
            oBook = book
            For i As Integer = 0 To book.oBook.NumberOfSheets - 1
                oList.Add(New Worksheet(book, book.oBook.GetSheetAt(i)))
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then Return oList.Find(Function(s) String.Equals(s.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return oList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Public ReadOnly Property Parent As Workbook
        Friend ReadOnly oSheet As HSSFSheet
        Private oEval As HSSFFormulaEvaluator

        Friend Sub New(ByVal book As Workbook, ByVal sheet As HSSFSheet)
            Parent = book
            oSheet = sheet
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Parent.Application
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return oSheet.SheetName
            End Get
        End Property

        Friend ReadOnly Property Evaluator As HSSFFormulaEvaluator
            Get
                If oEval Is Nothing Then oEval = New HSSFFormulaEvaluator(Parent.oBook)
                oEval.ClearAllCachedResultValues()
                Return oEval
            End Get
        End Property

        Public Sub Activate()
            Application.oActiveCell = Range("A1")
        End Sub

        ''' <summary>Cell1 is an address ("B3", "A1:C4", "A:IV", "1:65536") or a Range; Cell2 widens it.</summary>
        Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Dim r As Range = If(TypeOf Cell1 Is Range, CType(Cell1, Range), PParse(CStr(Cell1)))
            If Cell2 Is Nothing OrElse TypeOf Cell2 Is System.Reflection.Missing Then Return r
            Dim r2 As Range = If(TypeOf Cell2 Is Range, CType(Cell2, Range), PParse(CStr(Cell2)))
            Return New Range(Me, Math.Min(r.R1, r2.R1), Math.Min(r.C1, r2.C1), Math.Max(r.R2, r2.R2), Math.Max(r.C2, r2.C2))
        End Function

        Private Function PParse(ByVal sAddress As String) As Range
            Dim sParts() As String = sAddress.Replace("$", "").ToUpper.Split(":"c)
            Dim iRC(3) As Integer
            For i As Integer = 0 To 1
                Dim m As Match = Regex.Match(sParts(Math.Min(i, sParts.Length - 1)), "^([A-Z]*)(\d*)$")
                If Not m.Success Then Throw New COMException("Exception from HRESULT: 0x800A03EC")
                iRC(i * 2) = If(m.Groups(2).Value = "", If(i = 0, 1, 65536), CInt(m.Groups(2).Value))
                iRC(i * 2 + 1) = If(m.Groups(1).Value = "", If(i = 0, 1, 256), PColumnNumber(m.Groups(1).Value))
            Next
            Return New Range(Me, iRC(0), iRC(1), iRC(2), iRC(3))
        End Function

        Private Shared Function PColumnNumber(ByVal sLetters As String) As Integer
            Dim iCol As Integer
            For Each c As Char In sLetters
                iCol = iCol * 26 + (AscW(c) - 64)
            Next
            Return iCol
        End Function

        ''' <summary>The rectangle around the cells that hold something (A1 on an empty sheet).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim r1 = Integer.MaxValue, c1 = Integer.MaxValue, r2 = 0, c2 = 0
                For Each oRow As IRow In oSheet
                    For Each oCell As ICell In oRow
                        If oCell.CellType <> CellType.Blank Then
                            r1 = Math.Min(r1, oCell.RowIndex + 1) : r2 = Math.Max(r2, oCell.RowIndex + 1)
                            c1 = Math.Min(c1, oCell.ColumnIndex + 1) : c2 = Math.Max(c2, oCell.ColumnIndex + 1)
                        End If
                    Next
                Next
                If r2 = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, r1, c1, r2, c2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, 65536, 256, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, 65536, 256, 2)
            End Get
        End Property

        Public ReadOnly Property Comments As Comments
            Get
                Return New Comments(Me)
            End Get
        End Property

        Friend Function PCell(ByVal iRow As Integer, ByVal iCol As Integer, ByVal bCreate As Boolean) As ICell
            Dim oRow As IRow = oSheet.GetRow(iRow - 1)
            If oRow Is Nothing Then
                If Not bCreate Then Return Nothing
                oRow = oSheet.CreateRow(iRow - 1)
            End If
            Dim oCell As ICell = oRow.GetCell(iCol - 1)
            If oCell Is Nothing AndAlso bCreate Then oCell = oRow.CreateCell(iCol - 1)
            Return oCell
        End Function

        ''' <summary>The sheet's comments as NPOI keeps them (shapes of the drawing).</summary>
        Friend Function PNotes() As List(Of HSSFComment)
            Dim p As HSSFPatriarch = CType(oSheet.DrawingPatriarch, HSSFPatriarch)
            If p Is Nothing Then Return New List(Of HSSFComment)
            Return p.Children.OfType(Of HSSFComment).ToList()
        End Function
    End Class

    ''' <summary>A rectangle of cells R1:C1 to R2:C2 (1-based). Kind 1 counts rows, 2 columns.</summary>
    Public Class Range
        Implements IEnumerable
        Friend ReadOnly Sheet As Worksheet
        Friend R1, C1, R2, C2 As Integer
        Private ReadOnly iKind As Integer

        Friend Sub New(ByVal ws As Worksheet, ByVal iR1 As Integer, ByVal iC1 As Integer, ByVal iR2 As Integer, ByVal iC2 As Integer, Optional ByVal kind As Integer = 0)
            Sheet = ws : R1 = iR1 : C1 = iC1 : R2 = iR2 : C2 = iC2 : iKind = kind
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, 2)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(iKind = 1, R2 - R1 + 1, If(iKind = 2, C2 - C1 + 1, (R2 - R1 + 1) * (C2 - C1 + 1)))
            End Get
        End Property

        ''' <summary>Cells(row, column) relative to the top left; one number counts along the rows; a string is an address.</summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                If TypeOf RowIndex Is String Then Return Sheet.Range(RowIndex)
                If ColumnIndex Is Nothing OrElse TypeOf ColumnIndex Is System.Reflection.Missing Then
                    Dim i As Integer = CInt(RowIndex) - 1
                    If iKind = 1 Then Return New Range(Sheet, R1 + i, C1, R1 + i, C2)
                    If iKind = 2 Then Return New Range(Sheet, R1, C1 + i, R2, C1 + i)
                    Dim w As Integer = C2 - C1 + 1
                    Return New Range(Sheet, R1 + i \ w, C1 + i Mod w, R1 + i \ w, C1 + i Mod w)
                End If
                Return New Range(Sheet, R1 + CInt(RowIndex) - 1, C1 + CInt(ColumnIndex) - 1, R1 + CInt(RowIndex) - 1, C1 + CInt(ColumnIndex) - 1)
            End Get
        End Property

        Public ReadOnly Property Address As String
            Get
                Dim s As String = "$" & PLetters(C1) & "$" & R1
                If R1 = R2 AndAlso C1 = C2 Then Return s
                Return s & ":$" & PLetters(C2) & "$" & R2
            End Get
        End Property

        Private Shared Function PLetters(ByVal iCol As Integer) As String
            Dim s As String = ""
            While iCol > 0
                s = ChrW(65 + (iCol - 1) Mod 26) & s
                iCol = (iCol - 1) \ 26
            End While
            Return s
        End Function

        ''' <summary>The top-left cell's value: text, Double or Boolean, a formula's result, Nothing when empty.
        ''' Setting writes every cell: text with a leading apostrophe stays text (without it), numeric text becomes a number.</summary>
        Public Property Value2 As Object
            Get
                Dim oCell As ICell = Sheet.PCell(R1, C1, False)
                If oCell Is Nothing Then Return Nothing
                Dim t As CellType = oCell.CellType
                If t = CellType.Formula Then
                    Try
                        Dim v As CellValue = Sheet.Evaluator.Evaluate(oCell)
                        Select Case v.CellType
                            Case CellType.Numeric : Return v.NumberValue
                            Case CellType.String : Return v.StringValue
                            Case CellType.Boolean : Return v.BooleanValue
                        End Select
                    Catch ex As Exception
                    End Try
                    Return Nothing
                End If
                Select Case t
                    Case CellType.Numeric : Return oCell.NumericCellValue
                    Case CellType.String : Return oCell.StringCellValue
                    Case CellType.Boolean : Return oCell.BooleanCellValue
                End Select
                Return Nothing
            End Get
            Set(ByVal value As Object)
                For Each r As Range In Me
                    Dim oCell As ICell = Sheet.PCell(r.R1, r.C1, True)
                    If value Is Nothing OrElse TypeOf value Is DBNull Then
                        oCell.SetCellType(CellType.Blank)
                    ElseIf TypeOf value Is Boolean Then
                        oCell.SetCellValue(CBool(value))
                    ElseIf TypeOf value Is Date Then
                        oCell.SetCellValue(CDate(value).ToOADate())
                    ElseIf TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then
                        oCell.SetCellValue(CStr(value).Substring(1))
                    ElseIf IsNumeric(value) AndAlso Not CStr(value).Trim = "" Then
                        oCell.SetCellValue(CDbl(value))
                    Else
                        oCell.SetCellValue(CStr(value))
                    End If
                Next
            End Set
        End Property

        ''' <summary>"=..." for a formula cell, else the value as text. Setting "=..." makes a formula when NPOI can read it, else text.</summary>
        Public Property Formula As Object
            Get
                Dim oCell As ICell = Sheet.PCell(R1, C1, False)
                If oCell IsNot Nothing AndAlso oCell.CellType = CellType.Formula Then Return "=" & oCell.CellFormula
                Dim v As Object = Value2
                Return If(v Is Nothing, "", CStr(v))
            End Get
            Set(ByVal value As Object)
                Dim s As String = If(value Is Nothing, "", CStr(value))
                For Each r As Range In Me
                    Try
                        If Not s.StartsWith("=") Then Throw New FormatException
                        Sheet.PCell(r.R1, r.C1, True).SetCellFormula(s.Substring(1))
                    Catch ex As Exception
                        r.Value2 = value
                    End Try
                Next
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim oList As New List(Of Range)
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    oList.Add(New Range(Sheet, r, c, r, c))
                Next
            Next
            Return oList.GetEnumerator()
        End Function

        ''' <summary>Removes the range's rows with their comments; the rows below move up.</summary>
        Public Function Delete(Optional ByVal Shift As Object = Nothing) As Object
            For Each n As HSSFComment In Sheet.PNotes()
                If n.Row + 1 >= R1 AndAlso n.Row + 1 <= R2 Then CType(Sheet.oSheet.DrawingPatriarch, HSSFPatriarch).RemoveShape(n)
            Next
            For r As Integer = R1 To R2
                Dim oRow As IRow = Sheet.oSheet.GetRow(r - 1)
                If oRow IsNot Nothing Then Sheet.oSheet.RemoveRow(oRow)
            Next
            If R2 <= Sheet.oSheet.LastRowNum Then Sheet.oSheet.ShiftRows(R2, Sheet.oSheet.LastRowNum, -(R2 - R1 + 1), True, False)
            Return True
        End Function

        ''' <summary>Inserts as many empty rows above the range as it has; the range moves down with its cells.</summary>
        Public Function Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing) As Object
            Dim n As Integer = R2 - R1 + 1
            If R1 - 1 <= Sheet.oSheet.LastRowNum Then Sheet.oSheet.ShiftRows(R1 - 1, Sheet.oSheet.LastRowNum, n, True, False)
            R1 += n : R2 += n
            Return True
        End Function

        ''' <summary>Copies the range's cells (values, formulas, styles) to Destination's top-left cell onwards.</summary>
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            Dim oDest As Range = CType(Destination, Range)
            For r As Integer = R1 To R2
                Dim oRow As IRow = Sheet.oSheet.GetRow(r - 1)
                If oRow Is Nothing Then Continue For
                For Each oCell As ICell In oRow.Cells.ToList()
                    Dim c As Integer = oCell.ColumnIndex + 1
                    If c < C1 OrElse c > C2 Then Continue For
                    Dim oNew As ICell = oDest.Sheet.PCell(oDest.R1 + r - R1, oDest.C1 + c - C1, True)
                    oNew.CellStyle = oCell.CellStyle
                    Select Case oCell.CellType
                        Case CellType.Formula : oNew.SetCellFormula(oCell.CellFormula)
                        Case CellType.Numeric : oNew.SetCellValue(oCell.NumericCellValue)
                        Case CellType.String : oNew.SetCellValue(oCell.StringCellValue)
                        Case CellType.Boolean : oNew.SetCellValue(oCell.BooleanCellValue)
                        Case Else : oNew.SetCellType(CellType.Blank)
                    End Select
                Next
            Next
            Return True
        End Function

        ''' <summary>Replaces What by Replacement inside the text cells (any case).</summary>
        Public Function Replace(ByVal What As Object, ByVal Replacement As Object) As Boolean
            For Each r As Range In Me
                Dim oCell As ICell = Sheet.PCell(r.R1, r.C1, False)
                If oCell Is Nothing OrElse oCell.CellType <> CellType.String Then Continue For
                If oCell.StringCellValue.IndexOf(CStr(What), StringComparison.OrdinalIgnoreCase) >= 0 Then
                    oCell.SetCellValue(Strings.Replace(oCell.StringCellValue, CStr(What), CStr(Replacement), Compare:=CompareMethod.Text))
                End If
            Next
            Return True
        End Function

        Public Function AddComment(Optional ByVal Text As Object = Nothing) As Comment
            Dim p As HSSFPatriarch = CType(Sheet.oSheet.CreateDrawingPatriarch(), HSSFPatriarch)
            Dim n As HSSFComment = CType(p.CreateCellComment(New HSSFClientAnchor(0, 0, 0, 0, C1, R1 - 1, C1 + 2, R1 + 2)), HSSFComment)
            n.String = New HSSFRichTextString(If(Text Is Nothing, "", CStr(Text)))
            n.Row = R1 - 1
            n.Column = C1 - 1
            Return New Comment(Sheet, n)
        End Function

        Public Function [Select]() As Object
            Sheet.Application.oActiveCell = New Range(Sheet, R1, C1, R1, C1)
            Return True
        End Function

        Public Function UnMerge() As Object
            For i As Integer = Sheet.oSheet.NumMergedRegions - 1 To 0 Step -1
                Dim a = Sheet.oSheet.GetMergedRegion(i)
                If a.FirstRow + 1 <= R2 AndAlso a.LastRow + 1 >= R1 AndAlso a.FirstColumn + 1 <= C2 AndAlso a.LastColumn + 1 >= C1 Then Sheet.oSheet.RemoveMergedRegion(i)
            Next
            Return True
        End Function
    End Class

    Public Class Comments
        Implements IEnumerable
        Private ReadOnly oList As New List(Of Comment)

        Friend Sub New(ByVal ws As Worksheet)
            For Each n As HSSFComment In ws.PNotes()
                oList.Add(New Comment(ws, n))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.GetEnumerator()
        End Function
    End Class

    Public Class Comment
        Private ReadOnly oSheet As Worksheet
        Private ReadOnly oNote As HSSFComment
        Public ReadOnly Property Shape As New Shape

        Friend Sub New(ByVal ws As Worksheet, ByVal n As HSSFComment)
            oSheet = ws
            oNote = n
        End Sub

        Public Function Text() As String
            Return oNote.String.String
        End Function

        ''' <summary>The cell the comment belongs to.</summary>
        Public ReadOnly Property Parent As Range
            Get
                PCheck()
                Return New Range(oSheet, oNote.Row + 1, oNote.Column + 1, oNote.Row + 1, oNote.Column + 1)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                PCheck()
                Return oNote.Visible
            End Get
            Set(ByVal value As Boolean)
                PCheck()
                oNote.Visible = value
            End Set
        End Property

        Public Sub Delete()
            PCheck()
            CType(oSheet.oSheet.DrawingPatriarch, HSSFPatriarch).RemoveShape(oNote)
        End Sub

        ''' <summary>A deleted comment throws, as Excel's does.</summary>
        Private Sub PCheck()
            If Not oSheet.PNotes().Contains(oNote) Then Throw New COMException("Exception from HRESULT: 0x800A03EC")
        End Sub
    End Class

    Public Class Shape
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class RecentFiles
        Implements IEnumerable
        Friend ReadOnly oList As New List(Of RecentFile)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class RecentFile
        Private ReadOnly oApp As Application
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal app As Application, ByVal sName As String)
            oApp = app
            Name = sName
        End Sub

        Public Sub Delete()
            oApp.RecentFiles.oList.Remove(Me)
        End Sub
    End Class

End Namespace
