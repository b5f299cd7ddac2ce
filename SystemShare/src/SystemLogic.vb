Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Public Class SystemLogic
    Implements IDisposable
    ''' <summary>
    ''' Replacement text that PSetCustomField puts in place of the first literal it searches for.
    ''' The field is Public Shared and writable, so assigning it changes the output of every later
    ''' call. Its starting value equals the searched literal, so as it stands the replacement leaves
    ''' the text as it was.
    ''' </summary>
    Public Shared sColor As String = "颜色"
    ''' <summary>
    ''' Counterpart of sColor for the second literal PSetCustomField searches for. It is shared and
    ''' writable in the same way.
    ''' </summary>
    Public Shared sSize As String = "尺码"
    ''' <summary>
    ''' Left-pads the decimal text of myInt with myChar until it is StrLen characters long. Text
    ''' already at or over StrLen comes back unchanged and is never cut. For example ToLenStr(42, 5,
    ''' "0"c) gives "00042".
    ''' </summary>
    Public Function ToLenStr(ByVal myInt As Integer, ByVal StrLen As Integer, ByVal myChar As Char) As String

        Dim sStr As String
        Dim i As Integer
        sStr = myInt
        If (StrLen > Len(sStr)) Then
            ' The pad count is the shortfall in length, and myChar is prepended one character at a
            ' time.
            For i = 1 To StrLen - Len(sStr)
                sStr = myChar & sStr
            Next
        End If
        Return sStr

    End Function
    ''' <summary>
    ''' Applies the same padding as ToLenStr to text already in hand. Len treats Nothing as length
    ''' 0, so for a positive StrLen a Nothing input comes back as StrLen copies of myChar.
    ''' </summary>
    Public Function StrToLenStr(ByVal mystring As String, ByVal StrLen As Integer, ByVal myChar As Char) As String
        Dim sStr As String
        sStr = mystring
        Dim i As Integer
        If (StrLen > Len(sStr)) Then
            For i = 1 To StrLen - Len(sStr)
                sStr = myChar & sStr
            Next
        End If
        Return sStr
    End Function
    ''' <summary>
    ''' Handler for a TreeView's AfterCheck: a user check cascades up through the ancestors and down
    ''' through the descendants. Changes made in code arrive with Action Unknown. The Checked
    ''' assignments the helpers make are therefore ignored here, instead of re-entering the cascade
    ''' for every node they touch.
    ''' </summary>
    Public Shared Sub PTreeViewCheckControl(ByVal e As TreeViewEventArgs)
        If (e.Action <> TreeViewAction.Unknown) Then
            If Not e.Node Is Nothing Then CheckParentNode(e.Node, e.Node.Checked)
            If e.Node.Nodes.Count > 0 Then Call CheckAllChildNodes(e.Node, e.Node.Checked)
        End If

    End Sub
    ''' <summary>
    ''' Works depth-first: every descendant at every level takes the state of pn, whatever it held
    ''' before.
    ''' </summary>
    Private Shared Sub CheckAllChildNodes(ByVal pn As TreeNode, ByVal IsChecked As Boolean)
        Dim cn As TreeNode
        For Each cn In pn.Nodes
            cn.Checked = IsChecked
            If cn.Nodes.Count > 0 Then CheckAllChildNodes(cn, IsChecked)
        Next
    End Sub
    ' 选中节点时，判断上一级的节点状态
    Private Shared Sub CheckParentNode(ByVal curNode As TreeNode, ByVal IsChecked As Boolean)
        ' Starts True so that a parent counts as checked when all its children are. The first
        ' unchecked child found flips it and ends the scan.
        Dim child_checked As Boolean = True
        If Not curNode.Parent Is Nothing Then
            Dim cn As TreeNode
            ' The scan includes curNode itself, so its own new state already counts.
            For Each cn In curNode.Parent.Nodes
                If Not cn.Checked Then
                    child_checked = False
                    Exit For
                End If
            Next
            ' The parent's state depends only on its children, and the walk then repeats one level
            ' up, so every ancestor up to the root is re-evaluated. With three children, checking
            ' the last unchecked one checks the parent. Unchecking any one unchecks the parent
            ' and, in turn, every ancestor above it.
            If child_checked Then
                curNode.Parent.Checked = True
                CheckParentNode(curNode.Parent, True)
            Else
                curNode.Parent.Checked = False
                CheckParentNode(curNode.Parent, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Late-bound test for data. A DataSet counts only its first table's rows; a DataTable counts
    ''' its own Rows.Count, which includes rows marked Deleted. Dispatch is on the exact runtime
    ''' type name, so a class derived from either type is not matched. A path with no Return gives
    ''' the function's default, False, and Nothing also gives False.
    ''' </summary>
    Public Shared Function PDSHasRows(ByVal oDS As Object) As Boolean
        If oDS Is Nothing Then
            Return False
        Else
            Select Case oDS.GetType.Name
                Case "DataSet"
                    If oDS.Tables.Count > 0 Then
                        If oDS.Tables(0).Rows.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Case "DataTable"
                    If oDS.Rows.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Case "ReDataTable"
            End Select
        End If

    End Function
    ''' <summary>
    ''' Gives Decimal columns a default of 0 and String columns a default of "". Rows created
    ''' afterwards start with those values instead of DBNull; rows already in the table keep theirs,
    ''' and other column types are left alone. Only a DataSet's first table is touched. Any
    ''' exception is swallowed, so the caller gets no sign of failure.
    ''' </summary>
    Public Shared Sub PSetColDefaultValue(ByRef oDS As Object)
        Try
            If Not oDS Is Nothing Then
                Select Case oDS.GetType.Name
                    Case "DataSet"
                        If oDS.Tables.Count > 0 Then
                            Dim DT As DataColumn
                            Dim sType As String
                            For Each DT In oDS.Tables(0).Columns
                                sType = DT.DataType.Name
                                If sType = "Decimal" Then
                                    DT.DefaultValue = 0
                                ElseIf sType = "String" Then
                                    DT.DefaultValue = ""
                                End If
                            Next

                        End If
                    Case "DataTable"
                        Dim DT As DataColumn
                        Dim sType As String
                        For Each DT In oDS.Columns
                            sType = DT.DataType.Name
                            If sType = "Decimal" Then
                                DT.DefaultValue = 0
                            ElseIf sType = "String" Then
                                DT.DefaultValue = ""
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds an SQL-style IN list such as "(3,5,8)" from one column of every row not marked
    ''' Deleted. Values are joined unquoted, which suits numeric columns. PSetStrDataColValToArray
    ''' is the quoted form for text.
    ''' </summary>
    Public Shared Function PColToIStr(ByVal oDataTable As DataTable, _
                                      ByVal sColName As String) As String
        Dim soRow As DataRow
        Dim sReturn As String
        sReturn = "("
        For Each soRow In oDataTable.Rows
            ' Reading a Deleted row's current value throws, so those rows are skipped rather than
            ' read.
            If soRow.RowState <> DataRowState.Deleted Then
                sReturn = sReturn & soRow.Item(sColName) & ","
            End If
        Next
        ' No qualifying rows yields "" instead of "()". Callers must check for an empty result
        ' before putting it after IN.
        If sReturn = "(" Then
            sReturn = ""
        Else
            ' Drops the trailing comma before closing the bracket: "(3,5," becomes "(3,5)".
            sReturn = Microsoft.VisualBasic.Left(sReturn, _
                                                 Len(sReturn) - 1) & ")"
        End If
        Return sReturn

    End Function
    ''' <summary>
    ''' Joins the non-null values of one column with "','" between them. A caller that wraps the
    ''' result in single quotes then gets a quoted list: values A and B give A','B. A DataSet is
    ''' read through its first table only. No rows, an unknown object type, a missing column or any
    ''' exception give "". Rows whose values are all DBNull leave sReturn as Nothing, and that is
    ''' what is returned.
    ''' </summary>
    Public Shared Function PColToStr(ByVal oDS As Object, ByVal sColName As String) As String
        Try
            Dim oRow As DataRow
            Dim sReturn As String
            sReturn = Nothing
            Select Case oDS.GetType.Name
                Case "DataSet"
                    If PDSHasRows(oDS) = True Then
                        If oDS.Tables(0).Columns.Contains(sColName) = True Then
                            For Each oRow In oDS.Tables(0).Rows
                                If Not oRow(sColName) Is DBNull.Value Then
                                    ' The first value starts the text, so the separator only ever
                                    ' goes between values.
                                    If sReturn Is Nothing Then
                                        sReturn = oRow(sColName)
                                    Else
                                        sReturn = sReturn + "','" & oRow(sColName)
                                    End If
                                End If

                            Next
                            Return sReturn
                        End If
                    Else
                        Return ""
                    End If
                Case "DataTable"
                    If PDSHasRows(oDS) = True Then
                        If oDS.Columns.Contains(sColName) = True Then
                            For Each oRow In oDS.Rows
                                If Not oRow(sColName) Is DBNull.Value Then
                                    If sReturn Is Nothing Then
                                        sReturn = oRow(sColName)
                                    Else
                                        sReturn = sReturn + "','" & oRow(sColName)
                                    End If
                                End If

                            Next
                            Return sReturn
                        End If
                    Else
                        Return ""
                    End If
            End Select


        Catch ex As Exception
            ex.ToString()
            Return ""

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Strips the run of myChar at the start of mystring: "000120" with "0"c gives "120". If every
    ''' character is myChar, or the string is empty, sReturn is never set and Nothing is returned.
    ''' </summary>
    Public Function PCutStrFromBegin(ByVal mystring As String, ByVal myChar As Char) As String

        Dim sReturn As String
        Dim sOne As String
        Dim i As Integer
        sReturn = Nothing

        For i = 1 To Len(mystring)
            sOne = Mid(mystring, i, 1)
            If sOne = myChar Then

            Else
                sReturn = Mid(mystring, i)
                Exit For
            End If
        Next

        Return sReturn

    End Function
    ''' <summary>
    ''' Turns a number into three letters A to Z by subtracting 1000 and writing the result in base
    ''' 26, least significant letter last; 65 is the code of "A". For 1027 the working value is 27,
    ''' so the last letter is B (27 Mod 26 = 1), the middle is B (27 \ 26 = 1) and the first is A,
    ''' giving "ABB". Each value from 1000 to 18575 maps to its own string; above that the highest
    ''' digits are dropped.
    ''' </summary>
    Public Function PIntTo26Chr(ByVal myInt As Integer) As String
        myInt = myInt - 1000
        Dim ch3, ch2, ch1 As Char
        ch1 = Chr(myInt Mod 26 + 65)
        ' Int rounds the quotient down, which makes this an integer division.
        myInt = Int(myInt / 26)
        ch2 = Chr(myInt Mod 26 + 65)
        myInt = Int(myInt / 26)
        ch3 = Chr(myInt Mod 26 + 65)
        myInt = Int(myInt / 26)
        Return ch3 & ch2 & ch1
    End Function
    ''' <summary>
    ''' Fits text into iLen display columns. A character counts as two columns when Asc reports a
    ''' code outside 0 to 256, as it does for double-byte characters, and as one otherwise.
    ''' Characters are taken while the running width stays within iLen, so a wide character is never
    ''' split. When the whole text fits in fewer than iLen columns, spaces are added to reach iLen:
    ''' "AB" with iLen 5 gives "AB" plus three spaces. An empty input returns Nothing.
    ''' </summary>
    Public Function PCutStrByCharLen(ByVal sMyStr As String, ByVal iLen As Integer) As String
        Dim iStrLen, iCharLen As Integer
        Dim iAscNumb As Integer
        Dim sString, sOneChar, sEmptyStr As String

        If sMyStr <> "" Then
            For iAscNumb = 1 To sMyStr.Length
                sOneChar = Mid(sMyStr, iAscNumb, 1)
                If Asc(sOneChar) > 256 Or Asc(sOneChar) < 0 Then
                    iCharLen = 2
                Else
                    iCharLen = 1
                End If
                ' The width is added before the test, so the character that would overflow is
                ' never appended.
                iStrLen = iStrLen + iCharLen
                If iStrLen > iLen Then
                    Exit For
                Else
                    sString = sString + sOneChar
                End If
            Next
            If iStrLen < iLen Then
                sEmptyStr = ""
                sString = sString + sEmptyStr.PadRight(iLen - iStrLen)
            End If
        End If
        Return sString

    End Function
    ''' <summary>
    ''' Adds a blank row to the first table of myDataSet and returns it. The row is therefore
    ''' already in the table, holding column defaults, before the caller fills it; PInsAttRow relies
    ''' on this.
    ''' </summary>
    Public Function PInsertRows(ByRef myDataSet As DataSet) As DataRow
        Dim myRow As DataRow
        myRow = myDataSet.Tables(0).NewRow
        myDataSet.Tables(0).Rows.Add(myRow)
        Return myRow
    End Function
    ''' <summary>
    ''' Reads the run of digits at the end of strCode1 as a number: "SO00125" gives 125. The
    ''' backward scan stops at the first non-digit (codes 48 to 57 are "0" to "9") or after nine
    ''' digits, which keeps the value within Integer range. Text with no trailing digits leaves an
    ''' empty tail, CInt fails and the result is 0.
    ''' </summary>
    Public Function PGetRightNumber(ByRef strCode1 As String) As Integer
        Dim byChr, i, iLen, iNumericVal As Integer
        Try
            iLen = Len(strCode1)
            For i = iLen To 1 Step -1
                byChr = Asc(Mid(strCode1, i, 1))
                If byChr < 48 Or byChr > 57 Or (iLen - i) > 8 Then
                    Exit For
                End If
            Next
            ' When the whole string is digits the loop ends with i = 0, so Mid starts at 1 and
            ' converts all of it.
            iNumericVal = CInt(Mid(strCode1, i + 1))
        Catch ex As Exception
            iNumericVal = 0
        End Try
        PGetRightNumber = iNumericVal
    End Function


    ''' <summary>
    ''' Resets every column of myRow to a typed empty value. JID becomes DBNull, Boolean False,
    ''' String "", Integer 0, and Decimal 0, except the listed rate columns, which get 1. Other
    ''' types are left unchanged unless a later rule applies. The JFunctionID and "Date" rules run
    ''' after the type rules, so they win: any column whose name ends in "Date" gets the current
    ''' time, whatever its type.
    ''' </summary>
    Public Sub PClearRows(ByRef myRow As DataRow, Optional ByVal iFunctionID As Integer = 0)
        Dim oColumn As DataColumn
        For Each oColumn In myRow.Table.Columns
            If oColumn.ColumnName <> "JID" Then
                If oColumn.DataType Is GetType(Boolean) Then
                    myRow(oColumn.ColumnName) = 0
                End If
                If oColumn.DataType Is GetType(String) Then
                    myRow(oColumn.ColumnName) = ""
                End If
                If oColumn.DataType Is GetType(Integer) Then
                    myRow(oColumn.ColumnName) = 0
                End If
                If oColumn.DataType Is GetType(Decimal) Then
                    If oColumn.ColumnName = "JDiscRate" Or oColumn.ColumnName = "JDefaultDisc" Or oColumn.ColumnName = "JClientDisc" _
                    Or oColumn.ColumnName = "JTransRate" Or oColumn.ColumnName = "JRetailDiscRate" Then
                        myRow(oColumn.ColumnName) = 1
                    Else
                        myRow(oColumn.ColumnName) = 0
                    End If

                End If
            Else
                ' JID is cleared to DBNull rather than to a typed value, which needs the column to
                ' allow nulls.
                myRow(oColumn.ColumnName) = DBNull.Value
            End If
            If oColumn.ColumnName = "JFunctionID" Then
                myRow(oColumn.ColumnName) = iFunctionID
            End If
            If Microsoft.VisualBasic.Right(oColumn.ColumnName, 4) = "Date" Then
                myRow(oColumn.ColumnName) = Now
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like PClearRows, but only on columns that are currently DBNull, so values already
    ''' entered survive. Among the Decimal columns, only JDiscRate gets 1 here.
    ''' </summary>
    Public Sub PClearRowsByChkNull(ByRef myRow As DataRow, ByVal iFunctionID As Integer)
        Dim oColumn As DataColumn
        For Each oColumn In myRow.Table.Columns
            If oColumn.ColumnName <> "JID" Then
                If Not IsDBNull(myRow(oColumn.ColumnName)) Then
                    ' The jump skips not only the type rules but also the JFunctionID and "Date"
                    ' rules, so a non-null JFunctionID or date keeps its value. JID never jumps:
                    ' whatever it holds, it goes straight to those two rules.
                    GoTo Next1
                End If
                If oColumn.DataType Is GetType(Boolean) Then
                    myRow(oColumn.ColumnName) = 0
                End If
                If oColumn.DataType Is GetType(String) Then
                    myRow(oColumn.ColumnName) = ""
                End If
                If oColumn.DataType Is GetType(Integer) Then
                    myRow(oColumn.ColumnName) = 0
                End If
                If oColumn.DataType Is GetType(Decimal) Then
                    If oColumn.ColumnName = "JDiscRate" Then
                        myRow(oColumn.ColumnName) = 1
                    Else
                        myRow(oColumn.ColumnName) = 0
                    End If

                End If
            End If
            If oColumn.ColumnName = "JFunctionID" Then
                myRow(oColumn.ColumnName) = iFunctionID
            End If
            If Microsoft.VisualBasic.Right(oColumn.ColumnName, 4) = "Date" Then
                myRow(oColumn.ColumnName) = Now
            End If
Next1:
        Next
    End Sub
    ''' <summary>
    ''' Tells whether any row of myTable matches sCon, a filter in DataTable.Select syntax such as
    ''' "JGoodsID = 5". Select leaves out rows marked Deleted. A Nothing or empty table returns
    ''' False without evaluating the expression, so an invalid sCon only throws when there are rows.
    ''' </summary>
    Public Function PFindExistDataRow(ByVal myTable As DataTable, ByVal sCon As String) As Boolean
        Dim bReturn As Boolean = False
        If Not myTable Is Nothing Then
            Dim oRowArray() As DataRow
            If myTable.Rows.Count > 0 Then
                oRowArray = myTable.Select(sCon)
                If oRowArray.Length > 0 Then bReturn = True
            End If
        End If
        Return bReturn
    End Function
    ''' <summary>
    ''' Looks up the file version of each named file in the application's startup folder. Entry i of
    ''' the result belongs to sFileName(i), and a missing file leaves its entry Nothing.
    ''' </summary>
    Public Function PFileVersion(ByVal sFileName() As String) As String()
        Dim i As Integer
        Dim sVersion(sFileName.Length) As String
        Dim sFile As String
        If sFileName.Length > 0 Then
            For i = 0 To sFileName.Length - 1
                sFile = Application.StartupPath & "\" & sFileName(i)
                If IO.File.Exists(sFile) Then sVersion(i) = FileVersionInfo.GetVersionInfo(sFile).FileVersion
            Next
        End If
        Return sVersion
    End Function

    ''' <summary>
    ''' Returns the Integer in column sColID of the grid's current row. It returns -1 when the view
    ''' is empty, no row is current, the index falls outside the view, or anything throws, such as a
    ''' missing table style or a non-numeric cell. The column is found by its mapping name in the
    ''' first table style. The grid's row index is checked against the view's count because the grid
    ''' shows the view's rows.
    ''' </summary>
    Public Shared Function PGetClickGridRowID(ByVal myDataView As DataView, ByVal myDataGrid As DataGrid, ByVal sColID As String) As Integer

        Dim iRowIndex, iRowCount As Integer
        Dim iReturnValue As Integer = -1
        Try
            iRowCount = myDataView.Count
            If iRowCount > 0 Then
                iRowIndex = myDataGrid.CurrentRowIndex
                If iRowIndex >= 0 Then
                    If iRowIndex < iRowCount Then
                        ' GridColumnStyles(sColID) finds the style by mapping name, and IndexOf
                        ' turns it into the column position that DataGrid.Item needs.
                        iReturnValue = myDataGrid.Item(iRowIndex, myDataGrid.TableStyles(0).GridColumnStyles.IndexOf(myDataGrid.TableStyles(0).GridColumnStyles(sColID)))
                    End If
                End If
            End If
        Catch ex As Exception
            iReturnValue = -1
        End Try
        Return iReturnValue
    End Function
    ''' <summary>
    ''' Reads the key as PGetClickGridRowID does, then finds the row by searching the view's
    ''' underlying table, not the view. The filter is numeric, for example "JID = 17", which suits
    ''' Integer key columns; PGetClickGridRowByString is the text form. Anything that fails returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function PGetClickGridRow(ByVal myDataView As DataView, ByVal myDataGrid As DataGrid, ByVal sColID As String) As DataRow
        Dim iRowIndex, iRowCount, iRowID As Integer
        Dim oRow As DataRow
        Dim oRowArray As DataRow()
        oRow = Nothing
        Try
            iRowCount = myDataView.Count
            If iRowCount > 0 Then
                iRowIndex = myDataGrid.CurrentRowIndex
                If iRowIndex >= 0 Then
                    If iRowIndex < iRowCount Then
                        iRowID = CInt(myDataGrid.Item(iRowIndex, myDataGrid.TableStyles(0).GridColumnStyles.IndexOf(myDataGrid.TableStyles(0).GridColumnStyles(sColID))))
                        ' With duplicate keys, the first row Select returns is taken.
                        oRowArray = myDataView.Table.Select(sColID & " = " & iRowID)
                        If oRowArray.Length > 0 Then
                            oRow = oRowArray(0)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            oRow = Nothing
        End Try
        Return oRow
    End Function
    ''' <summary>
    ''' Text-key form of PGetClickGridRow, returning Nothing on any failure.
    ''' </summary>
    Public Shared Function PGetClickGridRowByString(ByVal myDataView As DataView, ByVal myDataGrid As DataGrid, ByVal sColID As String) As DataRow
        Dim iRowIndex, iRowCount As Integer
        Dim sString As String
        Dim oRow As DataRow
        Dim oRowArray As DataRow()
        oRow = Nothing
        Try
            iRowCount = myDataView.Count
            If iRowCount > 0 Then
                iRowIndex = myDataGrid.CurrentRowIndex
                If iRowIndex >= 0 Then
                    If iRowIndex < iRowCount Then
                        sString = myDataGrid.Item(iRowIndex, myDataGrid.TableStyles(0).GridColumnStyles.IndexOf(myDataGrid.TableStyles(0).GridColumnStyles(sColID)))
                        ' Apostrophes are doubled so the value stays a single string literal in
                        ' the filter: O'Neil becomes 'O''Neil'.
                        oRowArray = myDataView.Table.Select(sColID & " = '" & Replace(sString, "'", "''") & "'")
                        If oRowArray.Length > 0 Then
                            oRow = oRowArray(0)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            oRow = Nothing
        End Try
        Return oRow
    End Function
    ''' <summary>
    ''' Overload on a DataSet that uses the grid's current row number as an index into the first
    ''' table's Rows. The answer is only right when the grid shows that table's rows in their stored
    ''' order, with no sort, filter or deleted rows shifting positions. It returns -1 on an empty
    ''' table, an index past the end or any exception.
    ''' </summary>
    Public Shared Function PGetClickGridRowID(ByVal myDataSet As DataSet, ByVal myDataGrid As DataGrid, ByVal sColID As String) As Integer
        Dim iRowIndex, iRowCount As Integer
        Dim myDataGridCell As DataGridCell
        Dim iReturnValue As Integer = -1
        Try
            iRowCount = myDataSet.Tables(0).Rows.Count
            If iRowCount > 0 Then
                myDataGridCell = myDataGrid.CurrentCell
                iRowIndex = myDataGridCell.RowNumber
                If iRowIndex < iRowCount Then
                    iReturnValue = myDataSet.Tables(0).Rows(iRowIndex)(sColID)
                Else
                    iReturnValue = -1
                End If

            End If
        Catch ex As Exception
            iReturnValue = -1
        End Try
        Return iReturnValue
    End Function
    ''' <summary>
    ''' Returns the DataRow behind position iCurGridIndex of the view. It returns Nothing when the
    ''' view is empty, the index is past the end, or indexing throws, which a negative index does.
    ''' </summary>
    Public Function PGetClickGridRow(ByVal myDataView As DataView, ByVal iCurGridIndex As Integer) As DataRow
        Dim myRow As DataRow = Nothing
        Dim iRowCount As Integer
        Try
            iRowCount = myDataView.Count
            If iRowCount > 0 Then
                If iCurGridIndex < iRowCount Then
                    myRow = myDataView.Item(iCurGridIndex).Row
                End If
            End If
        Catch ex As Exception
            myRow = Nothing
        End Try
        Return myRow
    End Function
    ''' <summary>
    ''' Builds a number format with iBitLen decimal places: 2 gives "##,##0.00". A zero or negative
    ''' count leaves the pattern ending in a bare point.
    ''' </summary>
    Public Function PSetDecBit(ByVal iBitLen As Integer) As String
        Dim sDecBit As String
        Dim i As Integer
        sDecBit = "##,##0."
        If iBitLen > 0 Then
            For i = 0 To iBitLen - 1
                sDecBit = sDecBit & "0"
            Next
        End If
        Return sDecBit
    End Function
    Public Function PChkProc(ByVal sName As String) As Boolean
        Dim bResult As Boolean
        bResult = True
        Try
            Dim procs As Process()
            procs = Process.GetProcessesByName(sName)
            bResult = False
        Catch ex As Exception
            bResult = False
        End Try
        PChkProc = bResult
    End Function
    ''' <summary>
    ''' Kept in a field so the named mutex lives as long as this object, and Dispose closes it. A
    ''' local variable would let the handle be collected and the name be freed.
    ''' </summary>
    Dim mtx As System.Threading.Mutex
    ''' <summary>
    ''' Single-instance check through a named mutex. For a server, createdNew comes back False when
    ''' a mutex of that name already exists, and the function then returns True. A failure creating
    ''' the mutex also returns True. A client call never creates it and returns False.
    ''' </summary>
    Public Function PChkProc(ByVal sName As String, ByVal bIsServer As Boolean) As Boolean
        Dim bCreatedNew As Boolean
        bCreatedNew = True
        Try
            If bIsServer Then
                ' The mutex is created without taking ownership; the check relies only on whether
                ' the name sName already exists.
                mtx = New System.Threading.Mutex(False, sName, bCreatedNew)
            Else
            End If
        Catch ex As Exception
            bCreatedNew = False
        End Try
        PChkProc = (bCreatedNew = False)
    End Function
    ''' <summary>
    ''' Encodes with Encoding.Default, the system's ANSI code page, so the bytes depend on the
    ''' machine's settings. An empty string returns Nothing instead of an empty array. So does
    ''' Nothing, which VB compares equal to "".
    ''' </summary>
    Public Function PStringToByte(ByVal sText As String) As Byte()
        Dim byBuff() As Byte = Nothing
        If sText = "" Then
        Else
            Dim eEncode As Encoding = Encoding.Default
            byBuff = eEncode.GetBytes(sText)
        End If
        Return byBuff
    End Function
    ''' <summary>
    ''' Converts the text after the last "." to an Integer: "1.2.15" gives 15. Without a point the
    ''' loop ends at i = 0 and the whole string is converted. A tail that is not a number, including
    ''' the empty tail of "1.2.", gives -1.
    ''' </summary>
    Public Function PRightStrToInt(ByVal sAllString As String) As Integer
        Dim iStirngLen, i, iReturnInteger As Integer
        iStirngLen = sAllString.Length
        For i = iStirngLen To 1 Step -1
            If Mid(sAllString, i, 1) = "." Then
                Exit For
            End If
        Next
        Try
            iReturnInteger = Right(sAllString, iStirngLen - i)
        Catch ex As Exception
            iReturnInteger = -1
        End Try
        Return iReturnInteger
    End Function

    ''' <summary>
    ''' Counts the used slots of an array in which 0 marks a free slot, the layout PAddIntToArray
    ''' and PDelIntFromArray keep.
    ''' </summary>
    Public Shared Function PTotalIntInArray(ByVal iInstanceID() As Integer) As Integer
        Dim i, j As Integer
        Dim iReturnValue As Integer = 0
        i = iInstanceID.Length
        For j = 0 To i - 1
            If iInstanceID(j) <> 0 Then
                iReturnValue = iReturnValue + 1
            End If
        Next
        Return iReturnValue
    End Function
    ''' <summary>
    ''' Counts how many slots hold iID; passing 0 counts the free slots.
    ''' </summary>
    Public Function PTotalIntInArrayByID(ByVal iInstanceID() As Integer, ByVal iID As Integer) As Integer

        Dim i, j As Integer
        Dim iReturnValue As Integer = 0
        i = iInstanceID.Length
        For j = 0 To i - 1
            If iInstanceID(j) = iID Then
                iReturnValue = iReturnValue + 1
            End If
        Next
        Return iReturnValue

    End Function
    ''' <summary>
    ''' Treats a fixed-length array as a set with 0 as the free marker. It returns False if
    ''' myInstanceID is already present; otherwise it writes the value into the first free slot. The
    ''' array never grows, so when there is no free slot nothing is stored, yet True is returned.
    ''' </summary>
    Public Shared Function PAddIntToArray(ByVal myInstanceID As Integer, ByRef iInstanceID() As Integer) As Boolean
        PAddIntToArray = True
        Dim iLen, i As Integer
        iLen = iInstanceID.Length
        For i = 0 To iLen - 1
            If iInstanceID(i) = myInstanceID Then
                PAddIntToArray = False
                Exit For
            End If
        Next
        If PAddIntToArray = True Then
            For i = 0 To iLen - 1
                If iInstanceID(i) = 0 Then
                    iInstanceID(i) = myInstanceID
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Frees the first slot holding myInstanceID by setting it to 0 and returns True, or returns
    ''' False if the value is not found. PAddIntToArray does not add a value already present, so one
    ''' slot is normally all there is to clear.
    ''' </summary>
    Public Shared Function PDelIntFromArray(ByVal myInstanceID As Integer, ByRef iInstanceID() As Integer) As Boolean
        PDelIntFromArray = False
        Dim iLen, i As Integer
        iLen = iInstanceID.Length
        For i = 0 To iLen - 1
            If iInstanceID(i) = myInstanceID Then
                iInstanceID(i) = 0
                PDelIntFromArray = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds an empty DataSet whose single table, TInformText, has the columns below, for callers
    ''' to fill row by row.
    ''' </summary>
    Public Function PBiuldInformTextDS() As DataSet
        Dim myDataTable As New DataTable
        Dim myDS As New DataSet
        myDataTable.TableName = "TInformText"
        myDS.Tables.Add(myDataTable)
        myDS.Tables(0).Columns.Add("JID", Type.GetType("System.Int32"))
        myDS.Tables(0).Columns.Add("JUserID", Type.GetType("System.Int32"))
        myDS.Tables(0).Columns.Add("JReadID", Type.GetType("System.Int32"))
        myDS.Tables(0).Columns.Add("JText", Type.GetType("System.String"))
        myDS.Tables(0).Columns.Add("JSenderID", Type.GetType("System.Int32"))
        myDS.Tables(0).Columns.Add("JSenderDate", Type.GetType("System.DateTime"))
        Return myDS
    End Function

    ''' <summary>
    ''' Builds an empty one-table DataSet with goods columns. The table is named vPromoSale, the
    ''' same name PBiuldVPosGridDS uses, though the columns differ.
    ''' </summary>
    Public Function PBiuldGoodsDS() As System.Data.DataSet
        Dim oDataTable As New System.Data.DataTable()
        Dim oDataSet As New System.Data.DataSet()
        oDataTable.TableName = "vPromoSale"
        oDataSet.Tables.Add(oDataTable)
        oDataTable.Columns.Add("JGoodsID", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("JGoodsCode", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JBarCode", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JGoodsName", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JModel", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JUnit", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JAuxAttID1", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("JAuxAttID2", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("JAuxAttName1", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JAuxAttName2", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JGridPrice", System.Type.GetType("System.Decimal"))
        oDataTable.Columns.Add("JPointSalePrice", System.Type.GetType("System.Decimal"))
        oDataTable.Columns.Add("JPriceAttID", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("JMultiUnitID", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("JGridQty", System.Type.GetType("System.Decimal"))
        oDataTable.Columns.Add("JTaxRate", System.Type.GetType("System.Decimal"))
        oDataTable.Columns.Add("JBrandName", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JTransRate", System.Type.GetType("System.Decimal"))
        oDataTable.Columns.Add("JMultiUnitText", System.Type.GetType("System.String"))
        oDataTable.Columns.Add("JGoodsAttribute", System.Type.GetType("System.String"))
        Return oDataSet
    End Function
    ''' <summary>
    ''' Builds the grid table vPromoSale: the goods columns of PBiuldGoodsDS plus further ones. Some
    ''' columns get defaults so that new rows start with values rather than DBNull.
    ''' </summary>
    Public Function PBiuldVPosGridDS() As DataSet

        Dim myDataTable As New DataTable
        Dim myDS As New DataSet
        myDataTable.TableName = "vPromoSale"
        myDS.Tables.Add(myDataTable)
        myDataTable.Columns.Add("JGoodsID", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JGoodsCode", Type.GetType("System.String"))
        myDataTable.Columns.Add("JBarCode", Type.GetType("System.String"))
        myDataTable.Columns.Add("JGoodsName", Type.GetType("System.String"))
        myDataTable.Columns.Add("JModel", Type.GetType("System.String"))
        myDataTable.Columns.Add("JUnit", Type.GetType("System.String"))
        myDataTable.Columns.Add("JAuxAttID1", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JAuxAttID2", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JUseAuxID", Type.GetType("System.Int32"))

        myDataTable.Columns.Add("JAuxAttName1", Type.GetType("System.String"))
        myDataTable.Columns.Add("JAuxAttName2", Type.GetType("System.String"))
        myDataTable.Columns.Add("JGridPrice", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JPointSalePrice", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JTempPrice", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JPriceAttID", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JMultiUnitID", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JGridQty", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JTaxRate", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JWeigh", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JChangePrice", Type.GetType("System.Boolean"))
        myDataTable.Columns.Add("JRetailDiscRate", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JTransRate", Type.GetType("System.Decimal"))
        myDataTable.Columns.Add("JClassID", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JSuitID", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JPlace", Type.GetType("System.String"))
        myDataTable.Columns.Add("JHandleName", Type.GetType("System.String"))
        myDataTable.Columns.Add("JSettlementName", Type.GetType("System.String"))
        myDataTable.Columns.Add("JCreditCardNo", Type.GetType("System.String"))
        myDataTable.Columns.Add("JGoodsAttribute", Type.GetType("System.String"))

        ' The extra columns and their zero defaults exist only when SystemPara.iVerID is 10. Code
        ' that reads them must therefore run under the same setting.
        If SystemPara.iVerID = 10 Then
            ' 设置默认值
            myDataTable.Columns.Add("JMainProductsMark", Type.GetType("System.Int32"))
            myDataTable.Columns.Add("JCreditCardNO", Type.GetType("System.String"))
            myDataTable.Columns.Add("JHandleID", Type.GetType("System.Int32"))
            myDataTable.Columns.Add("JSettlementID", Type.GetType("System.Int32"))
            myDataTable.Columns.Add("jsavecardid", Type.GetType("System.Int32"))

            myDataTable.Columns("JHandleID").DefaultValue = 0
            myDataTable.Columns("JSettlementID").DefaultValue = 0
            myDataTable.Columns("jsavecardid").DefaultValue = 0
        End If


        ' Column lookup by name ignores case when only one column matches, so this finds the
        ' JCreditCardNo column added above.
        myDataTable.Columns("JCreditCardNO").DefaultValue = ""
        ' New rows start with a JTransRate of 1 and a JSuitID of 0.
        myDataTable.Columns("JTransRate").DefaultValue = 1
        myDataTable.Columns("JSuitID").DefaultValue = 0

        Return myDS


    End Function
    ''' <summary>
    ''' Builds an empty DataSet with the VGoodsAux table: two attribute IDs per goods row, with a
    ''' code and a name for each.
    ''' </summary>
    Public Function PBuildGoodsColorSizeAtt() As DataSet
        Dim myDataTable As New DataTable
        Dim myDS As New DataSet
        myDataTable.TableName = "VGoodsAux"
        myDS.Tables.Add(myDataTable)
        myDataTable.Columns.Add("JGoodsID", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JAuxCode", Type.GetType("System.String"))
        myDataTable.Columns.Add("JAuxAttID1", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JAuxAttID2", Type.GetType("System.Int32"))
        myDataTable.Columns.Add("JClassCode1", Type.GetType("System.String"))
        myDataTable.Columns.Add("JClassName1", Type.GetType("System.String"))
        myDataTable.Columns.Add("JClassCode2", Type.GetType("System.String"))
        myDataTable.Columns.Add("JClassName2", Type.GetType("System.String"))
        Return myDS
    End Function
    ''' <summary>
    ''' Formats an Integer array as an IN list: {4, 9} gives "(4,9)". An empty array gives "" rather
    ''' than "()".
    ''' </summary>
    Public Function PConnectIntegerArrayToSeleCon(ByVal oArray() As Integer) As String
        Dim sPartOfCon As String
        Dim i As Integer
        sPartOfCon = "("
        For i = 0 To oArray.Length - 1
            sPartOfCon = sPartOfCon & oArray(i) & ","
        Next

        If sPartOfCon = "(" Then
            sPartOfCon = ""
        Else
            sPartOfCon = Microsoft.VisualBasic.Left(sPartOfCon, _
                                                    Len(sPartOfCon) - 1) _
                                                    & ")"
        End If
        Return sPartOfCon
    End Function
    ''' <summary>
    ''' Builds the same list from one field of each element, read late-bound as oArray(i)(sColName).
    ''' Any element with a default indexer taking a column name works, such as the DataRow array
    ''' from DataTable.Select.
    ''' </summary>
    Public Function PConnectDataColToSeleCon(ByVal sColName As String, ByVal oArray() As Object) As String
        Dim sPartOfCon As String
        Dim i As Integer
        sPartOfCon = "("
        For i = 0 To oArray.Length - 1
            sPartOfCon = sPartOfCon & oArray(i)(sColName) & ","
        Next

        If sPartOfCon = "(" Then
            sPartOfCon = ""
        Else
            sPartOfCon = Microsoft.VisualBasic.Left(sPartOfCon, _
                                                    Len(sPartOfCon) - 1) _
                                                    & ")"
        End If
        Return sPartOfCon
    End Function
    ''' <summary>
    ''' Gives the same result as PColToIStr, as an instance method.
    ''' </summary>
    Public Function PConDataColValToArray(ByVal oDataTable As DataTable, ByVal sColName As String) As String
        Dim soRow As DataRow
        Dim sReturn As String
        sReturn = "("
        For Each soRow In oDataTable.Rows
            If soRow.RowState <> DataRowState.Deleted Then
                sReturn = sReturn & soRow.Item(sColName) & ","
            End If
        Next
        If sReturn = "(" Then
            sReturn = ""
        Else
            sReturn = Microsoft.VisualBasic.Left(sReturn, _
                                                 Len(sReturn) - 1) & ")"
        End If
        Return sReturn

    End Function
    ''' <summary>
    ''' Builds a quoted IN list of a text column over the non-deleted rows, leaving out DBNull and
    ''' empty values. Values A, "" and O'K give "('A','O''K')", each apostrophe doubled so it stays
    ''' inside its literal. No values gives "".
    ''' </summary>
    Public Function PSetStrDataColValToArray(ByVal oDataTable As DataTable, ByVal sColName As String) As String
        Dim soRow As DataRow
        Dim sReturn As String
        sReturn = "("
        For Each soRow In oDataTable.Rows
            If soRow.RowState <> DataRowState.Deleted Then
                If Not Convert.ToString(soRow.Item(sColName)) = "" Then
                    sReturn = sReturn & "'" & Replace(Convert.ToString(soRow.Item(sColName)), "'", "''") & "',"
                End If
            End If
        Next
        If sReturn = "(" Then
            sReturn = ""
        Else
            sReturn = Microsoft.VisualBasic.Left(sReturn, _
                                                 Len(sReturn) - 1) & ")"
        End If
        Return sReturn

    End Function
    ''' <summary>
    ''' Marks each row of the array Deleted. Delete on a row that is already Deleted throws, so
    ''' those rows are passed over. A row still in the Added state is removed from its table
    ''' outright by Delete rather than marked.
    ''' </summary>
    Public Sub PSetArrayRowToDel(ByRef myRow() As DataRow)
        Dim i As Integer
        If Not myRow Is Nothing Then
            If myRow.Length > 0 Then
                For i = 0 To myRow.Length - 1
                    If myRow(i).RowState = DataRowState.Deleted Then

                    Else
                        myRow(i).Delete()
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies goods identity fields from SourceRow to TagRow. iBillUse picks the source's key
    ''' column: 0 reads JID and 1 reads JGoodsID, while any other value leaves JGoodsID alone.
    ''' JGoodsCode and JGoodsName are copied without a check, so both tables must have them or the
    ''' indexer throws. The remaining fields are copied only where both tables have the column.
    ''' </summary>
    Public Sub PGoodsRowToRow(ByRef TagRow As DataRow, ByVal SourceRow As DataRow, ByVal iBillUse As Integer)
        If iBillUse = 0 Then
            If TagRow.Table.Columns.Contains("JGoodsID") And SourceRow.Table.Columns.Contains("JID") Then
                TagRow("JGoodsID") = SourceRow("JID")
            End If
        ElseIf iBillUse = 1 Then
            If TagRow.Table.Columns.Contains("JGoodsID") And SourceRow.Table.Columns.Contains("JGoodsID") Then
                TagRow("JGoodsID") = SourceRow("JGoodsID")
            End If
        End If

        TagRow("JGoodsCode") = SourceRow("JGoodsCode")
        TagRow("JGoodsName") = SourceRow("JGoodsName")
        If TagRow.Table.Columns.Contains("JModel") And SourceRow.Table.Columns.Contains("JModel") Then
            TagRow("JModel") = SourceRow("JModel")
        End If
        If TagRow.Table.Columns.Contains("JUnit") And SourceRow.Table.Columns.Contains("JUnit") Then
            TagRow("JUnit") = SourceRow("JUnit")
        End If
        If TagRow.Table.Columns.Contains("JClassName") And SourceRow.Table.Columns.Contains("JClassName") Then
            TagRow("JClassName") = SourceRow("JClassName")
        End If
    End Sub
    ''' <summary>
    ''' Barcode variant, using the ID rule of PGoodsRowToRow. Code, name, barcode, model and unit
    ''' are copied unconditionally, so both rows need all of them. The remaining columns are copied
    ''' only where both rows have them.
    ''' </summary>
    Public Sub PGoodsRowToRowByBarCode(ByRef TagRow As DataRow, ByVal SourceRow As DataRow, ByVal iBillUse As Integer)
        If iBillUse = 0 Then
            TagRow("JGoodsID") = SourceRow("JID")
        ElseIf iBillUse = 1 Then
            TagRow("JGoodsID") = SourceRow("JGoodsID")
        End If
        TagRow("JGoodsCode") = SourceRow("JGoodsCode")
        TagRow("JGoodsName") = SourceRow("JGoodsName")
        TagRow("JBarCode") = SourceRow("JBarCode")
        TagRow("JModel") = SourceRow("JModel")
        TagRow("JUnit") = SourceRow("JUnit")
        If TagRow.Table.Columns.Contains("JBrandName") And SourceRow.Table.Columns.Contains("JBrandName") Then
            TagRow("JBrandName") = SourceRow("JBrandName")
        End If
        If TagRow.Table.Columns.Contains("JUseAuxID") And SourceRow.Table.Columns.Contains("JUseAuxID") Then
            TagRow("JUseAuxID") = SourceRow("JUseAuxID")
        End If
        If TagRow.Table.Columns.Contains("JTransRate") And SourceRow.Table.Columns.Contains("JTransRate") Then
            TagRow("JTransRate") = SourceRow("JTransRate")
        End If
        If TagRow.Table.Columns.Contains("JMultiUnitID") And SourceRow.Table.Columns.Contains("JMultiUnitID") Then
            TagRow("JMultiUnitID") = SourceRow("JMultiUnitID")
        End If
        If TagRow.Table.Columns.Contains("JWeigh") And SourceRow.Table.Columns.Contains("JWeigh") Then
            TagRow("JWeigh") = SourceRow("JWeigh")

        End If
        If TagRow.Table.Columns.Contains("JGoodsAttribute") And SourceRow.Table.Columns.Contains("JGoodsAttribute") Then
            TagRow("JGoodsAttribute") = SourceRow("JGoodsAttribute")

        End If
    End Sub
    ''' <summary>
    ''' Unit variant: copies identity, unit, barcode, price, place, quantity and attribute columns.
    ''' The optional ones are copied only where both rows have them.
    ''' </summary>
    Public Sub PGoodsRowToRowByUnit(ByRef TagRow As DataRow, ByVal SourceRow As DataRow, ByVal iBillUse As Integer)
        If iBillUse = 0 Then
            TagRow("JGoodsID") = SourceRow("JID")
        ElseIf iBillUse = 1 Then
            TagRow("JGoodsID") = SourceRow("JGoodsID")
        End If
        TagRow("JGoodsCode") = SourceRow("JGoodsCode")
        TagRow("JGoodsName") = SourceRow("JGoodsName")
        TagRow("JModel") = SourceRow("JModel")
        TagRow("JUnit") = SourceRow("JUnit")
        If TagRow.Table.Columns.Contains("JMultiUnitID") And SourceRow.Table.Columns.Contains("JMultiUnitID") Then
            TagRow("JMultiUnitID") = SourceRow("JMultiUnitID")
        End If
        If TagRow.Table.Columns.Contains("JTransRate") And SourceRow.Table.Columns.Contains("JTransRate") Then
            TagRow("JTransRate") = SourceRow("JTransRate")
        End If
        If TagRow.Table.Columns.Contains("JBarCode") And SourceRow.Table.Columns.Contains("JBarCode") Then
            TagRow("JBarCode") = SourceRow("JBarCode")
        End If
        If TagRow.Table.Columns.Contains("JPointSalePrice") And SourceRow.Table.Columns.Contains("JPointSalePrice") Then
            TagRow("JPointSalePrice") = SourceRow("JPointSalePrice")
        End If
        If TagRow.Table.Columns.Contains("JPlace") And SourceRow.Table.Columns.Contains("JPlace") Then
            TagRow("JPlace") = SourceRow("JPlace")
        End If
        If TagRow.Table.Columns.Contains("JGridQty") And SourceRow.Table.Columns.Contains("JGridQty") Then
            TagRow("JGridQty") = SourceRow("JGridQty")
        End If

        If TagRow.Table.Columns.Contains("JGridPrice") And SourceRow.Table.Columns.Contains("JGridPrice") Then
            TagRow("JGridPrice") = SourceRow("JGridPrice")
        End If
        If TagRow.Table.Columns.Contains("JMainProductsMark") And SourceRow.Table.Columns.Contains("JMainProductsMark") Then
            TagRow("JMainProductsMark") = SourceRow("JMainProductsMark")
        End If

        If TagRow.Table.Columns.Contains("JGoodsAttribute") And SourceRow.Table.Columns.Contains("JGoodsAttribute") Then
            TagRow("JGoodsAttribute") = SourceRow("JGoodsAttribute")
        End If
        ' 采购入库增加用于多规格查询
        If SystemPara.iVerID = 60 Then
            ' Applies only when SystemPara.iVerID is 60 and all five columns exist. A nonzero
            ' JUseAuxID goes into both attribute IDs; otherwise the two class IDs are copied. For
            ' example, JUseAuxID 7 sets JAuxattID1 and JAuxattID2 to 7.
            If SourceRow.Table.Columns.Contains("JUseAuxID") And TagRow.Table.Columns.Contains("JAuxattID1") And TagRow.Table.Columns.Contains("JAuxattID2") _
                And SourceRow.Table.Columns.Contains("JAuxClassID1") And SourceRow.Table.Columns.Contains("JAuxClassID2") Then

                If SourceRow("JUseAuxID") <> 0 Then
                    TagRow("JAuxattID1") = SourceRow("JUseAuxID")
                    TagRow("JAuxattID2") = SourceRow("JUseAuxID")
                Else
                    TagRow("JAuxattID1") = SourceRow("JAuxClassID1")
                    TagRow("JAuxattID2") = SourceRow("JAuxClassID2")
                End If
            End If
            If TagRow.Table.Columns.Contains("JUseAuxID") And SourceRow.Table.Columns.Contains("JUseAuxID") Then
                TagRow("JUseAuxID") = SourceRow("JUseAuxID")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Attribute variant: besides the identity fields, it copies both attribute IDs and both names
    ''' unconditionally, so both rows must have those columns.
    ''' </summary>
    Public Sub PGoodsRowToRowByAtt(ByRef TagRow As DataRow, ByVal SourceRow As DataRow, ByVal iBillUse As Integer)
        If iBillUse = 0 Then
            TagRow("JGoodsID") = SourceRow("JID")
        ElseIf iBillUse = 1 Then
            TagRow("JGoodsID") = SourceRow("JGoodsID")
        End If
        TagRow("JGoodsCode") = SourceRow("JGoodsCode")
        TagRow("JGoodsName") = SourceRow("JGoodsName")
        TagRow("JModel") = SourceRow("JModel")
        TagRow("JUnit") = SourceRow("JUnit")

        TagRow("JAuxAttID1") = SourceRow("JAuxAttID1")
        TagRow("JAuxAttID2") = SourceRow("JAuxAttID2")
        TagRow("JAuxAttName1") = SourceRow("JAuxAttName1")
        TagRow("JAuxAttName2") = SourceRow("JAuxAttName2")

        If TagRow.Table.Columns.Contains("JPointSalePrice") And SourceRow.Table.Columns.Contains("JPointSalePrice") Then
            TagRow("JPointSalePrice") = SourceRow("JPointSalePrice")
        End If
        If TagRow.Table.Columns.Contains("JMultiunitID") And SourceRow.Table.Columns.Contains("JMultiunitID") Then
            TagRow("JMultiunitID") = SourceRow("JMultiunitID")
        End If
        If TagRow.Table.Columns.Contains("JMultiunitText") And SourceRow.Table.Columns.Contains("JMultiunitText") Then
            TagRow("JMultiunitText") = SourceRow("JMultiunitText")
        End If
        If TagRow.Table.Columns.Contains("JTransRate") And SourceRow.Table.Columns.Contains("JTransRate") Then
            TagRow("JTransRate") = SourceRow("JTransRate")
        End If
        If TagRow.Table.Columns.Contains("JRefCostPrice") And SourceRow.Table.Columns.Contains("JRefCostPrice") Then
            TagRow("JRefCostPrice") = SourceRow("JRefCostPrice")
        End If
        If TagRow.Table.Columns.Contains("JSaleRefCostAmt") And SourceRow.Table.Columns.Contains("JSaleRefCostAmt") Then
            ' The source's JSaleRefCostAmt fills both JSaleRefCostAmt and JRefCostAmt, so a target
            ' with the first column must also have the second.
            TagRow("JSaleRefCostAmt") = SourceRow("JSaleRefCostAmt")
            TagRow("JRefCostAmt") = SourceRow("JSaleRefCostAmt")
        End If
    End Sub
    ''' <summary>
    ''' Minimal copy for an attribute row: goods ID and both attribute IDs. The source's attribute
    ''' names land in JClassName1 and JClassName2 when those columns are present. PInsAttRow calls
    ''' it with iBillUse 1.
    ''' </summary>
    Public Sub PGoodsRowToRowByAttBill(ByRef TagRow As DataRow, ByVal SourceRow As DataRow, ByVal iBillUse As Integer)
        If iBillUse = 0 Then
            TagRow("JGoodsID") = SourceRow("JID")
        ElseIf iBillUse = 1 Then
            TagRow("JGoodsID") = SourceRow("JGoodsID")
        End If


        TagRow("JAuxAttID1") = SourceRow("JAuxAttID1")
        TagRow("JAuxAttID2") = SourceRow("JAuxAttID2")
        If TagRow.Table.Columns.Contains("JClassName1") And SourceRow.Table.Columns.Contains("JAuxAttName1") Then
            TagRow("JClassName1") = SourceRow("JAuxAttName1")
        End If
        If TagRow.Table.Columns.Contains("JClassName2") And SourceRow.Table.Columns.Contains("JAuxAttName2") Then
            TagRow("JClassName2") = SourceRow("JAuxAttName2")
        End If

    End Sub
    ''' <summary>
    ''' Fills a bill line from a goods row. Most target columns are copied whenever the target has
    ''' them, which assumes the source has them too; the rest need both rows to have them. A
    ''' dClientDisc above 0 overrides JDiscRate, and the default of 0 leaves it as it is.
    ''' </summary>
    Public Sub PGoodsRowToRowBarCode(ByRef TagRow As DataRow, ByVal SourceRow As DataRow, ByVal iBillUse As Integer, Optional ByVal dClientDisc As Decimal = 0)
        If iBillUse = 0 Then
            TagRow("JGoodsID") = SourceRow("JID")
        ElseIf iBillUse = 1 Then
            TagRow("JGoodsID") = SourceRow("JGoodsID")
        End If
        If TagRow.Table.Columns.Contains("JGoodsCode") Then
            TagRow("JGoodsCode") = SourceRow("JGoodsCode")
        End If
        If TagRow.Table.Columns.Contains("JGoodsName") Then
            TagRow("JGoodsName") = SourceRow("JGoodsName")
        End If
        Dim bIsContainsPlace As Integer

        ' The Integer flags act as Booleans in the If below: 1 copies the column and 0 does not.
        If Not TagRow.Table.Columns.Contains("JPlace") OrElse Not SourceRow.Table.Columns.Contains("JPlace") Then
            bIsContainsPlace = 0
        Else
            bIsContainsPlace = 1
        End If
        If bIsContainsPlace Then
            TagRow("JPlace") = SourceRow("JPlace")
        End If
        If TagRow.Table.Columns.Contains("JModel") Then
            TagRow("JModel") = SourceRow("JModel")
        End If
        Dim bIsContainsMemo As Integer
        If Not TagRow.Table.Columns.Contains("JMemo") OrElse Not SourceRow.Table.Columns.Contains("JMemo") Then
            bIsContainsMemo = 0
        Else
            bIsContainsMemo = 1
        End If
        If bIsContainsMemo Then
            TagRow("JMemo") = SourceRow("JMemo")
        End If
        If TagRow.Table.Columns.Contains("JUnit") Then
            TagRow("JUnit") = SourceRow("JUnit")
        End If
        If TagRow.Table.Columns.Contains("JBarCode") Then
            TagRow("JBarCode") = SourceRow("JBarCode")
        End If
        If TagRow.Table.Columns.Contains("JSale3Price") Then
            TagRow("JSale3Price") = SourceRow("JSale3Price")
        End If
        If TagRow.Table.Columns.Contains("JDiscRate") And dClientDisc > 0 Then
            TagRow("JDiscRate") = dClientDisc
        End If

        If TagRow.Table.Columns.Contains("JBrandName") And SourceRow.Table.Columns.Contains("JBrandName") Then
            TagRow("JBrandName") = SourceRow("JBrandName")
        End If
        If TagRow.Table.Columns.Contains("JPointSalePrice") And SourceRow.Table.Columns.Contains("JPointSalePrice") Then
            TagRow("JPointSalePrice") = SourceRow("JPointSalePrice")
        End If
        If TagRow.Table.Columns.Contains("JPointSaleAmt") Then
            ' Computed rather than copied: the source's JPointSalePrice times the target's current
            ' JGridQty, so JGridQty must already be set. A price of 12.5 and a quantity of 2 give
            ' 25. Whenever the target has JPointSaleAmt, the source must have JPointSalePrice.
            TagRow("JPointSaleAmt") = SourceRow("JPointSalePrice") * TagRow("JGridQty")
        End If
        If TagRow.Table.Columns.Contains("JStockQty") And SourceRow.Table.Columns.Contains("JStockQty") Then
            TagRow("JStockQty") = SourceRow("JStockQty")
        End If
        If TagRow.Table.Columns.Contains("JMultiUnitID") And SourceRow.Table.Columns.Contains("JMultiUnitID") Then
            TagRow("JMultiUnitID") = SourceRow("JMultiUnitID")
        End If
        If TagRow.Table.Columns.Contains("JMultiunitText") And SourceRow.Table.Columns.Contains("JMultiunitText") Then
            TagRow("JMultiunitText") = SourceRow("JMultiunitText")
        End If
        If TagRow.Table.Columns.Contains("JTransRate") And SourceRow.Table.Columns.Contains("JTransRate") Then
            TagRow("JTransRate") = SourceRow("JTransRate")
        End If
        If TagRow.Table.Columns.Contains("JColorName") And SourceRow.Table.Columns.Contains("JColorName") Then
            TagRow("JColorName") = SourceRow("JColorName")
        End If

        If TagRow.Table.Columns.Contains("JSale4Price") And SourceRow.Table.Columns.Contains("JSale4Price") Then
            TagRow("JSale4Price") = SourceRow("JSale4Price")
        End If
        If TagRow.Table.Columns.Contains("JSale5Price") And SourceRow.Table.Columns.Contains("JSale5Price") Then
            TagRow("JSale5Price") = SourceRow("JSale5Price")
        End If
        If TagRow.Table.Columns.Contains("JSale6Price") And SourceRow.Table.Columns.Contains("JSale6Price") Then
            TagRow("JSale6Price") = SourceRow("JSale6Price")
        End If
        If TagRow.Table.Columns.Contains("JSale7Price") And SourceRow.Table.Columns.Contains("JSale7Price") Then
            TagRow("JSale7Price") = SourceRow("JSale7Price")
        End If
        If TagRow.Table.Columns.Contains("JRefCostPrice") And SourceRow.Table.Columns.Contains("JRefCostPrice") Then
            TagRow("JRefCostPrice") = SourceRow("JRefCostPrice")
        End If
        ' 增加批发成本价带入
        If TagRow.Table.Columns.Contains("JWholesaleprice") And SourceRow.Table.Columns.Contains("JWholesaleprice") Then
            TagRow("JWholesaleprice") = SourceRow("JWholesaleprice")
        End If
        ' Rows of the table named VSecondPromoleGrid get a JQty of 2.
        If TagRow.Table.TableName = "VSecondPromoleGrid" Then
            If TagRow.Table.Columns.Contains("JQty") Then
                TagRow("JQty") = 2
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes oValue(i) into column oColName(i) of every row not marked Deleted. The arrays are
    ''' paired by index, so oValue must be at least as long as oColName. Writing to a Deleted row
    ''' throws, hence the skip.
    ''' </summary>
    Public Sub PSetDSValue(ByRef oTable As DataTable, ByVal oColName() As String, ByVal oValue() As Object)
        Dim oRow As DataRow
        Dim i As Integer
        For Each oRow In oTable.Rows
            If Not oRow.RowState = DataRowState.Deleted Then
                For i = 0 To oColName.Length - 1
                    oRow(oColName(i)) = oValue(i)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces every DBNull in the non-deleted rows with the same oNewValue, whatever the column.
    ''' The value must convert to each affected column's type, or the assignment throws.
    ''' </summary>
    Public Sub PSetDSValueByNull(ByRef oTable As DataTable, ByVal oNewValue As Object)
        Dim oRow As DataRow
        Dim oColumn As DataColumn
        For Each oRow In oTable.Rows
            If Not oRow.RowState = DataRowState.Deleted Then
                For Each oColumn In oTable.Columns
                    If IsDBNull(oRow(oColumn)) Then
                        oRow(oColumn) = oNewValue
                    End If
                Next
            End If

        Next

    End Sub
    ''' <summary>
    ''' Sums sCol over the rows the view exposes, so its filter applies, and skips Deleted rows and
    ''' DBNull values. The Decimal total grows through late-bound addition, so the column must hold
    ''' numbers.
    ''' </summary>
    Public Function PSum(ByVal myDataview As DataView, ByVal sCol As String) As Decimal
        Dim myRow As DataRow
        Dim i As Integer
        PSum = 0
        For i = 0 To myDataview.Count - 1
            myRow = myDataview.Item(i).Row
            If myRow.RowState <> DataRowState.Deleted Then
                If Not myRow.Item(sCol) Is DBNull.Value Then
                    PSum = PSum + myRow.Item(sCol)
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Sums sCol over the rows of the first table that match the filter sSeleCon. Nothing, a
    ''' DataSet with no tables, or no matches all give 0.
    ''' </summary>
    Public Function PSumByCondition(ByVal myDS As DataSet, ByVal sSeleCon As String, ByVal sCol As String) As Decimal
        Dim myRow As DataRow
        Dim myRowArray() As DataRow
        PSumByCondition = 0
        Dim i As Integer
        If myDS Is Nothing Then

        Else
            If myDS.Tables.Count > 0 Then
                myRowArray = myDS.Tables(0).Select(sSeleCon)
                If myRowArray.Length > 0 Then
                    For i = 0 To myRowArray.Length - 1
                        myRow = myRowArray(i)
                        If Not myRow.RowState = DataRowState.Deleted Then
                            If Not myRow.Item(sCol) Is DBNull.Value Then
                                PSumByCondition = PSumByCondition + myRow.Item(sCol)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Serialises AnyObject with BinaryFormatter, then deflates the bytes into memory at the best
    ''' compression level. DeCompressObject reverses it, but only objects made of the types
    ''' DataSetBinder admits can be read back that way.
    ''' </summary>
    Public Function CompressObject(ByVal AnyObject As ISerializable) As Byte()
        Dim stream As New MemoryStream()
        Dim myCeflater As New ICSharpCode.SharpZipLib.Zip.Compression.Deflater(ICSharpCode.SharpZipLib.Zip.Compression.Deflater.BEST_COMPRESSION)
        Dim myStream As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.DeflaterOutputStream(stream, myCeflater)
        Dim byData As Byte()
        Try
            byData = SerializeObject(AnyObject)
            myStream.Write(byData, 0, byData.Length)

            '' This step is very important, it lets you put one more
            '' zero byte at the end of the InflaterInputStream, which
            '' is neccessary if you want to decompress the stream later.
            myStream.Finish()

            myStream.Flush()
            ' The stream is rewound, but the caller receives the buffer, not the stream.
            stream.Seek(0, SeekOrigin.Begin)

            ' GetBuffer hands back the MemoryStream's internal array, which can be longer than the
            ' data written, so unused trailing bytes come with the result. The Return value is
            ' taken before Finally closes the streams, so the closing does not affect it.
            Return stream.GetBuffer
        Catch ex As Exception
            Throw ex
        Finally
            myStream.Close()
            stream.Close()
        End Try
    End Function
    ''' <summary>
    ''' Works like CompressObject, but for a raw byte array. The bytes are first wrapped by
    ''' BinaryFormatter rather than deflated directly, so reading them back means inflating and then
    ''' deserialising.
    ''' </summary>
    Public Function PCompressBytes(ByVal AnyBytes As Byte()) As Byte()
        Dim stream As New MemoryStream()
        Dim myCeflater As New ICSharpCode.SharpZipLib.Zip.Compression.Deflater(ICSharpCode.SharpZipLib.Zip.Compression.Deflater.BEST_COMPRESSION)
        Dim myStream As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.DeflaterOutputStream(stream, myCeflater)

        Dim byData As Byte()
        Try
            byData = PSerializeBytes(AnyBytes)
            myStream.Write(byData, 0, byData.Length)
            '' This step is very important, it lets you put one more
            '' zero byte at the end of the InflaterInputStream, which
            '' is neccessary if you want to decompress the stream later.
            myStream.Finish()

            myStream.Flush()
            stream.Seek(0, SeekOrigin.Begin)

            Return stream.GetBuffer

        Catch ex As Exception
            Throw ex
        Finally
            myStream.Close()
            stream.Close()
        End Try
    End Function

    ''' <summary>
    ''' Serialises with BinaryFormatter. ToArray copies exactly the bytes written, without the slack
    ''' GetBuffer would include.
    ''' </summary>
    Public Function SerializeObject(ByVal AnyObject As ISerializable) As Byte()
        Dim sbin As New BinaryFormatter()
        Dim stream As New MemoryStream

        Try
            sbin.Serialize(stream, AnyObject)

            Return stream.ToArray

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Produces the BinaryFormatter form of a byte array, which PCompressBytes then deflates.
    ''' </summary>
    Public Function PSerializeBytes(ByVal AnyBytes As Byte()) As Byte()
        Dim sbin As New BinaryFormatter()
        Dim stream As New MemoryStream

        Try
            sbin.Serialize(stream, AnyBytes)

            Return stream.ToArray

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Inflates OpenStream and deserialises the object it holds, the reverse of
    ''' CompressObjectToStream. The stream is rewound first, so it must be seekable and the data
    ''' must start at position 0. The inflater has not read anything yet, so the seek takes effect.
    ''' </summary>
    Public Function DeCompressStreamToObject(ByVal OpenStream As System.IO.Stream) As Object
        Dim myStream As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(OpenStream)
        Try
            myStream.Flush()
            OpenStream.Seek(0, SeekOrigin.Begin)

            Dim bin1 As New BinaryFormatter()
            ' DataSetBinder limits which types the formatter may create; any other type in the
            ' data makes Deserialize throw a SerializationException.
            bin1.Binder = New DataSetBinder
            Dim AnyObject As Object
            AnyObject = bin1.Deserialize(myStream)

            Return AnyObject
        Catch ex As Exception
            Throw ex
        Finally
            myStream.Close()
        End Try
    End Function
    ''' <summary>
    ''' Reverse of SerializeObject. No binder is set, so unlike the decompressing methods it is not
    ''' limited to DataSetBinder's types.
    ''' </summary>
    Public Function DeserializeObject(ByVal bytes As Byte()) As Object


        Dim sbin As New BinaryFormatter()
        Dim stream As MemoryStream = New MemoryStream(bytes)

        Try
            Return sbin.Deserialize(stream)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Reverse of CompressObject: wraps the bytes in a stream, inflates it and deserialises the
    ''' result, with DataSetBinder choosing the types.
    ''' </summary>
    Public Function DeCompressObject(ByVal Data As Byte()) As Object
        Dim stream As New MemoryStream(Data)
        Dim myStream As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(stream)
        Try
            myStream.Flush()
            stream.Seek(0, SeekOrigin.Begin)

            Dim bin1 As New BinaryFormatter()
            bin1.Binder = New DataSetBinder
            Dim AnyObject As Object
            AnyObject = bin1.Deserialize(myStream)

            Return AnyObject
        Catch ex As Exception
            Throw ex
        Finally
            myStream.Close()
            stream.Close()

        End Try
    End Function
    ''' <summary>
    ''' Writes the deflated serialisation into a stream the caller owns. The stream comes back
    ''' positioned after the data. The caller must rewind it before reading, except when passing it
    ''' to DeCompressStreamToObject, which rewinds it itself.
    ''' </summary>
    Public Function CompressObjectToStream(ByVal OpenStream As System.IO.Stream, ByVal AnyObject As ISerializable) As System.IO.Stream
        Dim myCeflater As New ICSharpCode.SharpZipLib.Zip.Compression.Deflater(ICSharpCode.SharpZipLib.Zip.Compression.Deflater.BEST_COMPRESSION)
        Dim myStream As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.DeflaterOutputStream(OpenStream, myCeflater)
        ' Without this, closing the deflater in Finally would close OpenStream too, and the caller
        ' would get back a closed stream.
        myStream.IsStreamOwner = False
        Try
            Dim byData As Byte() = SerializeObject(AnyObject)
            myStream.Write(byData, 0, byData.Length)

            '' This step is very important, it lets you put one more
            '' zero byte at the end of the InflaterInputStream, which
            '' is neccessary if you want to decompress the stream later.
            myStream.Finish()
            myStream.Flush()

            Return OpenStream
        Catch ex As Exception
            Throw ex
        Finally
            myStream.Close()
        End Try
    End Function
    ''' <summary>
    ''' Compresses sSourceFile into sTagetFile as BZip2 data, not as a zip archive;
    ''' PUnBZip2SharpZipFile reads it back. The True argument lets the library close both file
    ''' streams. On failure the partial target is deleted and the exception rethrown.
    ''' </summary>
    Public Sub PZipFileToTagetPathBySharpZip(ByVal sTagetFile As String, ByVal sSourceFile As String)

        Dim oZipEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Try
            ICSharpCode.SharpZipLib.BZip2.BZip2.Compress(System.IO.File.OpenRead(sSourceFile), System.IO.File.Create(sTagetFile), True, 4096)

        Catch ex As Exception
            System.IO.File.Delete(sTagetFile)
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Extracts a zip stream, writing every entry to the one file sFilePath\sFileName; entry names
    ''' are not used. File.Create truncates the file for each entry, so with several entries it ends
    ''' up holding the last one. The zip stream is closed at the end, even on failure.
    ''' </summary>
    Public Sub PUnZipSharpZipFile(ByVal sFilePath As String, ByVal oSteam As Stream, ByVal sFileName As String)
        Dim Ent As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim zinstr As New ICSharpCode.SharpZipLib.Zip.ZipInputStream(oSteam)
        Try
        Ent = zinstr.GetNextEntry
        While Not IsNothing(Ent)

            Dim dwSize As Integer = 4096
            ' The VB upper bound of 4096 makes a 4097-byte buffer, and Read is given its full
            ' Length.
            Dim dwData(dwSize) As Byte   '这里是保存每次Read的字节
            Dim fout As System.IO.FileStream = System.IO.File.Create(sFilePath & "\" & sFileName)
            Try
            While True
                ' Read returns 0 at the end of the current entry, which ends this copy loop;
                ' GetNextEntry then moves to the next entry.
                dwSize = zinstr.Read(dwData, 0, dwData.Length)
                If dwSize > 0 Then
                    fout.Write(dwData, 0, dwSize)
                Else
                    Exit While
                End If
            End While
            Finally
            fout.Close()
            End Try
            Ent = zinstr.GetNextEntry

        End While
        Finally
        zinstr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Decompresses BZip2 data from oSteam into sFilePath\sFileName, the reverse of
    ''' PZipFileToTagetPathBySharpZip. The True argument lets the library close both streams.
    ''' </summary>
    Public Sub PUnBZip2SharpZipFile(ByVal sFilePath As String, ByVal oSteam As Stream, ByVal sFileName As String)
        ICSharpCode.SharpZipLib.BZip2.BZip2.Decompress(oSteam, System.IO.File.Create(sFilePath & "\" & sFileName), True)
    End Sub
    ''' <summary>
    ''' Rewrites a text file in place, line by line. A CR LF pair ends a line, a pair of bytes both
    ''' above 0x7F is read as one double-byte character, and any other byte as one character. The
    ''' file is read fully and closed before it is reopened for writing, since both use the same
    ''' path.
    ''' </summary>
    Private Sub PChangFileTxt(ByVal sFilePath As String)
        Dim filestream As FileStream
        Dim sChinese As String = Nothing
        Dim bytlen As Integer
        Dim iChar As Int32
        Dim bytstream() As Byte
        Dim i As Integer
        Dim binreader As BinaryReader
        filestream = New FileStream(sFilePath, FileMode.Open, FileAccess.Read)
        bytlen = filestream.Length
        binreader = New BinaryReader(filestream)
        bytstream = binreader.ReadBytes(bytlen)
        binreader.Close()
        filestream.Close()

        Dim strwrite As StreamWriter
        Dim filesave As FileStream
        filesave = New FileStream(sFilePath, FileMode.OpenOrCreate, FileAccess.Write)
        strwrite = New StreamWriter(filesave)
        Dim Str As String
        i = 0
        While i < bytlen
            Str = ""
            While i < bytlen

                ' The last byte is handled on its own because the tests below read bytstream(i +
                ' 1), which would be past the end of the array.
                If i = bytlen - 1 Then
                    Str = Str & Chr(bytstream(i))
                    i = i + 1
                    Exit While
                End If

                If bytstream(i) = &HD And bytstream(i + 1) = &HA Then
                    i = i + 2
                    Exit While
                End If

                If bytstream(i) > &H7F And bytstream(i + 1) > &H7F Then
                    ' The two bytes form a 16-bit code minus 65536: 0xB0 then 0xA1 give 45217 -
                    ' 65536 = -20319, which Chr then receives.
                    iChar = bytstream(i) * 256 + bytstream(i + 1) - &H10000
                    Str = Str & Chr(iChar)
                    i = i + 2
                Else
                    Str = Str & Chr(bytstream(i))
                    i = i + 1
                End If
            End While
            ' Lines are written with the StreamWriter's default encoding, not in the original byte
            ' form.
            strwrite.WriteLine(Str)
        End While
        strwrite.Close()
        filesave.Close()
    End Sub
    ''' <summary>
    ''' Checks that txtControl holds a non-negative whole number; 0 passes at once. A negative
    ''' value, or text Convert.ToInt32 rejects, restores sOldValue, shows message 60124 through
    ''' MsgShow and returns the focus to the box.
    ''' </summary>
    Public Sub PAskForInt(ByVal txtControl As TextBox, ByVal sOldValue As String)
        Dim oMsgShow As New MsgShow
        Try
            If Convert.ToInt32(txtControl.Text) = 0 Then
            Else
                ' Trim returns text, and the comparison with 0 is made late-bound on its numeric
                ' value.
                If Trim(txtControl.Text) < 0 Then
                    txtControl.Text = sOldValue
                    oMsgShow.PMsgIDFromXml(60124)
                    txtControl.Focus()
                End If
            End If
        Catch ex As Exception
            oMsgShow.PMsgIDFromXml(60124)
            txtControl.Text = sOldValue
            txtControl.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Validates txtControl as a number and, when sNumberFormat is given, rewrites the text in that
    ''' format. Under a culture using comma grouping and a point, 1234.5 with "##,##0.00" becomes
    ''' "1,234.50". Invalid text shows a message, sets the box to "0", focuses it and returns False.
    ''' </summary>
    Public Function PAskForNumber(ByRef txtControl As TextBox, ByVal sNumberFormat As String) As Boolean
        Try
            If IsNumeric(Trim(txtControl.Text)) Then
                If sNumberFormat <> "" Then
                    txtControl.Text = Format(CDec(Trim(txtControl.Text)), sNumberFormat)
                End If

                Return True
            Else
                MessageBox.Show("请输入一个有效的数字！")
                txtControl.Text = "0"
                txtControl.Focus()
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("请输入一个有效的数字！")
            txtControl.Text = "0"
            txtControl.Focus()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Event handler that formats the box to two decimals. It then resets the box to "0.00" with a
    ''' message when the value is outside 0 to 100. Invalid text has already been set to "0" by
    ''' PAskForNumber, which passes the range check.
    ''' </summary>
    Public Sub PThisAskForNumber(ByVal sender As Object, ByVal e As EventArgs)
        PAskForNumber(sender, "##,##0.00")
        If CDec(Trim(sender.text)) < 0 Or CDec(Trim(sender.text)) > 100 Then
            sender.text = "0.00"
            MessageBox.Show("请输入一个有效的数字！")
        End If
    End Sub
    ''' <summary>
    ''' Works as PThisAskForNumber does, with the range 0 to 1.
    ''' </summary>
    Public Sub PThisAskForNumber2(ByVal sender As Object, ByVal e As EventArgs)
        PAskForNumber(sender, "##,##0.00")
        If CDec(Trim(sender.text)) < 0 Or CDec(Trim(sender.text)) > 1 Then
            sender.text = "0.00"
            MessageBox.Show("请输入一个有效的数字！")
        End If
    End Sub
    ''' <summary>
    ''' Works as PThisAskForNumber does, but allows any value from 0 up.
    ''' </summary>
    Public Sub PThisAskForNumber3(ByVal sender As Object, ByVal e As EventArgs)
        PAskForNumber(sender, "##,##0.00")
        If CDec(Trim(sender.text)) < 0 Then
            sender.text = "0.00"
            MessageBox.Show("请输入一个有效的数字！")
        End If
    End Sub
    ''' <summary>
    ''' When sValue converts to a date, it is rewritten as date text in sFormat and True is
    ''' returned; otherwise sValue is left alone and False is returned. A DataRow item passed here
    ''' is a property, so VB copies the formatted text back into that column.
    ''' </summary>
    Public Function PConvertDateType(ByRef sValue As Object, ByVal sFormat As String) As Boolean
        PConvertDateType = True
        Try
            Convert.ToDateTime(sValue)
            sValue = Format(CDate(sValue), sFormat)
        Catch ex As Exception
            PConvertDateType = False
        End Try

    End Function
    ''' <summary>
    ''' Applies only for SystemPara.iVerID values 50 to 59, since Int(53 / 10) is 5, for example.
    ''' When the source has an expiry date and the target a JQualityPeriod, the production date is
    ''' the expiry date minus JQualityPeriod days, written as "yyyy-MM-dd" text. An expiry that is
    ''' not a date clears both dates. The batch code is copied when both rows have it.
    ''' </summary>
    Public Sub PProductiveDatenValueByBatchCode(ByRef oTagRow As DataRow, ByVal oResorceRow As DataRow)
        If Int(SystemPara.iVerID / 10) = 5 Then
            Dim dTempDate As Date
            If oResorceRow.Table.Columns.Contains("JExpirationDaten") And oTagRow.Table.Columns.Contains("JQualityPeriod") Then

                ' The call rewrites the source row's JExpirationDaten as formatted text before it
                ' is read back into dTempDate.
                If PConvertDateType(oResorceRow("JExpirationDaten"), "yyyy-MM-dd") Then
                    dTempDate = oResorceRow("JExpirationDaten")
                    oTagRow("JProductiveDaten") = Format(dTempDate.AddDays(-(oTagRow("JQualityPeriod"))), "yyyy-MM-dd")
                    oTagRow("JExpirationDaten") = oResorceRow("JExpirationDaten")
                Else
                    oTagRow("JProductiveDaten") = ""
                    oTagRow("JExpirationDaten") = ""
                End If
            End If
            If oResorceRow.Table.Columns.Contains("JBatchCode") And oTagRow.Table.Columns.Contains("JBatchCode") Then
                oTagRow("JBatchCode") = oResorceRow("JBatchCode")
            End If


        End If
    End Sub
    ''' <summary>
    ''' Keeps a per-attribute quantity table in step with a bill line; only lines with an attribute
    ''' ID above 0 count. If oAttDT has a row with the same goods and both attribute IDs, the signed
    ''' quantity is added to it. Otherwise a new row is created, cleared and filled. For example, an
    ''' existing JAuxQty of 5 with dQty 2 and bNagative True becomes 3.
    ''' </summary>
    Public Sub PInsAttRow(ByVal oSourceRow As DataRow, ByVal dQty As Decimal, ByVal bNagative As Boolean, _
                               ByRef oAttDT As DataTable)
        Dim oRow As DataRow
        Dim oAttRows() As DataRow
        If oSourceRow("JAuxAttID1") > 0 Or oSourceRow("JAuxAttID2") > 0 Then
            oAttRows = oAttDT.Select("JGoodsID =" & CStr(oSourceRow("JGoodsID")) & " and JAuxAttID1 =" _
                                  & CStr(oSourceRow("JAuxAttID1")) & " and JAuxAttID2 =" & CStr(oSourceRow("JAuxAttID2")))
            If oAttRows.Length > 0 Then

                If bNagative Then
                    dQty = -dQty
                End If
                oAttRows(0)("JAuxQty") = oAttRows(0)("JAuxQty") + dQty
            Else
                ' PInsertRows adds the row to the first table of oAttDT's DataSet, so oAttDT must
                ' be that table.
                oRow = Me.PInsertRows(oAttDT.DataSet)
                Me.PClearRows(oRow, 0)
                Me.PGoodsRowToRowByAttBill(oRow, oSourceRow, 1)
                If bNagative Then
                    dQty = -dQty
                End If
                oRow("JAuxQty") = dQty
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies JQualityPeriod and JAuthorisationCode only when the iVerID argument is exactly 5 and
    ''' both rows have the column.
    ''' </summary>
    Public Sub PRowValueToBatchCode(ByVal iVerID As Integer, ByRef oTagRow As DataRow, ByVal oResorceRow As DataRow)
        If iVerID = 5 Then
            If oTagRow.Table.Columns.Contains("JQualityPeriod") And oResorceRow.Table.Columns.Contains("JQualityPeriod") Then
                oTagRow("JQualityPeriod") = oResorceRow("JQualityPeriod")
            End If
            If oTagRow.Table.Columns.Contains("JAuthorisationCode") And oResorceRow.Table.Columns.Contains("JAuthorisationCode") Then
                oTagRow("JAuthorisationCode") = oResorceRow("JAuthorisationCode")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the reference cost price and the point sale price when both rows have the column.
    ''' </summary>
    Public Sub PRowValueToCostPointPrice(ByRef oTagRow As DataRow, ByVal oResorceRow As DataRow)
        If oTagRow.Table.Columns.Contains("JRefCostPrice") And oResorceRow.Table.Columns.Contains("JRefCostPrice") Then
            oTagRow("JRefCostPrice") = oResorceRow("JRefCostPrice")
        End If
        If oTagRow.Table.Columns.Contains("JPointSalePrice") And oResorceRow.Table.Columns.Contains("JPointSalePrice") Then
            oTagRow("JPointSalePrice") = oResorceRow("JPointSalePrice")
        End If

    End Sub
    ''' <summary>
    ''' Evaluates an aggregate such as "Sum(JAmt)" over the whole table. Compute gives DBNull when
    ''' no rows take part, and that becomes 0.
    ''' </summary>
    Public Function PGetGridSum(ByVal myDT As DataTable, ByVal sExpresstion As String) As Decimal
        Dim oSum As Object
        oSum = myDT.Compute(sExpresstion, "")
        If IsDBNull(oSum) Then
            oSum = 0
        End If
        Return CDec(oSum)
    End Function
    ''' <summary>
    ''' Same as above, limited to the rows matching the filter sConStr.
    ''' </summary>
    Public Function PGetGridSum(ByVal myDT As DataTable, ByVal sExpresstion As String, ByVal sConStr As String) As Decimal
        Dim oSum As Object
        oSum = myDT.Compute(sExpresstion, sConStr)
        If IsDBNull(oSum) Then
            oSum = 0
        End If
        Return CDec(oSum)
    End Function
    ''' <summary>
    ''' Adds or subtracts one field of every element of oArray, skipping DBNull and Nothing. Any
    ''' sSign other than "+" or "-" leaves the total at 0. For example, 3, DBNull and 4 with "-"
    ''' give -7.
    ''' </summary>
    Public Function PGetGridSumForArray(ByVal oArray As Array, ByVal sColName As String, Optional ByVal sSign As String = "+") As Decimal
        Dim i As Integer
        PGetGridSumForArray = 0

        For i = 0 To oArray.Length - 1
            If IsDBNull(oArray(i)(sColName)) _
            OrElse oArray(i)(sColName) Is Nothing Then GoTo Next1
            Select Case sSign
                Case "+"
                    PGetGridSumForArray = PGetGridSumForArray + CDec(oArray(i)(sColName))
                Case "-"
                    PGetGridSumForArray = PGetGridSumForArray - CDec(oArray(i)(sColName))
            End Select
Next1:
        Next

    End Function
    ''' <summary>
    ''' "W" gives today's day of the week as a digit, with 0 for Sunday. "M" gives the day of the
    ''' month as one character: 1 to 9 as digits, 10 as "0", and later days as the letters listed.
    ''' Any other type returns Nothing.
    ''' </summary>
    Public Shared Function PGetTodayStr(ByVal sReturnType As String) As String
        Dim iToday As Integer
        Dim sReturn As String
        Dim iWeek As Integer
        sReturn = Nothing
        iToday = Now.Day
        iWeek = Now.DayOfWeek
        Select Case sReturnType
            Case "W"
                sReturn = iWeek
            Case "M"
                Select Case iToday
                    Case 1
                        sReturn = "1"
                    Case 2
                        sReturn = "2"
                    Case 3
                        sReturn = "3"
                    Case 4
                        sReturn = "4"
                    Case 5
                        sReturn = "5"
                    Case 6
                        sReturn = "6"
                    Case 7
                        sReturn = "7"
                    Case 8
                        sReturn = "8"
                    Case 9
                        sReturn = "9"
                    Case 10
                        sReturn = "0"
                    Case 11
                        sReturn = "A"
                    Case 12
                        sReturn = "B"
                    Case 13
                        sReturn = "C"
                    Case 14
                        sReturn = "D"
                    Case 15
                        sReturn = "E"
                    Case 16
                        sReturn = "F"
                    Case 17
                        sReturn = "G"
                    Case 18
                        sReturn = "H"
                    Case 19
                        sReturn = "I"
                    Case 20
                        sReturn = "J"
                    Case 21
                        sReturn = "K"
                    Case 22
                        sReturn = "L"
                    Case 23
                        sReturn = "N"
                    Case 24
                        sReturn = "M"
                    Case 25
                        sReturn = "O"
                    Case 26
                        sReturn = "P"
                    Case 27
                        sReturn = "Q"
                    Case 28
                        sReturn = "R"
                    Case 29
                        sReturn = "S"
                    Case 30
                        sReturn = "T"
                    Case 31
                        sReturn = "U"

                End Select
        End Select
        Return sReturn
    End Function
    ''' <summary>
    ''' Spells a quantity given in base units as text in several units, largest first. oMultiRows
    ''' lists the units with JTransRate, the number of base units per unit, and JUnit; index 0 is
    ''' the base unit. Each larger unit takes as many whole units as fit and passes on the rest.
    ''' With pcs at 1 and box at 12, 27 gives "2box3pcs", -27 gives "-2box3pcs", and 0 gives "".
    ''' </summary>
    Public Function PReurnMultiQty(ByVal dCurQty As Decimal, ByVal oMultiRows() As DataRow, _
                                   ByVal sQtyDecBit As String) As String
        Dim oMultiRow As DataRow
        Dim dThisQty As Decimal
        Dim dBitQty As Decimal
        Dim iIndex As Integer
        Dim iInstanceID As Integer
        Dim sUnitText As String
        Dim sReturnText As String = ""
        Dim bNagative As Boolean = False
        Dim iMultiRowsLen As Integer
        If dCurQty < 0 Then
            bNagative = True
        End If
        iMultiRowsLen = oMultiRows.Length
        dCurQty = Math.Abs(dCurQty)

        If dCurQty = 0 Then
            Return ""
        End If
        If iMultiRowsLen > 0 Then
            ' A list in the opposite order, recognised by a first rate below 1 and a last JID of
            ' 0, is reversed first. Array.Reverse works on the caller's array itself, so the
            ' caller sees the new order.
            If oMultiRows(0)("JTransRate") < 1 And oMultiRows(iMultiRowsLen - 1)("JID") = 0 Then
                Array.Reverse(oMultiRows)

            End If
        End If


        For iIndex = iMultiRowsLen - 1 To 0 Step -1
            dThisQty = oMultiRows(iIndex)("JTransRate")
            sUnitText = oMultiRows(iIndex)("JUnit")
            iInstanceID = oMultiRows(iIndex)("JID")
            'dThisQty=1则返回的数量只有基本单位的小计
            If dThisQty > 0 Then
                '如果是基本单位，则如何处理数量小数？choose 1进行处理的
                If iIndex = 0 Then
                    ' At the base unit, a rate other than 1 divides the remainder and rounds it to
                    ' a whole count.
                    If dThisQty <> 1 Then
                        dCurQty = Math.Round(dCurQty / dThisQty)
                    End If
                    sReturnText = sReturnText & Val(dCurQty) & sUnitText
                    Exit For
                Else
                    ' Floor keeps whole units only: 27 / 12 gives 2, and 27 - 24 = 3 is passed
                    ' down to the next unit.
                    dBitQty = Math.Floor(dCurQty / dThisQty)
                    If dBitQty > 0 Then
                        sReturnText = sReturnText & dBitQty & sUnitText
                    End If
                    dCurQty = dCurQty - (dBitQty * dThisQty)
                    ' When nothing is left, no smaller unit is written, so the text is returned at
                    ' once with its sign.
                    If dCurQty = 0 Then
                        If sReturnText Is Nothing Then

                        Else
                            If sReturnText.Length > 0 Then
                                If bNagative Then
                                    sReturnText = "-" & sReturnText
                                End If
                            End If
                        End If
                        Return sReturnText
                    End If
                End If
            End If
        Next
        If sReturnText Is Nothing Then

        Else
            If sReturnText.Length > 0 Then
                If bNagative Then
                    sReturnText = "-" & sReturnText
                End If
            End If
        End If
        Return sReturnText
    End Function
    ''' <summary>
    ''' Performs the same conversion and also returns the result through dMulQty, as a decimal built
    ''' by PChangeToDecimal with the units' counts as its digits: "2box3pcs" gives 2.3. dMulQty is
    ''' left untouched when the text is empty.
    ''' </summary>
    Public Function PReurnMultiQty(ByVal dCurQty As Decimal, ByVal oMultiRows() As DataRow, _
                                   ByVal sQtyDecBit As String, ByRef dMulQty As Decimal) As String
        Dim oMultiRow As DataRow
        Dim dThisQty As Decimal
        Dim dBitQty As Decimal
        Dim iIndex As Integer
        Dim iInstanceID As Integer
        Dim sUnitText As String
        Dim sReturnText As String = ""
        Dim bNagative As Boolean = False
        Dim iMultiRowsLen As Integer
        If dCurQty < 0 Then
            bNagative = True
        End If
        iMultiRowsLen = oMultiRows.Length
        dCurQty = Math.Abs(dCurQty)

        If dCurQty = 0 Then
            Return ""
        End If
        If iMultiRowsLen > 0 Then
            If oMultiRows(0)("JTransRate") < 1 And oMultiRows(iMultiRowsLen - 1)("JID") = 0 Then
                Array.Reverse(oMultiRows)

            End If
        End If


        For iIndex = iMultiRowsLen - 1 To 0 Step -1
            dThisQty = oMultiRows(iIndex)("JTransRate")
            sUnitText = oMultiRows(iIndex)("JUnit")
            iInstanceID = oMultiRows(iIndex)("JID")
            'dThisQty=1则返回的数量只有基本单位的小计
            If dThisQty > 0 Then
                '如果是基本单位，则如何处理数量小数？choose 1进行处理的
                If iIndex = 0 Then
                    If dThisQty <> 1 Then
                        dCurQty = Math.Round(dCurQty / dThisQty)
                    End If
                    sReturnText = sReturnText & Val(dCurQty) & sUnitText
                    Exit For
                Else
                    dBitQty = Math.Floor(dCurQty / dThisQty)
                    If dBitQty > 0 Then
                        sReturnText = sReturnText & dBitQty & sUnitText
                    End If
                    dCurQty = dCurQty - (dBitQty * dThisQty)
                    If dCurQty = 0 Then
                        Exit For
                    End If
                End If
            End If
        Next

        If sReturnText Is Nothing Then

        Else
            If sReturnText.Length > 0 Then
                If bNagative Then
                    sReturnText = "-" & sReturnText
                End If
                dMulQty = PChangeToDecimal(sReturnText)
            End If
        End If
        Return sReturnText
    End Function
    ''' <summary>
    ''' Turns text such as "2box3pcs" into a decimal. Digits and "-" are kept, the first non-digit
    ''' becomes the decimal point and later non-digits are dropped, so the example gives "2.3" and
    ''' then 2.3. A trailing point is removed, so "3pcs" gives 3. Text that is still not numeric
    ''' gives 0.
    ''' </summary>
    Public Function PChangeToDecimal(ByVal sStr As String) As Decimal
        Dim i As Integer
        Dim byChar As Integer
        Dim sChar As String
        Dim sTempStr As String = ""
        PChangeToDecimal = 0
        For i = 1 To sStr.Length
            sChar = Mid(sStr, i, 1)
            byChar = Asc(sChar)
            If byChar = 45 Then
            ElseIf byChar < 48 Or byChar > 57 Then
                If sTempStr.Contains(".") Then
                    sChar = ""
                Else
                    sChar = "."
                End If

            End If
            sTempStr = sTempStr & sChar
        Next
        If sTempStr.Length > 0 Then
            If Right(sTempStr, 1) = "." Then
                sTempStr = Left(sTempStr, Len(sTempStr) - 1)
            End If
        End If
        If IsNumeric(sTempStr) Then PChangeToDecimal = CDec(sTempStr)
    End Function
    ''' <summary>
    ''' Fills the DBNull cells of the first table, except in JID: Int32 with 0, String with "" and
    ''' DateTime with the current time. Other types keep their nulls. Each row's state is put back
    ''' afterwards so the fill is not reported as an edit.
    ''' </summary>
    Public Shared Sub PClearDBnullValue(ByVal oDS As DataSet)
        Dim oColumn As DataColumn
        Dim iRowState As DataRowState
        Dim sColTypeName As String
        Dim oRow As DataRow
        Dim i As Integer

        For Each oColumn In oDS.Tables(0).Columns
            If oColumn.ColumnName <> "JID" Then
                ' The "is null" filter asks Select for just the rows needing a value; rows marked
                ' Deleted are not returned.
                Dim oRowArray() As DataRow = oDS.Tables(0).Select(oColumn.ColumnName & " is null")
                For i = 0 To oRowArray.Length - 1
                    oRow = oRowArray(i)
                    iRowState = oRow.RowState
                    sColTypeName = oColumn.DataType.ToString
                    If sColTypeName = "System.Int32" Then
                        oRow(oColumn.ColumnName) = 0
                    ElseIf sColTypeName = "System.String" Then
                        oRow(oColumn.ColumnName) = ""
                    ElseIf sColTypeName = "System.DateTime" Then
                        oRow(oColumn.ColumnName) = Now
                    End If
                    ' Assigning to an Unchanged row makes it Modified. AcceptChanges returns it to
                    ' Unchanged and takes the filled value as the original.
                    If oRow.RowState <> iRowState Then
                        Select Case iRowState
                            Case DataRowState.Added
                                oRow.SetAdded()
                            Case DataRowState.Modified
                                oRow.SetModified()
                            Case DataRowState.Unchanged
                                oRow.AcceptChanges()
                        End Select
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds a process in objNewProcess whose Id is not in objOldProcess, for example when
    ''' comparing lists taken before and after starting a program. The inner loop clears the
    ''' candidate and stops on a matching Id, so a candidate survives only when no old Id matched.
    ''' The first such process is returned, or Nothing if there is none.
    ''' </summary>
    Public Function PGetProcess(ByVal objNewProcess As Process(), ByVal objOldProcess As Process()) As Process
        PGetProcess = Nothing
        Dim objNewPc As Process
        Dim objOldPc As Process
        For Each objNewPc In objNewProcess

            For Each objOldPc In objOldProcess
                If objNewPc.Id <> objOldPc.Id Then
                    PGetProcess = objNewPc
                Else
                    PGetProcess = Nothing
                    Exit For
                End If

            Next
            If PGetProcess Is Nothing = False Then Exit For

        Next
        ' With an empty old list the inner loop never runs, so the first new process is taken here
        ' instead.
        If objOldProcess.Length = 0 AndAlso (objNewProcess.Length > 0) Then
            PGetProcess = objNewProcess(0)
        End If
    End Function
    ''' <summary>
    ''' Replaces the two search literals in s with sColor and sSize. When both occur, s is split on
    ''' the first literal, the second is replaced in each piece, and the pieces are joined again
    ''' with sColor. Otherwise only the first literal found is replaced. With the fields at their
    ''' starting values, the text comes back as it went in.
    ''' </summary>
    Shared Function PSetCustomField(ByVal s As String) As String
        If s.IndexOf("颜色") >= 0 And (s.IndexOf("尺码") >= 0) Then
            Dim sColsize, s1 As String
            Dim ss As String() = s.Split(New String() {"颜色"}, StringSplitOptions.None)
            sColsize = Nothing
            If ss.Length > 0 Then
                For Each s1 In ss
                    If s1.Contains("尺码") Then s1 = s1.Replace("尺码", SystemLogic.sSize)
                    If sColsize Is Nothing Then
                        sColsize = sColsize & s1
                    Else
                        sColsize = sColsize & SystemLogic.sColor & s1
                    End If
                Next
            End If
            Return sColsize
        Else
            Dim bContained As Boolean = True
            ' bContained is True, so this reads as "if s contains the literal"; the ElseIf runs
            ' only when the first literal is absent.
            If bContained = s.Contains("颜色") Then
                s = s.Replace("颜色", SystemLogic.sColor)
            ElseIf bContained = s.Contains("尺码") Then
                s = s.Replace("尺码", SystemLogic.sSize)
            End If
            Return s
        End If

    End Function
    ''' <summary>
    ''' Returns 11 or 12 depending on which Excel.Application version key exists under
    ''' HKLM\SOFTWARE\Classes, preferring 11 when both exist, and returns 0 when neither does.
    ''' </summary>
    Public Shared Function PExcelVer() As Integer
        Dim rtnVersion As Integer
        Using rgKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", False)
            ' OpenSubKey returns Nothing for a missing key, and Using accepts Nothing, so an
            ' absent version needs no special handling.
            Using rgKey11 As Microsoft.Win32.RegistryKey = rgKey.OpenSubKey("Excel.Application.11", False), rgKey12 As Microsoft.Win32.RegistryKey = rgKey.OpenSubKey("Excel.Application.12", False)
                If Not rgKey11 Is Nothing Then
                    rtnVersion = 11
                ElseIf Not rgKey12 Is Nothing Then
                    rtnVersion = 12
                End If
            End Using
        End Using
        Return rtnVersion
    End Function
    ''' <summary>
    ''' Appends a time-stamped entry to ErrorLog.txt in the startup folder. Once the file passes
    ''' 2048 KB, the next write starts the file over rather than appending. Any failure is
    ''' swallowed, so logging never raises an error of its own.
    ''' </summary>
    Public Sub PWriteErrorString(ByVal sEX As String)
        Dim sFile As String
        Dim ofileInfo As IO.FileInfo
        Dim osw As IO.StreamWriter
        Try
            sFile = Application.StartupPath & "\ErrorLog.txt"
            If Not IO.File.Exists(sFile) Then
                IO.File.Create(sFile).Close()
            End If
            ofileInfo = New IO.FileInfo(sFile)
            ' Length is in bytes: 2,200,000 bytes is about 2148 KB, which is over the limit, so
            ' CreateText truncates the file.
            If ofileInfo.Length / 1024 > 2048 Then
                osw = ofileInfo.CreateText()
            Else
                osw = ofileInfo.AppendText()
            End If
            osw.WriteLine("---------------------------------------------------------")
            osw.WriteLine(Now.ToString)
            osw.WriteLine(sEX)
            osw.WriteLine("---------------------------------------------------------")
            osw.WriteLine(System.Environment.NewLine)
            osw.Close()
        Catch ex As Exception

        End Try
    End Sub
#Region "固定资产折旧"
    ''' <summary>
    ''' The depreciation methods PDeprecMethod accepts; the values are their numeric codes.
    ''' </summary>
    Public Enum DeprectionMethod
        Fixed = 1
        Workload = 2
        Degression = 3
        Concourse = 4

    End Enum
    ''' <summary>
    ''' Selects which base PDeprecMethod works from: the original amount or the current net amount.
    ''' </summary>
    Public Enum CalcMethod
        OpenAmt = 1
        NetAmt = 2
    End Enum
    ''' <summary>
    ''' Computes one month's depreciation into the ByRef outputs MonthDeprecRate and
    ''' MonthDeprecValue. Rates are rounded to 8 decimal places before use. When a branch's divisor
    ''' would be zero, the outputs keep whatever the caller passed in.
    ''' </summary>
    Public Shared Sub PDeprecMethod(ByVal MethodID As DeprectionMethod, _
                                    ByVal OpenAmt As Decimal, _
                                    ByVal DeprecAmt As Decimal, _
                                    ByVal NetAmt As Decimal, _
                                    ByVal SalVageValue As Decimal, _
                                    ByVal SalvageRate As Decimal, _
                                    ByVal UseableMonth As Decimal, _
                                    ByVal UsedMonth As Decimal, _
                                    ByVal WorkQtyAmt As Decimal, _
                                    ByVal WorkQty As Decimal, _
                                    ByRef MonthDeprecRate As Decimal, _
                                    ByRef MonthDeprecValue As Decimal, _
                                    Optional ByVal calcmethod As CalcMethod = SystemLogic.CalcMethod.OpenAmt)
        '--------------------------------------------------------------------------------------------------
        '月折旧率保留8位小数                                                     (乘以100得到百分率,可保留6位小数)
        '第一个月使用平均法
        '净值:年折旧率=固定资产账面净值(不含预计残值)/预计使用年限(按年算的时候)*月使用天数/30(按天算的时候) (/12精确到年,/30是按天算的)
        '                 固定资产账面净值(不含预计残值)/预计使用月数(按月算的时候)* (月使用不足月时乘以100得到百分率,可保留6位小数)
        '--------------------------------------------------------------------------------------------------
        Dim t As Decimal
        ' In the last month, with one month left, the method takes whatever remains of OpenAmt:
        ' OpenAmt 1000 after 950 depreciated gives 50 and a rate of 5. This check comes before the
        ' method choice, so it applies to every method. An OpenAmt of 0 makes the rate division
        ' throw.
        If UseableMonth - UsedMonth = 1 Then                          '最后一个月的折旧额，等于原值减折旧额
            MonthDeprecValue = OpenAmt - DeprecAmt
            MonthDeprecRate = (MonthDeprecValue / OpenAmt) * 100
            Exit Sub
        End If

        Select Case calcmethod
            Case SystemLogic.CalcMethod.OpenAmt                                          '2011-03-18
                Select Case MethodID                                                     '折旧方法
                    Case SystemLogic.DeprectionMethod.Fixed                                          '固定比例法
                        If UseableMonth <> 0 Then
                            ' Straight line: the share of cost left after salvage, spread evenly.
                            ' OpenAmt 12000, SalvageRate 5 and 60 months give t = 0.95 / 60 =
                            ' 0.01583333, about 190 a month. The value is capped by what is left
                            ' above salvage.
                            t = Math.Round(((1 - SalvageRate / 100) / UseableMonth), 8)
                            MonthDeprecRate = t * 100
                            MonthDeprecValue = Math.Min(OpenAmt - DeprecAmt - SalVageValue, OpenAmt * t)
                        End If
                    Case SystemLogic.DeprectionMethod.Workload                                       '作业量法
                        If WorkQtyAmt <> 0 Then
                            ' t is the amount per unit of work: OpenAmt 10000, SalvageRate 4 and
                            ' WorkQtyAmt 50000 give 0.192, so 300 units this month give 57.6.
                            t = Math.Round((OpenAmt * (1 - (SalvageRate / 100)) / WorkQtyAmt), 8)
                            MonthDeprecRate = t * 100
                            MonthDeprecValue = WorkQty * t
                        End If

                    Case SystemLogic.DeprectionMethod.Degression                                       '年数总和法，双倍余额递减法,使用年度余额
                        'd=c*r
                        'c=c-d
                        'b=c-x
                        '(c-年初折旧值,d-年折旧额,r-折旧率,x-残值)
                        Dim tmp1, tmp3 As Decimal                                       '2011-03-14
                        ' tmp1 is the month up to which the declining rate applies. 60 months give
                        ' 5 whole years with no remainder, so tmp1 = (5 - 2) * 12 = 36. 66 months
                        ' leave a remainder, so tmp1 = (5 - 1) * 12 = 48.
                        tmp3 = UseableMonth \ 12
                        tmp1 = UseableMonth Mod 12
                        If tmp1 > 0 Then
                            tmp1 = (tmp3 - 1) * 12
                        Else
                            tmp1 = (tmp3 - 2) * 12
                        End If

                        Select Case UsedMonth
                            Case Is <= tmp1
                                ' Declining rate: 2 / UseableMonth applied to the current net
                                ' amount, for example 2 / 60 = 0.03333333, so each month takes a
                                ' fixed share of a shrinking value.
                                t = Math.Round(2 / UseableMonth, 8)
                                MonthDeprecRate = t * 100
                                MonthDeprecValue = NetAmt * t
                            Case Is > tmp1
                                ' OpenAmt is a ByVal copy, so taking off the salvage affects only
                                ' the call for the first month after tmp1.
                                If UsedMonth - tmp1 = 1 Then OpenAmt = OpenAmt - SalVageValue

                                If UseableMonth <> 0 Then
                                    t = Math.Round(((1 - SalvageRate / 100) / UseableMonth), 8)
                                    MonthDeprecRate = t * 100
                                    MonthDeprecValue = OpenAmt * t
                                End If

                        End Select
                    Case SystemLogic.DeprectionMethod.Concourse                                       '年数总和法
                        Dim Sum As Decimal
                        Dim Months As Integer                                           '2011-03-14
                        Sum = 0
                        ' Sum is 1 + 2 + ... + UseableMonth: 12 months give 78.
                        For Months = UseableMonth To 1 Step -1
                            Sum = Sum + Months
                        Next
                        If Sum <> 0 Then
                            ' The weight falls as months are used. With 12 months and none used, t
                            ' = 12 / 78 = 0.15384615, so 7800 above salvage gives about 1200.
                            t = Math.Round((UseableMonth - UsedMonth) / Sum, 8)
                            MonthDeprecRate = t * 100
                            MonthDeprecValue = (OpenAmt - SalVageValue) * t
                        End If

                End Select
            Case SystemLogic.CalcMethod.NetAmt
                Dim dTempRes As Decimal

                Select Case MethodID                                                     '折旧方法 
                    Case DeprectionMethod.Fixed                                              '固定比例法
                        If UseableMonth - UsedMonth > 0 Then
                            ' Spreads what is left above salvage over the remaining months, as a
                            ' fraction of OpenAmt. NetAmt 6000, salvage 600, 24 months left and
                            ' OpenAmt 12000 give 5400 / 24 = 225, so t = 0.01875 and the value is
                            ' 225.
                            t = Math.Round((((NetAmt - SalVageValue) / (UseableMonth - UsedMonth)) / OpenAmt), 8)
                            MonthDeprecRate = t * 100
                            MonthDeprecValue = OpenAmt * t
                        End If
                    Case DeprectionMethod.Workload                                                        '作业量法
                        If WorkQtyAmt <> 0 Then
                            ' Spreads what remains above salvage per unit of work; the rate output
                            ' holds this per-unit amount.
                            t = Math.Round(((NetAmt - SalVageValue) / WorkQtyAmt), 8)
                            MonthDeprecRate = t
                            MonthDeprecValue = WorkQty * t
                        End If
                    Case DeprectionMethod.Degression                                                        '年数年度之和法
                        Dim tmp1, tmp2 As Decimal                                       '2011-03-15
                        ' Uses the same boundary rule as above, but counted on the months left: 30
                        ' months left give 2 years with a remainder of 6, so tmp1 = 12.
                        tmp2 = (UseableMonth - UsedMonth) \ 12
                        tmp1 = (UseableMonth - UsedMonth) Mod 12
                        If tmp1 > 0 Then
                            tmp1 = (tmp2 - 1) * 12
                        Else
                            tmp1 = (tmp2 - 2) * 12
                        End If

                        Select Case UsedMonth
                            Case Is <= tmp1
                                t = Math.Round(2 / (UseableMonth - UsedMonth), 8)
                                MonthDeprecRate = t * 100
                                MonthDeprecValue = NetAmt * t
                            Case Is > tmp1
                                ' NetAmt is a ByVal copy, so the salvage reduction holds only for
                                ' this call.
                                If UsedMonth - tmp1 = 1 Then NetAmt = NetAmt - SalVageValue
                                If UseableMonth - UsedMonth > 0 Then

                                    t = Math.Round(((NetAmt - SalVageValue) / (UseableMonth - UsedMonth)) / OpenAmt, 8)
                                    MonthDeprecRate = t * 100
                                    MonthDeprecValue = OpenAmt * t
                                End If
                        End Select
                    Case DeprectionMethod.Concourse
                        Dim Sum As Decimal
                        Dim Months As Integer
                        Sum = 0
                        For Months = UseableMonth To 1 Step -1
                            Sum = Sum + Months
                        Next
                        If Sum <> 0 Then
                            ' Weighted like the original-amount branch, with the sum still taken
                            ' over all UseableMonth months, and applied to NetAmt above salvage.
                            t = Math.Round((UseableMonth - UsedMonth) / Sum, 8)
                            MonthDeprecRate = t * 100
                            MonthDeprecValue = (NetAmt - SalVageValue) * t
                        End If

                End Select
        End Select
    End Sub
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Guards Dispose(Boolean) so the mutex is closed at most once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Closing the handle releases this object's hold on the named mutex, so a later
                ' server call to PChkProc may find the name free again.
                If Not mtx Is Nothing Then mtx.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic 添加该代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class

' Lets the binary formatter build a DataSet and only the types that a DataSet's own serialized
' form holds (its values of the usual column types travel as arrays, which need no binding).
Public Class DataSetBinder
    Inherits SerializationBinder
    Private Shared ReadOnly aTypes() As Type = {GetType(DataSet), GetType(PropertyCollection), GetType(SerializationFormat), _
        GetType(Version), GetType(ArrayList), GetType(BitArray), GetType(Hashtable)}
    ''' <summary>
    ''' Matches on the full type name alone, ignoring assemblyName. Every other type is refused with
    ''' a SerializationException naming it, which aborts the whole Deserialize call.
    ''' </summary>
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        For Each t As Type In aTypes
            If t.FullName = typeName Then Return t
        Next
        Throw New SerializationException(typeName)
    End Function
End Class
