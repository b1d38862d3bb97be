' Stand-in for Microsoft SQL Server: T-SQL expressions and queries rewritten as SQLite reads them
' (names with database and schema, system views, T-SQL functions, TOP, string +, variables).
Partial Public Class Session
    Private Shared ReadOnly NotFunctions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "IN", "EXISTS", "VALUES", "AS", "ON", "AND", "OR", "NOT", "WHERE", "FROM", "SELECT", "JOIN", "INTO", "TABLE", "KEY", "REFERENCES",
        "UNIQUE", "CHECK", "DEFAULT", "OVER", "THEN", "ELSE", "WHEN", "WITH", "ANY", "ALL", "SOME", "BY", "IS", "LIKE", "BETWEEN", "SET",
        "UPDATE", "EXEC", "EXECUTE", "PRIMARY", "FOREIGN", "INDEX", "CASE", "RETURN", "IF", "WHILE", "UNION", "DISTINCT", "HAVING", "TOP", "ORDER", "GROUP", "INSERT", "DELETE"}
    ''' Words SQLite reserves that T-SQL lets a name be.
    Private Shared ReadOnly SqliteOnlyWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "LIMIT", "OFFSET", "GLOB", "REGEXP", "MATCH", "NOTNULL", "INDEXED", "VACUUM", "PRAGMA", "RAISE", "TEMP", "TEMPORARY", "NOTHING",
        "ROW", "ROWS", "FILTER", "WINDOW", "GROUPS", "RANGE", "OTHERS", "EXCLUDE", "TIES", "NULLS", "FIRST", "LAST", "RETURNING", "DO",
        "ANALYZE", "ATTACH", "DETACH", "ABORT", "FAIL", "IGNORE", "CONFLICT", "INSTEAD", "AFTER", "BEFORE", "EACH", "INITIALLY", "DEFERRED",
        "IMMEDIATE", "EXCLUSIVE", "AUTOINCREMENT", "QUERY", "PLAN", "REINDEX", "RENAME", "VIRTUAL", "WITHOUT", "GENERATED", "ALWAYS", "ISNULL"}
    ''' Words that end an operand of + and -.
    Private Shared ReadOnly Breakers As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "AND", "OR", "NOT", "LIKE", "BETWEEN", "IN", "IS", "THEN", "ELSE", "WHEN", "END", "AS", "FROM", "WHERE", "SELECT", "ON", "SET",
        "ORDER", "GROUP", "BY", "HAVING", "ASC", "DESC", "VALUES", "UNION", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "FULL", "CROSS",
        "INTO", "TOP", "DISTINCT", "ALL", "EXISTS", "NULL", "ESCAPE", "COLLATE", "LIMIT", "CASE", "UPDATE", "DELETE", "INSERT", "WITH", "FOR", "PERCENT"}

    Private Shared Function Raw(s As String) As Tok
        Return New Tok(TK.Op, s)
    End Function

    ''' The schema under which SQLite sees a database of this session: main, temp, or an attached name.
    Public Function SchemaFor(dbName As String) As String
        If dbName = "" OrElse String.Equals(dbName, Database, StringComparison.OrdinalIgnoreCase) Then Return "main"
        If String.Equals(dbName, "tempdb", StringComparison.OrdinalIgnoreCase) Then Return "temp"
        Dim alias_ As String = Nothing
        If attached.TryGetValue(dbName, alias_) Then Return alias_
        Dim name = Catalog.Find(dbName)
        If name Is Nothing Then Throw New SqlError(911, "Database '" & dbName & "' does not exist. Make sure that the name is entered correctly.")
        If String.Equals(name, Database, StringComparison.OrdinalIgnoreCase) Then Return "main"
        alias_ = "[" & name & "]"
        Using cmd = Db.CreateCommand()
            cmd.CommandText = "ATTACH DATABASE @f AS " & alias_
            cmd.Parameters.AddWithValue("@f", Catalog.FilePath(name))
            cmd.ExecuteNonQuery()
        End Using
        attached(name) = alias_
        attachedGen(name) = Catalog.Generation(name)
        Return alias_
    End Function

    ''' A system view of the database under schema s, as a SQLite subquery; Nothing if the name is none.
    Private Function SystemView(name As String, s As String) As String
        Dim m = SchemaFor("master")
        ' A view reads its own database's catalogue, under whatever name that database is attached.
        Dim f = If(viewBody AndAlso s = "main", "", s & ".")
        Dim info = "pragma_table_info(m.name" & If(f = "", "", ", '" & s.Trim("["c, "]"c) & "'") & ")"
        ' Every object here gets one fixed creation date, and uid and schema_id are always 1. SQL
        ' Server reports each object's real creation time and owning schema.
        Dim objects = "SELECT name COLLATE NOCASE AS name, rowid AS id, rowid AS object_id, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS xtype, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS type, " &
                      "CASE type WHEN 'table' THEN 'USER_TABLE' ELSE 'VIEW' END AS type_desc, 1 AS uid, 1 AS schema_id, 0 AS parent_obj, 0 AS parent_object_id, '2000-01-01 00:00:00.000' AS crdate, '2000-01-01 00:00:00.000' AS create_date, 0 AS is_ms_shipped " &
                      "FROM " & f & "sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%' AND name NOT LIKE '\_\_%' ESCAPE '\'"
        Dim procs = " UNION ALL SELECT name, 1000000 + rowid, 1000000 + rowid, 'P', 'P', 'SQL_STORED_PROCEDURE', 1, 1, 0, 0, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM " & f & "__procedures"
        If s = "temp" Then procs = ""
        ' Here is_identity is 1 for any INTEGER primary-key column. SQL Server sets it only for
        ' columns declared with IDENTITY.
        Dim columns = "SELECT p.name COLLATE NOCASE AS name, m.rowid AS id, m.rowid AS object_id, p.cid + 1 AS colid, p.cid + 1 AS column_id, p.type AS type_name, " &
                      "CASE WHEN p.pk = 1 AND upper(p.type) = 'INTEGER' THEN 1 ELSE 0 END AS is_identity, 1 - p.""notnull"" AS is_nullable, m.name AS table_name, p.dflt_value AS dflt_value " &
                      "FROM " & f & "sqlite_master m JOIN " & info & " p WHERE m.type IN ('table', 'view') AND m.name NOT LIKE 'sqlite%' AND m.name NOT LIKE '\_\_%' ESCAPE '\'"
        Dim dbName = If(s = "main", Database, If(s = "temp", "tempdb", s.Trim("["c, "]"c)))
        Select Case name.ToLowerInvariant()
            Case "sysobjects", "objects", "sys.objects", "sys.sysobjects", "all_objects" : Return objects & procs
            Case "tables", "sys.tables" : Return objects & " AND type = 'table'"
            Case "views", "sys.views" : Return objects & " AND type = 'view'"
            Case "procedures", "sys.procedures" : Return objects & " AND 0" & procs
            Case "syscolumns", "columns", "sys.columns" : Return columns
            Case "sysdatabases", "databases", "sys.databases", "sys.sysdatabases"
                ' This stub gives collation_name and state_desc as fixed values for every
                ' database. SQL Server reports each database's own collation and its current
                ' state.
                Return "SELECT *, dbid AS database_id, crdate AS create_date, cmptlevel AS compatibility_level, 'Latin1_General_CI_AS' AS collation_name, 'ONLINE' AS state_desc, 0 AS state FROM " & m & ".sysdatabases"
            Case "database_files", "sys.database_files", "sysfiles", "sys.sysfiles"
                ' This stub always gives size as 0. SQL Server reports each file's size in 8 KB
                ' pages.
                Return "SELECT file_id, file_id AS fileid, name, physical_name, physical_name AS filename, type, type_desc, 'ONLINE' AS state_desc, 0 AS size FROM " & m & ".master_files WHERE database_id = (SELECT dbid FROM " & m & ".sysdatabases WHERE name = '" & dbName.Replace("'", "''") & "')"
            Case "filegroups", "sys.filegroups"
                ' This stub always returns a single PRIMARY filegroup, whatever the database
                ' holds. SQL Server lists the database's actual filegroups.
                Return "SELECT 'PRIMARY' AS name, 1 AS data_space_id, 'FG' AS type, 'ROWS_FILEGROUP' AS type_desc, 1 AS is_default, 0 AS is_read_only"
            Case "master_files", "sys.master_files", "sysaltfiles"
                Return "SELECT database_id, file_id, name, physical_name, physical_name AS filename, type, type_desc FROM " & m & ".master_files"
            Case "information_schema.tables"
                ' TABLE_SCHEMA here is always dbo. SQL Server reports the schema each table
                ' actually belongs to.
                Return "SELECT '" & dbName.Replace("'", "''") & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name COLLATE NOCASE AS TABLE_NAME, CASE type WHEN 'table' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE FROM " & f & "sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%' AND name NOT LIKE '\_\_%' ESCAPE '\'"
            Case "information_schema.views"
                Return "SELECT '" & dbName.Replace("'", "''") & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name COLLATE NOCASE AS TABLE_NAME, sql AS VIEW_DEFINITION FROM " & f & "sqlite_master WHERE type = 'view'"
            Case "information_schema.routines"
                Return "SELECT '" & dbName.Replace("'", "''") & "' AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name COLLATE NOCASE AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE FROM " & f & "__procedures"
            Case "information_schema.columns"
                Return "SELECT '" & dbName.Replace("'", "''") & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME, p.name COLLATE NOCASE AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, " &
                       "p.dflt_value AS COLUMN_DEFAULT, CASE p.""notnull"" WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, " &
                       "replace(replace(lower(CASE WHEN upper(p.type) = 'INTEGER' THEN 'int' WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END), ' text', ''), ' real', '') AS DATA_TYPE, " &
                       "CASE WHEN p.type LIKE '%char%' THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH " &
                       "FROM " & f & "sqlite_master m JOIN " & info & " p WHERE m.type IN ('table', 'view') AND m.name NOT LIKE 'sqlite%' AND m.name NOT LIKE '\_\_%' ESCAPE '\'"
        End Select
        Return Nothing
    End Function

    ''' Resolves a dotted name (parts may be empty, as in db..table); returns the SQLite text.
    Private Function ResolveName(parts As List(Of Tok), ByRef isView As Boolean) As String
        isView = False
        Dim p = parts.Select(Function(t) If(t Is Nothing, "", t.Text)).ToList()
        Dim low = p.Select(Function(x) x.ToLowerInvariant()).ToList()
        Dim q = Function(i As Integer) parts(i).Sql()
        Dim v As String
        Select Case p.Count
            Case 1
                If parts(0).Kind = TK.Word AndAlso SqliteOnlyWords.Contains(p(0)) Then Return "[" & p(0) & "]"
                If {"sysobjects", "sysdatabases", "syscolumns", "sysfiles", "sysaltfiles"}.Contains(low(0)) Then
                    isView = True : Return "(" & SystemView(low(0), "main") & ")"
                End If
                Return q(0)
            Case 2
                If low(0) = "dbo" Then Return ResolveName(parts.Skip(1).ToList(), isView)
                If low(0) = "sys" OrElse low(0) = "information_schema" Then
                    v = SystemView(low(0) & "." & low(1), "main")
                    If v IsNot Nothing Then isView = True : Return "(" & v & ")"
                End If
                Return q(0) & "." & q(1)
            Case 3
                If low(0) = "dbo" Then Return q(1) & "." & q(2)
                If low(1) = "" OrElse low(1) = "dbo" OrElse low(1) = "sys" OrElse low(1) = "information_schema" Then
                    Dim s = SchemaFor(p(0))
                    v = SystemView(If(low(1) = "sys" OrElse low(1) = "information_schema", low(1) & "." & low(2), low(2)), s)
                    If v IsNot Nothing AndAlso (low(1) <> "" AndAlso low(1) <> "dbo" OrElse {"sysobjects", "sysdatabases", "syscolumns", "sysfiles"}.Contains(low(2))) Then
                        isView = True : Return "(" & v & ")"
                    End If
                    Return If(s = "main", q(2), s & "." & q(2))
                End If
                Return q(0) & "." & q(1) & "." & q(2)
            Case Else
                If low(1) = "" OrElse low(1) = "dbo" Then
                    Dim s = SchemaFor(p(0))
                    Return If(s = "main", "", s & ".") & q(2) & "." & q(3)
                End If
                Return String.Join(".", Enumerable.Range(0, p.Count).Select(q))
        End Select
    End Function

    ''' A T-SQL expression, query or statement tail as SQLite reads it.
    Public Function Expr(t As List(Of Tok)) As List(Of Tok)
        Dim setList = assignments
        assignments = False
        t = NestJoins(t)
        Dim units As New List(Of List(Of Tok))   ' each an operand piece or one operator/keyword
        Dim atom As New List(Of Boolean)
        Dim limit As String = Nothing
        Dim i = 0
        While i < t.Count
            Dim k = t(i)
            Dim u As New List(Of Tok)
            Dim isAtom = True
            If k.IsOp("(") Then
                Dim j = Lexer.Close(t, i)
                Dim a = i + 1, b = j - 1
                ' EXISTS ((SELECT ...)): SQLite takes one pair of parentheses around the subquery.
                If units.Count > 0 AndAlso units.Last().Count = 1 AndAlso units.Last()(0).Is_("EXISTS") Then
                    While b > a AndAlso t(a).IsOp("(") AndAlso Lexer.Close(t, a) = b
                        a += 1 : b -= 1
                    End While
                End If
                u.Add(k) : u.AddRange(Expr(t.GetRange(a, b - a + 1))) : u.Add(t(j))
                i = j + 1
            ElseIf k.Is_("CASE") Then
                Dim j = i + 1, d = 0, c = 1
                While j < t.Count
                    If t(j).IsOp("(") Then d += 1
                    If t(j).IsOp(")") Then d -= 1
                    If d = 0 AndAlso t(j).Is_("CASE") Then c += 1
                    If d = 0 AndAlso t(j).Is_("END") Then
                        c -= 1
                        If c = 0 Then Exit While
                    End If
                    j += 1
                End While
                u.Add(k) : u.AddRange(Expr(t.GetRange(i + 1, Math.Min(j, t.Count) - i - 1))) : u.Add(New Tok(TK.Word, "END"))
                i = j + 1
            ElseIf k.Kind = TK.Var Then
                u.Add(Variable(k))
                i += 1
            ElseIf k.Is_("TOP") AndAlso i > 0 AndAlso (t(i - 1).Is_("SELECT", "DISTINCT", "ALL")) Then
                ' TOP n [PERCENT] [WITH TIES] becomes LIMIT n at the end of this query.
                Dim j = i + 1
                Dim n As String
                If t(j).IsOp("(") Then
                    Dim c = Lexer.Close(t, j)
                    n = Lexer.Join(Expr(t.GetRange(j + 1, c - j - 1))) : j = c + 1
                Else
                    n = Variable(t(j)).Sql() : j += 1
                End If
                ' TOP n PERCENT discards the limit, so every row comes back. SQL Server returns
                ' that percentage of the rows.
                If j < t.Count AndAlso t(j).Is_("PERCENT") Then
                    j += 1 : n = Nothing
                End If
                ' WITH TIES is consumed and has no effect here. SQL Server would also return the
                ' rows that tie with the last row on the ORDER BY values.
                If j + 1 < t.Count AndAlso t(j).Is_("WITH") AndAlso t(j + 1).Is_("TIES") Then j += 2
                If n IsNot Nothing Then limit = n
                i = j
                Continue While
            ElseIf k.Is_("FOR") AndAlso i + 1 < t.Count AndAlso t(i + 1).Is_("XML") Then
                ' SELECT x ... FOR XML PATH('') joins the rows' text.
                Dim body = Lexer.Join(FlattenUnits(AdditiveChains(units, atom))) & If(limit IsNot Nothing, " LIMIT " & limit, "")
                Dim sel = body.IndexOf("SELECT ", StringComparison.OrdinalIgnoreCase)
                Return New List(Of Tok) From {Raw("SELECT group_concat(__x, '') FROM (SELECT " & InsertAlias(body.Substring(sel + 7)) & ")")}
            ElseIf k.Kind = TK.Word AndAlso (k.Is_("LEFT", "RIGHT") OrElse Not (Breakers.Contains(k.Text) OrElse NotFunctions.Contains(k.Text))) AndAlso i + 1 < t.Count AndAlso t(i + 1).IsOp("(") Then
                Dim j = Lexer.Close(t, i + 1)
                u.AddRange(FunctionCall(k, t.GetRange(i + 2, j - i - 2)))
                i = j + 1
            ElseIf k.IsOp(".") AndAlso (units.Count = 0 OrElse Not atom.Last()) AndAlso i + 1 < t.Count AndAlso (t(i + 1).IsName OrElse t(i + 1).IsOp(".")) Then
                ' A name's leading dots (.t, ..t, ...t) leave its server, database or schema to the default, as SQL Server reads them.
                i += 1
                Continue While
            ElseIf k.IsName AndAlso Not (k.Kind = TK.Word AndAlso Breakers.Contains(k.Text)) Then
                ' A dotted name: a.b, a..b, a.b.c, a.*
                Dim parts As New List(Of Tok) From {k}
                Dim j = i + 1
                While j + 1 < t.Count AndAlso t(j).IsOp(".")
                    If t(j + 1).IsOp(".") Then
                        parts.Add(Nothing) : j += 1
                    ElseIf t(j + 1).IsName OrElse t(j + 1).IsOp("*") Then
                        parts.Add(t(j + 1)) : j += 2
                    Else
                        Exit While
                    End If
                End While
                If parts.Last() IsNot Nothing AndAlso parts.Last().IsOp("*") Then
                    parts.RemoveAt(parts.Count - 1)
                    Dim dummy As Boolean
                    u.Add(Raw(ResolveName(parts, dummy) & ".*"))
                Else
                    Dim isView As Boolean
                    u.Add(Raw(ResolveName(parts, isView)))
                    ' A system view needs an alias of its own when the query gives none.
                    If isView AndAlso Not (j < t.Count AndAlso (t(j).Is_("AS") OrElse (t(j).IsName AndAlso Not (t(j).Kind = TK.Word AndAlso (Breakers.Contains(t(j).Text) OrElse {"GROUP", "ORDER", "WHERE", "LEFT", "RIGHT", "INNER", "JOIN", "CROSS", "FULL", "UNION", "HAVING"}.Contains(t(j).Up)))))) Then
                        u.Add(Raw("[" & parts.Last().Text & "]"))
                    End If
                End If
                isAtom = Not (k.Kind = TK.Word AndAlso NotFunctions.Contains(k.Text) AndAlso parts.Count = 1)
                i = j
            ElseIf k.Kind = TK.Op AndAlso (k.Text = "!<" OrElse k.Text = "!>") Then
                u.Add(Raw(If(k.Text = "!<", ">=", "<="))) : isAtom = False : i += 1
            Else
                u.Add(k)
                isAtom = k.Kind = TK.Str OrElse k.Kind = TK.Num OrElse (k.Kind = TK.Op AndAlso {"*", "/", "%", "&", "|", "^", "~", "||", "."}.Contains(k.Text))
                i += 1
            End If
            units.Add(u) : atom.Add(isAtom)
        End While
        DateLiterals(units)
        If Not setList Then NumbersWithText(units)
        Dim r = FlattenUnits(AdditiveChains(units, atom))
        If limit IsNot Nothing Then r.Add(Raw("LIMIT " & limit))
        Return r
    End Function

    Private Shared ReadOnly Comparisons As String() = {"=", "<>", "!=", "<", ">", "<=", ">="}

    ''' A string compared with a datetime column is read as a date, as SQL Server does: it becomes the canonical text.
    Private Sub DateLiterals(units As List(Of List(Of Tok)))
        Dim isOp = Function(k As Integer) k >= 0 AndAlso k < units.Count AndAlso units(k).Count = 1 AndAlso units(k)(0).Kind = TK.Op AndAlso Comparisons.Contains(units(k)(0).Text)
        Dim isWord = Function(k As Integer, w As String) k >= 0 AndAlso k < units.Count AndAlso units(k).Count = 1 AndAlso units(k)(0).Is_(w)
        Dim cols As HashSet(Of String) = Nothing
        Dim isDateCol = Function(k As Integer) As Boolean
                            If k < 0 OrElse k >= units.Count OrElse units(k).Count <> 1 OrElse units(k)(0).Kind <> TK.Op Then Return False
                            Dim txt = units(k)(0).Text
                            Dim name = txt.Substring(txt.LastIndexOf("."c) + 1).Trim("["c, "]"c)
                            If name = "" OrElse Not (Char.IsLetter(name(0)) OrElse name(0) = "_"c) Then Return False
                            If cols Is Nothing Then cols = DateColumns()
                            Return cols.Contains(name)
                        End Function
        For k = 0 To units.Count - 1
            If units(k).Count <> 1 OrElse units(k)(0).Kind <> TK.Str Then Continue For
            Dim s = units(k)(0).Text
            If Column.IsCanonicalDate(s) OrElse s.Length < 6 OrElse Not Char.IsDigit(s(0)) AndAlso Not Char.IsLetter(s(0)) Then Continue For
            Dim near = (isOp(k - 1) AndAlso isDateCol(k - 2)) OrElse (isOp(k + 1) AndAlso isDateCol(k + 2)) OrElse
                       (isWord(k - 1, "BETWEEN") AndAlso isDateCol(k - 2)) OrElse (isWord(k - 1, "AND") AndAlso isWord(k - 3, "BETWEEN") AndAlso isDateCol(k - 4))
            If Not near Then Continue For
            Dim d As Date
            If Funcs.TryParseDate(s, 0, d) Then units(k) = New List(Of Tok) From {New Tok(TK.Str, Funcs.Canon(d))}
        Next
    End Sub

    ''' Whether the next Expr reads an UPDATE's SET list, whose name = value pairs are no comparisons.
    Private assignments As Boolean

    ''' A text column compared with a number is read as a number, as SQL Server converts the side of lower
    ''' data type precedence (PartitaIva = 09876543210 finds '09876543210'); a name that is text in every table.
    Private Sub NumbersWithText(units As List(Of List(Of Tok)))
        Dim isOp = Function(k As Integer) k >= 0 AndAlso k < units.Count AndAlso units(k).Count = 1 AndAlso units(k)(0).Kind = TK.Op AndAlso Comparisons.Contains(units(k)(0).Text)
        Dim cols As HashSet(Of String) = Nothing
        For k = 0 To units.Count - 1
            If units(k).Count <> 1 OrElse units(k)(0).Kind <> TK.Num OrElse units(k)(0).Text.StartsWith("X'") Then Continue For
            For Each c In {k - 2, k + 2}
                If Not isOp((k + c) \ 2) OrElse c < 0 OrElse c >= units.Count OrElse units(c).Count <> 1 OrElse units(c)(0).Kind <> TK.Op Then Continue For
                Dim txt = units(c)(0).Text
                If cols Is Nothing Then DateColumns() : cols = textCols
                If cols.Contains(txt.Substring(txt.LastIndexOf("."c) + 1).Trim("["c, "]"c)) Then units(c) = New List(Of Tok) From {Raw("tsql('cast', " & txt & ", 'float')")}
            Next
        Next
    End Sub

    Private Shared Function InsertAlias(selectTail As String) As String
        ' "expr FROM ..." -> "expr AS __x FROM ..." at the first top-level FROM.
        Dim toks = Lexer.Tokenize(selectTail)
        Dim f = Lexer.FindTop(toks, 0, "FROM")
        If f < 0 Then Return selectTail & " AS __x"
        Return Lexer.Join(toks.GetRange(0, f)) & " AS __x " & Lexer.Join(toks.GetRange(f, toks.Count - f))
    End Function

    Private Shared Function FlattenUnits(units As List(Of List(Of Tok))) As List(Of Tok)
        Dim r As New List(Of Tok)
        For Each u In units
            r.AddRange(u)
        Next
        Return r
    End Function

    ''' Rewrites each chain of operands joined by + and - as tsql_add/tsql_sub calls (T-SQL's + joins strings; see Funcs.Add).
    Private Shared Function AdditiveChains(units As List(Of List(Of Tok)), atom As List(Of Boolean)) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok))
        Dim i = 0
        While i < units.Count
            ' Try to read operand (op operand)+ from i.
            Dim j = i
            Dim first As New List(Of Tok)
            While j < units.Count AndAlso (atom(j) OrElse SignAfterProduct(units, j, first))
                first.AddRange(units(j)) : j += 1
            End While
            Dim chain As New List(Of Tok)(first)
            Dim ok = first.Count > 0
            Dim k = j
            If ok Then
                While k < units.Count AndAlso units(k).Count = 1 AndAlso (units(k)(0).IsOp("+") OrElse units(k)(0).IsOp("-"))
                    Dim op = units(k)(0).Text
                    Dim m = k + 1
                    Dim operand As New List(Of Tok)
                    ' A unary sign belongs to the operand.
                    While m < units.Count AndAlso units(m).Count = 1 AndAlso (units(m)(0).IsOp("-") OrElse units(m)(0).IsOp("+")) AndAlso operand.Count = 0
                        operand.AddRange(units(m)) : m += 1
                    End While
                    While m < units.Count AndAlso (atom(m) OrElse SignAfterProduct(units, m, operand))
                        operand.AddRange(units(m)) : m += 1
                    End While
                    If operand.Count = 0 Then Exit While
                    Dim call_ As New List(Of Tok) From {Raw(If(op = "+", "tsql_add(", "tsql_sub("))}
                    call_.AddRange(chain) : call_.Add(Raw(",")) : call_.AddRange(operand) : call_.Add(Raw(")"))
                    chain = call_
                    k = m
                End While
            End If
            If ok AndAlso k > j Then
                r.Add(chain) : i = k
            ElseIf j > i Then
                For x = i To j - 1
                    r.Add(units(x))
                Next
                i = j
            Else
                r.Add(units(i)) : i += 1
            End If
        End While
        Return r
    End Function

    ''' A sign right after *, / or % (x * - 1) belongs to the factor that follows it.
    Private Shared Function SignAfterProduct(units As List(Of List(Of Tok)), k As Integer, before As List(Of Tok)) As Boolean
        Return before.Count > 0 AndAlso before.Last().Kind = TK.Op AndAlso {"*", "/", "%"}.Contains(before.Last().Text) AndAlso
            units(k).Count = 1 AndAlso (units(k)(0).IsOp("-") OrElse units(k)(0).IsOp("+"))
    End Function

    Private Function Variable(k As Tok) As Tok
        If k.Kind <> TK.Var Then Return k
        Select Case k.Text.ToUpperInvariant()
            ' @@IDENTITY maps to SQLite's last_insert_rowid(). That function ignores inserts made
            ' inside triggers and reports the rowid of any table. SQL Server's @@IDENTITY includes
            ' identity values generated by triggers.
            Case "@@IDENTITY" : Return Raw("last_insert_rowid()")
            Case "@@VERSION" : Return New Tok(TK.Str, Catalog.Version)
            Case "@@ROWCOUNT" : Return New Tok(TK.Num, rowCount.ToString())
            Case "@@ERROR" : Return New Tok(TK.Num, lastError.ToString())
            Case "@@TRANCOUNT" : Return New Tok(TK.Num, tranCount.ToString())
            ' This stub gives @@SERVERNAME and @@SERVICENAME one fixed name and gives @@SPID a
            ' fixed 51. SQL Server returns the real server and service names and a separate id for
            ' each session.
            Case "@@SERVERNAME", "@@SERVICENAME" : Return New Tok(TK.Str, "SQLSTANDIN")
            Case "@@SPID" : Return New Tok(TK.Num, "51")
            ' @@FETCH_STATUS is always -1 here, whatever has been fetched. SQL Server returns 0
            ' after a successful FETCH.
            Case "@@FETCH_STATUS" : Return New Tok(TK.Num, "-1")
        End Select
        ' This stub treats other system functions SQL Server defines, such as @@DATEFIRST or
        ' @@LANGUAGE, as undeclared variables and raises error 137 for them.
        If k.Text.StartsWith("@@") Then Throw New SqlError(137, "Must declare the scalar variable """ & k.Text & """.")
        Return k
    End Function

    Private Function FunctionCall(name As Tok, args As List(Of Tok)) As List(Of Tok)
        Dim n = name.Text.ToLowerInvariant()
        Dim r As New List(Of Tok)
        Dim parts = Lexer.SplitCommas(args)
        Select Case n
            Case "convert"
                ' CONVERT(type, value [, style])
                r.Add(Raw("tsql('convert', '" & TypeText(parts(0)) & "', "))
                r.AddRange(Expr(parts(1)))
                If parts.Count > 2 Then r.Add(Raw(",")) : r.AddRange(Expr(parts(2)))
                r.Add(Raw(")"))
                Return r
            Case "cast"
                Dim a = Lexer.FindTop(args, 0, "AS")
                If a < 0 Then Throw New SqlError(102, "Incorrect syntax near 'CAST'.")
                r.Add(Raw("tsql('cast', "))
                r.AddRange(Expr(args.GetRange(0, a)))
                r.Add(Raw(", '" & TypeText(args.GetRange(a + 1, args.Count - a - 1)) & "')"))
                Return r
            Case "isnull"
                r.Add(Raw("ifnull("))
            Case "dateadd", "datediff", "datepart", "datename"
                r.Add(Raw("tsql('" & n & "', '" & parts(0)(0).Text & "'"))
                For Each p In parts.Skip(1)
                    r.Add(Raw(",")) : r.AddRange(Expr(p))
                Next
                r.Add(Raw(")"))
                Return r
            Case "object_id"
                ' OBJECT_ID('[dbo].[name]') as the id from sysobjects.
                Dim full = Lexer.Tokenize(parts(0)(0).Text).Where(Function(x) Not x.IsOp(".")).Select(Function(x) x.Text).ToList()
                Dim objName = full.Last()
                ' Only the name argument is read. In SQL Server, OBJECT_ID's optional object-type
                ' argument limits the match to that type; here it is ignored.
                Dim s = If(full.Count >= 3, SchemaFor(full(0)), If(objName.StartsWith("#"), "temp", "main"))
                If objName.StartsWith("#") Then s = "temp"
                r.Add(Raw("(SELECT id FROM (" & SystemView("sysobjects", s) & ") WHERE name = '" & objName.Replace("'", "''") & "' COLLATE NOCASE)"))
                Return r
            Case "scope_identity"
                ' SCOPE_IDENTITY() becomes last_insert_rowid(), which gives the last rowid
                ' inserted on the connection, or 0 before any insert. SQL Server gives NULL when
                ' no identity value was generated in the current scope.
                r.Add(Raw("last_insert_rowid()"))
                Return r
            Case "ident_current"
                ' IDENT_CURRENT reads sqlite_sequence, which SQLite fills only for AUTOINCREMENT
                ' tables, so other tables give NULL here. SQL Server returns the current identity
                ' of any identity table.
                r.Add(Raw("(SELECT seq FROM sqlite_sequence WHERE name = '" & parts(0)(0).Text.Replace("'", "''") & "' COLLATE NOCASE)"))
                Return r
            Case "object_schema_name", "schema_name"
                ' Both functions return dbo whatever the argument. SQL Server returns the actual
                ' schema name, or NULL for an object or id that does not exist.
                r.Add(Raw("'dbo'"))
                Return r
            Case "count_big"
                r.Add(Raw("count("))
            ' replace goes to SQLite's replace(), which matches case-sensitively. SQL Server's
            ' REPLACE follows the collation, so it ignores case under a case-insensitive collation
            ' such as the one reported above.
            Case "iif", "coalesce", "nullif", "abs", "count", "sum", "avg", "min", "max", "replace", "char"
                r.Add(Raw(n & "("))
            Case Else
                If Not Funcs.Names.Contains(n) Then
                    ' Not a T-SQL built-in: left as written (a table name before its column list).
                    r.Add(name) : r.Add(Raw("(")) : r.AddRange(Expr(args)) : r.Add(Raw(")"))
                    Return r
                End If
                r.Add(Raw("tsql('" & n & "'" & If(args.Count > 0, ", ", "")))
        End Select
        r.AddRange(Expr(args))
        r.Add(Raw(")"))
        Return r
    End Function

    ''' A type as written in CONVERT or CAST: "varchar(10)", "datetime".
    Private Shared Function TypeText(t As List(Of Tok)) As String
        Return String.Join("", t.Select(Function(x) x.Text)).Replace("'", "")
    End Function

    ''' A FROM clause whose join takes a join as its right side, "a JOIN b JOIN c ON x ON y", gets the
    ''' parentheses SQLite needs to read it, "a JOIN (b JOIN c ON x) ON y"; other clauses stay as they are.
    Private Shared Function NestJoins(t As List(Of Tok)) As List(Of Tok)
        Dim clauseEnd = {"WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT", "OPTION", "FOR"}
        Dim r As New List(Of Tok)
        Dim i = 0
        While i < t.Count
            r.Add(t(i))
            If t(i).IsOp("(") Then
                Dim j = Lexer.Close(t, i)
                r.AddRange(t.GetRange(i + 1, j - i))
                i = j + 1
                Continue While
            End If
            i += 1
            If Not t(i - 1).Is_("FROM") Then Continue While
            Dim k = i
            While k < t.Count AndAlso Not (t(k).Kind = TK.Word AndAlso clauseEnd.Contains(t(k).Up))
                k = If(t(k).IsOp("("), Lexer.Close(t, k) + 1, k + 1)
            End While
            Dim f = t.GetRange(i, k - i), p = 0
            While p < f.Count
                r.AddRange(JoinSource(f, p))
                If p < f.Count Then r.Add(f(p)) : p += 1 ' a comma between sources
            End While
            i = k
        End While
        Return r
    End Function

    Private Shared Function JoinStart(f As List(Of Tok), p As Integer) As Integer
        ' How many tokens the join operator at p has (INNER JOIN, LEFT OUTER JOIN, CROSS APPLY ...), or 0.
        Dim n = 0
        While p + n < f.Count AndAlso f(p + n).Is_("INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER")
            n += 1
        End While
        If p + n < f.Count AndAlso f(p + n).Is_("JOIN", "APPLY") Then Return n + 1
        Return 0
    End Function

    ''' Tokens from p up to the next join operator, ON or comma at this level.
    Private Shared Function Piece(f As List(Of Tok), ByRef p As Integer) As List(Of Tok)
        Dim r As New List(Of Tok)
        While p < f.Count AndAlso JoinStart(f, p) = 0 AndAlso Not (r.Count > 0 AndAlso f(p).Is_("ON")) AndAlso Not f(p).IsOp(",")
            Dim n = If(f(p).IsOp("("), Lexer.Close(f, p) + 1, p + 1)
            r.AddRange(f.GetRange(p, n - p))
            p = n
        End While
        Return r
    End Function

    Private Shared Function JoinSource(f As List(Of Tok), ByRef p As Integer) As List(Of Tok)
        Dim r = Piece(f, p)
        While p < f.Count AndAlso JoinStart(f, p) > 0
            Dim n = JoinStart(f, p)
            r.AddRange(f.GetRange(p, n)) : p += n
            Dim right = JoinSource(f, p)
            If right.Any(Function(x) x.Is_("JOIN")) AndAlso Not right(0).IsOp("(") Then
                r.Add(New Tok(TK.Op, "(")) : r.AddRange(right) : r.Add(New Tok(TK.Op, ")"))
            Else
                r.AddRange(right)
            End If
            If p < f.Count AndAlso f(p).Is_("ON") Then r.AddRange(Piece(f, p))
        End While
        Return r
    End Function
End Class
