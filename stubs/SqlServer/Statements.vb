' Stand-in for Microsoft SQL Server: each kind of T-SQL statement the suite sends, run on SQLite.
Imports System.IO
Imports System.Text

Partial Public Class Session
    Private fmtOnly As Boolean
    ''' The order of a date's day, month and year in text (SET DATEFORMAT): day first, as for an Italian login.
    Public DateFormat As String = "dmy"
    Private ReadOnly varTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Private Sub RunSimple(t As List(Of Tok))
        Dim k = t(0)
        Select Case k.Up
            Case "SELECT" : RunSelect(t)
            Case "INSERT" : RunInsert(t)
            Case "UPDATE" : RunUpdate(t)
            Case "DELETE" : RunDelete(t)
            Case "CREATE" : RunCreate(t)
            Case "ALTER" : RunAlter(t)
            Case "DROP" : RunDrop(t)
            Case "TRUNCATE"
                Dim name = Lexer.Join(Expr(t.Skip(2).ToList()))
                If fmtOnly Then Return
                NonQuery("DELETE FROM " & name)
                NonQuery("DELETE FROM sqlite_sequence WHERE name = '" & t.Last().Text.Replace("'", "''") & "' COLLATE NOCASE")
            Case "USE" : UseDatabase(t(1).Text)
            Case "EXEC", "EXECUTE" : RunExec(t.Skip(1).ToList())
            Case "SET" : RunSet(t)
            Case "DECLARE" : RunDeclare(t)
            Case "BEGIN" : BeginTran()
            Case "COMMIT" : CommitTran(False)
            Case "ROLLBACK" : RollbackTran()
            Case "PRINT" : Out.Message(False, 0, 0, Funcs.Invoke("concat", {Scalar(t.Skip(1).ToList())}).ToString(), "", 1)
            Case "RAISERROR"
                Dim args = Lexer.SplitCommas(t.GetRange(2, Lexer.Close(t, 1) - 2))
                Dim msg = ResultSet.AsText(Scalar(args(0)))
                ' Only the message and the severity are read here, and a missing severity gives
                ' 16; the state and any substitution arguments are ignored, so %s or %d in the
                ' message stay as written, whereas SQL Server requires the severity and state and
                ' fills the arguments into the message.
                Dim sev = If(args.Count > 1, CInt(Funcs.ToLong(Scalar(args(1)))), 16)
                If sev > 10 Then Throw New SqlError(50000, msg)
                Out.Message(False, 50000, CByte(sev), msg, "", 1)
            Case "RETURN"
                Throw New ReturnSignal With {.Value = If(t.Count > 1, CInt(Funcs.ToLong(Scalar(t.Skip(1).ToList()))), 0)}
            Case "BREAK", "CONTINUE" : Throw New LoopSignal With {.Break = k.Up = "BREAK"}
            Case "BACKUP" : RunBackup(t)
            Case "RESTORE" : RunRestore(t)
            Case "BULK" : RunBulkInsert(t)
            ' These statements are accepted and do nothing here, unlike SQL Server, which runs
            ' them: WAITFOR waits, SAVE sets a savepoint a later ROLLBACK can return to, GRANT,
            ' DENY and REVOKE change permissions, and DBCC, CHECKPOINT and RECONFIGURE do their
            ' server work.
            Case "GRANT", "DENY", "REVOKE", "DBCC", "CHECKPOINT", "WAITFOR", "SAVE", "RECONFIGURE"
            Case Else
                If k.IsName Then
                    RunExec(t)   ' a procedure name alone: EXEC may be left out
                Else
                    Throw New SqlError(102, "Incorrect syntax near '" & k.Text & "'.")
                End If
        End Select
    End Sub

    ''' The value of an expression.
    Private Function Scalar(e As List(Of Tok)) As Object
        Dim q As New List(Of Tok) From {Raw("SELECT")}
        q.AddRange(Expr(e))
        Dim rs = Query(Lexer.Join(q))
        Return If(rs.Rows.Count > 0, rs.Rows(0)(0), DBNull.Value)
    End Function

    ''' The text of a literal or variable, as in DISK = N'...' or DISK = @path.
    Private Function TextValue(k As Tok) As String
        If k.Kind = TK.Var Then Return ResultSet.AsText(Scalar(New List(Of Tok) From {k}))
        Return k.Text
    End Function

    Private Sub Assign(name As String, v As Object)
        Dim key = name.TrimStart("@"c)
        Dim type As String = Nothing
        If varTypes.TryGetValue(key, type) AndAlso Not Funcs.IsNull(v) Then v = Funcs.ConvertTo(type, v, 0)
        vars(key) = v
    End Sub

    ' ---- SELECT ----

    ''' Item i of a select list as "expr AS alias" where T-SQL wrote "alias = expr".
    Private Shared Function SelectItems(t As List(Of Tok), from As Integer, [to] As Integer) As List(Of List(Of Tok))
        Return Lexer.SplitCommas(t.GetRange(from, [to] - from))
    End Function

    Private Function SelectListStart(t As List(Of Tok)) As Integer
        Dim i = 1
        If i < t.Count AndAlso t(i).Is_("DISTINCT", "ALL") Then i += 1
        If i < t.Count AndAlso t(i).Is_("TOP") Then
            i += If(t(i + 1).IsOp("("), Lexer.Close(t, i + 1) - i + 1, 2)
            If i < t.Count AndAlso t(i).Is_("PERCENT") Then i += 1
        End If
        Return i
    End Function

    Private Sub RunSelect(t As List(Of Tok))
        Dim start = SelectListStart(t)
        Dim fromAt = Lexer.FindTop(t, start, "FROM", "WHERE", "GROUP", "ORDER", "UNION", "HAVING", "INTO")
        Dim listEnd = If(fromAt < 0, t.Count, fromAt)
        Dim items = SelectItems(t, start, listEnd)
        ' SELECT @a = expr, ... assigns the last row's values.
        If items.Count > 0 AndAlso items(0).Count > 2 AndAlso items(0)(0).Kind = TK.Var AndAlso items(0)(1).IsOp("=") Then
            Dim q As New List(Of Tok)(t.GetRange(0, start))
            For n = 0 To items.Count - 1
                If n > 0 Then q.Add(New Tok(TK.Op, ","))
                q.AddRange(items(n).Skip(2))
            Next
            q.AddRange(t.Skip(listEnd))
            Dim rs = Query(Lexer.Join(Expr(q)))
            If rs.Rows.Count > 0 Then
                For n = 0 To items.Count - 1
                    Assign(items(n)(0).Text, rs.Rows.Last()(n))
                Next
            End If
            rowCount = rs.Rows.Count
            Return
        End If
        ' T-SQL's "alias = expr" items.
        Dim rebuilt As New List(Of Tok)(t.GetRange(0, start))
        For n = 0 To items.Count - 1
            If n > 0 Then rebuilt.Add(New Tok(TK.Op, ","))
            Dim it = items(n)
            If it.Count > 2 AndAlso (it(0).Kind = TK.Name OrElse (it(0).Kind = TK.Word AndAlso Not Breakers.Contains(it(0).Text))) AndAlso it(1).IsOp("=") Then
                rebuilt.AddRange(it.Skip(2)) : rebuilt.Add(New Tok(TK.Word, "AS")) : rebuilt.Add(New Tok(TK.Name, it(0).Text))
            ElseIf it.Count Mod 2 = 1 AndAlso it.Where(Function(x, p) If(p Mod 2 = 0, x.IsName AndAlso Not (x.Kind = TK.Word AndAlso Breakers.Contains(x.Text)), x.IsOp("."))).Count() = it.Count AndAlso Lexer.FindTop(t, start, "FOR") < 0 Then
                ' A column is named as the list writes it (t.euroDepositi gives euroDepositi), and ORDER BY finds it by that name first.
                rebuilt.AddRange(it) : rebuilt.Add(New Tok(TK.Word, "AS")) : rebuilt.Add(New Tok(TK.Name, it.Last().Text))
            Else
                rebuilt.AddRange(it)
            End If
        Next
        rebuilt.AddRange(t.Skip(listEnd))
        t = rebuilt
        ' SELECT ... INTO table FROM ... makes the table with the query's column types.
        Dim into = Lexer.FindTop(t, start, "INTO")
        If into > 0 AndAlso (Lexer.FindTop(t, start, "FROM") < 0 OrElse into < Lexer.FindTop(t, start, "FROM")) Then
            Dim e = into + 1
            While e < t.Count AndAlso Not t(e).Is_("FROM", "WHERE", "GROUP", "ORDER", "UNION")
                e += 1
            End While
            Dim target = t.GetRange(into + 1, e - into - 1)
            Dim q As New List(Of Tok)(t.GetRange(0, into))
            q.AddRange(t.Skip(e))
            Dim rs = Query(Lexer.Join(Expr(q)))
            ' The identity property goes with the column unless rows come from a join or union, as in SQL Server.
            Dim fromInQuery = Lexer.FindTop(q, 0, "FROM")
            If q.Any(Function(x) x.Is_("JOIN", "UNION")) OrElse (fromInQuery > 0 AndAlso q.Skip(fromInQuery).Any(Function(x) x.IsOp(","))) Then rs.Columns.ForEach(Sub(c) c.Identity = False)
            CreateTableFrom(target, rs)
            SendCount(rs.Rows.Count)
            Return
        End If
        Dim result = Query(Lexer.Join(Expr(t)))
        For Each c In result.Columns
            If c.Name.IndexOfAny("()'+-*/,|".ToCharArray()) >= 0 OrElse (c.Name <> "" AndAlso Char.IsDigit(c.Name(0))) Then c.Name = ""
        Next
        If fmtOnly Then result.Rows.Clear()
        Send(result)
    End Sub

    Private Shared Function DeclOf(c As Column) As String
        Select Case c.Kind
            Case ColKind.Int : Return If(c.Size = 8, "bigint", If(c.Size = 2, "smallint", If(c.Size = 1, "tinyint", "int")))
            Case ColKind.Bit : Return "bit"
            Case ColKind.Float : Return If(c.Size = 4, "real", "float")
            Case ColKind.Money : Return "money real"
            Case ColKind.Dec : Return "decimal real(" & c.Precision & "," & c.Scale & ")"
            Case ColKind.DateTime : Return "datetime text"
            Case ColKind.Text : Return If(c.Size < 0, "nvarchar(2147483647)", "nvarchar(" & c.Size & ")") & " COLLATE NOCASE"
            Case ColKind.Binary : Return If(c.Size < 0, "varbinary(2147483647)", "varbinary(" & c.Size & ")")
            Case Else : Return "uniqueidentifier"
        End Select
    End Function

    Private Sub CreateTableFrom(target As List(Of Tok), rs As ResultSet)
        Dim name = TableName(target)
        Dim ident = rs.Columns.FirstOrDefault(Function(c) c.Identity)
        Dim cols = rs.Columns.Select(Function(c, i) "[" & If(c.Name = "", "Column" & (i + 1), c.Name) & "] " & If(c Is ident, "INTEGER PRIMARY KEY AUTOINCREMENT", DeclOf(c)))
        NonQuery("CREATE " & If(name.StartsWith("[#"), "TEMP ", "") & "TABLE " & name & " (" & String.Join(", ", cols) & ")")
        InsertRows(name, rs.Rows)
        DateTriggers(name)
    End Sub

    Private Sub InsertRows(table As String, rows As List(Of Object()))
        If rows.Count = 0 Then Return
        Dim n = rows(0).Length
        Using cmd = Db.CreateCommand()
            cmd.CommandText = "INSERT INTO " & table & " VALUES (" & String.Join(", ", Enumerable.Range(0, n).Select(Function(i) "@p" & i)) & ")"
            For i = 0 To n - 1
                cmd.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter("@p" & i))
            Next
            For Each r In rows
                For i = 0 To n - 1
                    cmd.Parameters(i).Value = If(r(i), DBNull.Value)
                Next
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' A table name as written (dbo.t, db..t, #t) in SQLite's form.
    Private Function TableName(t As List(Of Tok)) As String
        If t.Count = 1 AndAlso t(0).Text.StartsWith("#") Then Return "[" & t(0).Text & "]"
        Dim parts As New List(Of Tok)
        Dim i = 0
        While i < t.Count
            If t(i).IsOp(".") Then
                If i + 1 < t.Count AndAlso t(i + 1).IsOp(".") Then parts.Add(Nothing)
            Else
                parts.Add(t(i))
            End If
            i += 1
        End While
        Dim v As Boolean
        Return ResolveName(parts, v)
    End Function

    ''' The bare name of a table (the last part), for the catalog.
    Private Shared Function LastName(t As List(Of Tok)) As String
        Return t.Last(Function(x) x.IsName).Text
    End Function

    ' ---- INSERT, UPDATE, DELETE ----

    Private Sub RunInsert(t As List(Of Tok))
        Dim i = 1
        If t(i).Is_("INTO") Then i += 1
        Dim e = i
        While e < t.Count AndAlso Not t(e).IsOp("(") AndAlso Not t(e).Is_("VALUES", "SELECT", "EXEC", "EXECUTE", "DEFAULT", "WITH")
            e += 1
        End While
        Dim table = TableName(t.GetRange(i, e - i))
        Dim bare = LastName(t.GetRange(i, e - i))
        Dim cols = ""
        If e < t.Count AndAlso t(e).IsOp("(") AndAlso Not (e + 1 < t.Count AndAlso t(e + 1).Is_("SELECT")) Then
            Dim c = Lexer.Close(t, e)
            cols = "(" & String.Join(", ", Lexer.SplitCommas(t.GetRange(e + 1, c - e - 1)).Select(Function(x) x.Last().Sql())) & ")"
            e = c + 1
        End If
        If cols = "" AndAlso Not (e < t.Count AndAlso t(e).Is_("DEFAULT")) Then cols = ColumnsWithoutIdentity(table)
        If e < t.Count AndAlso t(e).Is_("EXEC", "EXECUTE") Then
            Dim saved = captured
            captured = New List(Of ResultSet)
            Try
                RunExec(t.Skip(e + 1).ToList())
                Dim total = 0
                For Each rs In captured
                    If rs.Rows.Count = 0 Then Continue For
                    Dim n = rs.Columns.Count
                    Dim width = If(cols = "", CInt(Catalog.Scalar(Db, "SELECT count(*) FROM pragma_table_info(@t)", bare)), cols.Split(","c).Length)
                    If width <> n Then Throw New SqlError(213, "Column name or number of supplied values does not match table definition.")
                    Using cmd = Db.CreateCommand()
                        cmd.CommandText = "INSERT INTO " & table & " " & cols & " VALUES (" & String.Join(", ", Enumerable.Range(0, n).Select(Function(x) "@p" & x)) & ")"
                        For Each r In rs.Rows
                            cmd.Parameters.Clear()
                            For x = 0 To n - 1
                                cmd.Parameters.AddWithValue("@p" & x, If(r(x), DBNull.Value))
                            Next
                            cmd.ExecuteNonQuery()
                            total += 1
                        Next
                    End Using
                Next
                captured = saved
                SendCount(total)
            Finally
                captured = saved
            End Try
            Return
        End If
        Dim tail = Expr(t.Skip(e).ToList())
        If fmtOnly Then Return
        SendCount(NonQuery("INSERT INTO " & table & " " & cols & " " & Lexer.Join(tail)))
    End Sub

    ''' An INSERT without a column list fills every column but the identity, as in SQL Server.
    Private Function ColumnsWithoutIdentity(table As String) As String
        Dim schema = "", name = ""
        SplitQualified(table, schema, name)
        If table.StartsWith("[#") Then schema = "temp"
        Dim info = Query("SELECT name, type, pk FROM pragma_table_info('" & name.Replace("'", "''") & "', '" & schema.Trim("["c, "]"c) & "')")
        If Not info.Rows.Any(Function(r) CStr(r(1)) = "INTEGER" AndAlso CLng(r(2)) = 1) Then Return ""
        Return "(" & String.Join(", ", info.Rows.Where(Function(r) Not (CStr(r(1)) = "INTEGER" AndAlso CLng(r(2)) = 1)).Select(Function(r) "[" & CStr(r(0)) & "]")) & ")"
    End Function

    ''' The FROM list of an UPDATE or DELETE as table items with their joins.
    Private Class FromItem
        Public Join As List(Of Tok)       ' "INNER JOIN", ",", or empty for the first
        Public Source As List(Of Tok)     ' table name or (subquery)
        Public AliasName As String
        Public OnCond As List(Of Tok)
    End Class

    Private Function ParseFrom(t As List(Of Tok)) As List(Of FromItem)
        Dim items As New List(Of FromItem)
        Dim i = 0
        Dim cur As New FromItem With {.Join = New List(Of Tok), .Source = New List(Of Tok), .OnCond = New List(Of Tok)}
        Dim part = 0 ' 0 source, 1 alias/on
        While i < t.Count
            Dim k = t(i)
            If k.IsOp("(") Then
                Dim c = Lexer.Close(t, i)
                If part = 0 Then cur.Source.AddRange(t.GetRange(i, c - i + 1)) Else cur.OnCond.AddRange(t.GetRange(i, c - i + 1))
                i = c + 1 : Continue While
            End If
            If k.IsOp(",") OrElse k.Is_("INNER", "LEFT", "RIGHT", "FULL", "CROSS", "JOIN") Then
                items.Add(cur)
                cur = New FromItem With {.Join = New List(Of Tok), .Source = New List(Of Tok), .OnCond = New List(Of Tok)}
                While i < t.Count AndAlso (t(i).IsOp(",") OrElse t(i).Is_("INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER", "JOIN"))
                    cur.Join.Add(t(i)) : i += 1
                End While
                part = 0 : Continue While
            End If
            If k.Is_("ON") Then
                part = 2 : i += 1 : Continue While
            End If
            If part = 2 Then
                cur.OnCond.Add(k)
            ElseIf k.Is_("AS") Then
                part = 1
            ElseIf part = 0 AndAlso (cur.Source.Count = 0 OrElse k.IsOp(".") OrElse cur.Source.Last().IsOp(".")) Then
                cur.Source.Add(k)
            ElseIf k.Is_("WITH") AndAlso i + 1 < t.Count AndAlso t(i + 1).IsOp("(") Then
                i = Lexer.Close(t, i + 1)
            Else
                cur.AliasName = k.Text : part = 1
            End If
            i += 1
        End While
        items.Add(cur)
        Return items
    End Function

    ''' Where in the FROM list the target of UPDATE/DELETE stands (by alias or name); -1 if not there.
    Private Shared Function FindTarget(items As List(Of FromItem), target As String) As Integer
        For n = 0 To items.Count - 1
            If String.Equals(items(n).AliasName, target, StringComparison.OrdinalIgnoreCase) Then Return n
        Next
        For n = 0 To items.Count - 1
            If items(n).AliasName Is Nothing AndAlso items(n).Source.Count > 0 AndAlso String.Equals(items(n).Source.Last().Text, target, StringComparison.OrdinalIgnoreCase) Then Return n
        Next
        Return -1
    End Function

    ''' The FROM list without the target, whose join condition goes to the WHERE clause.
    Private Function FromWithout(items As List(Of FromItem), idx As Integer, conds As List(Of List(Of Tok))) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim first = True
        For n = 0 To items.Count - 1
            Dim it = items(n)
            If n = idx Then
                If it.OnCond.Count > 0 Then conds.Add(it.OnCond)
                Continue For
            End If
            If first Then
                If it.OnCond.Count > 0 Then conds.Add(it.OnCond)
            Else
                r.AddRange(it.Join)
            End If
            r.AddRange(it.Source)
            If it.AliasName IsNot Nothing Then r.Add(New Tok(TK.Name, it.AliasName))
            If Not first AndAlso it.OnCond.Count > 0 Then r.Add(New Tok(TK.Word, "ON")) : r.AddRange(it.OnCond)
            first = False
        Next
        Return r
    End Function

    Private Sub RunUpdate(t As List(Of Tok))
        Dim setAt = Lexer.FindTop(t, 1, "SET")
        If setAt < 0 Then Throw New SqlError(102, "Incorrect syntax near 'UPDATE'.")
        Dim targetToks = t.GetRange(1, setAt - 1).Where(Function(x) Not x.Is_("TOP")).ToList()
        Dim fromAt = Lexer.FindTop(t, setAt, "FROM")
        Dim whereAt = Lexer.FindTop(t, setAt, "WHERE")
        Dim setEnd = If(fromAt >= 0, fromAt, If(whereAt >= 0, whereAt, t.Count))
        ' SET a.col = ... loses the qualifier, as SQLite names only the target's columns.
        Dim sets As New List(Of Tok)
        For Each a In Lexer.SplitCommas(t.GetRange(setAt + 1, setEnd - setAt - 1))
            Dim eq = a.FindIndex(Function(x) x.IsOp("="))
            If sets.Count > 0 Then sets.Add(New Tok(TK.Op, ","))
            If eq > 0 AndAlso a(0).Kind = TK.Var Then
                ' SET @v = col: SQLite cannot; kept as written for the error log.
                sets.AddRange(a)
            Else
                sets.Add(a(eq - 1)) : sets.AddRange(a.Skip(eq))
            End If
        Next
        Dim where As List(Of Tok) = If(whereAt >= 0, t.Skip(whereAt + 1).ToList(), New List(Of Tok))
        Dim table = TableName(targetToks)
        Dim sql As New StringBuilder("UPDATE ")
        If fromAt < 0 Then
            Dim rows As String = Nothing
            table = ViewBase(table, rows)
            assignments = True
            sql.Append(table & " SET " & Lexer.Join(Expr(sets)))
            If where.Count > 0 Then sql.Append(" WHERE (" & Lexer.Join(Expr(where)) & ")")
            If rows IsNot Nothing Then sql.Append(If(where.Count > 0, " AND ", " WHERE ") & "rowid IN (" & rows & ")")
        Else
            Dim items = ParseFrom(t.GetRange(fromAt + 1, If(whereAt >= 0, whereAt, t.Count) - fromAt - 1))
            Dim idx = FindTarget(items, LastName(targetToks))
            Dim conds As New List(Of List(Of Tok))
            Dim fromList As List(Of Tok)
            If idx >= 0 Then
                Dim it = items(idx)
                table = TableName(it.Source)
                sql.Append(table & If(it.AliasName IsNot Nothing, " AS [" & it.AliasName & "]", ""))
                fromList = FromWithout(items, idx, conds)
            Else
                sql.Append(table)
                fromList = t.GetRange(fromAt + 1, If(whereAt >= 0, whereAt, t.Count) - fromAt - 1)
            End If
            assignments = True
            sql.Append(" SET " & Lexer.Join(Expr(sets)))
            If fromList.Count > 0 Then sql.Append(" FROM " & Lexer.Join(Expr(fromList)))
            If where.Count > 0 Then conds.Add(where)
            If conds.Count > 0 Then sql.Append(" WHERE " & String.Join(" AND ", conds.Select(Function(c) "(" & Lexer.Join(Expr(c)) & ")")))
        End If
        If fmtOnly Then Return
        SendCount(NonQuery(sql.ToString()))
    End Sub

    ''' An UPDATE of a view without GROUP BY, DISTINCT or UNION changes its first table, as SQL Server does:
    ''' returns that table and, in rows, the query of its rows the view shows; a table comes back as it is.
    Private Function ViewBase(table As String, ByRef rows As String) As String
        Dim schema = "", name = ""
        SplitQualified(table, schema, name)
        If table.StartsWith("[#") Then Return table
        Dim def = Query("SELECT sql FROM " & schema & ".sqlite_master WHERE type = 'view' AND name = '" & name.Replace("'", "''") & "' COLLATE NOCASE")
        If def.Rows.Count = 0 Then Return table
        Dim v = Lexer.Tokenize(CStr(def.Rows(0)(0)))
        Dim sel = Lexer.FindTop(v, 0, "SELECT")
        Dim f = Lexer.FindTop(v, sel, "FROM")
        If f < 0 OrElse Not v(f + 1).IsName OrElse Lexer.FindTop(v, sel, "GROUP", "DISTINCT", "UNION") >= 0 Then Return table
        Dim e = f + 2
        While e + 1 < v.Count AndAlso v(e).IsOp(".")
            e += 2
        End While
        Dim base = Lexer.Join(v.GetRange(f + 1, e - f - 1))
        If e - f = 2 AndAlso schema <> "main" Then base = schema & "." & base
        Dim ref = v(e - 1).Sql()
        If e < v.Count AndAlso v(e).Is_("AS") Then e += 1
        If e < v.Count AndAlso v(e).IsName AndAlso Not (v(e).Kind = TK.Word AndAlso Breakers.Contains(v(e).Text)) Then ref = v(e).Sql()
        rows = "SELECT " & ref & ".rowid " & Lexer.Join(v.Skip(f))
        Return base
    End Function

    Private Sub RunDelete(t As List(Of Tok))
        Dim i = 1
        ' The TOP clause is skipped, so every row that matches is deleted, whereas SQL Server
        ' deletes at most that many rows.
        If i < t.Count AndAlso t(i).Is_("TOP") Then i += If(t(i + 1).IsOp("("), Lexer.Close(t, i + 1) - i + 1, 2)
        If i < t.Count AndAlso t(i).Is_("FROM") Then i += 1
        Dim fromAt = Lexer.FindTop(t, i, "FROM")
        Dim whereAt = Lexer.FindTop(t, i, "WHERE")
        Dim targetEnd = If(fromAt >= 0, fromAt, If(whereAt >= 0, whereAt, t.Count))
        Dim targetToks = t.GetRange(i, targetEnd - i)
        Dim sql As String
        If fromAt < 0 Then
            sql = "DELETE FROM " & TableName(targetToks) & If(whereAt >= 0, " WHERE " & Lexer.Join(Expr(t.Skip(whereAt + 1).ToList())), "")
        Else
            ' DELETE t FROM t JOIN ...: the rows of t that the joined query finds.
            Dim items = ParseFrom(t.GetRange(fromAt + 1, If(whereAt >= 0, whereAt, t.Count) - fromAt - 1))
            Dim idx = FindTarget(items, LastName(targetToks))
            Dim table = If(idx >= 0, TableName(items(idx).Source), TableName(targetToks))
            Dim ref = If(idx >= 0 AndAlso items(idx).AliasName IsNot Nothing, "[" & items(idx).AliasName & "]", table)
            sql = "DELETE FROM " & table & " WHERE rowid IN (SELECT " & ref & ".rowid " & Lexer.Join(Expr(t.Skip(fromAt).ToList())) & ")"
        End If
        If fmtOnly Then Return
        SendCount(NonQuery(sql))
    End Sub

    ' ---- SET, DECLARE ----

    Private Sub RunSet(t As List(Of Tok))
        If t.Count > 2 AndAlso t(1).Kind = TK.Var Then
            Dim eq = 2
            If t(eq).IsOp("=") Then
                Assign(t(1).Text, Scalar(t.Skip(3).ToList()))
            Else
                ' SET @v += expr and the like.
                Dim e As New List(Of Tok) From {t(1), New Tok(TK.Op, t(eq).Text)}
                e.AddRange(t.Skip(4))
                Assign(t(1).Text, Scalar(e))
            End If
            Return
        End If
        Select Case t(1).Up
            Case "NOCOUNT" : noCount = t(2).Is_("ON")
            Case "FMTONLY" : fmtOnly = t(2).Is_("ON")
            ' Any three-letter text is taken here without a check, whereas SQL Server accepts only
            ' the six orders of d, m and y and raises an error for any other.
            Case "DATEFORMAT" : If t(2).Text.Length = 3 Then DateFormat = t(2).Text.ToLowerInvariant()
            ' Only the date order follows the language here, and every language but english and
            ' us_english gives dmy; SQL Server also switches message language and month and day
            ' names, and takes each language's own date order, which is ymd for some.
            Case "LANGUAGE" : DateFormat = If({"english", "us_english"}.Contains(t(2).Text.ToLowerInvariant()), "mdy", "dmy")
            Case "IDENTITY_INSERT"
                Dim name = TableName(t.GetRange(2, t.Count - 3))
                ' Only checks that the table exists: ON or OFF is not kept, so explicit values for
                ' the identity column in a column list are taken either way, whereas SQL Server
                ' refuses them while IDENTITY_INSERT is OFF.
                Query("SELECT 1 FROM " & name & " LIMIT 0")
        End Select
    End Sub

    Private Sub RunDeclare(t As List(Of Tok))
        For Each d In Lexer.SplitCommas(t.Skip(1).ToList())
            If d.Count = 0 OrElse d(0).Kind <> TK.Var Then Throw New SqlError(102, "Incorrect syntax near 'DECLARE'.")
            Dim key = d(0).Text.TrimStart("@"c)
            Dim eq = d.FindIndex(Function(x) x.IsOp("="))
            Dim typeToks = d.GetRange(1, If(eq > 0, eq, d.Count) - 1).Where(Function(x) Not x.Is_("AS")).ToList()
            If typeToks.Count > 0 AndAlso typeToks(0).Is_("TABLE", "CURSOR") Then Throw New SqlError(50000, "Table variables and cursors are not supported by this stand-in.")
            varTypes(key) = TypeText(typeToks)
            vars(key) = DBNull.Value
            If eq > 0 Then Assign(key, Scalar(d.Skip(eq + 1).ToList()))
        Next
    End Sub
End Class
