' Stand-in for Microsoft SQL Server: CREATE/ALTER/DROP of tables, views and indexes, kept as SQLite schema.
' A table keeps its T-SQL column types (SQLite keeps declared types as written), IDENTITY becomes
' INTEGER PRIMARY KEY AUTOINCREMENT, text columns compare ignoring case as the default collation does.
Imports System.Text

Public Class ColDef
    Public Name As String
    Public Type As String = ""
    Public NotNull As Boolean
    Public DefaultSql As String
    Public Identity As Boolean
    Public Seed As Long = 1
    Public PrimaryKey As Boolean
    Public Unique As Boolean
    Public Collate As String
    Public Computed As String
End Class

Public Class KeyDef
    Public Name As String
    Public Primary As Boolean
    Public Cols As New List(Of String)
End Class

Public Class TableDef
    Public Columns As New List(Of ColDef)
    Public Keys As New List(Of KeyDef)

    Public Function Find(name As String) As ColDef
        Return Columns.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function ToSqlite(qualifiedName As String, temp As Boolean) As String
        Dim ident = Columns.FirstOrDefault(Function(c) c.Identity)
        Dim items = Columns.Select(Function(c) ColumnSql(c)).ToList()
        For Each k In Keys
            If k.Primary AndAlso ident IsNot Nothing AndAlso k.Cols.Count = 1 AndAlso String.Equals(k.Cols(0), ident.Name, StringComparison.OrdinalIgnoreCase) Then Continue For
            ' When an IDENTITY column exists, a primary key other than that column alone is kept
            ' only as UNIQUE. In SQLite that takes NULLs, several of them, whereas SQL Server
            ' makes key columns NOT NULL and lets a UNIQUE constraint hold just one NULL.
            Dim kind = If(k.Primary AndAlso ident Is Nothing, "PRIMARY KEY", "UNIQUE")
            items.Add(If(k.Name IsNot Nothing, "CONSTRAINT [" & k.Name & "] ", "") & kind & " (" & String.Join(", ", k.Cols.Select(Function(c) "[" & c & "]")) & ")")
        Next
        Return "CREATE " & If(temp, "TEMP ", "") & "TABLE " & qualifiedName & " (" & String.Join(", ", items) & ")"
    End Function

    ''' One column as SQLite declares it. A datetime keeps its T-SQL name with " text" after it, so SQLite
    ''' keeps its values as text (a date such as '20240229' must not become a number); a decimal or money one
    ''' " real" after its name ("decimal real(18,2)"), so SQLite keeps 30.00 as a float and 30.00 / 100
    ''' divides as decimals, as in T-SQL.
    Public Function ColumnSql(c As ColDef) As String
        Dim ident = Columns.FirstOrDefault(Function(x) x.Identity)
        Dim tablePk = Keys.FirstOrDefault(Function(k) k.Primary)
        Dim sb As New StringBuilder("[" & c.Name & "]")
        If c.Identity Then
            ' Any IDENTITY column becomes SQLite's integer row key, whatever its declared type, so
            ' it is also unique and the table's primary key. SQL Server keeps the declared type
            ' and makes an identity column neither unique nor a key unless a constraint says so.
            sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT")
        ElseIf c.Computed IsNot Nothing Then
            sb.Append(" AS (" & c.Computed & ")")
        Else
            Dim col = Column.FromDecl("", c.Type)
            Dim real = col IsNot Nothing AndAlso (col.Kind = ColKind.Dec OrElse col.Kind = ColKind.Money) AndAlso Not c.Type.Contains(" real")
            sb.Append(" " & If(real, Text.RegularExpressions.Regex.Replace(c.Type, "^\w+", "$0 real"), c.Type) & If(c.Type.Contains("date") AndAlso Not c.Type.EndsWith(" text"), " text", ""))
            If c.NotNull Then sb.Append(" NOT NULL")
            If c.PrimaryKey AndAlso ident Is Nothing AndAlso tablePk Is Nothing Then sb.Append(" PRIMARY KEY")
            If c.Unique OrElse (c.PrimaryKey AndAlso (ident IsNot Nothing OrElse tablePk IsNot Nothing)) Then sb.Append(" UNIQUE")
            If c.DefaultSql IsNot Nothing Then sb.Append(" DEFAULT (" & c.DefaultSql & ")")
            If col IsNot Nothing AndAlso col.Kind = ColKind.Text Then sb.Append(" COLLATE " & If(c.Collate, "NOCASE"))
        End If
        Return sb.ToString()
    End Function
