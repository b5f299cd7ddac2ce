' Stands in for Microsoft SQL Server: a TDS 7.4 listener on 127.0.0.1 for System.Data.SqlClient
' (PRELOGIN without encryption, LOGIN7, SQL batches, RPC sp_executesql, transaction requests) that hands
' each statement on to PostgreSQL through Npgsql, one PostgreSQL session per client connection.
' A SQL Server database is the PostgreSQL database of the same name in lower case; the login's user and
' password are the PostgreSQL role's. T-SQL is rewritten by TSqlToPg.vb; SqlServer.sql holds the functions,
' operators and system views that stand in for SQL Server's.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Npgsql

Namespace SqlServerStandIn

    Public Module Program
        ' SqlServer.exe [port, default 1433] [PostgreSQL host:port, default 127.0.0.1:5432]
        Public Sub Main(ByVal args As String())
            Dim oServer As New TdsServer(If(args.Length > 0, CInt(args(0)), 1433), If(args.Length > 1, args(1), "127.0.0.1:5432"))
            oServer.PStart()
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & oServer.iPort)
            Thread.Sleep(Timeout.Infinite)
        End Sub
    End Module

    Public Class TdsServer
        Public Shared sPgServer As String = "Host=127.0.0.1;Port=5432"
        Public Const sNewDB As String = " TEMPLATE template0 ENCODING 'UTF8' LC_COLLATE 'C' LC_CTYPE 'C'"
        Public ReadOnly iPort As Integer
        Private ReadOnly oListener As TcpListener

        Public Sub New(ByVal iListenPort As Integer, ByVal sPgHostPort As String)
            Dim a = sPgHostPort.Split(":"c)
            sPgServer = "Host=" & a(0) & ";Port=" & If(a.Length > 1, a(1), "5432")
            oListener = New TcpListener(IPAddress.Loopback, iListenPort)
            oListener.Start()
            iPort = CType(oListener.LocalEndpoint, IPEndPoint).Port
        End Sub

        Public Sub PStart()
            Dim t As New Thread(AddressOf PAccept) With {.IsBackground = True}
            t.Start()
        End Sub

        Private Sub PAccept()
            Do
                Dim oSession As New TdsSession(oListener.AcceptTcpClient())
                Dim t As New Thread(AddressOf oSession.PRun) With {.IsBackground = True}
                t.Start()
            Loop
        End Sub

        ' Connection string to one PostgreSQL database; the helper schema is set up once per database.
        Private Shared ReadOnly oReady As New HashSet(Of String)
        Public Shared Function PPgConString(ByVal sDB As String, ByVal sUser As String, ByVal sPw As String) As String
            Return sPgServer & ";Database=" & sDB.ToLower() & ";Username=" & sUser & ";Password=" & sPw &
                ";Search Path=public,tds;Pooling=false;Timeout=15;Command Timeout=0"
        End Function

        Public Shared Sub PPrepare(ByVal oCon As NpgsqlConnection)
            SyncLock oReady
                If oReady.Contains(oCon.Database) Then Return
                Using oCmd As New NpgsqlCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.sql")), oCon)
                    oCmd.ExecuteNonQuery()
                End Using
                oCon.ReloadTypes()
                oReady.Add(oCon.Database)
            End SyncLock
        End Sub

        Public Shared Sub PForget(ByVal sDB As String)
            SyncLock oReady
                oReady.Remove(sDB.ToLower())
            End SyncLock
            TSqlToPg.PForgetNames(sDB)
        End Sub
    End Class

    ' A column of a result as sent in COLMETADATA.
    Friend Class TdsColumn
        Public sName As String, bType As Byte, iLen As Integer, bPrec As Byte, bScale As Byte
        Public bIdentity As Boolean, bKey As Boolean, sTable As String, sBaseName As String
    End Class

    Public Class TdsSession
        Private Shared ReadOnly bTrace As Boolean = Environment.GetEnvironmentVariable("SQLSERVER_TRACE") = "1"
        Private ReadOnly oClient As TcpClient
        Private ReadOnly oStream As NetworkStream
        Private oPg As NpgsqlConnection
        Private oTrans As NpgsqlTransaction
        Private sDatabase As String = "master", sUser As String = "", sPassword As String = ""
        Private iPacketSize As Integer = 4096
        Private iTranID As Long
        Private oOut As New MemoryStream
        Private oW As New BinaryWriter(oOut, Encoding.Unicode)
        Private ReadOnly Shared aCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

        Public Sub New(ByVal oTcp As TcpClient)
            oClient = oTcp
            oTcp.NoDelay = True ' each reply goes at once (header and data are written apart)
            oStream = oTcp.GetStream()
        End Sub

