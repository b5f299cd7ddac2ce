' Stands in for SQL Server's T-SQL parser: rewrites the T-SQL forms the program sends into PostgreSQL
' ([brackets], N'...', #temp tables, db..name, TOP n, alias = expr, INSERT without INTO, DELETE without
' FROM, UPDATE ... FROM, isnull/convert/datediff/dateadd, T-SQL type names, IDENTITY, @@IDENTITY, SET
' options, EXEC, USE, CREATE/DROP/BACKUP/RESTORE DATABASE) and spells result names as the schema does.
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace SqlServerStandIn

    Public Class TSqlStatement
        ' select, dml, ddl, exec, nores, begin, commit, rollback, use, createdb, dropdb, backup, restore
        Public sKind As String
        Public sText As String
        Public sPath As String, sPassword As String = ""
        Public bNoCount As Boolean, bFmtOnly As Boolean, bBrowse As Boolean
        Public oNames As New List(Of String)
        ' INSERT INTO T SELECT/VALUES without a column list: T, and where its columns go in sText.
        Public sInsert As String, iInsertAt As Integer
    End Class

    Friend Class Tok
        Public k As Char   ' i identifier, s string, n number, o operator
        Public t As String
        Public Sub New(ByVal kind As Char, ByVal text As String)
            k = kind : t = text
        End Sub
        Public Function PIs(ByVal ParamArray a As String()) As Boolean
            If k <> "i"c AndAlso k <> "o"c Then Return False
            For Each s In a
                If String.Equals(t, s, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function
    End Class

    Public Module TSqlToPg
        Public Class TSqlBatch
            Public oStatements As New List(Of TSqlStatement)
            Public oLocal As New Dictionary(Of String, String)
        End Class

        Private ReadOnly oStarts As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "select", "insert", "update", "delete", "create", "alter", "drop", "truncate", "declare", "set", "exec", "execute",
            "if", "while", "begin", "commit", "rollback", "print", "return", "use", "kill", "backup", "restore", "dbcc", "go", "with"}
        Private ReadOnly oKeywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "create", "alter", "drop", "table", "view", "proc", "procedure", "function", "returns", "as", "select", "into", "from",
            "where", "and", "or", "not", "null", "primary", "key", "default", "constraint", "identity", "int", "integer", "varchar",
            "nvarchar", "char", "nchar", "decimal", "numeric", "money", "datetime", "smalldatetime", "bit", "text", "ntext", "image",
            "float", "real", "smallint", "tinyint", "bigint", "on", "join", "left", "right", "inner", "outer", "cross", "full",
            "group", "by", "order", "having", "union", "all", "distinct", "case", "when", "then", "else", "end", "in", "is", "like",
            "between", "exists", "values", "clustered", "nonclustered", "unique", "references", "foreign", "check", "with", "top",
            "asc", "desc", "add", "column", "begin", "declare", "set", "insert", "update", "delete", "index", "language", "if"}
        Private ReadOnly oTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"nvarchar", "varchar"}, {"nchar", "char"}, {"ntext", "text"}, {"datetime", "timestamp(3)"}, {"smalldatetime", "timestamp(0)"},
            {"money", "numeric(19,4)"}, {"smallmoney", "numeric(10,4)"}, {"tinyint", "smallint"}, {"bit", "boolean"},
            {"image", "bytea"}, {"uniqueidentifier", "uuid"}, {"sysname", "varchar(128)"}}