End Class

Partial Public Class Session
    Private Shared ReadOnly ClauseWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOT", "NULL", "CONSTRAINT", "DEFAULT", "PRIMARY", "UNIQUE", "CHECK", "REFERENCES", "IDENTITY", "COLLATE", "ROWGUIDCOL", "AUTOINCREMENT", "FOREIGN", "SPARSE", "ON", "WITH"}

    ''' A type as the table keeps it: "nvarchar(50)", "decimal(18,2)", (max) as a large length.
    Private Shared Function NormType(t As List(Of Tok)) As String
        Dim sb As New StringBuilder
        For i = 0 To t.Count - 1
            If i > 0 AndAlso t(i).IsName AndAlso t(i - 1).IsName Then sb.Append(" "c)
            sb.Append(t(i).Text)
        Next
        Return sb.ToString().ToLowerInvariant().Replace("(max)", "(2147483647)")
    End Function

    Private Function DefaultText(e As List(Of Tok)) As String
        ' Drop the parentheses around a default: ((0)) -> 0.
        While e.Count >= 2 AndAlso e(0).IsOp("(") AndAlso Lexer.Close(e, 0) = e.Count - 1
            e = e.GetRange(1, e.Count - 2)
        End While
        If e.Count = 3 AndAlso e(0).Is_("GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP") Then Return "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')"
        If e.Count = 1 AndAlso e(0).Is_("CURRENT_TIMESTAMP") Then Return "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')"
        Return Lexer.Join(Expr(e))
    End Function

    Private Function ParseColumn(item As List(Of Tok)) As ColDef
        Dim c As New ColDef With {.Name = item(0).Text}
        Dim j = 1
        If j < item.Count AndAlso item(j).Is_("AS") Then
            c.Computed = Lexer.Join(Expr(item.Skip(j + 1).ToList()))
            Return c
        End If
        Dim typeToks As New List(Of Tok)
        While j < item.Count AndAlso Not (item(j).Kind = TK.Word AndAlso ClauseWords.Contains(item(j).Text)) AndAlso Not item(j).IsOp("(")
            typeToks.Add(item(j)) : j += 1
        End While
        If j < item.Count AndAlso item(j).IsOp("(") Then
            Dim cl = Lexer.Close(item, j)
            typeToks.AddRange(item.GetRange(j, cl - j + 1)) : j = cl + 1
        End If
        c.Type = NormType(typeToks)
        While j < item.Count
            Dim k = item(j)
            Select Case k.Up
                Case "IDENTITY"
                    c.Identity = True
                    If j + 1 < item.Count AndAlso item(j + 1).IsOp("(") Then
                        Dim cl = Lexer.Close(item, j + 1)
                        ' Only the seed is read and an increment in IDENTITY(seed, increment) is
                        ' ignored, so values step by 1 here, unlike SQL Server.
                        c.Seed = CLng(Val(item(j + 2).Text))
                        j = cl
                    End If
                Case "AUTOINCREMENT" : c.Identity = True
                Case "NOT"
                    If j + 1 < item.Count AndAlso item(j + 1).Is_("NULL") Then c.NotNull = True : j += 1
                    If j + 2 < item.Count AndAlso item(j + 1).Is_("FOR") Then j += 2
                Case "CONSTRAINT" : j += 1
                Case "DEFAULT"
                    Dim e = j + 1
                    Dim d = 0
                    While e < item.Count
                        If item(e).IsOp("(") Then d += 1
                        If item(e).IsOp(")") Then d -= 1
                        If d = 0 AndAlso e > j + 1 AndAlso item(e).Kind = TK.Word AndAlso ClauseWords.Contains(item(e).Text) Then Exit While
                        e += 1
                    End While
                    c.DefaultSql = DefaultText(item.GetRange(j + 1, e - j - 1))
                    j = e - 1
                Case "PRIMARY" : c.PrimaryKey = True : j += 1
                Case "UNIQUE" : c.Unique = True
                Case "COLLATE"
                    Dim n = item(j + 1).Text.ToUpperInvariant()
                    ' Any collation without _CS or _BIN compares with SQLite's NOCASE, which folds
                    ' only ASCII letters, so É and é differ here though SQL Server's
                    ' case-insensitive collations match them. Accent-insensitive collations still
                    ' tell é from e.
                    c.Collate = If(n.Contains("_CS") OrElse n = "BINARY" OrElse n.EndsWith("_BIN") OrElse n.EndsWith("_BIN2"), "BINARY", "NOCASE")
                    j += 1
                ' Column-level CHECK and REFERENCES clauses are skipped, so neither the check nor
                ' the foreign key is enforced, where SQL Server enforces both.
                Case "CHECK", "WITH"
                    If j + 1 < item.Count AndAlso item(j + 1).IsOp("(") Then j = Lexer.Close(item, j + 1)
                Case "REFERENCES"
                    j += 1
                    While j + 1 < item.Count AndAlso Not item(j + 1).Is_("NOT", "NULL", "CONSTRAINT", "DEFAULT", "PRIMARY", "UNIQUE", "CHECK", "COLLATE")
                        j += 1
                    End While
            End Select
            j += 1
        End While
        Return c
    End Function

    Private Shared Function KeyColumns(t As List(Of Tok), open As Integer) As List(Of String)
        Dim cl = Lexer.Close(t, open)
        Return Lexer.SplitCommas(t.GetRange(open + 1, cl - open - 1)).Select(Function(x) x(0).Text).ToList()
    End Function

    ''' A table constraint (PRIMARY KEY, UNIQUE); Nothing for those the stand-in does not keep (FOREIGN KEY, CHECK).
    Private Shared Function ParseKey(item As List(Of Tok)) As KeyDef
        Dim k As New KeyDef
        Dim j = 0
        If item(0).Is_("CONSTRAINT") Then k.Name = item(1).Text : j = 2
        If j >= item.Count OrElse Not item(j).Is_("PRIMARY", "UNIQUE") Then Return Nothing
        k.Primary = item(j).Is_("PRIMARY")
        Dim open = item.FindIndex(j, Function(x) x.IsOp("("))
        If open < 0 Then Return Nothing
        k.Cols = KeyColumns(item, open)
        Return k
    End Function

    Private Function IsConstraintItem(item As List(Of Tok)) As Boolean
        Return item.Count > 0 AndAlso item(0).Kind = TK.Word AndAlso item(0).Is_("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX")
    End Function

    Private Function ParseTable(body As List(Of Tok)) As TableDef
        Dim td As New TableDef
        For Each item In Lexer.SplitCommas(body)
            If item.Count = 0 Then Continue For
            If IsConstraintItem(item) Then
                Dim k = ParseKey(item)
                If k IsNot Nothing Then td.Keys.Add(k)
            Else
                td.Columns.Add(ParseColumn(item))
            End If
        Next
        Return td
    End Function

    ''' The definition of an existing table, read back from its SQLite schema.
    Private Function LoadTable(schema As String, name As String) As TableDef
        Dim rs = Query("SELECT sql FROM " & schema & ".sqlite_master WHERE type = 'table' AND name = '" & name.Replace("'", "''") & "' COLLATE NOCASE")
        If rs.Rows.Count = 0 Then Throw New SqlError(4902, "Cannot find the object """ & name & """ because it does not exist or you do not have permissions.")
        Dim t = Lexer.Tokenize(CStr(rs.Rows(0)(0)))
        Dim open = t.FindIndex(Function(x) x.IsOp("("))
        Return ParseTable(t.GetRange(open + 1, Lexer.Close(t, open) - open - 1))
    End Function

    ''' Splits a resolved name "[db].[t]" or "[t]" into schema and table.
    Private Shared Sub SplitQualified(q As String, ByRef schema As String, ByRef table As String)
        Dim t = Lexer.Tokenize(q).Where(Function(x) Not x.IsOp(".")).ToList()
        schema = If(t.Count > 1, t(0).Sql(), "main")
        table = t.Last().Text
    End Sub

    ''' Triggers that keep each datetime column as canonical text, whatever an INSERT or UPDATE writes
    ''' (a string in another layout, a number of days), and each bit column as 0 or 1 (any other
    ''' number is 1), as SQL Server converts on assignment.
    Private Sub DateTriggers(qualified As String)
        Dim schema = "", table = ""
        SplitQualified(qualified, schema, table)
        If qualified.StartsWith("[#") Then schema = "temp"
        Dim info = Query("SELECT name, lower(type) = 'bit' FROM pragma_table_info('" & table.Replace("'", "''") & "', '" & schema.Trim("["c, "]"c) & "') WHERE lower(type) LIKE '%date%' OR lower(type) = 'bit'").Rows
        Dim cols = info.Select(Function(r) "[" & CStr(r(0)) & "]").ToList()
        Dim prefix = If(schema = "temp", "temp.", schema & ".")
        Dim trig = "[__dt_" & table & "_"
        NonQuery("DROP TRIGGER IF EXISTS " & prefix & trig & "i]")
        NonQuery("DROP TRIGGER IF EXISTS " & prefix & trig & "u]")
        If cols.Count = 0 Then Return
        Dim body = String.Join(" ", cols.Select(Function(c, n) If(CLng(info(n)(1)) = 1, "UPDATE [" & table & "] SET " & c & " = tsql('convert', 'bit', " & c & ") WHERE rowid = NEW.rowid AND " & c & " NOT IN (0, 1);",
            "UPDATE [" & table & "] SET " & c & " = tsql('convert', 'datetime', " & c & ") WHERE rowid = NEW.rowid AND " & c & " IS NOT NULL AND (typeof(" & c & ") <> 'text' OR " & c & " NOT GLOB '[0-9][0-9][0-9][0-9]-[0-9][0-9]-[0-9][0-9] [0-9][0-9]:[0-9][0-9]:[0-9][0-9].[0-9][0-9][0-9]');")))
        NonQuery("CREATE TRIGGER " & prefix & trig & "i] AFTER INSERT ON [" & table & "] BEGIN " & body & " END")
        NonQuery("CREATE TRIGGER " & prefix & trig & "u] AFTER UPDATE OF " & String.Join(", ", cols) & " ON [" & table & "] BEGIN " & body & " END")
    End Sub

    Private dateColsVersion As String
    Private dateCols As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private textCols As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' The names last read for each database, shared by the sessions: its tables' definitions, datetime names, text names.
    Private Shared ReadOnly columnNames As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)

    ''' Names of the datetime columns of the current database's tables (a string compared with one is read as a date);
    ''' in textCols, those of the columns that are text in every table that has them.
    Private Function DateColumns() As HashSet(Of String)
        Dim v = Database & ":" & Catalog.Generation(Database) & ":" & Catalog.Scalar(Db, "PRAGMA schema_version")
        If v = dateColsVersion Then Return dateCols
        dateColsVersion = v
        ' A view, index or trigger changes the schema's version and no table's columns: the names are read
        ' again only when the tables' definitions differ from those they were last read from.
        Dim tables As String
        Using cmd = Db.CreateCommand()
            cmd.CommandText = "SELECT group_concat(sql, ';') FROM sqlite_master WHERE type = 'table'"
            tables = Catalog.Generation(Database) & ":" & Convert.ToString(cmd.ExecuteScalar())
        End Using
        Dim known As Object() = Nothing
        SyncLock columnNames
            columnNames.TryGetValue(Database, known)
        End SyncLock
        If known IsNot Nothing AndAlso CStr(known(0)) = tables Then
            dateCols = CType(known(1), HashSet(Of String))
            textCols = CType(known(2), HashSet(Of String))
            Return dateCols
        End If
        dateCols = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        textCols = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Using cmd = Db.CreateCommand()
            cmd.CommandText = "SELECT p.name, max(lower(p.type) LIKE '%date%'), min(lower(p.type) LIKE '%char%' OR lower(p.type) IN ('text', 'ntext')) FROM sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' GROUP BY p.name COLLATE NOCASE"
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    If rd.GetInt64(1) = 1 Then dateCols.Add(rd.GetString(0))
                    If rd.GetInt64(2) = 1 Then textCols.Add(rd.GetString(0))
                End While
            End Using
        End Using
        SyncLock columnNames
            columnNames(Database) = {tables, dateCols, textCols}
        End SyncLock
        Return dateCols
    End Function

    Private Sub CreateTable(t As List(Of Tok))
        Dim open = t.FindIndex(Function(x) x.IsOp("("))
        Dim name = TableName(t.GetRange(2, open - 2))
        Dim td = ParseTable(t.GetRange(open + 1, Lexer.Close(t, open) - open - 1))
        Dim temp = name.StartsWith("[#")
        NonQuery(td.ToSqlite(name, temp))
        DateTriggers(name)
        Dim ident = td.Columns.FirstOrDefault(Function(c) c.Identity)
        If ident IsNot Nothing AndAlso ident.Seed <> 1 Then
            Dim schema = "", table = ""
            SplitQualified(name, schema, table)
            NonQuery("INSERT INTO " & If(temp, "temp", schema) & ".sqlite_sequence (name, seq) VALUES ('" & table.Replace("'", "''") & "', " & (ident.Seed - 1) & ")")
        End If
    End Sub

    ''' Makes the table again with a changed definition, keeping its rows and indexes.
    Private Sub Rebuild(qualified As String, change As Action(Of TableDef))
        Dim schema = "", table = ""
        SplitQualified(qualified, schema, table)
        Dim td = LoadTable(schema, table)
        Dim oldCols = td.Columns.Where(Function(c) c.Computed Is Nothing).Select(Function(c) c.Name).ToList()
        change(td)
        Dim indexes = Query("SELECT sql FROM " & schema & ".sqlite_master WHERE type = 'index' AND tbl_name = '" & table.Replace("'", "''") & "' COLLATE NOCASE AND sql IS NOT NULL").Rows.Select(Function(r) CStr(r(0))).ToList()
        Dim keep = oldCols.Where(Function(c) td.Find(c) IsNot Nothing AndAlso td.Find(c).Computed Is Nothing).Select(Function(c) "[" & c & "]").ToList()
        Dim tmp = schema & ".[" & table & "__rebuild]"
        NonQuery("PRAGMA legacy_alter_table = ON")
        Try
            NonQuery(td.ToSqlite(tmp, False))
            NonQuery("INSERT INTO " & tmp & " (" & String.Join(", ", keep) & ") SELECT " & String.Join(", ", keep) & " FROM " & schema & ".[" & table & "]")
            NonQuery("DROP TABLE " & schema & ".[" & table & "]")
            NonQuery("ALTER TABLE " & tmp & " RENAME TO [" & table & "]")
            DateTriggers(qualified)
            For Each ix In indexes
                Try
                    ' An index that no longer fits the new definition, such as one on a dropped
                    ' column, is silently left out, whereas SQL Server refuses to drop a column
                    ' that an index depends on.
                    NonQuery(If(schema = "main", ix, ix.Replace("INDEX [", "INDEX " & schema & ".[")))
                Catch ex As Mono.Data.Sqlite.SqliteException
                End Try
            Next
        Finally
            NonQuery("PRAGMA legacy_alter_table = OFF")
        End Try
    End Sub

    Private Sub RunCreate(t As List(Of Tok))
        Dim i = 1
        If t(i).Is_("OR") Then i += 2
        Select Case t(i).Up
            Case "TABLE" : CreateTable(t)
            Case "VIEW" : CreateView(t, i, False)
            Case "PROC", "PROCEDURE" : CreateProcedure(t, i, False)
            Case "DATABASE" : CreateDatabase(t)
            Case "UNIQUE", "CLUSTERED", "NONCLUSTERED", "INDEX" : CreateIndex(t)
            ' CREATE TRIGGER, FUNCTION, SCHEMA, TYPE and the other kinds SQL Server accepts end
            ' here in error 50000.
            Case Else : Throw New SqlError(50000, "CREATE " & t(i).Text & " is not supported by this stand-in.")
        End Select
    End Sub

    Private Sub CreateDatabase(t As List(Of Tok))
        Dim name = t(2).Text
        Dim names(3) As String   ' data name, log name, data file, log file
        Dim logOn = Lexer.FindTop(t, 3, "LOG")
        For j = 3 To t.Count - 3
            Dim k = If(t(j).Is_("NAME"), 0, If(t(j).Is_("FILENAME"), 2, -1))
            If k >= 0 AndAlso t(j + 1).IsOp("=") Then
                If logOn >= 0 AndAlso j > logOn Then k += 1
                names(k) = If(names(k), t(j + 2).Text)
            End If
        Next
        Catalog.Create(name, names(0), names(1), names(2), names(3))
    End Sub

    Private Sub CreateView(t As List(Of Tok), i As Integer, replace As Boolean)
        Dim asAt = Lexer.FindTop(t, i + 1, "AS")
        Dim head = t.GetRange(i + 1, asAt - i - 1)
        Dim cols = ""
        Dim open = head.FindIndex(Function(x) x.IsOp("("))
        If open >= 0 Then
            cols = " (" & String.Join(", ", KeyColumns(head, open).Select(Function(c) "[" & c & "]")) & ")"
            head = head.GetRange(0, open)
        End If
        Dim w = head.FindIndex(Function(x) x.Is_("WITH"))
        If w >= 0 Then head = head.GetRange(0, w)
        Dim name = TableName(head)
        Dim body = t.Skip(asAt + 1).ToList()
        ' AS ( SELECT ... ) loses its parentheses, which SQLite does not take.
        While body.Count >= 2 AndAlso body(0).IsOp("(") AndAlso Lexer.Close(body, 0) = body.Count - 1
            body = body.GetRange(1, body.Count - 2)
        End While
        If replace Then NonQuery("DROP VIEW IF EXISTS " & name)
        viewBody = True
        Try
            body = Expr(body)
        Finally
            viewBody = False
        End Try
        NonQuery("CREATE VIEW " & name & cols & " AS " & Lexer.Join(body))
    End Sub

    ''' Whether Expr reads a view's body (see SystemView).
    Private viewBody As Boolean

    Private Sub CreateIndex(t As List(Of Tok))
        Dim unique = t.Take(4).Any(Function(x) x.Is_("UNIQUE"))
        Dim ix = t.FindIndex(Function(x) x.Is_("INDEX"))
        Dim onAt = t.FindIndex(ix, Function(x) x.Is_("ON"))
        Dim open = t.FindIndex(onAt, Function(x) x.IsOp("("))
        Dim table = TableName(t.GetRange(onAt + 1, open - onAt - 1))
        Dim cols = Lexer.SplitCommas(t.GetRange(open + 1, Lexer.Close(t, open) - open - 1)).Select(Function(c) c(0).Sql() & If(c.Count > 1 AndAlso c(1).Is_("DESC"), " DESC", ""))
        Dim schema = "", tname = ""
        SplitQualified(table, schema, tname)
        Dim name = t(ix + 1).Text
        ' SQLite names indexes per database, SQL Server per table.
        If Query("SELECT 1 FROM " & schema & ".sqlite_master WHERE type = 'index' AND name = '" & name.Replace("'", "''") & "' COLLATE NOCASE AND tbl_name <> '" & tname.Replace("'", "''") & "' COLLATE NOCASE").Rows.Count > 0 Then name = tname & "$" & name
        Dim exists = Query("SELECT 1 FROM " & schema & ".sqlite_master WHERE type = 'index' AND name = '" & name.Replace("'", "''") & "' COLLATE NOCASE").Rows.Count > 0
        Dim dropExisting = OptionValue(t, "DROP_EXISTING")
        If dropExisting IsNot Nothing AndAlso dropExisting.ToUpperInvariant() = "ON" Then
            If Not exists Then Throw New SqlError(7999, "Could not find any index named '" & t(ix + 1).Text & "' for table '" & tname & "'.")
            NonQuery("DROP INDEX " & schema & ".[" & name & "]")
        ElseIf exists Then
            Throw New SqlError(1913, "The operation failed because an index or statistics with name '" & t(ix + 1).Text & "' already exists on table '" & tname & "'.")
        End If
        ' Only the key columns and their DESC are kept, and an INCLUDE list, a WHERE filter and
        ' other options are dropped. A filtered unique index therefore applies to every row here,
        ' unlike SQL Server.
        NonQuery("CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & If(schema = "main", "", schema & ".") & "[" & name & "] ON [" & tname & "] (" & String.Join(", ", cols) & ")")
    End Sub

    Private Sub RunDrop(t As List(Of Tok))
        Dim kind = t(1).Up
        Dim i = 2
        Dim ifExists = False
        If i + 1 < t.Count AndAlso t(i).Is_("IF") AndAlso t(i + 1).Is_("EXISTS") Then ifExists = True : i += 2
        Dim names = Lexer.SplitCommas(t.Skip(i).ToList())
        For Each n In names
            Select Case kind
                Case "TABLE", "VIEW"
                    Dim q = TableName(n)
                    Dim schema = "", table = ""
                    SplitQualified(q, schema, table)
                    If q.StartsWith("[#") Then schema = "temp"
                    Dim found = Query("SELECT type FROM " & schema & ".sqlite_master WHERE name = '" & table.Replace("'", "''") & "' COLLATE NOCASE AND type IN ('table', 'view')")
                    If found.Rows.Count = 0 OrElse CStr(found.Rows(0)(0)) <> kind.ToLowerInvariant() Then
                        If ifExists Then Continue For
                        Throw New SqlError(3701, "Cannot drop the " & kind.ToLowerInvariant() & " '" & LastName(n) & "', because it does not exist or you do not have permission.")
                    End If
                    NonQuery("DROP " & kind & " " & schema & ".[" & table & "]")
                Case "INDEX"
                    ' DROP INDEX t.ix or ix ON t
                    Dim onAt = n.FindIndex(Function(x) x.Is_("ON"))
                    Dim ixName = If(onAt > 0, n(onAt - 1).Text, n.Last().Text)
                    Dim tname = If(onAt > 0, n.Last().Text, n(0).Text)
                    Dim hit = Query("SELECT name FROM sqlite_master WHERE type = 'index' AND (name = '" & ixName.Replace("'", "''") & "' COLLATE NOCASE OR name = '" & (tname & "$" & ixName).Replace("'", "''") & "' COLLATE NOCASE) AND tbl_name = '" & tname.Replace("'", "''") & "' COLLATE NOCASE")
                    If hit.Rows.Count = 0 Then
                        If ifExists Then Continue For
                        Throw New SqlError(3701, "Cannot drop the index '" & tname & "." & ixName & "', because it does not exist or you do not have permission.")
                    End If
                    NonQuery("DROP INDEX [" & CStr(hit.Rows(0)(0)) & "]")
                Case "PROC", "PROCEDURE"
                    Dim pn = LastName(n)
                    If NonQuery("DELETE FROM __procedures WHERE name = '" & pn.Replace("'", "''") & "'") = 0 AndAlso Not ifExists Then
                        Throw New SqlError(3701, "Cannot drop the procedure '" & pn & "', because it does not exist or you do not have permission.")
                    End If
                Case "DATABASE"
                    Dim dn = n(0).Text
                    If ifExists AndAlso Catalog.Find(dn) Is Nothing Then Continue For
                    If String.Equals(dn, Database, StringComparison.OrdinalIgnoreCase) Then Throw New SqlError(3702, "Cannot drop database """ & dn & """ because it is currently in use.")
                    If attached.ContainsKey(dn) Then
                        NonQuery("DETACH DATABASE " & attached(dn))
                        attached.Remove(dn) : attachedGen.Remove(dn)
                    End If
                    Catalog.Drop(dn)
                ' DROP STATISTICS and DROP CONSTRAINT do nothing and raise no error for a name
                ' that does not exist, where SQL Server would raise one.
                Case "STATISTICS", "CONSTRAINT"
                Case Else : Throw New SqlError(50000, "DROP " & kind & " is not supported by this stand-in.")
            End Select
        Next
    End Sub

    Private Sub RunAlter(t As List(Of Tok))
        Select Case t(1).Up
            Case "TABLE" : AlterTable(t)
            Case "VIEW" : CreateView(t, 1, True)
            Case "PROC", "PROCEDURE" : CreateProcedure(t, 1, True)
            ' These statements change nothing here, while SQL Server applies them; an ALTER INDEX
            ' ... DISABLE, for one, takes the index out of use there.
            Case "DATABASE", "LOGIN", "USER", "INDEX"   ' options: accepted
            Case Else : Throw New SqlError(50000, "ALTER " & t(1).Text & " is not supported by this stand-in.")
        End Select
    End Sub

    Private Sub AlterTable(t As List(Of Tok))
        Dim j = 2
        While j < t.Count AndAlso Not t(j).Is_("ADD", "ALTER", "DROP", "WITH", "NOCHECK", "CHECK")
            j += 1
        End While
        Dim q = TableName(t.GetRange(2, j - 2))
        Dim schema = "", table = ""
        SplitQualified(q, schema, table)
        If j < t.Count AndAlso t(j).Is_("WITH") Then j += 2   ' WITH [NO]CHECK
        If j >= t.Count Then Return
        Dim action = t(j).Up
        Dim rest = t.Skip(j + 1).ToList()
        Select Case action
            Case "NOCHECK", "CHECK"
                Return
            Case "ADD"
                For Each item In Lexer.SplitCommas(rest)
                    If IsConstraintItem(item) Then
                        AddConstraint(q, schema, table, item)
                    Else
                        Dim c = ParseColumn(item)
                        Dim simple = Not c.Identity AndAlso Not c.PrimaryKey AndAlso Not c.Unique AndAlso c.Computed Is Nothing AndAlso (Not c.NotNull OrElse c.DefaultSql IsNot Nothing) AndAlso (c.DefaultSql Is Nothing OrElse Not c.DefaultSql.Contains("'now'"))
                        If LoadTable(schema, table).Find(c.Name) IsNot Nothing Then Throw New SqlError(2705, "Column names in each table must be unique. Column name '" & c.Name & "' in table '" & table & "' is specified more than once.")
                        If simple Then
                            Dim td As New TableDef
                            td.Columns.Add(c)
                            NonQuery("ALTER TABLE " & q & " ADD COLUMN " & td.ColumnSql(c))
                            DateTriggers(q)
                        Else
                            Rebuild(q, Sub(td) td.Columns.Add(c))
                        End If
                    End If
                Next
            Case "ALTER"
                ' ALTER COLUMN name type [NULL | NOT NULL]
                Dim c = ParseColumn(rest.Skip(1).ToList())
                Rebuild(q, Sub(td)
                               Dim old = td.Find(c.Name)
                               If old Is Nothing Then Throw New SqlError(4924, "ALTER TABLE ALTER COLUMN failed because column '" & c.Name & "' does not exist in table '" & table & "'.")
                               old.Type = c.Type
                               old.NotNull = c.NotNull
                           End Sub)
            Case "DROP"
                Dim isColumn = rest.Count > 0 AndAlso rest(0).Is_("COLUMN")
                If isColumn OrElse rest.Count > 0 AndAlso rest(0).Is_("CONSTRAINT") Then rest = rest.Skip(1).ToList()
                For Each item In Lexer.SplitCommas(rest)
                    Dim n = item.Last().Text
                    Dim td = LoadTable(schema, table)
                    If td.Find(n) IsNot Nothing AndAlso Not (Not isColumn AndAlso td.Keys.Any(Function(k) String.Equals(k.Name, n, StringComparison.OrdinalIgnoreCase))) Then
                        Rebuild(q, Sub(d) d.Columns.Remove(d.Find(n)))
                    ElseIf td.Keys.Any(Function(k) String.Equals(k.Name, n, StringComparison.OrdinalIgnoreCase)) Then
                        Rebuild(q, Sub(d) d.Keys.RemoveAll(Function(k) String.Equals(k.Name, n, StringComparison.OrdinalIgnoreCase)))
                    ElseIf Query("SELECT 1 FROM " & schema & ".sqlite_master WHERE type = 'index' AND name = '" & n.Replace("'", "''") & "' COLLATE NOCASE").Rows.Count > 0 Then
                        NonQuery("DROP INDEX " & schema & ".[" & n & "]")
                    ElseIf isColumn Then
                        Throw New SqlError(4924, "ALTER TABLE DROP COLUMN failed because column '" & n & "' does not exist in table '" & table & "'.")
                    End If
                    ' A default or check constraint: the stand-in keeps none by name.
                Next
        End Select
    End Sub

    Private Sub AddConstraint(q As String, schema As String, table As String, item As List(Of Tok))
        Dim j = If(item(0).Is_("CONSTRAINT"), 2, 0)
        Dim name = If(j = 2, item(1).Text, Nothing)
        If j >= item.Count Then Return
        Select Case item(j).Up
            Case "PRIMARY", "UNIQUE"
                Dim k = ParseKey(item)
                If name Is Nothing Then name = If(k.Primary, "PK_", "UQ_") & table
                If Query("SELECT 1 FROM " & schema & ".sqlite_master WHERE name = '" & name.Replace("'", "''") & "' COLLATE NOCASE").Rows.Count > 0 Then
                    Throw New SqlError(2714, "There is already an object named '" & name & "' in the database.")
                End If
                If k.Primary AndAlso LoadTable(schema, table).Keys.Any(Function(x) x.Primary) Then
                    Throw New SqlError(1779, "Table '" & table & "' already has a primary key defined on it.")
                End If
                ' An added key becomes a unique index, not a table constraint, so its columns are
                ' not made NOT NULL and SQLite lets several NULLs in. SQL Server allows no NULL in
                ' a primary key and only one in a UNIQUE constraint.
                NonQuery("CREATE UNIQUE INDEX " & schema & ".[" & name & "] ON [" & table & "] (" & String.Join(", ", k.Cols.Select(Function(c) "[" & c & "]")) & ")")
            Case "DEFAULT"
                ' DEFAULT value FOR column
                Dim forAt = item.FindIndex(Function(x) x.Is_("FOR"))
                Dim value = DefaultText(item.GetRange(j + 1, forAt - j - 1))
                Dim col = item(forAt + 1).Text
                Rebuild(q, Sub(td)
                               Dim c = td.Find(col)
                               If c Is Nothing Then Throw New SqlError(1752, "Column '" & col & "' in table '" & table & "' is invalid for creating a default constraint.")
                               c.DefaultSql = value
                           End Sub)
            Case Else
                ' FOREIGN KEY and CHECK constraints are accepted and not enforced.
        End Select
    End Sub
End Class