#Region "packets"
        Public Sub PRun()
            Try
                Do
                    Dim bType, bStatus As Byte
                    Dim aData = PReadMessage(bType, bStatus)
                    If aData Is Nothing Then Exit Do
                    If (bStatus And &H8) <> 0 Then PResetConnection()
                    Select Case bType
                        Case &H12 : PPreLogin()
                        Case &H10 : PLogin(aData)
                        Case &H1 : PBatch(Encoding.Unicode.GetString(aData, PHeadersLength(aData), aData.Length - PHeadersLength(aData)), Nothing, False)
                        Case &H3 : PRpc(aData)
                        Case &HE : PTransRequest(aData)
                        Case &H6 : PDone(&HFD, &H20, 0)
                    End Select
                    PSend()
                Loop
            Catch ex As IOException
            Catch ex As SocketException
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If oPg IsNot Nothing Then oPg.Dispose()
                oClient.Close()
            End Try
        End Sub

        Private Function PReadMessage(ByRef bType As Byte, ByRef bStatus As Byte) As Byte()
            Dim ms As New MemoryStream
            Dim h(7) As Byte
            Do
                If Not PReadFull(h) Then Return Nothing
                If ms.Length = 0 Then bType = h(0) : bStatus = h(1)
                Dim b(h(2) * 256 + h(3) - 9) As Byte
                If Not PReadFull(b) Then Return Nothing
                ms.Write(b, 0, b.Length)
                If (h(1) And 1) = 1 Then Return ms.ToArray()
            Loop
        End Function

        Private Function PReadFull(ByVal b As Byte()) As Boolean
            Dim i = 0
            While i < b.Length
                Dim n = oStream.Read(b, i, b.Length - i)
                If n <= 0 Then Return False
                i += n
            End While
            Return True
        End Function

        Private Sub PSend(Optional ByVal bType As Byte = 4)
            oW.Flush()
            Dim a = oOut.ToArray(), i = 0, iId = 1
            Do
                Dim n = Math.Min(iPacketSize - 8, a.Length - i)
                Dim h As Byte() = {bType, CByte(If(i + n >= a.Length, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(iId And 255), 0}
                oStream.Write(h, 0, 8)
                oStream.Write(a, i, n)
                i += n : iId += 1
            Loop While i < a.Length
            oOut.SetLength(0)
        End Sub

        Private Shared Function PHeadersLength(ByVal a As Byte()) As Integer
            Return BitConverter.ToInt32(a, 0)
        End Function
#End Region

#Region "tokens"
        Private Sub PBVarChar(ByVal s As String)
            oW.Write(CByte(s.Length)) : oW.Write(s.ToCharArray())
        End Sub

        Private Sub PUsVarChar(ByVal s As String)
            oW.Write(CUShort(s.Length)) : oW.Write(s.ToCharArray())
        End Sub

        Private iLastDone As Long
        Private Sub PDone(ByVal bToken As Byte, ByVal iStatus As Integer, ByVal lCount As Long, Optional ByVal iCurCmd As Integer = 0)
            oW.Flush() : iLastDone = oOut.Position + 1
            oW.Write(bToken) : oW.Write(CUShort(iStatus)) : oW.Write(CUShort(iCurCmd)) : oW.Write(lCount)
        End Sub

        ' The response's last DONE says no more results follow.
        Private Sub PLastDone()
            oW.Flush()
            Dim a = oOut.GetBuffer()
            a(CInt(iLastDone)) = CByte(a(CInt(iLastDone)) And &HFE)
        End Sub

        Private Sub PEnvChange(ByVal bType As Byte, ByVal sNew As String, ByVal sOld As String)
            oW.Write(CByte(&HE3)) : oW.Write(CUShort(3 + 2 * (sNew.Length + sOld.Length)))
            oW.Write(bType) : PBVarChar(sNew) : PBVarChar(sOld)
        End Sub

        Private Sub PEnvChangeBytes(ByVal bType As Byte, ByVal aNew As Byte(), ByVal aOld As Byte())
            oW.Write(CByte(&HE3)) : oW.Write(CUShort(3 + aNew.Length + aOld.Length))
            oW.Write(bType) : oW.Write(CByte(aNew.Length)) : oW.Write(aNew) : oW.Write(CByte(aOld.Length)) : oW.Write(aOld)
        End Sub

        Private Sub PError(ByVal iNumber As Integer, ByVal sMessage As String, Optional ByVal bClass As Byte = 16)
            If sMessage.Length > 4000 Then sMessage = sMessage.Substring(0, 4000)
            oW.Write(CByte(&HAA)) : oW.Write(CUShort(4 + 1 + 1 + 2 + 2 * sMessage.Length + 1 + 2 * 9 + 1 + 4))
            oW.Write(iNumber) : oW.Write(CByte(1)) : oW.Write(bClass)
            PUsVarChar(sMessage) : PBVarChar("127.0.0.1") : PBVarChar("") : oW.Write(1)
        End Sub
#End Region

#Region "login"
        Private Sub PPreLogin()
            Dim a As Byte() = {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                               11, 0, 8, 52, 0, 0, 2, 0, 0}
            oW.Write(a)
        End Sub

        Private Shared Function PLoginField(ByVal a As Byte(), ByVal iPos As Integer) As String
            Return Encoding.Unicode.GetString(a, BitConverter.ToUInt16(a, iPos), 2 * BitConverter.ToUInt16(a, iPos + 2))
        End Function

        Private Sub PLogin(ByVal a As Byte())
            iPacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(a, 8)))
            sUser = PLoginField(a, 40)
            Dim aPw = Encoding.Unicode.GetBytes(PLoginField(a, 44))
            For i = 0 To aPw.Length - 1
                Dim b = aPw(i) Xor &HA5
                aPw(i) = CByte(((b And 15) << 4) Or (b >> 4))
            Next
            sPassword = Encoding.Unicode.GetString(aPw)
            Dim sDB = PLoginField(a, 68)
            If sDB = "" Then sDB = "master"
            Try
                PUseDatabase(sDB)
            Catch ex As Exception
                PError(If(TypeOf ex Is PostgresException AndAlso CType(ex, PostgresException).SqlState = "3D000", 4060, 18456),
                       If(TypeOf ex Is PostgresException AndAlso CType(ex, PostgresException).SqlState = "3D000",
                          "Cannot open database """ & sDB & """ requested by the login. The login failed.", "Login failed for user '" & sUser & "'. " & ex.Message), 14)
                PDone(&HFD, 2, 0)
                Return
            End Try
            PEnvChange(1, sDB, "master")
            PEnvChangeBytes(7, aCollation, New Byte() {})
            PEnvChange(4, iPacketSize.ToString(), "4096")
            Dim sProg = "Microsoft SQL Server"
            oW.Write(CByte(&HAD)) : oW.Write(CUShort(1 + 4 + 1 + 2 * sProg.Length + 4))
            oW.Write(CByte(1)) : oW.Write(New Byte() {&H74, 0, 0, 4}) : PBVarChar(sProg) : oW.Write(New Byte() {11, 0, 8, 52})
            PDone(&HFD, 0, 0)
        End Sub

        ' Opens the PostgreSQL database for sDB (master is made when missing).
        Private Sub PUseDatabase(ByVal sDB As String)
            Dim oCon As New NpgsqlConnection(TdsServer.PPgConString(sDB, sUser, sPassword))
            Try
                oCon.Open()
            Catch ex As PostgresException When ex.SqlState = "3D000" AndAlso sDB.ToLower() = "master"
                Using oAdmin As New NpgsqlConnection(TdsServer.PPgConString("postgres", sUser, sPassword))
                    oAdmin.Open()
                    Using oCmd As New NpgsqlCommand("CREATE DATABASE master" & TdsServer.sNewDB, oAdmin) : oCmd.ExecuteNonQuery() : End Using
                End Using
                oCon.Open()
            End Try
            TdsServer.PPrepare(oCon)
            TSqlToPg.PDbNames(sDB, oCon, Nothing)
            If oPg IsNot Nothing Then oPg.Dispose()
            oPg = oCon : oTrans = Nothing : sDatabase = sDB
        End Sub

        ' A pooled connection taken up again: what the last user left open goes.
        Private Sub PResetConnection()
            If oTrans IsNot Nothing Then
                Try : oTrans.Rollback() : Catch : End Try
                oTrans = Nothing
            End If
            If oPg IsNot Nothing Then
                Using oCmd As New NpgsqlCommand("DISCARD TEMP", oPg) : oCmd.ExecuteNonQuery() : End Using
            End If
        End Sub
#End Region

#Region "transactions"
        Private Sub PTransRequest(ByVal a As Byte())
            Dim i = PHeadersLength(a)
            Select Case BitConverter.ToUInt16(a, i)
                Case 5 : PBeginTran()
                Case 7 : PEndTran(True)
                Case 8 : PEndTran(False)
            End Select
            PDone(&HFD, 0, 0)
        End Sub

        Private Sub PBeginTran()
            If oTrans Is Nothing Then oTrans = oPg.BeginTransaction()
            iTranID += 1
            PEnvChangeBytes(8, BitConverter.GetBytes(iTranID), New Byte() {})
        End Sub

        Private Sub PEndTran(ByVal bCommit As Boolean)
            If oTrans IsNot Nothing Then
                Try
                    If bCommit Then oTrans.Commit() Else oTrans.Rollback()
                Catch ex As PostgresException
                    PError(3902, ex.MessageText)
                End Try
                oTrans = Nothing
            End If
            PEnvChangeBytes(If(bCommit, CByte(9), CByte(10)), New Byte() {}, BitConverter.GetBytes(iTranID))
        End Sub
#End Region

#Region "batches and RPC"
        ' Runs a T-SQL batch; returns False when it stopped on an error. oParams: sp_executesql's values.
        Private Function PBatch(ByVal sSql As String, ByVal oParams As Dictionary(Of String, String), ByVal bInProc As Boolean) As Boolean
            Dim bDoneToken As Byte = If(bInProc, CByte(&HFF), CByte(&HFD))
            If bTrace Then Console.WriteLine(sDatabase & "> " & sSql)
            Dim oTrans2 As TSqlToPg.TSqlBatch
            Try
                oTrans2 = TSqlToPg.PTranslate(sSql, sDatabase, oTrans IsNot Nothing)
            Catch ex As Exception
                PError(102, "Incorrect syntax: " & ex.Message)
                PDone(bDoneToken, 2, 0)
                If Not bInProc Then PLastDone()
                Return False
            End Try
            For Each oStmt In oTrans2.oStatements
                Try
                    Select Case oStmt.sKind
                        Case "begin" : PBeginTran()
                        Case "commit" : PEndTran(True)
                        Case "rollback" : PEndTran(False)
                        Case "use"
                            Dim sOld = sDatabase
                            PUseDatabase(oStmt.sText) : PEnvChange(1, sDatabase, sOld)
                        Case "backup", "restore", "createdb", "dropdb" : PAdmin(oStmt)
                        Case Else : PExecute(oStmt, oParams, oTrans2, bDoneToken)
                    End Select
                    If "begin commit rollback use backup restore createdb dropdb".Contains(oStmt.sKind) Then PDone(bDoneToken, 1, 0)
                Catch ex As Exception
                    Dim oPgEx = TryCast(ex, PostgresException)
                    If bTrace Then Console.WriteLine(ex.ToString())
                    If oPgEx IsNot Nothing Then
                        PError(PErrorNumber(oPgEx.SqlState), oPgEx.MessageText)
                    Else
                        PError(50000, ex.Message)
                    End If
                    PDone(bDoneToken, 2, 0)
                    If Not bInProc Then PLastDone()
                    Return False
                End Try
            Next
            If oTrans2.oStatements.Count = 0 Then PDone(bDoneToken, 0, 0)
            If Not bInProc Then PLastDone()
            Return True
        End Function

        Private Shared Function PErrorNumber(ByVal sState As String) As Integer
            Select Case sState
                Case "42P01" : Return 208      ' Invalid object name
                Case "42703" : Return 207      ' Invalid column name
                Case "23505" : Return 2627     ' Violation of PRIMARY KEY / UNIQUE
                Case "23503" : Return 547      ' conflicted with the FOREIGN KEY constraint
                Case "23502" : Return 515      ' Cannot insert the value NULL
                Case "42601" : Return 102      ' Incorrect syntax
                Case "42P07" : Return 2714     ' There is already an object named
                Case "22012" : Return 8134     ' Divide by zero
                Case Else : Return 50000
            End Select
        End Function

        Private Sub PExecute(ByVal oStmt As TSqlStatement, ByVal oParams As Dictionary(Of String, String), ByVal oTrans2 As TSqlToPg.TSqlBatch, ByVal bDoneToken As Byte)
            Dim sText = oStmt.sText
            ' SQL Server leaves a table's identity column out of an INSERT that names no columns.
            If oStmt.sInsert IsNot Nothing Then
                Using oCmd As New NpgsqlCommand("SELECT string_agg(quote_ident(attname), ',' ORDER BY attnum) FILTER (WHERE attidentity = '') FROM pg_attribute " &
                    "WHERE attrelid = to_regclass(@t) AND attnum > 0 AND NOT attisdropped HAVING bool_or(attidentity <> '')", oPg, oTrans)
                    oCmd.Parameters.AddWithValue("t", oStmt.sInsert)
                    Dim sCols = oCmd.ExecuteScalar()
                    If sCols IsNot Nothing Then sText = sText.Insert(oStmt.iInsertAt, " (" & CStr(sCols) & ")")
                End Using
            End If
            If oParams IsNot Nothing Then sText = TSqlToPg.PBindParams(sText, oParams)
            If oStmt.sKind = "ddl" Then TSqlToPg.PRecordNames(oPg, oStmt, sDatabase, oTrans)
            If bTrace Then Console.WriteLine("pg> " & sText)
            Using oCmd As New NpgsqlCommand(sText, oPg, oTrans)
                Dim oRows As New List(Of Object())
                Dim aCols As TdsColumn() = Nothing
                Dim lCount As Long
                ' Inside a transaction a failed statement is undone alone, as on SQL Server.
                If oTrans IsNot Nothing Then PRunPg("SAVEPOINT tds_stmt")
                Try
                    Using r = oCmd.ExecuteReader()
                        Do
                            If r.FieldCount > 0 AndAlso aCols Is Nothing AndAlso oStmt.bFmtOnly Then
                                aCols = PColumns(r, oTrans2)
                            ElseIf r.FieldCount > 0 AndAlso aCols Is Nothing AndAlso Not (r.FieldCount = 1 AndAlso r.GetDataTypeName(0) = "void") Then
                                aCols = PColumns(r, oTrans2)
                                While r.Read()
                                    Dim v(r.FieldCount - 1) As Object
                                    r.GetValues(v)
                                    oRows.Add(v)
                                End While
                            End If
                        Loop While r.NextResult()
                        lCount = Math.Max(r.RecordsAffected, 0)
                    End Using
                Catch ex As PostgresException When oTrans IsNot Nothing
                    PRunPg("ROLLBACK TO SAVEPOINT tds_stmt")
                    Throw
                End Try
                If oTrans IsNot Nothing Then PRunPg("RELEASE SAVEPOINT tds_stmt")
                ' A procedure whose result columns come from its arguments (@sFields ...) returns the T-SQL it
                ' would EXEC(...) as column tds_exec: run here, its results being the procedure's.
                If aCols IsNot Nothing AndAlso aCols.Length = 1 AndAlso aCols(0).sName = "tds_exec" Then
                    For Each v In oRows
                        Dim oBatch = TSqlToPg.PTranslate(CStr(v(0)), sDatabase, oTrans IsNot Nothing)
                        For Each st In oBatch.oStatements : PExecute(st, Nothing, oBatch, bDoneToken) : Next
                    Next
                    If oRows.Count = 0 Then PDone(bDoneToken, 0, 0)
                    Return
                End If
                If aCols IsNot Nothing AndAlso oStmt.sKind <> "nores" Then
                    If oStmt.bBrowse Then PKeyInfo(aCols)
                    PWriteResult(aCols, oRows, oStmt.bBrowse)
                    lCount = oRows.Count
                End If
                Dim iCurCmd = If(aCols IsNot Nothing, &HC1, Array.IndexOf({"insert", "delete", "update"}, sText.Split(" "c)(0).ToLower()) + &HC3)
                If oStmt.bNoCount Then PDone(bDoneToken, 1, 0, iCurCmd) Else PDone(bDoneToken, &H11, lCount, iCurCmd)
            End Using
        End Sub

        Private Sub PRunPg(ByVal sSql As String)
            Using oCmd As New NpgsqlCommand(sSql, oPg, oTrans) : oCmd.ExecuteNonQuery() : End Using
        End Sub

        ' sp_executesql (proc id 10 or by name): the statement, its declarations, then the named values.
        Private Sub PRpc(ByVal a As Byte())
            Dim i = PHeadersLength(a)
            Dim iNameLen = BitConverter.ToUInt16(a, i) : i += 2
            Dim sProc As String
            If iNameLen = &HFFFF Then
                sProc = If(BitConverter.ToUInt16(a, i) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(a, i)) : i += 2
            Else
                sProc = Encoding.Unicode.GetString(a, i, iNameLen * 2) : i += iNameLen * 2
            End If
            i += 2
            Dim oValues As New List(Of KeyValuePair(Of String, String))
            While i < a.Length AndAlso a(i) <> &H80 AndAlso a(i) <> &HFF
                Dim sName = Encoding.Unicode.GetString(a, i + 1, a(i) * 2) : i += 1 + a(i) * 2 + 1
                oValues.Add(New KeyValuePair(Of String, String)(sName, TdsParam.PRead(a, i)))
            End While
            If sProc.ToLower() <> "sp_executesql" OrElse oValues.Count = 0 Then
                PError(2812, "Could not find stored procedure '" & sProc & "'.")
                PDone(&HFE, 2, 0)
                Return
            End If
            Dim oParams As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For k = 2 To oValues.Count - 1
                oParams(oValues(k).Key) = oValues(k).Value
            Next
            Dim sStmt = oValues(0).Value
            sStmt = sStmt.Substring(1, sStmt.Length - 2).Replace("''", "'")
            Dim bOk = PBatch(sStmt, oParams, True)
            oW.Write(CByte(&H79)) : oW.Write(0)
            PDone(&HFE, If(bOk, 0, 2), 0)
        End Sub
#End Region

#Region "results"
        Private Function PColumns(ByVal r As NpgsqlDataReader, ByVal oBatch As TSqlToPg.TSqlBatch) As TdsColumn()
            Dim oSchema = r.GetColumnSchema()
            Dim a(r.FieldCount - 1) As TdsColumn
            For i = 0 To a.Length - 1
                Dim s = oSchema(i)
                Dim c As New TdsColumn With {.sName = TSqlToPg.PSpell(s.ColumnName, oBatch, sDatabase)}
                Select Case s.PostgresType.InternalName
                    Case "int2" : c.bType = &H26 : c.iLen = 2
                    Case "int4", "oid" : c.bType = &H26 : c.iLen = 4
                    Case "int8" : c.bType = &H26 : c.iLen = If(s.TableOID = 0, 4, 8)
                    Case "bool" : c.bType = &H68 : c.iLen = 1
                    Case "float4" : c.bType = &H6D : c.iLen = 4
                    Case "float8" : c.bType = &H6D : c.iLen = 8
                    Case "numeric", "money" : c.bType = &H6A : c.iLen = 17 : c.bPrec = 38 : c.bScale = CByte(If(s.NumericScale, 255))
                    Case "timestamp", "timestamptz", "date" : c.bType = &H6F : c.iLen = 8
                    Case "bytea" : c.bType = &HA5 : c.iLen = &HFFFF
                    Case "uuid" : c.bType = &H24 : c.iLen = 16
                    Case Else
                        c.bType = &HE7
                        c.iLen = If(s.ColumnSize.HasValue AndAlso s.ColumnSize.Value > 0 AndAlso s.ColumnSize.Value <= 4000, s.ColumnSize.Value * 2, &HFFFF)
                End Select
                c.sTable = If(s.TableOID <> 0, s.TableOID.ToString(), Nothing)
                c.sBaseName = If(s.ColumnAttributeNumber.HasValue, s.ColumnAttributeNumber.Value.ToString(), Nothing)
                a(i) = c
            Next
            Return a
        End Function

        ' Browse mode: base table, key and identity of each column, from PostgreSQL's catalogue.
        Private Sub PKeyInfo(ByVal aCols As TdsColumn())
            Dim sb As New StringBuilder
            For i = 0 To aCols.Length - 1
                If aCols(i).sTable IsNot Nothing AndAlso aCols(i).sBaseName IsNot Nothing Then sb.Append(If(sb.Length = 0, "", ",") & "(" & i & "," & aCols(i).sTable & "," & aCols(i).sBaseName & ")")
                aCols(i).sTable = Nothing
            Next
            If sb.Length = 0 Then Return
            Using oCmd As New NpgsqlCommand("SELECT v.i, t.relname::text, a.attname::text, " &
                "EXISTS (SELECT 1 FROM pg_index x WHERE x.indrelid = a.attrelid AND x.indisprimary AND a.attnum = ANY (x.indkey)), " &
                "(a.attidentity <> '' OR coalesce(pg_get_expr(d.adbin, d.adrelid), '') LIKE 'nextval%') " &
                "FROM (VALUES " & sb.ToString() & ") AS v(i, r, n) JOIN pg_attribute a ON a.attrelid = v.r AND a.attnum = v.n " &
                "JOIN pg_class t ON t.oid = a.attrelid LEFT JOIN pg_attrdef d ON d.adrelid = a.attrelid AND d.adnum = a.attnum", oPg, oTrans)
                Using r = oCmd.ExecuteReader()
                    While r.Read()
                        Dim c = aCols(r.GetInt32(0))
                        c.sTable = TSqlToPg.PSpell(r.GetString(1), Nothing, sDatabase)
                        c.sBaseName = TSqlToPg.PSpell(r.GetString(2), Nothing, sDatabase)
                        c.bKey = r.GetBoolean(3) : c.bIdentity = r.GetBoolean(4)
                    End While
                End Using
            End Using
        End Sub

        Private Sub PWriteResult(ByVal aCols As TdsColumn(), ByVal oRows As List(Of Object()), ByVal bBrowse As Boolean)
            For i = 0 To aCols.Length - 1
                Dim c = aCols(i)
                If c.bType = &H6A AndAlso c.bScale = 255 Then
                    c.bScale = 0
                    For Each v In oRows
                        If TypeOf v(i) Is Decimal Then c.bScale = CByte(Math.Max(c.bScale, (Decimal.GetBits(CDec(v(i)))(3) >> 16) And 255))
                    Next
                End If
            Next
            oW.Write(CByte(&H81)) : oW.Write(CUShort(aCols.Length))
            For Each c In aCols
                oW.Write(0) : oW.Write(CUShort(If(c.bIdentity, &H19, &H9)))
                oW.Write(c.bType)
                Select Case c.bType
                    Case &HE7 : oW.Write(CUShort(c.iLen)) : oW.Write(aCollation)
                    Case &HA5 : oW.Write(CUShort(c.iLen))
                    Case &H6A : oW.Write(CByte(17)) : oW.Write(c.bPrec) : oW.Write(c.bScale)
                    Case Else : oW.Write(CByte(c.iLen))
                End Select
                PBVarChar(c.sName)
            Next
            If bBrowse Then PBrowseTokens(aCols)
            For Each v In oRows
                oW.Write(CByte(&HD1))
                For i = 0 To aCols.Length - 1
                    PWriteValue(aCols(i), v(i))
                Next
            Next
        End Sub

        ' TABNAME and COLINFO: what SqlCommandBuilder reads as BaseTableName, IsKey and IsExpression.
        Private Sub PBrowseTokens(ByVal aCols As TdsColumn())
            Dim oTables As New List(Of String)
            For Each c In aCols
                If c.sTable IsNot Nothing AndAlso Not oTables.Contains(c.sTable) Then oTables.Add(c.sTable)
            Next
            Dim iLen = 0
            For Each t In oTables : iLen += 3 + 2 * t.Length : Next
            oW.Write(CByte(&HA4)) : oW.Write(CUShort(iLen))
            For Each t In oTables : oW.Write(CByte(1)) : PUsVarChar(t) : Next
            iLen = 0
            For Each c In aCols : iLen += 3 + If(c.sTable IsNot Nothing AndAlso c.sBaseName <> c.sName, 1 + 2 * c.sBaseName.Length, 0) : Next
            oW.Write(CByte(&HA5)) : oW.Write(CUShort(iLen))
            For i = 0 To aCols.Length - 1
                Dim c = aCols(i)
                oW.Write(CByte(i + 1))
                If c.sTable Is Nothing Then
                    oW.Write(CByte(0)) : oW.Write(CByte(4))
                Else
                    oW.Write(CByte(oTables.IndexOf(c.sTable) + 1))
                    oW.Write(CByte(If(c.bKey, 8, 0) Or If(c.sBaseName <> c.sName, &H20, 0)))
                    If c.sBaseName <> c.sName Then PBVarChar(c.sBaseName)
                End If
            Next
        End Sub

        Private Sub PWriteValue(ByVal c As TdsColumn, ByVal v As Object)
            Dim bNull = v Is Nothing OrElse TypeOf v Is DBNull
            Select Case c.bType
                Case &HE7, &HA5
                    Dim a As Byte()
                    If bNull Then
                        a = Nothing
                    ElseIf c.bType = &HA5 Then
                        a = CType(v, Byte())
                    Else
                        a = Encoding.Unicode.GetBytes(If(TypeOf v Is DateTime, CDate(v).ToString("yyyy-MM-dd HH:mm:ss"), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                    End If
                    If c.iLen <> &HFFFF Then
                        If a Is Nothing Then oW.Write(CUShort(&HFFFF)) Else oW.Write(CUShort(a.Length)) : oW.Write(a)
                    ElseIf a Is Nothing Then
                        oW.Write(-1L)
                    Else
                        oW.Write(CLng(a.Length))
                        If a.Length > 0 Then oW.Write(a.Length) : oW.Write(a)
                        oW.Write(0)
                    End If
                    Return
            End Select
            If bNull Then oW.Write(CByte(0)) : Return
            oW.Write(CByte(c.iLen))
            Select Case c.bType
                Case &H26
                    Select Case c.iLen
                        Case 2 : oW.Write(Convert.ToInt16(v))
                        Case 4 : oW.Write(Convert.ToInt32(v))
                        Case Else : oW.Write(Convert.ToInt64(v))
                    End Select
                Case &H68 : oW.Write(CByte(If(CBool(v), 1, 0)))
                Case &H6D : If c.iLen = 4 Then oW.Write(Convert.ToSingle(v)) Else oW.Write(Convert.ToDouble(v))
                Case &H24 : oW.Write(CType(v, Guid).ToByteArray())
                Case &H6F
                    Dim d = Convert.ToDateTime(v)
                    Dim iDays = CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)
                    Dim lTicks = CLng(Math.Round(d.TimeOfDay.Ticks / 10000000.0 * 300))
                    If lTicks >= 25920000 Then iDays += 1 : lTicks = 0
                    oW.Write(iDays) : oW.Write(CUInt(lTicks))
                Case &H6A
                    Dim d = Math.Round(Convert.ToDecimal(v), c.bScale, MidpointRounding.AwayFromZero)
                    oW.Write(CByte(If(d < 0, 0, 1)))
                    Dim m = Decimal.Truncate(Math.Abs(d) * CDec(Math.Pow(10, c.bScale)))
                    Dim b = Decimal.GetBits(m)
                    oW.Write(b(0)) : oW.Write(b(1)) : oW.Write(b(2)) : oW.Write(0)
            End Select
        End Sub
#End Region

#Region "databases"
        ' CREATE/DROP DATABASE, BACKUP DATABASE (a plain SQL dump of the database's tables, views and
        ' functions and of its spelled names) and RESTORE DATABASE (the dump loaded into a new database).
        Private Sub PAdmin(ByVal oStmt As TSqlStatement)
            Dim sDB = oStmt.sText.ToLower()
            Select Case oStmt.sKind
                Case "createdb" : PAdminSql("CREATE DATABASE " & sDB & TdsServer.sNewDB)
                Case "dropdb" : PAdminSql("DROP DATABASE IF EXISTS " & sDB & " WITH (FORCE)") : TdsServer.PForget(sDB)
                Case "backup"
                    Dim sDump = PTool("pg_dump", "--no-owner --no-acl -n public " & sDB)
                    ' A backup made WITH PASSWORD restores only with the same password.
                    Dim sb As New StringBuilder(If(oStmt.sPassword = "", "", "-- password " & PHash(oStmt.sPassword) & vbLf))
                    sb.Append(Text.RegularExpressions.Regex.Replace(sDump, "^(CREATE SCHEMA public|COMMENT ON SCHEMA public .*);$", "-- $1", Text.RegularExpressions.RegexOptions.Multiline))
                    Using oCon As New NpgsqlConnection(TdsServer.PPgConString(sDB, sUser, sPassword))
                        oCon.Open()
                        Using oCmd As New NpgsqlCommand("SELECT lname, name FROM tds.names", oCon), r = oCmd.ExecuteReader()
                            While r.Read()
                                sb.Append("INSERT INTO tds.names VALUES ('" & r.GetString(0).Replace("'", "''") & "', '" & r.GetString(1).Replace("'", "''") & "') ON CONFLICT DO NOTHING;" & vbLf)
                            End While
                        End Using
                    End Using
                    File.WriteAllText(oStmt.sPath, sb.ToString())
                Case "restore"
                    If Not File.Exists(oStmt.sPath) Then Throw New IOException("Cannot open backup device '" & oStmt.sPath & "'. Operating system error 2(The system cannot find the file specified.).")
                    Dim sFirst = File.ReadLines(oStmt.sPath).FirstOrDefault()
                    If sFirst IsNot Nothing AndAlso sFirst.StartsWith("-- password ") AndAlso sFirst <> "-- password " & PHash(oStmt.sPassword) Then
                        Throw New IOException("The media set has a password. Access is denied due to a password failure.")
                    End If
                    PAdminSql("DROP DATABASE IF EXISTS " & sDB & " WITH (FORCE)")
                    TdsServer.PForget(sDB)
                    PAdminSql("CREATE DATABASE " & sDB & TdsServer.sNewDB)
                    Using oCon As New NpgsqlConnection(TdsServer.PPgConString(sDB, sUser, sPassword))
                        oCon.Open()
                        TdsServer.PPrepare(oCon)
                    End Using
                    PTool("psql", "-q -v ON_ERROR_STOP=1 -d " & sDB & " -f """ & oStmt.sPath & """")
            End Select
        End Sub

        Private Shared Function PHash(ByVal s As String) As String
            Using o = System.Security.Cryptography.SHA256.Create()
                Return BitConverter.ToString(o.ComputeHash(Encoding.UTF8.GetBytes(s))).Replace("-", "")
            End Using
        End Function

        Private Sub PAdminSql(ByVal sSql As String)
            Using oCon As New NpgsqlConnection(TdsServer.PPgConString("postgres", sUser, sPassword))
                oCon.Open()
                Using oCmd As New NpgsqlCommand(sSql, oCon) : oCmd.ExecuteNonQuery() : End Using
            End Using
        End Sub

        Private Function PTool(ByVal sExe As String, ByVal sArgs As String) As String
            Dim oCon As New NpgsqlConnectionStringBuilder(TdsServer.sPgServer)
            Dim oInfo As New ProcessStartInfo(sExe, "-h " & oCon.Host & " -p " & oCon.Port & " -U """ & sUser & """ " & sArgs) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            oInfo.EnvironmentVariables("PGPASSWORD") = sPassword
            Using p = Process.Start(oInfo)
                Dim tErr = p.StandardError.ReadToEndAsync()
                Dim sOut = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New IOException(sExe & ": " & tErr.Result)
                Return sOut
            End Using
        End Function
#End Region
    End Class

    ' Values of RPC parameters, read from their TYPE_INFO and written as PostgreSQL literals.
    Friend Module TdsParam
        Public Function PRead(ByVal a As Byte(), ByRef i As Integer) As String
            Dim bType = a(i) : i += 1
            Dim bScale As Byte = 0, iMax As Integer = 0
            Select Case bType
                Case &H26, &H68, &H6D, &H6F, &H6E, &H24 : iMax = a(i) : i += 1
                Case &H6A, &H6C : i += 2 : bScale = a(i) : i += 1
                Case &HE7, &HA7, &HEF, &HAF : iMax = BitConverter.ToUInt16(a, i) : i += 7
                Case &HA5, &HAD : iMax = BitConverter.ToUInt16(a, i) : i += 2
                Case &H63, &H23, &H22 : iMax = -1 : i += If(bType = &H22, 4, 9) ' text, ntext, image: length, collation
                Case &H28
                Case &H29, &H2A, &H2B : bScale = a(i) : i += 1
                Case Else : Throw New NotSupportedException("parameter type 0x" & Hex(bType))
            End Select
            Dim d As Byte()
            If iMax = -1 OrElse bType = &HE7 OrElse bType = &HA7 OrElse bType = &HEF OrElse bType = &HAF OrElse bType = &HA5 OrElse bType = &HAD Then
                If iMax = -1 Then
                    Dim n = BitConverter.ToInt32(a, i) : i += 4
                    If n = -1 Then Return "NULL"
                    d = New Byte(n - 1) {} : Array.Copy(a, i, d, 0, n) : i += n
                ElseIf iMax = &HFFFF Then
                    Dim lTotal = BitConverter.ToInt64(a, i) : i += 8
                    If lTotal = -1 Then Return "NULL"
                    Dim ms As New MemoryStream
                    Do
                        Dim n = BitConverter.ToInt32(a, i) : i += 4
                        If n = 0 Then Exit Do
                        ms.Write(a, i, n) : i += n
                    Loop
                    d = ms.ToArray()
                Else
                    Dim n = BitConverter.ToUInt16(a, i) : i += 2
                    If n = &HFFFF Then Return "NULL"
                    d = New Byte(n - 1) {} : Array.Copy(a, i, d, 0, n) : i += n
                End If
            Else
                Dim n = a(i) : i += 1
                If n = 0 Then Return "NULL"
                d = New Byte(n - 1) {} : Array.Copy(a, i, d, 0, n) : i += n
            End If
            Dim s As String
            Select Case bType
                Case &HE7, &HEF, &H63 : s = Encoding.Unicode.GetString(d)
                Case &HA7, &HAF, &H23 : s = Encoding.Default.GetString(d)
                Case &HA5, &HAD, &H22 : s = "\x" & BitConverter.ToString(d).Replace("-", "")
                Case &H26
                    s = If(d.Length = 1, d(0).ToString(), If(d.Length = 2, BitConverter.ToInt16(d, 0).ToString(), If(d.Length = 4, BitConverter.ToInt32(d, 0).ToString(), BitConverter.ToInt64(d, 0).ToString())))
                Case &H68 : s = If(d(0) <> 0, "1", "0")
                Case &H6D : s = If(d.Length = 4, BitConverter.ToSingle(d, 0).ToString("R", Globalization.CultureInfo.InvariantCulture), BitConverter.ToDouble(d, 0).ToString("R", Globalization.CultureInfo.InvariantCulture))
                Case &H6E
                    Dim l = If(d.Length = 4, BitConverter.ToInt32(d, 0), (CLng(BitConverter.ToInt32(d, 0)) << 32) Or BitConverter.ToUInt32(d, 4))
                    s = (l / 10000D).ToString(Globalization.CultureInfo.InvariantCulture)
                Case &H24 : s = New Guid(d).ToString()
                Case &H6F
                    Dim dt = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0))
                    dt = dt.AddMilliseconds(If(d.Length = 8, BitConverter.ToUInt32(d, 4) * 10.0 / 3, BitConverter.ToUInt16(d, 2) * 60000.0))
                    s = dt.ToString("yyyy-MM-dd HH:mm:ss.fff")
                Case &H6A, &H6C
                    Dim b(15) As Byte
                    Array.Copy(d, 1, b, 0, Math.Min(12, d.Length - 1))
                    Dim m As New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), d(0) = 0, bScale)
                    s = m.ToString(Globalization.CultureInfo.InvariantCulture)
                Case Else
                    ' date / time / datetime2: days since 0001-01-01 after the time's ticks.
                    Dim iTimeLen = d.Length - If(bType = &H29, 0, 3) - If(bType = &H2B, 2, 0)
                    Dim lTicks As Long = 0
                    For k = iTimeLen - 1 To 0 Step -1 : lTicks = lTicks * 256 + d(k) : Next
                    lTicks *= CLng(Math.Pow(10, 7 - bScale))
                    Dim iDays = If(bType = &H29, 0, d(iTimeLen) Or (CInt(d(iTimeLen + 1)) << 8) Or (CInt(d(iTimeLen + 2)) << 16))
                    s = New DateTime(lTicks + TimeSpan.TicksPerDay * iDays).ToString(If(bType = &H29, "HH:mm:ss.fffffff", "yyyy-MM-dd HH:mm:ss.fffffff"))
            End Select
            Return "'" & s.Replace("'", "''") & "'"
        End Function
    End Module
End Namespace