#Region "tokens"
        Private Function PTokens(ByVal s As String) As List(Of Tok)
            Dim a As New List(Of Tok)
            Dim i = 0
            While i < s.Length
                Dim c = s(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "-"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "-"c Then
                    While i < s.Length AndAlso s(i) <> vbLf : i += 1 : End While
                ElseIf c = "/"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "*"c Then
                    Dim j = s.IndexOf("*/", i + 2)
                    i = If(j < 0, s.Length, j + 2)
                ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < s.Length AndAlso s(i + 1) = "'"c) Then
                    Dim j = If(c = "'"c, i + 1, i + 2)
                    Dim sb As New StringBuilder("'")
                    Do While j < s.Length
                        If s(j) = "'"c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = "'"c Then sb.Append("''") : j += 2 : Continue Do
                            Exit Do
                        End If
                        sb.Append(s(j)) : j += 1
                    Loop
                    a.Add(New Tok("s"c, sb.Append("'").ToString())) : i = j + 1
                ElseIf c = "$"c AndAlso Regex.IsMatch(s.Substring(i), "^\$\w*\$") Then
                    Dim sTag = Regex.Match(s.Substring(i), "^\$\w*\$").Value
                    Dim j = s.IndexOf(sTag, i + sTag.Length)
                    j = If(j < 0, s.Length, j + sTag.Length)
                    a.Add(New Tok("s"c, s.Substring(i, j - i))) : i = j
                ElseIf c = "["c OrElse c = """"c Then
                    Dim sEnd = If(c = "["c, "]"c, """"c)
                    Dim j = i + 1
                    Dim sb As New StringBuilder
                    Do While j < s.Length
                        If s(j) = sEnd Then
                            If j + 1 < s.Length AndAlso s(j + 1) = sEnd Then sb.Append(sEnd) : j += 2 : Continue Do
                            Exit Do
                        End If
                        sb.Append(s(j)) : j += 1
                    Loop
                    Dim sName = sb.ToString()
                    a.Add(New Tok("i"c, If(Regex.IsMatch(sName, "^[#A-Za-z_\p{L}][\w$#@]*$"), sName, """" & sName.ToLower().Replace("""", """""") & """"))) : i = j + 1
                ElseIf c = "0"c AndAlso i + 1 < s.Length AndAlso (s(i + 1) = "x"c OrElse s(i + 1) = "X"c) Then
                    Dim m = Regex.Match(s.Substring(i), "^0[xX][0-9A-Fa-f]*")
                    a.Add(New Tok("s"c, "'\x" & m.Value.Substring(2) & "'::bytea")) : i += m.Length
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1))) Then
                    Dim m = Regex.Match(s.Substring(i, Math.Min(100, s.Length - i)), "^(\d*\.?\d+([eE][-+]?\d+)?|\d+\.)")
                    a.Add(New Tok("n"c, m.Value)) : i += m.Length
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                    Dim j = i + 1
                    While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "@"c OrElse s(j) = "#"c OrElse s(j) = "$"c)
                        j += 1
                    End While
                    a.Add(New Tok("i"c, s.Substring(i, j - i))) : i = j
                Else
                    Dim sOp = If(i + 1 < s.Length, s.Substring(i, 2), "")
                    If sOp = "<=" OrElse sOp = ">=" OrElse sOp = "<>" OrElse sOp = "!=" OrElse sOp = "::" Then
                        a.Add(New Tok("o"c, sOp)) : i += 2
                    ElseIf (c = "="c OrElse c = ">"c) AndAlso a.Count > 0 AndAlso (a(a.Count - 1).t = "<" OrElse a(a.Count - 1).t = ">" OrElse a(a.Count - 1).t = "!") Then
                        a(a.Count - 1).t &= c : i += 1
                    Else
                        a.Add(New Tok("o"c, c.ToString())) : i += 1
                    End If
                End If
            End While
            Return a
        End Function

        Private Function PText(ByVal a As List(Of Tok)) As String
            Dim sb As New StringBuilder
            For i = 0 To a.Count - 1
                If i > 0 AndAlso Not (a(i).t = "." OrElse a(i - 1).t = "." OrElse (a(i).t = "(" AndAlso a(i - 1).k = "i"c)) Then sb.Append(" ")
                sb.Append(a(i).t)
            Next
            Return sb.ToString()
        End Function

        ' The index after the parenthesis group that starts at i (a(i) = "(").
        Private Function PClose(ByVal a As List(Of Tok), ByVal i As Integer) As Integer
            Dim d = 0
            For j = i To a.Count - 1
                If a(j).t = "(" Then d += 1
                If a(j).t = ")" Then d -= 1 : If d = 0 Then Return j + 1
            Next
            Return a.Count
        End Function

        ' The arguments of the call whose "(" is at i, each as its tokens.
        Private Function PArgs(ByVal a As List(Of Tok), ByVal i As Integer) As List(Of List(Of Tok))
            Dim r As New List(Of List(Of Tok)) From {New List(Of Tok)}
            Dim d = 0
            For j = i + 1 To PClose(a, i) - 2
                If a(j).t = "(" Then d += 1
                If a(j).t = ")" Then d -= 1
                If a(j).t = "," AndAlso d = 0 Then r.Add(New List(Of Tok)) Else r(r.Count - 1).Add(a(j))
            Next
            Return r
        End Function
#End Region

