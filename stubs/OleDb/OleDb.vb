' Stand-in for System.Data.OleDb with the Jet 4.0 / ACE 12.0 providers (Windows DLLs; Mono's OleDb is not
' implemented). Compiled by link into each project that imports System.Data.OleDb; only the members the
' callers use. It hands the work on:
' - an Access file (PosDB.mdb and the like) is a SQLite database, read and written through Mono.Data.Sqlite;
'   of the Jet SQL the callers send, isnull(x) (a keyword in SQLite) becomes ((x) IS NULL) and Year, Month,
'   Day are SQLite functions here; brackets and IIF SQLite takes as they are; Jet's integers come back
'   as Integer; the database password is accepted and not checked;
' - an Excel file (Extended Properties=Excel 8.0, .xls or .xlsx) is read through NPOI: SELECT * FROM
'   [Sheet1$A2:D10] gives that range with its first row as column names, [Sheet1$] the used range;
'   GetOleDbSchemaTable(OleDbSchemaGuid.Tables, ...) lists the sheets as Sheet1$.
Imports System.Data
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports NPOI.SS.UserModel

Namespace Global.System.Data.OleDb

    Friend Class OleDbException
        Inherits Exception
        Public Sub New(ByVal sMessage As String, ByVal oInner As Exception)
            MyBase.New(sMessage, oInner)
        End Sub
    End Class

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Friend Class OleDbConnection
        Public Property ConnectionString As String = ""
        Friend objSqlite As SqliteConnection
        Friend objBook As IWorkbook
        Friend objTrans As OleDbTransaction

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetYear))
            SqliteFunction.RegisterFunction(GetType(JetMonth))
            SqliteFunction.RegisterFunction(GetType(JetDay))
        End Sub

        Friend ReadOnly Property bIsOpen As Boolean
            Get
                Return objSqlite IsNot Nothing OrElse objBook IsNot Nothing
            End Get
        End Property

        ''' <summary>One key of the connection string ("Data Source", "Extended Properties").</summary>
        Private Function PGetKey(ByVal sKey As String) As String
            Dim m = Regex.Match(ConnectionString, "(^|;)\s*" & sKey & "\s*=\s*(""[^""]*""|[^;]*)", RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(2).Value.Trim(""""c, " "c), "")
        End Function

        Public Sub Open()
            If bIsOpen Then Throw New InvalidOperationException("The connection is already open.")
            Dim sFile = PGetKey("Data Source").Replace("\"c, Path.DirectorySeparatorChar)
            If Not File.Exists(sFile) Then Throw New OleDbException("Could not find file '" & sFile & "'.", Nothing)
            Try
                If PGetKey("Extended Properties").IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Using oStream As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        objBook = WorkbookFactory.Create(oStream)
                    End Using
                Else
                    objSqlite = New SqliteConnection("Data Source=" & sFile)
                    objSqlite.Open()
                End If
            Catch ex As Exception
                objSqlite = Nothing
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Close()
            If objTrans IsNot Nothing Then objTrans.Rollback()
            If objSqlite IsNot Nothing Then objSqlite.Dispose()
            objSqlite = Nothing
            objBook = Nothing
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            If objSqlite Is Nothing Then Throw New InvalidOperationException("BeginTransaction requires an open connection to an Access database.")
            objTrans = New OleDbTransaction(Me, objSqlite.BeginTransaction())
            Return objTrans
        End Function

        ''' <summary>Of a workbook: the sheets, as Jet names them (Sheet1$, 'My Sheet$'), in name order.</summary>
        Public Function GetOleDbSchemaTable(ByVal gSchema As Guid, ByVal oRestrictions As Object()) As DataTable
            If objBook Is Nothing OrElse gSchema <> OleDbSchemaGuid.Tables Then Throw New NotSupportedException("Only the sheets of an open workbook are listed.")
            Dim dt As New DataTable("Tables")
            For Each sName In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                dt.Columns.Add(sName)
            Next
            Dim lNames As New List(Of String)
            For i = 0 To objBook.NumberOfSheets - 1
                Dim sSheet = objBook.GetSheetName(i)
                lNames.Add(If(Regex.IsMatch(sSheet, "^\w+$"), sSheet & "$", "'" & sSheet & "$'"))
            Next
            lNames.Sort(StringComparer.OrdinalIgnoreCase)
            For Each sName In lNames
                dt.Rows.Add(DBNull.Value, DBNull.Value, sName, "TABLE")
            Next
            Return dt
        End Function
    End Class

    Friend Class OleDbTransaction
        Private objConnection As OleDbConnection
        Friend objSqliteTrans As SqliteTransaction

        Friend Sub New(ByVal oConnection As OleDbConnection, ByVal oTrans As SqliteTransaction)
            objConnection = oConnection
            objSqliteTrans = oTrans
        End Sub

        ' The connection while the transaction is open, Nothing after Commit or Rollback.
        Public ReadOnly Property Connection As OleDbConnection
            Get
                Return If(objConnection.objTrans Is Me, objConnection, Nothing)
            End Get
        End Property

        Public Sub Commit()
            objSqliteTrans.Commit()
            objConnection.objTrans = Nothing
        End Sub

        Public Sub Rollback()
            If objConnection.objTrans IsNot Me Then Exit Sub
            objSqliteTrans.Rollback()
            objConnection.objTrans = Nothing
        End Sub
    End Class

    Friend Class OleDbCommand
        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal sText As String, ByVal oConnection As OleDbConnection)
            CommandText = sText
            Connection = oConnection
        End Sub

        ''' <summary>The command on the SQLite file, in the connection's transaction (SQLite has one per connection).</summary>
        Friend Function PSqliteCommand() As SqliteCommand
            If Connection Is Nothing OrElse Connection.objSqlite Is Nothing Then Throw New InvalidOperationException("The command requires an open connection to an Access database.")
            Dim oCmd = New SqliteCommand(PJetToSqlite(CommandText), Connection.objSqlite)
            If Connection.objTrans IsNot Nothing Then oCmd.Transaction = Connection.objTrans.objSqliteTrans
            Return oCmd
        End Function

        ''' <summary>Jet SQL as SQLite takes it: isnull(x), which SQLite reads as its ISNULL keyword, becomes ((x) IS NULL).</summary>
        Friend Shared Function PJetToSqlite(ByVal sSql As String) As String
            Dim oIsNull As New Regex("\bisnull\s*\(", RegexOptions.IgnoreCase)
            Dim m = oIsNull.Match(sSql)
            Do While m.Success
                Dim iStart = m.Index + m.Length, i = iStart, iDepth = 1
                Do While i < sSql.Length AndAlso iDepth > 0
                    If sSql(i) = "("c Then
                        iDepth += 1
                    ElseIf sSql(i) = ")"c Then
                        iDepth -= 1
                    End If
                    i += 1
                Loop
                sSql = sSql.Substring(0, m.Index) & "((" & sSql.Substring(iStart, i - 1 - iStart) & ") IS NULL)" & sSql.Substring(i)
                m = oIsNull.Match(sSql)
            Loop
            Return sSql
        End Function

        Public Function ExecuteNonQuery() As Integer
            If Connection IsNot Nothing AndAlso Connection.objBook IsNot Nothing Then Return 0
            Try
                Using oCmd = PSqliteCommand()
                    Return oCmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' SELECT * FROM [Sheet$range] on a workbook: the range's first row names the columns (F1, F2… where
        ''' empty or repeated); a column of numbers is Double, of dates DateTime, else String; empty cells are
        ''' DBNull; empty rows at the end are left out.
        ''' </summary>
        Friend Function PExcelTable() As DataTable
            Dim m = Regex.Match(CommandText, "from\s*\[(.+)\]", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New OleDbException("Syntax error in FROM clause.", Nothing)
            Dim sTable = m.Groups(1).Value
            Dim iDollar = sTable.LastIndexOf("$"c)
            Dim oSheet = If(iDollar > 0, Connection.objBook.GetSheet(sTable.Substring(0, iDollar).Trim("'"c)), Nothing)
            If oSheet Is Nothing Then Throw New OleDbException("The Microsoft Jet database engine could not find the object '" & sTable & "'.", Nothing)
            Dim sRange = sTable.Substring(iDollar + 1).Trim("'"c)
            Dim iRow1, iRow2, iCol1, iCol2 As Integer
            If sRange = "" Then
                iRow1 = oSheet.FirstRowNum : iRow2 = oSheet.LastRowNum : iCol1 = Integer.MaxValue : iCol2 = -1
                For r = iRow1 To iRow2
                    Dim oRow = oSheet.GetRow(r)
                    If oRow IsNot Nothing AndAlso oRow.FirstCellNum >= 0 Then
                        iCol1 = Math.Min(iCol1, oRow.FirstCellNum) : iCol2 = Math.Max(iCol2, oRow.LastCellNum - 1)
                    End If
                Next
                If iCol2 < 0 Then iCol1 = 0 : iCol2 = 0
            Else
                Dim oRange = NPOI.SS.Util.CellRangeAddress.ValueOf(sRange)
                iRow1 = oRange.FirstRow : iRow2 = oRange.LastRow : iCol1 = oRange.FirstColumn : iCol2 = oRange.LastColumn
            End If

            Dim dt As New DataTable
            Dim lRows As New List(Of Object())
            For r = iRow1 + 1 To iRow2
                Dim oValues(iCol2 - iCol1) As Object
                For c = iCol1 To iCol2
                    oValues(c - iCol1) = PCellValue(oSheet, r, c)
                Next
                lRows.Add(oValues)
            Next
            Do While lRows.Count > 0 AndAlso lRows(lRows.Count - 1).All(Function(o) o Is DBNull.Value)
                lRows.RemoveAt(lRows.Count - 1)
            Loop
            For c = iCol1 To iCol2
                Dim sName = Convert.ToString(PCellValue(oSheet, iRow1, c))
                If sName = "" OrElse dt.Columns.Contains(sName) Then sName = "F" & (c - iCol1 + 1)
                Dim iCol = c - iCol1
                Dim oTypes = lRows.Where(Function(o) o(iCol) IsNot DBNull.Value).Select(Function(o) o(iCol).GetType()).Distinct().ToList()
                dt.Columns.Add(sName, If(oTypes.Count = 1, oTypes(0), GetType(String)))
            Next
            For Each oValues In lRows
                dt.Rows.Add(oValues)
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        Private Shared Function PCellValue(ByVal oSheet As ISheet, ByVal iRow As Integer, ByVal iCol As Integer) As Object
            Dim oRow = oSheet.GetRow(iRow)
            Dim oCell = If(oRow Is Nothing, Nothing, oRow.GetCell(iCol))
            If oCell Is Nothing Then Return DBNull.Value
            Dim iType = If(oCell.CellType = CellType.Formula, oCell.CachedFormulaResultType, oCell.CellType)
            Select Case iType
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(oCell) Then Return oCell.DateCellValue
                    Return oCell.NumericCellValue
                Case CellType.String
                    If oCell.StringCellValue = "" Then Return DBNull.Value
                    Return oCell.StringCellValue
                Case CellType.Boolean
                    Return oCell.BooleanCellValue
                Case Else
                    Return DBNull.Value
            End Select
        End Function
    End Class

    Friend Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand
        Friend bHasBuilder As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSelect As String, ByVal oConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(sSelect, oConnection)
        End Sub

        ''' <summary>Fills (or adds) the table; opens the connection for the while when it is closed, as ADO.NET does.</summary>
        Public Function Fill(ByVal ds As DataSet, Optional ByVal sTable As String = "Table") As Integer
            Dim oConnection = SelectCommand.Connection
            Dim bOpened = Not oConnection.bIsOpen
            If bOpened Then oConnection.Open()
            Try
                Dim dt As DataTable
                If oConnection.objBook IsNot Nothing Then
                    dt = SelectCommand.PExcelTable()
                Else
                    Dim dsFill As New DataSet
                    Using oCmd = SelectCommand.PSqliteCommand(), oAdapter As New SqliteDataAdapter(oCmd)
                        oAdapter.Fill(dsFill, sTable)
                    End Using
                    dt = PJetTypes(dsFill.Tables(0))
                End If
                dt.TableName = sTable
                If ds.Tables.Contains(sTable) Then
                    ds.Merge(dt)
                Else
                    ds.Tables.Add(dt)
                End If
                Return dt.Rows.Count
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            Finally
                If bOpened Then oConnection.Close()
            End Try
        End Function

        ''' <summary>Jet's integers are 32-bit: SQLite's 64-bit integer columns come back as Integer.</summary>
        Private Shared Function PJetTypes(ByVal dtFill As DataTable) As DataTable
            Dim dt = dtFill.Clone()
            For Each oCol As DataColumn In dt.Columns
                If oCol.DataType Is GetType(Long) Then oCol.DataType = GetType(Integer)
            Next
            For Each oRow As DataRow In dtFill.Rows
                dt.Rows.Add(oRow.ItemArray)
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>Writes the table's changes with the commands an OleDbCommandBuilder makes from SelectCommand (rows found by key).</summary>
        Public Function Update(ByVal ds As DataSet, ByVal sTable As String) As Integer
            If Not bHasBuilder Then Throw New InvalidOperationException("Update requires a valid InsertCommand when passed DataRow collection with new rows.")
            Try
                Using oCmd = SelectCommand.PSqliteCommand(), oAdapter As New SqliteDataAdapter(oCmd), oBuilder As New SqliteCommandBuilder(oAdapter)
                    oBuilder.ConflictOption = ConflictOption.OverwriteChanges
                    Return oAdapter.Update(ds, sTable)
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function
    End Class

    Friend Class OleDbCommandBuilder
        Public Sub New(ByVal oAdapter As OleDbDataAdapter)
            oAdapter.bHasBuilder = True
        End Sub
    End Class

    ' Jet's date functions, which SQLite lacks, as SQLite functions; dates are kept as SQLite text.
    ''' <summary>Year, Month, Day of a date (SQLite text); Null gives Null.</summary>
    Friend MustInherit Class JetDatePart
        Inherits SqliteFunction
        Protected MustOverride Function PPart(ByVal dDate As Date) As Integer
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse args(0) Is DBNull.Value Then Return DBNull.Value
            Return PPart(Date.Parse(CStr(args(0)), Globalization.CultureInfo.InvariantCulture))
        End Function
    End Class

    <SqliteFunction(Name:="year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits JetDatePart
        Protected Overrides Function PPart(ByVal dDate As Date) As Integer
            Return dDate.Year
        End Function
    End Class

    <SqliteFunction(Name:="month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMonth
        Inherits JetDatePart
        Protected Overrides Function PPart(ByVal dDate As Date) As Integer
            Return dDate.Month
        End Function
    End Class

    <SqliteFunction(Name:="day", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetDay
        Inherits JetDatePart
        Protected Overrides Function PPart(ByVal dDate As Date) As Integer
            Return dDate.Day
        End Function
    End Class

End Namespace
