' Keeps a user-defined grid report as template records and either edits them or fills them with
' computed values. With bQuery False, the grid shows raw cell text and the save path writes rows,
' columns, cells and styles back to TUserReportGrid. With bQuery True, each formula cell is
' checked by PIsFormula against the combined pattern in sRegexText. PGetCompuText then swaps every
' function call for its decimal result from PCompuFormulaResult, and DataTable.Compute works out
' the remaining arithmetic. PGetReport must run PGetDeptID and load oAccountDS before any cell is
' evaluated, because every balance query reads sDeptIDs and every account lookup reads oAccountDS.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Public Class frmUserReport
    Inherits frmBasicReport
    ''' <summary>
    ''' Report ID used as JBillID both when the template is loaded and when it is saved; it starts
    ''' at 1 unless the caller sets it.
    ''' </summary>
    Public iUserReportID As Integer = 1
    ''' <summary>
    ''' Selects query mode (True) or template design mode (False). It must be set before the form
    ''' loads, because the Load handler and PChangeReportDisplay read it once to lay out the form.
    ''' </summary>
    Public bQuery As Boolean

    Public sReportName As String

    Dim oClientData As ClientDataManage.ClientData
    Dim oTreeRelation As ClientShare.TreeRelation
    Dim oMsgShow As SystemShare.MsgShow

    ''' <summary>
    ''' Each record in this table has a JFunctionID: 1 stores a row height under JRowID, 2 stores a
    ''' column width under JColID, and 0 stores one cell's formula text and style name under JRowID
    ''' and JColID.
    ''' </summary>
    Dim sTempletTableName As String = "TUserReportGrid"

    ''' <summary>
    ''' Alternation of all function patterns, built once at load by PGetFinanceRegexText and shared
    ''' by PIsFormula and PGetCompuText.
    ''' </summary>
    Dim sRegexText As String
    ''' <summary>
    ''' Holds 51 slots, of which PGetFinanceRegexText fills the first 16; the joining loop stops at
    ''' the first empty slot.
    ''' </summary>
    Dim sRegexTexts(50) As String
    Dim iDeptID As Integer
    ''' <summary>
    ''' Comma list of department IDs that always starts with "0", written by PGetDeptID and pasted
    ''' into the JDeptID IN clause of every balance query.
    ''' </summary>
    Dim sDeptIDs As String
    ''' <summary>
    ''' Class code of the department picked in cmbDeptName; an empty or missing code makes
    ''' PGetDeptID fall back to every department linked to the user.
    ''' </summary>
    Dim sDeptCode As String
    Dim sCon As String

    ''' <summary>
    ''' The current year and month from ClientPara decide whether a balance function reads a current
    ''' view or a history view, and they cap the end of the query period.
    ''' </summary>
    Dim iCurYear As Integer
    Dim iCurMonth As Integer
    ''' <summary>
    ''' Format for computed formula results, so a result of 1234.5 is shown as "1234.50".
    ''' </summary>
    Dim sAmtFormat As String = "0.00"
    ''' <summary>
    ''' Gate for cmbDeptName_SelectedIndexChanged: while it is False, the next selection event is
    ''' ignored and only sets it back to True.
    ''' </summary>
    Dim bLoad As Boolean
    ''' <summary>
    ''' Accounts (JID, JAccCode, JParentID) of the chosen departments, loaded in PGetReport;
    ''' PGetAccID copies it for each lookup.
    ''' </summary>
    Dim oAccountDS As DataSet
    ''' <summary>
    ''' flgReport is assigned before the base handler runs, so the grid is in place when that
    ''' handler uses it. The pattern text and helper objects are created before btnQuery_Click,
    ''' because PGetReport and formula evaluation rely on them. The period checks in btnQuery_Click
    ''' also run here.
    ''' </summary>
    Protected Overrides Sub frmBasicReport_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        flgReport = flgUserReport
        MyBase.frmBasicReport_Load(sender, e)
        sRegexText = PGetFinanceRegexText()

        oClientData = New ClientDataManage.ClientData
        oTreeRelation = New ClientShare.TreeRelation
        oMsgShow = New SystemShare.MsgShow

        iCurYear = ClientDataManage.ClientPara.iCurYear
        iCurMonth = ClientDataManage.ClientPara.iCurMonth
        txtContext.Visible = Not bQuery
        PChangeReportDisplay(bQuery)
        btnQuery_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Fallback layout used when a template has no row or column records. Index 0 is skipped by
    ''' every loop in this form, so 51 by 11 leaves 50 rows and 10 columns for content.
    ''' </summary>
    Private Sub PNewReport()
        With flgUserReport
            .Rows.Count = 51
            .Cols.Count = 11
        End With
    End Sub

    ''' <summary>
    ''' In query mode, this hides the save button and moves the two toolbars left by the 28 pixels
    ''' it freed. It makes the grid read-only, sets both ends of the period to the current month and
    ''' binds the department list. In design mode, it hides the query panel and lets the report
    ''' panel take over its height, keeping a 2-pixel overlap.
    ''' </summary>
    Private Sub PChangeReportDisplay(ByVal bIsQuery As Boolean)
        Dim oDs As DataSet
        Dim sGridSQL As String
        If bIsQuery Then
            Me.Text = sReportName
            tbbSave.Visible = False
            tlbSystem.Width -= 28
            tlbBorder.Location = New Point(tlbBorder.Location.X - 28, tlbBorder.Location.Y)
            tlbRowCol.Location = New Point(tlbRowCol.Location.X - 28, tlbRowCol.Location.Y)
            flgUserReport.AllowEditing = False
            nudYear1.Text = iCurYear
            nudYear2.Text = iCurYear
            nudMonth1.Text = iCurMonth
            nudMonth2.Text = iCurMonth

            ' Restricts the list to the current user's departments of types 1, 20 and 30, sorted
            ' by class code. The fields are aliased so the combo can bind to JDeptCode and
            ' JDeptName.
            sGridSQL = " where JUserID = " + ClientDataManage.ClientPara.iUserID.ToString + " and JDeptType in (1,20,30) order by JClassCode"
            oDs = oClientData.PSelectByFields("VUserDeptReportByAll", "JDeptCode=JClassCode,JDeptName=JClassName", sGridSQL)
            ' Each binding step can raise SelectedIndexChanged, and that handler sets bLoad to
            ' True. Resetting bLoad before each step makes the next event from binding skip
            ' writing sDeptCode.
            bLoad = False
            cmbDeptName.DataSource = oDs.Tables(0)
            bLoad = False
            cmbDeptName.ValueMember = "JDeptCode"
            bLoad = False
            cmbDeptName.DisplayMember = "JDeptName"
            ' When binding already shows the user's own department, its code is read directly.
            ' Otherwise, assigning Text selects it, and sDeptCode is written only if an earlier
            ' event has already set bLoad to True.
            If cmbDeptName.Text = ClientDataManage.ClientPara.sDeptName Then
                sDeptCode = CStr(cmbDeptName.SelectedValue)
            Else
                cmbDeptName.Text = ClientDataManage.ClientPara.sDeptName
            End If
        Else
            Me.Text = sReportName + "模板设置"
            pnlQuery.Visible = False
            pnlReport.Location = New Point(pnlReport.Location.X, pnlReport.Location.Y - pnlQuery.Height + 2)
            pnlReport.Height = pnlReport.Height + pnlQuery.Height - 2
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the stored template. If the records of function 1 (rows) or function
    ''' 2 (columns) are missing, it falls back to PNewReport and returns, so no cells are loaded.
    ''' The count is the number of records plus 1 for index 0, which assumes the records are
    ''' numbered 1 to n. For example, three row records with JRowID 1, 2 and 3 give Rows.Count 4.
    ''' </summary>
    Private Sub PGetReport(ByVal iReportID As Integer, ByVal bIsQuery As Boolean)
        Dim sSql As String
        Dim oDsReport As DataSet
        Dim oDr As DataRow
        Dim oDrs() As DataRow
        Dim oCellRage As C1.Win.C1FlexGrid.CellRange
        sSql = " where JBillID = " + iReportID.ToString
        oDsReport = oClientData.PSelect(sTempletTableName, sSql)
        sSql = "JFunctionID = 1"
        If oDsReport.Tables(0).Select(sSql).Length = 0 Then
            PNewReport()
            Exit Sub
        End If
        sSql = "JFunctionID = 2"
        If oDsReport.Tables(0).Select(sSql).Length = 0 Then
            PNewReport()
            Exit Sub
        End If

        sSql = "JFunctionID = 1"
        oDrs = oDsReport.Tables(0).Select(sSql, "JRowID")
        flgUserReport.Rows.Count = oDrs.Length + 1
        For Each oDr In oDrs
            flgUserReport.Rows(oDr("JRowID")).HeightDisplay = oDr("JHeight")
        Next

        sSql = "JFunctionID = 2"
        oDrs = oDsReport.Tables(0).Select(sSql, "JColID")
        flgUserReport.Cols.Count = oDrs.Length + 1
        For Each oDr In oDrs
            flgUserReport.Cols.Item(oDr("JColID")).WidthDisplay = oDr("JWidth")
        Next
        Dim sSqlAccount As String
        ' PGetDeptID also sets sDeptIDs as a side effect, and the balance functions read that
        ' field later, so this call must come before any cell formula is evaluated.
        sSqlAccount = " where JDeptID in (" + PGetDeptID(sDeptCode, 0, 0) + ")"
        oAccountDS = oClientData.PSelectByFields("TAccount", "JID,JAccCode,JParentID", sSqlAccount)

        sSql = "JFunctionID = 0"
        ' Cells are processed row by row, then column by column. A PPLUS or PSUM formula therefore
        ' sees values already written to earlier cells, while a cell that comes later is still
        ' empty (the grid was cleared) and counts as 0.
        oDrs = oDsReport.Tables(0).Select(sSql, "JRowID,JColID")
        For Each oDr In oDrs
            oCellRage = flgUserReport.GetCellRange(oDr("JRowID"), oDr("JColID"))
            ' A record with empty formula text keeps only its style. Query mode stores the
            ' computed string, while design mode shows the formula as typed so it can be edited.
            If CStr(oDr("JFormulaText")).Length > 0 Then
                If bIsQuery Then
                    oCellRage.Data = PGetCellResult(CStr(oDr("JFormulaText")))
                Else
                    oCellRage.Data = oDr("JFormulaText")
                End If
            End If
            If CStr(oDr("JStyleName")).Length > 0 Then
                ' The style is looked up by name in the grid's own Styles collection, so a stored
                ' name must exist there when the template is loaded.
                oCellRage.Style = flgUserReport.Styles.Item(oDr("JStyleName"))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Brings the stored records in line with the grid, then sends every change in one PUpdate. It
    ''' adds or deletes row and column records to match the counts, and copies heights and widths.
    ''' It deletes cell records that fall outside the grid, then inserts, updates or deletes one
    ''' record per cell.
    ''' </summary>
    Private Sub PSaveReportTemplet(ByVal iReportID As Integer)
        Dim sSql As String
        Dim oDsReport As DataSet
        Dim oDr As DataRow
        sSql = " where JBillID = " + iReportID.ToString
        oDsReport = oClientData.PSelect(sTempletTableName, sSql)
        Dim oDrs() As DataRow
        Dim iRowID As Integer
        Dim iColID As Integer
        sSql = "JFunctionID = 1"
        oDrs = oDsReport.Tables(0).Select(sSql)
        ' Assumes the stored IDs run 1 to n. With 6 grid rows (5 for content) and 3 stored
        ' records, the loop adds JRowID 4 and 5. With 8 stored records and 5 content rows, the
        ' ElseIf branch deletes JRowID 6 to 8.
        If flgUserReport.Rows.Count - 1 > oDrs.Length Then
            For iRowID = oDrs.Length + 1 To flgUserReport.Rows.Count - 1
                oDr = oDsReport.Tables(0).NewRow
                PSetDefaultValue(oDr)
                oDr("JBillID") = iReportID
                oDr("JRowID") = iRowID
                oDr("JFunctionID") = 1
                oDsReport.Tables(0).Rows.Add(oDr)
            Next
        ElseIf flgUserReport.Rows.Count - 1 < oDrs.Length Then
            sSql = sSql + " and JRowID > " + (flgUserReport.Rows.Count - 1).ToString
            oDrs = oDsReport.Tables(0).Select(sSql)
            For Each oDr In oDrs
                oDr.Delete()
            Next
        End If

        sSql = "JFunctionID = 2"
        oDrs = oDsReport.Tables(0).Select(sSql)
        If flgUserReport.Cols.Count - 1 > oDrs.Length Then
            For iColID = oDrs.Length + 1 To flgUserReport.Cols.Count - 1
                oDr = oDsReport.Tables(0).NewRow
                PSetDefaultValue(oDr)
                oDr("JBillID") = iReportID
                oDr("JColID") = iColID
                oDr("JFunctionID") = 2
                oDsReport.Tables(0).Rows.Add(oDr)
            Next
        ElseIf flgUserReport.Cols.Count - 1 < oDrs.Length Then
            sSql = sSql + " and JColID > " + (flgUserReport.Cols.Count - 1).ToString
            oDrs = oDsReport.Tables(0).Select(sSql)
            For Each oDr In oDrs
                oDr.Delete()
            Next
        End If

        sSql = "JFunctionID = 1"
        ' CurrentRows leaves out the records just marked deleted, whose values can no longer be
        ' read, and the grid index taken from JRowID stays inside the current row count.
        oDrs = oDsReport.Tables(0).Select(sSql, "JRowID", DataViewRowState.CurrentRows)
        For Each oDr In oDrs
            oDr("JHeight") = flgUserReport.Rows(oDr("JRowID")).HeightDisplay
        Next
        sSql = "JFunctionID = 2"
        oDrs = oDsReport.Tables(0).Select(sSql, "JColID", DataViewRowState.CurrentRows)
        For Each oDr In oDrs
            oDr("JWidth") = flgUserReport.Cols.Item(oDr("JColID")).WidthDisplay
        Next
        ' Drops cell records whose row or column now lies beyond the grid, for example after rows
        ' or columns were removed while editing.
        Dim sRowColSql As String() = {"(JRowID > ", (flgUserReport.Rows.Count - 1).ToString, " or JColID > ", (flgUserReport.Cols.Count - 1).ToString, ") and JFunctionID = 0"}
        sSql = String.Concat(sRowColSql)
        oDrs = oDsReport.Tables(0).Select(sSql)
        For Each oDr In oDrs
            oDr.Delete()
        Next
        Dim oCellRage As C1.Win.C1FlexGrid.CellRange
        For iRowID = 1 To flgUserReport.Rows.Count - 1
            For iColID = 1 To flgUserReport.Cols.Count - 1
                oCellRage = flgUserReport.GetCellRange(iRowID, iColID)
                Dim sFIlSQl As String() = {"JRowID = ", iRowID.ToString, " and JColID = ", iColID.ToString, " and JFunctionID = 0"}
                sSql = String.Concat(sFIlSQl)

                oDrs = oDsReport.Tables(0).Select(sSql)
                ' A cell with no style and no text, whether Nothing or an empty string, keeps no
                ' record: any existing one is deleted and the cell is skipped. A styled empty cell
                ' still gets a record so its style is saved.
                If oCellRage.Style Is Nothing Then
                    If oCellRage.Data Is Nothing Then
                        If oDrs.Length > 0 Then
                            oDrs(0).Delete()
                        End If
                        GoTo NextCell
                    ElseIf CStr(oCellRage.Data).Length = 0 Then
                        If oDrs.Length > 0 Then
                            oDrs(0).Delete()
                        End If
                        GoTo NextCell
                    End If
                End If

                ' Inserts a new record for the cell when none exists, otherwise reuses the first
                ' match; the formula text and style name are then overwritten in either case.
                If oDrs.Length() = 0 Then
                    oDr = oDsReport.Tables(0).NewRow
                    PSetDefaultValue(oDr)
                    oDr("JBillID") = iReportID
                    oDr("JRowID") = iRowID
                    oDr("JColID") = iColID
                    oDr("JFunctionID") = 0
                    oDsReport.Tables(0).Rows.Add(oDr)
                Else
                    oDr = oDrs(0)
                End If

                If oCellRage.Data Is Nothing Then
                    oDr("JFormulaText") = ""
                Else
                    oDr("JFormulaText") = oCellRage.Data
                End If

                If oCellRage.Style Is Nothing Then
                    oDr("JStyleName") = ""
                Else
                    oDr("JStyleName") = oCellRage.Style.Name
                End If