#Region "batch"
        Public Function PTranslate(ByVal sSql As String, ByVal sDatabase As String, ByVal bInTran As Boolean) As TSqlBatch
            Dim oBatch As New TSqlBatch
            Dim aAll = PTokens(sSql)
            ' A batch that starts with a procedure's name is a call of it, as on SQL Server.
            If aAll.Count > 0 AndAlso aAll(0).k = "i"c AndAlso Not oStarts.Contains(aAll(0).t) Then aAll.Insert(0, New Tok("i"c, "exec"))
            For Each t In aAll
                If t.k = "i"c AndAlso t.t.ToLower() <> t.t AndAlso Not t.t.StartsWith("""") Then oBatch.oLocal(t.t.ToLower()) = t.t
            Next
            Dim bNoCount = False, bFmtOnly = False, bBrowse = False
            For Each a In PSplit(aAll)
                Dim st As New TSqlStatement With {.bNoCount = bNoCount, .bFmtOnly = bFmtOnly, .bBrowse = bBrowse}
                Dim sFirst = a(0).t.ToLower()
                If sFirst = "execute" Then sFirst = "exec"
                Select Case sFirst
                    Case "go", "print", "dbcc", "return" : Continue For
                    Case "set"
                        Dim bOn = a.Count > 2 AndAlso a(2).PIs("on")
                        Select Case a(1).t.ToLower()
                            Case "nocount" : bNoCount = bOn
                            Case "fmtonly" : bFmtOnly = bOn
                            Case "no_browsetable" : bBrowse = bOn
                        End Select
                        If Not a(1).t.StartsWith("@") Then Continue For
                    Case "begin"
                        If a.Count > 1 AndAlso a(1).PIs("tran", "transaction") Then st.sKind = "begin"
                    Case "commit", "rollback" : st.sKind = sFirst
                    Case "use" : st.sKind = "use" : st.sText = a(1).t
                    Case "kill" : st.sKind = "nores" : st.sText = "SELECT pg_terminate_backend(" & a(1).t & ")"
                    Case "backup", "restore"
                        If Not a(1).PIs("database") Then Continue For
                        st.sKind = sFirst : st.sText = a(2).t
                        Dim k = a.FindIndex(Function(x) x.PIs("disk"))
                        st.sPath = PUnquote(a(k + 2).t).Replace("\", "/")
                        k = a.FindIndex(Function(x) x.PIs("password"))
                        If k > 0 Then st.sPassword = PUnquote(a(k + 2).t)
                    Case "create", "drop"
                        If a(1).PIs("database") Then st.sKind = If(sFirst = "create", "createdb", "dropdb") : st.sText = a(2).t
                    Case "exec"
                        If a(1).PIs("CShrinkNBackup") Then
                            st.sKind = "backup" : st.sText = PUnquote(a(2).t) : st.sPath = PUnquote(a(4).t).Replace("\", "/")
                            If a.Count > 6 Then st.sPassword = PUnquote(a(6).t)
                        End If
                End Select
                If st.sKind Is Nothing AndAlso sFirst = "if" Then
                    ' IF cond statement: a PostgreSQL DO block.
                    st.sKind = "dml"
                    st.sText = "DO $tds$BEGIN " & PIf(a, bInTran) & "; END$tds$"
                End If
                If st.sKind Is Nothing Then
                    For Each t In a
                        If t.k = "i"c AndAlso t.t.ToLower() <> t.t AndAlso Regex.IsMatch(t.t, "^[A-Za-z_][\w$]*$") AndAlso Not oKeywords.Contains(t.t) Then st.oNames.Add(t.t)
                    Next
                    PRewrite(a, bInTran)
                    If sFirst = "exec" Then
                        st.sKind = "exec" : PExec(a)
                    ElseIf sFirst = "select" OrElse sFirst = "with" Then
                        st.sKind = If(a.Exists(Function(x) x.PIs("into")), "ddl", "select")
                    ElseIf sFirst = "create" OrElse sFirst = "alter" OrElse sFirst = "drop" Then
                        st.sKind = "ddl"
                    Else
                        st.sKind = "dml"
                    End If
                    If st.sKind <> "ddl" Then st.oNames.Clear()
                    st.sText = PText(a)
                    If a(0).PIs("insert") AndAlso a.Count > 3 AndAlso a(3).PIs("select", "values") Then st.sInsert = a(2).t : st.iInsertAt = PText(a.GetRange(0, 3)).Length
                End If
                oBatch.oStatements.Add(st)
            Next
            Return oBatch
        End Function

        ' IF cond statement, where the statement may be an IF again.
        Private Function PIf(ByVal a As List(Of Tok), ByVal bInTran As Boolean) As String
            If Not a(0).PIs("if") Then PRewrite(a, bInTran) : Return PText(a)
            Dim d = 0, k = 1
            While k < a.Count AndAlso Not (d = 0 AndAlso a(k).k = "i"c AndAlso oStarts.Contains(a(k).t))
                If a(k).t = "(" Then d += 1
                If a(k).t = ")" Then d -= 1
                k += 1
            End While
            Dim oCond = a.GetRange(1, k - 1)
            PRewrite(oCond, bInTran)
            Return "IF " & PText(oCond) & " THEN " & PIf(a.GetRange(k, a.Count - k), bInTran) & "; END IF"
        End Function

        Private Function PUnquote(ByVal s As String) As String
            Return If(s.StartsWith("'"), s.Substring(1, s.Length - 2).Replace("''", "'"), s)
        End Function

        ' Splits a batch into statements: T-SQL needs no semicolons between them.
        Private Function PSplit(ByVal aAll As List(Of Tok)) As List(Of List(Of Tok))
            Dim r As New List(Of List(Of Tok))
            Dim cur As List(Of Tok) = Nothing
            Dim d = 0, bSet = False, bBody = False, bIf = False, sHead = ""
            For i = 0 To aAll.Count - 1
                Dim t = aAll(i)
                If t.t = "(" Then d += 1
                If t.t = ")" Then d -= 1
                If t.t = ";" AndAlso d = 0 Then cur = Nothing : Continue For
                Dim bNew = cur Is Nothing OrElse t.PIs("go")
                If Not bNew AndAlso d = 0 AndAlso t.k = "i"c AndAlso oStarts.Contains(t.t) AndAlso Not bBody Then
                    Dim p = cur(cur.Count - 1)
                    Select Case t.t.ToLower()
                        Case "select"
                            bNew = Not (p.PIs("union", "all", "except", "intersect", "(", "as") OrElse
                                (sHead = "insert" AndAlso Not cur.Exists(Function(x) x.PIs("select", "values"))))
                        Case "set" : bNew = Not (sHead = "update" AndAlso Not bSet)
                        Case "with" : bNew = False
                        Case "delete", "update" : bNew = Not p.PIs("on")
                        Case "alter", "drop" : bNew = Not (sHead = "alter" AndAlso (cur.Count = 3 OrElse p.t = ","))
                        Case Else : bNew = True
                    End Select
                    If sHead = "begin" AndAlso cur.Count = 1 Then bNew = True
                    ' IF condition statement: the statement belongs to the IF.
                    If bNew AndAlso bIf Then bNew = False : bIf = t.PIs("if") : sHead = t.t.ToLower() : bSet = False
                End If
                If bNew Then
                    cur = New List(Of Tok) : r.Add(cur) : bSet = False : sHead = t.t.ToLower() : bIf = t.PIs("if")
                    bBody = t.PIs("create", "alter") AndAlso i + 1 < aAll.Count AndAlso aAll(i + 1).PIs("view", "proc", "procedure", "function", "trigger")
                End If
                If t.PIs("set") Then bSet = True
                cur.Add(t)
            Next
            r.RemoveAll(Function(x) x.Count = 1 AndAlso x(0).PIs("begin", "end", "go"))
            Return r
        End Function
#End Region

#Region "rewrites"
        Private Sub PRewrite(ByVal a As List(Of Tok), ByVal bInTran As Boolean)
            If a.Count = 0 Then Return
            Dim bDdl = a(0).PIs("create", "alter", "declare")
            Dim i = 0
            While i < a.Count
                Dim t = a(i)
                Dim n = If(i + 1 < a.Count, a(i + 1), New Tok("o"c, ""))
                If t.k = "i"c Then
                    ' db..name, db.dbo.name, dbo.name
                    If n.t = "." AndAlso i + 2 < a.Count AndAlso a(i + 2).t = "." Then a.RemoveRange(i, 3) : Continue While
                    If n.t = "." AndAlso t.PIs("dbo") Then a.RemoveRange(i, 2) : Continue While
                    If n.t = "." AndAlso i + 3 < a.Count AndAlso a(i + 2).PIs("dbo") AndAlso a(i + 3).t = "." Then a.RemoveRange(i, 4) : Continue While
                    Dim s = t.t.ToLower()
                    If s.StartsWith("#") Then t.t = "pg_temp." & t.t.TrimStart("#"c)
                    If s = "@@identity" Then t.t = "tds.identity()"
                    If s = "@@trancount" Then t.t = If(bInTran, "1", "0")
                    If s = "@@error" OrElse s = "@@rowcount" Then t.t = "0"
                    If s = "@@version" Then t.t = "'Microsoft SQL Server 2012 (stand-in on PostgreSQL)'"
                    If s = "like" Then t.t = "ILIKE"
                    If n.t = "(" Then
                        Select Case s
                            Case "isnull" : t.t = "coalesce"
                            Case "scope_identity" : t.t = "tds.identity" : a.RemoveRange(i + 1, 2) : a.Insert(i + 1, New Tok("o"c, "()"))
                            Case "count_big" : t.t = "count"
                            Case "char" : If Not bDdl Then t.t = "chr"
                            Case "datediff", "dateadd", "datepart", "datename"
                                If a(i + 2).k = "i"c Then a(i + 2) = New Tok("s"c, "'" & a(i + 2).t & "'")
                            Case "convert"
                                PConvert(a, i) : Continue While
                            Case "identity"
                                a.RemoveRange(i + 1, PClose(a, i + 1) - i - 1)
                        End Select
                    End If
                    If s = "identity" AndAlso i > 0 AndAlso Not a(i - 1).PIs("@@identity", "tds.identity") AndAlso Not s.StartsWith("@") Then
                        t.t = "GENERATED BY DEFAULT AS IDENTITY"
                    End If
                    If oTypes.ContainsKey(s) AndAlso n.t <> "(" AndAlso Not (i > 0 AndAlso a(i - 1).t = ".") Then t.t = oTypes(s)
                    If (s = "varchar" OrElse s = "nvarchar") AndAlso n.t = "(" AndAlso i + 2 < a.Count AndAlso a(i + 2).PIs("max") Then
                        t.t = "text" : a.RemoveRange(i + 1, 3)
                    ElseIf s = "nvarchar" OrElse s = "nchar" Then
                        t.t = s.Substring(1)
                    End If
                    If s = "select" Then PSelect(a, i)
                    If s = "as" AndAlso n.k = "s"c AndAlso n.t.StartsWith("'") Then n.k = "i"c : n.t = """" & PUnquote(n.t).Replace("""", """""") & """"
                End If
                i += 1
            End While
            ' ALTER VIEW/PROC/FUNCTION as CREATE OR REPLACE; a table constraint after a column needs its comma
            If a.Count > 2 AndAlso a(0).PIs("alter") AndAlso a(1).PIs("view", "proc", "procedure", "function") Then a(0) = New Tok("i"c, "CREATE OR REPLACE")
            If a.Count > 2 AndAlso a(0).PIs("create") AndAlso a(1).PIs("table") Then
                Dim d = 0
                For k = 2 To a.Count - 2
                    If a(k).t = "(" Then d += 1
                    If a(k).t = ")" Then d -= 1
                    If d = 1 AndAlso (a(k).PIs("constraint") OrElse (a(k).PIs("primary", "unique") AndAlso a(k + 1).t = "(") OrElse (a(k).PIs("primary") AndAlso a(k + 2).t = "(")) AndAlso
                        Not a(k - 1).t = "," AndAlso Not a(k - 1).t = "(" AndAlso Not a(k - 2).PIs("constraint") Then a.Insert(k, New Tok("o"c, ",")) : k += 1
                Next
            End If
            ' CLUSTERED, ON [PRIMARY], TEXTIMAGE_ON [PRIMARY]; ALTER TABLE t ADD a int, b int; ALTER COLUMN a type
            a.RemoveAll(Function(x) x.PIs("clustered", "nonclustered"))
            For k = a.Count - 2 To 0 Step -1
                If a(k).PIs("on", "textimage_on") AndAlso a(k + 1).PIs("primary") AndAlso (k + 2 = a.Count OrElse a(k + 2).t <> "(") AndAlso k > 0 AndAlso Not a(k - 1).PIs("key") Then a.RemoveRange(k, 2)
            Next
            If a.Count > 3 AndAlso a(0).PIs("alter") AndAlso a(1).PIs("table") Then
                Dim d = 0
                For k = a.Count - 1 To 3 Step -1
                    If a(k).t = ")" Then d += 1
                    If a(k).t = "(" Then d -= 1
                    If d = 0 AndAlso a(k).t = "," AndAlso a(3).PIs("add") Then a.Insert(k + 1, New Tok("i"c, "ADD"))
                Next
                If a(3).PIs("alter") AndAlso a(4).PIs("column") AndAlso a.Count > 6 Then
                    Dim bNotNull = a(a.Count - 1).PIs("null") AndAlso a(a.Count - 2).PIs("not")
                    If a(a.Count - 1).PIs("null") Then a.RemoveRange(a.Count - If(bNotNull, 2, 1), If(bNotNull, 2, 1))
                    a.Insert(6, New Tok("i"c, "TYPE"))
                    If bNotNull Then a.Add(New Tok("i"c, ", ALTER COLUMN " & a(5).t & " SET NOT NULL"))
                End If
            End If
            ' INSERT without INTO, DELETE without FROM, UPDATE ... FROM
            If a(0).PIs("insert") AndAlso Not a(1).PIs("into") Then a.Insert(1, New Tok("i"c, "INTO"))
            If a(0).PIs("delete") AndAlso Not a(1).PIs("from") Then
                If a.Count > 2 AndAlso a(2).PIs("from") Then a.RemoveAt(1) Else a.Insert(1, New Tok("i"c, "FROM"))
            End If
            If a(0).PIs("update") Then PUpdateFrom(a)
        End Sub

        ' SELECT [DISTINCT] [TOP n] with alias = expr items: LIMIT n at the end of its scope, expr AS alias.
        Private Sub PSelect(ByVal a As List(Of Tok), ByVal i As Integer)
            Dim j = i + 1
            If j < a.Count AndAlso a(j).PIs("distinct", "all") Then j += 1
            If j < a.Count AndAlso a(j).PIs("top") Then
                Dim sLimit As String
                If a(j + 1).t = "(" Then
                    Dim k = PClose(a, j + 1)
                    sLimit = PText(a.GetRange(j + 1, k - j - 1)) : a.RemoveRange(j, k - j)
                Else
                    sLimit = a(j + 1).t : a.RemoveRange(j, 2)
                End If
                If j < a.Count AndAlso a(j).PIs("percent") Then
                    a.RemoveAt(j)
                Else
                    Dim d = 0, e = j
                    While e < a.Count
                        If a(e).t = "(" Then d += 1
                        If a(e).t = ")" Then d -= 1 : If d < 0 Then Exit While
                        e += 1
                    End While
                    a.Insert(e, New Tok("i"c, "LIMIT " & sLimit))
                End If
            End If
            ' select list items: alias = expr
            Dim iStart = j, dd = 0
            Dim k2 = j
            While k2 <= a.Count
                Dim bEnd = k2 = a.Count OrElse (dd = 0 AndAlso (a(k2).t = "," OrElse a(k2).PIs("from", "into", "where", "union", "group", "order", "having") OrElse a(k2).t = ")"))
                If k2 < a.Count AndAlso a(k2).t = "(" Then dd += 1
                If k2 < a.Count AndAlso a(k2).t = ")" AndAlso dd > 0 Then dd -= 1 : bEnd = False
                If bEnd Then
                    If k2 - iStart > 2 AndAlso a(iStart + 1).t = "=" AndAlso (a(iStart).k = "i"c OrElse a(iStart).k = "s"c) Then
                        Dim oAlias = a(iStart)
                        If oAlias.k = "s"c Then oAlias = New Tok("i"c, """" & PUnquote(oAlias.t) & """")
                        a.RemoveRange(iStart, 2)
                        a.Insert(k2 - 2, New Tok("i"c, "AS")) : a.Insert(k2 - 1, oAlias)
                    End If
                    If k2 >= a.Count OrElse a(k2).t <> "," Then Exit While
                    iStart = k2 + 1
                End If
                k2 += 1
            End While
        End Sub

        ' convert(type, expr [, style]) as cast(expr as type), dates by their style.
        Private Sub PConvert(ByVal a As List(Of Tok), ByVal i As Integer)
            Dim args = PArgs(a, i + 1)
            Dim e = PClose(a, i + 1)
            Dim r As New List(Of Tok)
            Dim sType = PText(args(0)).ToLower()
            PRewrite(args(1), False)
            Dim sExpr = PText(args(1))
            If args.Count > 2 AndAlso (sType.Contains("char") OrElse sType.Contains("text")) Then
                Dim sFmt As String
                Select Case args(2)(0).t
                    Case "23", "120", "20", "121", "21", "126" : sFmt = "YYYY-MM-DD HH24:MI:SS"
                    Case "112" : sFmt = "YYYYMMDD"
                    Case "102" : sFmt = "YYYY.MM.DD"
                    Case "111" : sFmt = "YYYY/MM/DD"
                    Case "101" : sFmt = "MM/DD/YYYY"
                    Case "108", "8", "24" : sFmt = "HH24:MI:SS"
                    Case Else : sFmt = "YYYY-MM-DD HH24:MI:SS"
                End Select
                sExpr = "CASE WHEN pg_typeof(" & sExpr & ")::text LIKE 'timestamp%' OR pg_typeof(" & sExpr & ")::text = 'date' THEN to_char((" & sExpr & ")::text::timestamp, '" & sFmt & "') ELSE (" & sExpr & ")::text END"
            End If
            Dim oType = PTokens(sType)
            If Not oType(0).PIs("char") Then PRewrite(oType, False)
            a.RemoveRange(i, e - i)
            a.Insert(i, New Tok("i"c, "CAST(" & sExpr & " AS " & PText(oType) & ")"))
        End Sub

        ' UPDATE x SET ... FROM T x JOIN B ON c WHERE w  ->  UPDATE T x SET ... FROM B WHERE c AND (w)
        Private Sub PUpdateFrom(ByVal a As List(Of Tok))
            ' SET t.col = ... : PostgreSQL names the target's columns unqualified.
            Dim d = 0, f = -1
            For k = 2 To a.Count - 4
                If a(k).t = "(" Then d += 1
                If a(k).t = ")" Then d -= 1
                If d = 0 AndAlso a(k).PIs("from", "where") Then Exit For
                If d = 0 AndAlso (a(k).PIs("set") OrElse a(k).t = ",") AndAlso a(k + 2).t = "." AndAlso a(k + 4).t = "=" Then a.RemoveRange(k + 1, 2)
            Next
            d = 0
            For k = 0 To a.Count - 1
                If a(k).t = "(" Then d += 1
                If a(k).t = ")" Then d -= 1
                If d = 0 AndAlso a(k).PIs("from") Then f = k : Exit For
            Next
            If f < 0 Then Return
            Dim sTarget = a(1).t.ToLower()
            Dim iAlias = f + 2
            If iAlias < a.Count AndAlso a(iAlias).PIs("as") Then iAlias += 1
            Dim sTable = a(f + 1).t
            Dim sAlias = If(iAlias < a.Count AndAlso a(iAlias).k = "i"c AndAlso Not a(iAlias).PIs("where", "inner", "join", "left", "right", ",", "cross"), a(iAlias).t, Nothing)
            If sTable.ToLower() <> sTarget AndAlso (sAlias Is Nothing OrElse sAlias.ToLower() <> sTarget) Then Return
            Dim iAfter = If(sAlias Is Nothing, f + 2, iAlias + 1)
            a(1) = New Tok("i"c, sTable & If(sAlias Is Nothing, "", " " & sAlias))
            If iAfter >= a.Count OrElse a(iAfter).PIs("where") Then
                a.RemoveRange(f, iAfter - f) : Return
            End If
            If a(iAfter).t = "," Then a.RemoveRange(f + 1, iAfter - f) : Return
            ' [INNER] JOIN B b ON cond ...
            Dim j = iAfter
            While a(j).PIs("inner", "left", "outer") : j += 1 : End While
            If Not a(j).PIs("join") Then Return
            ' the join's own ON, after a joined subquery's
            Dim iOn = j + 1
            d = 0
            While iOn < a.Count AndAlso Not (d = 0 AndAlso a(iOn).PIs("on"))
                If a(iOn).t = "(" Then d += 1
                If a(iOn).t = ")" Then d -= 1
                iOn += 1
            End While
            d = 0
            Dim iEnd = iOn + 1
            While iEnd < a.Count
                If a(iEnd).t = "(" Then d += 1
                If a(iEnd).t = ")" Then d -= 1
                If d = 0 AndAlso a(iEnd).PIs("where", "inner", "join", "left", "right", "cross", "full") Then Exit While
                iEnd += 1
            End While
            Dim oCond = a.GetRange(iOn + 1, iEnd - iOn - 1)
            Dim oJoined = a.GetRange(j + 1, iOn - j - 1)
            Dim iWhere = a.FindIndex(iEnd, Function(x) x.PIs("where"))
            Dim r As New List(Of Tok)(a.GetRange(0, f + 1))
            r.AddRange(oJoined)
            r.AddRange(a.GetRange(iEnd, If(iWhere < 0, a.Count, iWhere) - iEnd))
            r.Add(New Tok("i"c, "WHERE (" & PText(oCond) & ")"))
            If iWhere >= 0 Then
                r.Add(New Tok("i"c, "AND (")) : r.AddRange(a.GetRange(iWhere + 1, a.Count - iWhere - 1)) : r.Add(New Tok("o"c, ")"))
            End If
            a.Clear() : a.AddRange(r)
        End Sub

        ' EXEC proc a, @p = b  ->  SELECT * FROM proc(a, p => b)
        Private Sub PExec(ByVal a As List(Of Tok))
            Dim r As New List(Of Tok) From {New Tok("i"c, "SELECT * FROM"), a(1), New Tok("o"c, "(")}
            For k = 2 To a.Count - 1
                If a(k).t.StartsWith("@") AndAlso k + 1 < a.Count AndAlso a(k + 1).t = "=" Then
                    r.Add(New Tok("i"c, a(k).t.Substring(1) & " =>")) : k += 1
                Else
                    r.Add(a(k))
                End If
            Next
            r.Add(New Tok("o"c, ")"))
            a.Clear() : a.AddRange(r)
        End Sub

        ' sp_executesql's @names replaced by their values (already PostgreSQL literals).
        Public Function PBindParams(ByVal sText As String, ByVal oParams As Dictionary(Of String, String)) As String
            Return Regex.Replace(sText, "'(?:[^']|'')*'|@\w+", Function(m) If(m.Value.StartsWith("@") AndAlso oParams.ContainsKey(m.Value), oParams(m.Value), m.Value))
        End Function
#End Region

#Region "names"
        ' The schema's spelling of names, per database (tds.names), filled from the DDL that passes through.
        Private ReadOnly oNames As New Dictionary(Of String, Dictionary(Of String, String))

        Public Sub PForgetNames(ByVal sDB As String)
            SyncLock oNames
                oNames.Remove(sDB.ToLower())
            End SyncLock
        End Sub

        Public Function PDbNames(ByVal sDB As String, ByVal oCon As NpgsqlConnection, ByVal oTrans As NpgsqlTransaction) As Dictionary(Of String, String)
            SyncLock oNames
                Dim o As Dictionary(Of String, String) = Nothing
                If oNames.TryGetValue(sDB.ToLower(), o) Then Return o
                o = New Dictionary(Of String, String)
                If oCon IsNot Nothing Then
                    Using oCmd As New NpgsqlCommand("SELECT lname, name FROM tds.names", oCon, oTrans), r = oCmd.ExecuteReader()
                        While r.Read() : o(r.GetString(0)) = r.GetString(1) : End While
                    End Using
                    oNames(sDB.ToLower()) = o
                End If
                Return o
            End SyncLock
        End Function

        Public Sub PRecordNames(ByVal oCon As NpgsqlConnection, ByVal st As TSqlStatement, ByVal sDB As String, ByVal oTrans As NpgsqlTransaction)
            Dim o = PDbNames(sDB, oCon, oTrans)
            Dim sb As New StringBuilder
            SyncLock oNames
                For Each s In st.oNames
                    If Not o.ContainsKey(s.ToLower()) Then
                        o(s.ToLower()) = s
                        sb.Append(If(sb.Length = 0, "", ",") & "('" & s.ToLower().Replace("'", "''") & "','" & s.Replace("'", "''") & "')")
                    End If
                Next
            End SyncLock
            If sb.Length = 0 Then Return
            Using oCmd As New NpgsqlCommand("INSERT INTO tds.names VALUES " & sb.ToString() & " ON CONFLICT DO NOTHING", oCon, oTrans)
                oCmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Function PSpell(ByVal sName As String, ByVal oBatch As TSqlBatch, ByVal sDB As String) As String
            If sName Is Nothing OrElse sName = "?column?" Then Return ""
            If sName <> sName.ToLower() Then Return sName
            Dim s As String = Nothing
            If oBatch IsNot Nothing AndAlso oBatch.oLocal.TryGetValue(sName, s) Then Return s
            Dim o As Dictionary(Of String, String)
            SyncLock oNames
                oNames.TryGetValue(sDB.ToLower(), o)
            End SyncLock
            If o IsNot Nothing AndAlso o.TryGetValue(sName, s) Then Return s
            Return sName
        End Function
#End Region
    End Module
End Namespace