NextCell:
            Next
        Next
        ' A single PUpdate call sends the added, changed and deleted records together.
        oClientData.PUpdate(oDsReport)
    End Sub

    ''' <summary>
    ''' Fills every column except JID with a default for its type: an empty string for String, 0 for
    ''' Int32 and Decimal, and the current time for DateTime. Columns of other types keep their
    ''' DataRow defaults. The caller then sets the key fields.
    ''' </summary>
    Private Sub PSetDefaultValue(ByRef oDataRow As DataRow)
        For Each oDataCol As DataColumn In oDataRow.Table.Columns
            If oDataCol.ColumnName = "JID" Then
                Continue For
            End If
            Dim sTypeName As String = oDataCol.DataType.Name
            Select Case sTypeName
                Case "String"
                    oDataRow(oDataCol) = ""
                Case "Int32", "Decimal"
                    oDataRow(oDataCol) = 0
                Case "DateTime"
                    oDataRow(oDataCol) = Now
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Text that fails PIsFormula is returned unchanged. Otherwise each function call is replaced
    ''' by its value, the leading "=" is removed, and the rest is evaluated with DataTable.Compute.
    ''' If evaluation throws, the original text is shown instead. For example, "=PSUM(B1:B3)*2" with
    ''' cells 10, 20 and 30 becomes "(60)*2", which gives 120 and is shown as "120.00".
    ''' </summary>
    Private Function PGetCellResult(ByVal sText As String) As String
        Dim sResult As String = Nothing
        If PIsFormula(sText) = False Then
            sResult = sText
            Return sResult
        End If

        Dim sCompuText As String = PGetCompuText(sText, True)
        sCompuText = sCompuText.Substring(1)
        Dim oDt As New DataTable
        Dim dCompuResult As Decimal
        Try
            dCompuResult = oDt.Compute(sCompuText, "")
        Catch ex As Exception
            sResult = sText
            Return sResult
        End Try

        If IsNumeric(dCompuResult) Then
            sResult = Format(dCompuResult, sAmtFormat)
        End If

        Return sResult
    End Function
    '############################################################################
    '函数名称：Private function fIsFormula(ByVal sText As String) as Boolean
    '参数：
    '功能描述：检查文本框的内容是否符合公式的规定,返回True符合，返回False不符合
    '#########################################################################
    Private Function PIsFormula(ByVal sText As String) As Boolean
        Dim iStart As Integer
        Dim iLast As Integer
        Dim iCount As Integer
        Dim oDt As DataTable
        Dim oRegex As Regex
        Dim oMatchs As MatchCollection

        If sText.Length <= 1 Then
            Exit Function
        End If

        If sText.Substring(0, 1).Equals("=") = False Then
            Exit Function
        End If

        If sText.ToUpper.IndexOf("DROP ") > 0 Then
            Exit Function
        End If
        If sText.ToUpper.IndexOf("ALTER ") > 0 Then
            Exit Function
        End If
        If sText.ToUpper.IndexOf("INSERT ") > 0 Then
            Exit Function
        End If
        If sText.ToUpper.IndexOf("INTO ") > 0 Then
            Exit Function
        End If

        ' Each function call must start right after the "=" (iLast 0) or after an operator or "(".
        ' For example, "=5 PSUM(A1:A2)" fails because a space comes before the call.
        oRegex = New Regex(sRegexText)
        oMatchs = oRegex.Matches(sText)
        Dim sFormula As String = sText
        For iCount = 0 To oMatchs.Count - 1
            iLast = oMatchs(iCount).Index - 1
            Select Case sText.Substring(iLast, 1)
                Case "+", "-", "*", "/", "("

                Case Else
                    If iLast > 0 Then
                        Exit Function
                    End If
            End Select
            iStart = iLast + oMatchs(iCount).Length
            Select Case sText.Substring(iStart, 1)
                Case "+", "-", "*", "/", ")"
                Case Else
                    Exit Function
            End Select
            ' Each accepted call becomes "0", so only the arithmetic around the calls is left to
            ' test. For example, "=PPLUS(A1,B2)+3" becomes "0+3" once the "=" is removed.
            sFormula = sFormula.Replace(oMatchs(iCount).Value, "0")
        Next
        sFormula = sFormula.Substring(1)

        ' Compute is used here only as a syntax check. Text with no calls, such as "=abc", throws,
        ' so the cell is shown as plain text.
        oDt = New DataTable
        Try
            oDt.Compute(sFormula, "")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Replaces each matched call with its value in parentheses, so a negative result stays
    ''' grouped: "3-PQC(...)" with a value of -5 becomes "3-(-5)".
    ''' </summary>
    Private Function PGetCompuText(ByVal sText As String, ByVal bIsQuery As Boolean) As String
        Dim oRegex As Regex
        Dim oMatchs As MatchCollection
        oRegex = New Regex(sRegexText)
        oMatchs = oRegex.Matches(sText)
        Dim sCompuText As String = sText
        Dim iCount As Integer
        Dim dResult As Decimal
        For iCount = 0 To oMatchs.Count - 1
            dResult = PCompuFormulaResult(oMatchs(iCount).Value)
            sCompuText = sCompuText.Replace(oMatchs(iCount).Value, "(" + dResult.ToString + ")")
        Next

        Return sCompuText
    End Function

    Private Function PCompuFormulaResult(ByVal sFormulaText As String) As Decimal
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sFormula As String
        Dim sParams As String

        iStart = sFormulaText.IndexOf("(")
        iEnd = sFormulaText.LastIndexOf(")")
        sFormula = sFormulaText.Substring(0, iStart)
        sParams = sFormulaText.Substring(iStart + 1, iEnd - (iStart + 1))

        Dim asParams() As Object = Split(sParams, ",")
        Dim i As Integer
        For i = 0 To asParams.Length - 1
            ' The comparison is upper-cased, so "@y1" is replaced the same way as "@Y1".
            Select Case CStr(asParams(i)).ToUpper
                Case "@Y"
                    asParams(i) = ClientDataManage.ClientPara.iCurYear.ToString
                Case "@Y1"
                    asParams(i) = nudYear1.Text
                Case "@Y2"
                    asParams(i) = nudYear2.Text
                Case "@M"
                    asParams(i) = ClientDataManage.ClientPara.iCurMonth.ToString
                Case "@M1"
                    asParams(i) = nudMonth1.Text
                Case "@M2"
                    asParams(i) = nudMonth2.Text
            End Select
        Next
        Dim dResult As Decimal
        Select Case sFormula.ToUpper
            Case "PPLUS"
                ' PPLUS and PSUM receive the raw parameter text, upper-cased, so that the cell
                ' letters match the parsing in PTransABCToNum.
                dResult = PGetPlus(sParams.ToUpper)
            Case "PSUM"
                dResult = PGetSum(sParams.ToUpper)
            Case "PNC"
                dResult = PGetNC(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear1.Text))
            Case "PQC"
                dResult = PGetQC(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear1.Text), CInt(nudMonth1.Text))
            Case "PQM"
                ' For "PQM(1001,1,@Y2,@M2,1)", the parameters are code 1001, direction 1 and flag
                ' 1 (position 4). The year and month come from nudYear2 and nudMonth2.
                dResult = PGetQM(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(4)))
            Case "PNFS"
                dResult = PGetNFS(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(3)))
            Case "PFS"
                ' PFS has seven parameters, and its flag is at position 6. Both ends of the range
                ' are taken from the spinners, not from positions 2 to 5.
                dResult = PGetFS(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear1.Text), CInt(nudMonth1.Text), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(6)))
            Case "PNCSL"
                dResult = PGetNCSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear1.Text))
            Case "PQCSL"
                dResult = PGetQCSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear1.Text), CInt(nudMonth1.Text))
            Case "PQMSL"
                dResult = PGetQMSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(4)))
            Case "PNFSSL"
                dResult = PGetNFSSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(3)))
            Case "PFSSL"
                dResult = PGetFSSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(asParams(1)), CInt(nudYear1.Text), CInt(nudMonth1.Text), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(6)))
            Case "PJYH"
                dResult = PGetJYH(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(3)))
            Case "PDYH"
                dResult = PGetDYH(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(3)))
            Case "PJYHSL"
                dResult = PGetJYHSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(3)))
            Case "PDYHSL"
                dResult = PGetDYHSL(PGetAccID(CStr(asParams(0)), 3, sDeptCode, 0, 0), CInt(nudYear2.Text), CInt(nudMonth2.Text), CInt(asParams(3)))
        End Select

        Return dResult
    End Function

    ''' <summary>
    ''' Looks up the account code in a copy of oAccountDS and passes the first match's JID and the
    ''' level to PTreeID. The returned string is pasted into a JAccID IN clause. If no account
    ''' matches, the result is "0".
    ''' </summary>
    Private Function PGetAccID(ByVal sMyAccCode As String, ByVal iMyAccLevelID As Integer, ByVal sMyDeptCode As String, ByVal iMyDeptLevelID As Integer, ByVal iMyDeptType As Integer) As String
        Dim iMyAccID As Integer
        Dim oMyAccount As DataSet = oAccountDS.Copy
        Dim oAccRows() As DataRow
        Dim sSql, sAccID As String

        Select Case sMyAccCode
            Case ""
                sAccID = oTreeRelation.PTreeID(oMyAccount.Tables(0), iMyAccID, iMyAccLevelID)
            Case Else
                sSql = "JAccCode = '" + sMyAccCode + "'"
                oAccRows = oMyAccount.Tables(0).Select(sSql)
                If oAccRows.Length > 0 Then
                    iMyAccID = CInt(oAccRows(0)("JID"))
                    sAccID = oTreeRelation.PTreeID(oMyAccount.Tables(0), iMyAccID, iMyAccLevelID)
                Else
                    sAccID = "0"
                End If
        End Select

        Return sAccID
    End Function

    ''' <summary>
    ''' An empty code collects every JDeptID linked to the current user. Any other code looks up
    ''' TDepartment by class code, doubling single quotes, and takes the first row's JID. The
    ''' leading "0" keeps the IN list from being empty; for example, departments 5 and 7 give
    ''' "0,5,7". The result is also stored in sDeptIDs.
    ''' </summary>
    Private Function PGetDeptID(ByVal sMyDeptCode As String, ByVal iMyDeptLevelID As Integer, ByVal iMyDeptType As Integer) As String
        Dim oDs As DataSet
        Dim sSql As String
        Dim i As Integer
        Dim sDeptID As String

        Select Case sMyDeptCode
            Case ""
                sSql = " where JUserID = " + ClientDataManage.ClientPara.iUserID.ToString
                oDs = oClientData.PSelectByFields("VUserDeptReportByAll", "JDeptID", sSql)
                sDeptID = "0"
                For i = 0 To oDs.Tables(0).Rows.Count - 1
                    sDeptID += "," + CStr(oDs.Tables(0).Rows(i)("JDeptID"))
                Next

            Case Else
                sSql = " where JClassCode = '" + sMyDeptCode.Replace("'", "''") + "'"
                oDs = oClientData.PSelectByFields("TDepartment", "JID,JParentID", sSql)
                sDeptID = "0," + oDs.Tables(0).Rows(0)("JID").ToString
        End Select
        sDeptIDs = sDeptID
        Return sDeptID
    End Function
#Region "公式运算"
    '期初余额
    Private Function PGetQC(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer, ByVal iMyMonth As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String
        ' Only the current year and month read the current view; any other period reads the
        ' history view.
        If iMyYear = iCurYear And iMyMonth = iCurMonth Then
            sTableName = "VCurAccountBalance"
        Else
            sTableName = "VAccountBalanceHist"
        End If
        ' JDCID is multiplied by the requested direction, so a direction of -1 flips the sign of
        ' every row. isnull turns a sum over no rows into 0.0.
        sCon = "JOpenAmt=isnull(sum(JOpenAmt*JDCID*" + CStr(iMyDCID) + "),0.0) "
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth = " + iMyMonth.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        ' Exit Function returns 0 for a Decimal, so a missing result set counts as zero in the
        ' formula.
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JOpenAmt")

        Return dcSum
    End Function
    '年初余额
    Private Function PGetNC(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim iMonth As Integer
        Dim sCon As String
        If iMyYear = iCurYear Then
            sTableName = "VCurAccountBalance"
        Else
            sTableName = "VAccountBalanceHist"
        End If
        ' First finds the latest month stored for the year across the selected departments (not
        ' filtered by account), or 0 if there is none. The year-opening amount is then read at
        ' that month.
        sCon = "JMonth=isnull(max(JMonth),0)"
        sSql = " where JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If

        iMonth = oDs.Tables(0).Rows(0)("JMonth")

        sCon = "JOpenAmt=isnull(sum(JYearOpenAmt*JDCID*" + CStr(iMyDCID) + "),0.0) "
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth = " + iMonth.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JOpenAmt")

        Return dcSum
    End Function
    '期末余额
    Private Function PGetQM(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String
        ' The flag chooses between the two current views only when the period is the current
        ' month. Any other period always reads the history view, whatever the flag.
        If iMyYear = iCurYear And iMyMonth = iCurMonth Then
            If iMyIncludeNoMarkBill = 1 Then
                sTableName = "VCurAccountBalance"
            Else
                sTableName = "VCurMarkAccountBalance"
            End If
        Else
            sTableName = "VAccountBalanceHist"
        End If

        sCon = "JEndAmt=isnull(sum(JEndAmt*JDCID*" + CStr(iMyDCID) + "),0.0) "
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth = " + iMyMonth.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JEndAmt")


        Return dcSum
    End Function
    '月初发生额
    Private Function PGetNFS(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing

        ' Always reads one of the two Gather views, chosen by the flag. The year-to-date debit or
        ' credit total is read at the given month.
        If iMyIncludeNoMarkBill = 1 Then
            sTableName = "VAccountBalanceGather"
        Else
            sTableName = "VMarkAccountBalanceGather"
        End If

        ' Direction 1 sums debits and -1 sums credits. The pattern only allows 1 or -1, so sCon is
        ' always set.
        Select Case iMyDCID
            '借方发生额
            Case 1
                sCon = "JSumAmt=isnull(sum(JYearDebitAmt),0.0) "
                '贷方发生额
            Case -1
                sCon = "JSumAmt=isnull(sum(JYearCreditAmt),0.0) "
        End Select
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth =" + CStr(iMyMonth)
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JSumAmt")
        Return dcSum
    End Function
    '任意时间发生额
    Private Function PGetFS(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear1 As Integer, ByVal iMyMonth1 As Integer, ByVal iMyYear2 As Integer, ByVal iMyMonth2 As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing
        ' The view depends on the range key year*100+month. A start equal to the current month
        ' uses a current view. A range that ends before, or starts after, the current month uses
        ' history. A range that spans the current month uses a Gather view. For example, with a
        ' current key of 5003, the range 4910 to 5002 reads history.
        If iMyYear1 = iCurYear And iMyMonth1 = iCurMonth Then
            If iMyIncludeNoMarkBill = 1 Then
                sTableName = "VCurAccountBalance"
            Else
                sTableName = "VCurMarkAccountBalance"
            End If
        ElseIf (iMyYear2 * 100 + iMyMonth2) < (iCurYear * 100 + iCurMonth) Then
            sTableName = "VAccountBalanceHist"
        ElseIf (iMyYear1 * 100 + iMyMonth1) > (iCurYear * 100 + iCurMonth) Then
            sTableName = "VAccountBalanceHist"
        Else
            If iMyIncludeNoMarkBill = 1 Then
                sTableName = "VAccountBalanceGather"
            Else
                sTableName = "VMarkAccountBalanceGather"
            End If
        End If

        Select Case iMyDCID
            '借方发生额
            Case 1
                sCon = "JSumAmt=isnull(sum(JDebitAmt),0.0) "
                '贷方发生额
            Case -1
                sCon = "JSumAmt=isnull(sum(JCreditAmt),0.0) "
        End Select
        ' BETWEEN includes both ends, so the range 5001 to 5003 covers three months.
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and (JYear*100+JMonth between " + (iMyYear1 * 100 + iMyMonth1).ToString + " and " + (iMyYear2 * 100 + iMyMonth2).ToString + ")"
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JSumAmt")
        Return dcSum
    End Function

    ''' <summary>
    ''' Each comma-separated token is read as letters for the column and digits for the row; for
    ''' example, "B12" is row 12 in the column that PTransABCToNum gives for "B". Cells outside the
    ''' grid, empty cells and non-numeric cells are skipped. Values are read from the grid as it
    ''' stands.
    ''' </summary>
    Private Function PGetPlus(ByVal sMyCellNames As String) As Decimal
        Dim asMyCells() As String = Split(sMyCellNames, ",")
        Dim sCellArea As String
        Dim iCol As Integer
        Dim iRow As Integer
        Dim oCellRange As C1.Win.C1FlexGrid.CellRange
        Dim dTotal As Decimal

        For Each sCellArea In asMyCells
            iCol = PTransABCToNum(PGetFirstABCs(sCellArea).ToUpper)
            iRow = PGetFirstNumber(sCellArea)
            If iRow > (flgUserReport.Rows.Count - 1) Or iCol > (flgUserReport.Cols.Count - 1) Then
                Continue For
            End If

            oCellRange = flgUserReport.GetCellRange(iRow, iCol)
            If oCellRange.Data Is Nothing Then
                Continue For
            End If
            If IsNumeric(oCellRange.Data) Then
                dTotal += CType(oCellRange.Data, Decimal)
            End If
        Next
        PGetPlus = dTotal
    End Function

    ''' <summary>
    ''' Splits the text on ":" into two corners. The start is clamped to at least 1 and the end to
    ''' the grid's last index, and the inclusive rectangle is summed. For example, "B2:C3" covers
    ''' four cells, while a start beyond the end sums nothing and gives 0.
    ''' </summary>
    Private Function PGetSum(ByVal sMyCellAreaNames As String) As Decimal
        Dim asMyArea() As String = Split(sMyCellAreaNames, ":")
        Dim iStartCellCol As Integer = PTransABCToNum(PGetFirstABCs(asMyArea(0)).ToUpper)
        Dim iEndCellCol As Integer = PTransABCToNum(PGetFirstABCs(asMyArea(1)).ToUpper)
        Dim iStartCellRow As Integer = PGetFirstNumber(asMyArea(0))
        Dim iEndCellRow As Integer = PGetFirstNumber(asMyArea(1))
        Dim iCol As Integer
        Dim iRow As Integer
        Dim oCellRange As C1.Win.C1FlexGrid.CellRange
        Dim dTotal As Decimal

        iStartCellCol = Math.Max(1, iStartCellCol)
        iStartCellRow = Math.Max(1, iStartCellRow)

        iEndCellCol = Math.Min(iEndCellCol, flgUserReport.Cols.Count - 1)
        iEndCellRow = Math.Min(iEndCellRow, flgUserReport.Rows.Count - 1)

        For iRow = iStartCellRow To iEndCellRow
            For iCol = iStartCellCol To iEndCellCol
                oCellRange = flgUserReport.GetCellRange(iRow, iCol)
                If oCellRange.Data Is Nothing Then
                    Continue For
                End If
                If IsNumeric(oCellRange.Data) Then
                    dTotal += CType(oCellRange.Data, Decimal)
                End If
            Next
        Next

        PGetSum = dTotal
    End Function
    '年初数量
    Private Function PGetNCSL(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim iMonth As Integer
        Dim sCon As String
        If iMyYear = iCurYear Then
            sTableName = "VCurAccountBalance"
        Else
            sTableName = "VAccountBalanceHist"
        End If
        sCon = "JMonth=isnull(max(JMonth),0)"
        sSql = " where JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If

        iMonth = oDs.Tables(0).Rows(0)("JMonth")

        sCon = "JOpenQty=isnull(sum(JYearOpenQty*JDCID*" + CStr(iMyDCID) + "),0.0) "
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth = " + iMonth.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JOpenQty")

        Return dcSum

    End Function
    '期初数量
    Private Function PGetQCSL(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer, ByVal iMyMonth As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String
        If iMyYear = iCurYear And iMyMonth = iCurMonth Then
            sTableName = "VCurAccountBalance"
        Else
            sTableName = "VAccountBalanceHist"
        End If
        sCon = "JOpenQty=isnull(sum(JOpenQty*JDCID*" + CStr(iMyDCID) + "),0.0) "
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth = " + iMyMonth.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JOpenQty")

        Return dcSum

    End Function
    '期末数量
    Private Function PGetQMSL(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String
        If iMyYear = iCurYear And iMyMonth = iCurMonth Then
            If iMyIncludeNoMarkBill = 1 Then
                sTableName = "VCurAccountBalance"
            Else
                sTableName = "VCurMarkAccountBalance"
            End If
        Else
            sTableName = "VAccountBalanceHist"
        End If

        sCon = "JEndQty=isnull(sum(JEndQty*JDCID*" + CStr(iMyDCID) + "),0.0) "
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth = " + iMyMonth.ToString
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function

        End If
        dcSum = oDs.Tables(0).Rows(0)("JEndQty")


        Return dcSum
    End Function
    '月初发生额
    Private Function PGetNFSSL(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing

        If iMyIncludeNoMarkBill = 1 Then
            sTableName = "VAccountBalanceGather"
        Else
            sTableName = "VMarkAccountBalanceGather"
        End If

        Select Case iMyDCID
            '借方发生数量
            Case 1
                sCon = "JSumQty=isnull(sum(JYearDebitQty),0.0) "
                '贷方发生数量
            Case -1
                sCon = "JSumQty=isnull(sum(JYearCreditQty),0.0) "
        End Select
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth =" + CStr(iMyMonth)
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JSumQty")
        Return dcSum
    End Function
    '任意时段发生数量
    Private Function PGetFSSL(ByVal sMyAccIDs As String, ByVal iMyDCID As Integer, ByVal iMyYear1 As Integer, ByVal iMyMonth1 As Integer, ByVal iMyYear2 As Integer, ByVal iMyMonth2 As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim dcSum As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing
        If iMyYear1 = iCurYear And iMyMonth1 = iCurMonth Then
            If iMyIncludeNoMarkBill = 1 Then
                sTableName = "VCurAccountBalance"
            Else
                sTableName = "VCurMarkAccountBalance"
            End If
        ElseIf (iMyYear2 * 100 + iMyMonth2) < (iCurYear * 100 + iCurMonth) Then
            sTableName = "VAccountBalanceHist"
        ElseIf (iMyYear1 * 100 + iMyMonth1) > (iCurYear * 100 + iCurMonth) Then
            sTableName = "VAccountBalanceHist"
        Else
            If iMyIncludeNoMarkBill = 1 Then
                sTableName = "VAccountBalanceGather"
            Else
                sTableName = "VMarkAccountBalanceGather"
            End If
        End If

        Select Case iMyDCID
            '借方发生数量
            Case 1
                sCon = "JSumQty=isnull(sum(JDebitQty),0.0) "
                '贷方发生数量
            Case -1
                sCon = "JSumQty=isnull(sum(JCreditQty),0.0) "
        End Select
        sSql = " where JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and (JYear*100+JMonth between " + (iMyYear1 * 100 + iMyMonth1).ToString + " and " + (iMyYear2 * 100 + iMyMonth2).ToString + ")"
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        dcSum = oDs.Tables(0).Rows(0)("JSumQty")
        Return dcSum
    End Function
    '建议月销售量；）PJYH(科目编码’，@M2,@M2,1),@M2,@M2,-1表示先找出月均数量；标准差= 根号((（月1发生量-月均发生量)平方+（月2发生额-月均发生量）平方+...)/月数)。PDYH((科目编码’，@M2,@M2,1)
    Private Function PGetJYH(ByVal sMyAccIDs As String, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing


        If iMyIncludeNoMarkBill = 1 Then
            sTableName = "VAccountBalanceGather"
        Else
            sTableName = "VMarkAccountBalanceGather"
        End If

        '借方发生额
        sCon = "JSumEndAmt=isnull(sum(JEndAmt),0.0) "
        sSql = " where JEndDCID=1  and JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth =" + CStr(iMyMonth)
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        Return Math.Abs(oDs.Tables(0).Rows(0)("JSumEndAmt"))
    End Function
    '建议月销售量；）PJYH(科目编码’，@M2,@M2,1),@M2,@M2,-1
    Private Function PGetDYH(ByVal sMyAccIDs As String, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing


        If iMyIncludeNoMarkBill = 1 Then
            sTableName = "VAccountBalanceGather"
        Else
            sTableName = "VMarkAccountBalanceGather"
        End If

        '借方发生额
        sCon = "JSumEndAmt=isnull(sum(JEndAmt),0.0) "
        sSql = " where JEndDCID=-1  and JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth =" + CStr(iMyMonth)
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        Return Math.Abs(oDs.Tables(0).Rows(0)("JSumEndAmt"))
    End Function
    '建议月销售量；）PJYH(科目编码’，@M2,@M2,1),@M2,@M2,-1表示先找出月均数量；标准差= 根号((（月1发生量-月均发生量)平方+（月2发生额-月均发生量）平方+...)/月数)。PDYH((科目编码’，@M2,@M2,1)
    Private Function PGetJYHSL(ByVal sMyAccIDs As String, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing


        If iMyIncludeNoMarkBill = 1 Then
            sTableName = "VAccountBalanceGather"
        Else
            sTableName = "VMarkAccountBalanceGather"
        End If

        '借方发生额
        sCon = "JSumEndQty=isnull(sum(JEndQty),0.0) "
        sSql = " where JEndDCID=1  and JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth =" + CStr(iMyMonth)
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        Return Math.Abs(oDs.Tables(0).Rows(0)("JSumEndQty"))
    End Function
    '建议月销售量；）PDYH(科目编码’，@M2,@M2,1),@M2,@M2,-1
    Private Function PGetDYHSL(ByVal sMyAccIDs As String, ByVal iMyYear As Integer, ByVal iMyMonth As Integer, ByVal iMyIncludeNoMarkBill As Integer) As Decimal
        Dim sSql As String
        Dim oDs As DataSet
        Dim sTableName As String
        Dim sCon As String = Nothing

        If iMyIncludeNoMarkBill = 1 Then
            sTableName = "VAccountBalanceGather"
        Else
            sTableName = "VMarkAccountBalanceGather"
        End If

        '借方发生额
        sCon = "JSumEndQty=isnull(sum(JEndQty),0.0) "
        sSql = " where JEndDCID=-1  and JAccID in (" + sMyAccIDs + ") and JDeptID in (" + sDeptIDs + ") and JYear = " + iMyYear.ToString + " and JMonth =" + CStr(iMyMonth)
        oDs = oClientData.PSelectByFields(sTableName, sCon, sSql)
        If oDs Is Nothing Then
            Exit Function
        End If
        If oDs.Tables(0).Rows.Count = 0 Then
            Exit Function
        End If
        Return Math.Abs(oDs.Tables(0).Rows(0)("JSumEndQty"))
    End Function
#End Region

    Private Function PGetFinanceRegexText() As String
        Dim i As Integer
        Dim sRegexText As String = Nothing

        sRegexTexts(0) = "[Pp]{2}[Ll][Uu][Ss]\([a-zA-Z]+[1-9]\d*(,[a-zA-Z]+[1-9]\d*)*\)"

        sRegexTexts(1) = "[Pp][Ss][Uu][Mm]\([a-zA-Z]+[1-9]\d*:[a-zA-Z]+[1-9]\d*\)"

        sRegexTexts(2) = "[Pp][Qq][Cc]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?))\)"

        sRegexTexts(3) = "[Pp][Qq][Mm]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(4) = "[Pp][Nn][Ff][Ss]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),[0|1]\)"

        sRegexTexts(5) = "[Pp][Ff][Ss]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(6) = "[Pp][Nn][Cc]\(\w+,-?1,((\d{4})|(\@[Yy][12]?))\)"

        sRegexTexts(7) = "[Pp][Nn][Cc][Ss][Ll]\(\w+,-?1,((\d{4})|(\@[Yy][12]?))\)"

        sRegexTexts(8) = "[Pp][Qq][Cc][Ss][Ll]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?))\)"

        sRegexTexts(9) = "[Pp][Qq][Mm][Ss][Ll]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(10) = "[Pp][Nn][Ff][Ss][Ss][Ll]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),[0|1]\)"

        sRegexTexts(11) = "[Pp][Ff][Ss][Ss][Ll]\(\w+,-?1,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(12) = "[Pp][Jj][Yy][Hh]\(\w+,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(13) = "[Pp][Dd][Yy][Hh]\(\w+,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(14) = "[Pp][Jj][Yy][Hh][Ss][Ll]\(\w+,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        sRegexTexts(15) = "[Pp][Dd][Yy][Hh][Ss][Ll]\(\w+,((\d{4})|(\@[Yy][12]?)),((\d{1,2})|(\@[Mm][12]?)),[0|1]\)"

        ' Joins the filled slots as "(p0)|(p1)|...". Filling stops at the first empty slot, so any
        ' new pattern must go in the next free index.
        For i = 0 To sRegexTexts.Length - 1
            If sRegexTexts(i) Is Nothing Then
                Exit For
            End If
            If i > 0 Then
                sRegexText += "|"
            End If
            sRegexText += "(" + sRegexTexts(i) + ")"
        Next

        Return sRegexText
    End Function
    '取出首个ABC字符串
    Private Function PGetFirstABCs(ByVal sMyText As String) As String
        Dim i As Integer
        Dim sResult As String = Nothing
        Dim oRegex As Regex
        Dim oMatchs As MatchCollection

        oRegex = New Regex("[a-zA-Z]+")
        oMatchs = oRegex.Matches(sMyText)
        If oMatchs.Count > 0 Then
            sResult = oMatchs(i).Value
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Returns the first run of digits as an Integer, or 0 if there are none; for example, "AB12"
    ''' gives 12.
    ''' </summary>
    Private Function PGetFirstNumber(ByVal sMyText As String) As Integer
        Dim i As Integer
        Dim iResult As Integer
        Dim oRegex As Regex
        Dim oMatchs As MatchCollection

        oRegex = New Regex("[0-9]+")
        oMatchs = oRegex.Matches(sMyText)
        If oMatchs.Count > 0 Then
            iResult = oMatchs(i).Value
        End If
        Return iResult
    End Function

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        ' The end of the period may not be later than the current month, and the start may not be
        ' later than the end. Each failure shows a stored message, moves focus to the spinner at
        ' fault and keeps the grid as it was.
        If nudYear2.Value * 100 + nudMonth2.Value > iCurYear * 100 + iCurMonth Then
            oMsgShow.PMsgIDFromXml(60155)
            nudYear2.Focus()
            Exit Sub
        End If
        If nudYear1.Value * 100 + nudMonth1.Value > nudYear2.Value * 100 + nudMonth2.Value Then
            oMsgShow.PMsgIDFromXml(60307)
            nudYear1.Focus()
            Exit Sub
        End If
        ' Clears only cell content before reloading, so values from the last run cannot feed PPLUS
        ' or PSUM in this one.
        flgUserReport.Clear(C1.Win.C1FlexGrid.ClearFlags.Content)
        PGetReport(iUserReportID, bQuery)
        Call PFlushRowID(1)
        Call PFlushColID(1)
    End Sub

    ''' <summary>
    ''' The base handler runs first; afterwards a button tagged "PSave" writes the template for the
    ''' current report ID.
    ''' </summary>
    Protected Overrides Sub tlbSystem_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        MyBase.tlbSystem_ButtonClick(sender, e)
        Select Case e.Button.Tag.ToString
            Case "PSave"
                PSaveReportTemplet(iUserReportID)
        End Select
    End Sub

    ''' <summary>
    ''' The first event after bLoad is reset is taken as coming from binding: it only sets bLoad to
    ''' True. Later user selections store the new department code for the next query.
    ''' </summary>
    Private Sub cmbDeptName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeptName.SelectedIndexChanged
        If bLoad = True Then
            sDeptCode = CStr(cmbDeptName.SelectedValue)
        End If
        bLoad = True
    End Sub

    ''' <summary>
    ''' Applies only in design mode when bEdit is set. Yes saves the template before closing, No
    ''' closes without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub frmUserReport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim iResult As System.Windows.Forms.DialogResult
        If bEdit And Not bQuery Then
            iResult = MessageBox.Show(oMsgShow.PReadMsgXml(60420), "提示", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Select Case iResult
                Case Windows.Forms.DialogResult.Yes
                    PSaveReportTemplet(Me.iUserReportID)
                Case Windows.Forms.DialogResult.No
                Case Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

End Class
