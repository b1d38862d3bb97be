' Stand-in for Microsoft SQL Server: stored procedures (kept per database in __procedures), EXEC, RPC calls,
' the system procedures the suite calls, BACKUP, RESTORE and BULK INSERT.
Imports System.IO

Partial Public Class Session
    Private Class Arg
        Public Name As String
        Public Value As Object
        Public OutVar As String
    End Class

    Private Class ParamDef
        Public Name As String
        Public Type As String
        Public DefaultToks As List(Of Tok)
    End Class

    Private Sub CreateProcedure(t As List(Of Tok), i As Integer, replace As Boolean)
        Dim asAt = Lexer.FindTop(t, i + 1, "AS")
        If asAt < 0 Then Throw New SqlError(156, "Incorrect syntax near the keyword 'PROCEDURE'.")
        Dim nameEnd = i + 1
        While nameEnd + 1 < t.Count AndAlso t(nameEnd + 1).IsOp(".")
            nameEnd += 2
        End While
        Dim name = t(nameEnd).Text
        Dim paramToks = t.GetRange(nameEnd + 1, asAt - nameEnd - 1)
        Dim w = Lexer.FindTop(paramToks, 0, "WITH")
        ' Options after WITH (ENCRYPTION, RECOMPILE, EXECUTE AS and the like) are cut off and
        ' never stored, so they have no effect here, whereas SQL Server applies them.
        If w >= 0 Then paramToks = paramToks.GetRange(0, w)
        If paramToks.Count > 0 AndAlso paramToks(0).IsOp("(") Then paramToks = paramToks.GetRange(1, Lexer.Close(paramToks, 0) - 1)
        Dim body = t.Skip(asAt + 1).ToList()
        If body.Count = 0 Then Throw New SqlError(102, "Incorrect syntax near 'AS'.")
        Parse(body)   ' syntax errors show now, as SQL Server's do
        Dim exists = Query("SELECT 1 FROM __procedures WHERE name = '" & name.Replace("'", "''") & "'").Rows.Count > 0
        If exists AndAlso Not replace Then Throw New SqlError(2714, "There is already an object named '" & name & "' in the database.")
        If Not exists AndAlso replace Then Throw New SqlError(208, "Invalid object name '" & name & "'.")
        Using cmd = Db.CreateCommand()
            cmd.CommandText = "INSERT OR REPLACE INTO __procedures (name, params, body) VALUES (@n, @p, @b)"
            cmd.Parameters.AddWithValue("@n", name)
            cmd.Parameters.AddWithValue("@p", Lexer.Join(paramToks))
            cmd.Parameters.AddWithValue("@b", Lexer.Join(body))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function ParseParams(text As String) As List(Of ParamDef)
        Dim r As New List(Of ParamDef)
        For Each p In Lexer.SplitCommas(Lexer.Tokenize(text))
            If p.Count = 0 Then Continue For
            Dim d As New ParamDef With {.Name = p(0).Text.TrimStart("@"c)}
            Dim eq = p.FindIndex(Function(x) x.IsOp("="))
            Dim typeEnd = If(eq > 0, eq, p.Count)
            Dim typeToks = p.GetRange(1, typeEnd - 1).Where(Function(x) Not x.Is_("AS", "OUTPUT", "OUT", "READONLY", "VARYING")).ToList()
            d.Type = TypeText(typeToks)
            If eq > 0 Then d.DefaultToks = p.Skip(eq + 1).Where(Function(x) Not x.Is_("OUTPUT", "OUT")).ToList()
            r.Add(d)
        Next
        Return r
    End Function

    ''' EXEC's arguments: [@name =] value [OUTPUT], evaluated in the caller's scope.
    Private Function ReadArgs(t As List(Of Tok)) As List(Of Arg)
        Dim r As New List(Of Arg)
        For Each a In Lexer.SplitCommas(t)
            If a.Count = 0 Then Continue For
            Dim arg As New Arg
            If a.Count > 2 AndAlso a(0).Kind = TK.Var AndAlso a(1).IsOp("=") Then
                arg.Name = a(0).Text.TrimStart("@"c)
                a = a.Skip(2).ToList()
            End If
            If a.Last().Is_("OUTPUT", "OUT") Then
                a = a.Take(a.Count - 1).ToList()
                If a.Count = 1 AndAlso a(0).Kind = TK.Var Then arg.OutVar = a(0).Text.TrimStart("@"c)
            End If
            If a.Count = 1 AndAlso a(0).Is_("DEFAULT") Then Continue For
            ' A bare word is a string, as in EXEC sp_dboption db, 'option', true.
            arg.Value = If(a.Count = 1 AndAlso a(0).Kind = TK.Word AndAlso Not a(0).Is_("NULL"), a(0).Text, Scalar(a))
            r.Add(arg)
        Next
        Return r
    End Function

    Private Sub RunExec(t As List(Of Tok))
        If t.Count > 0 AndAlso t(0).IsOp("(") Then
            ' EXEC ('dynamic sql')
            Dim c = Lexer.Close(t, 0)
            Dim sql = ResultSet.AsText(Scalar(t.GetRange(1, c - 1)))
            RunNested(sql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase), False)
            Return
        End If
        Dim retVar As String = Nothing
        If t.Count > 2 AndAlso t(0).Kind = TK.Var AndAlso t(1).IsOp("=") Then
            retVar = t(0).Text.TrimStart("@"c)
            t = t.Skip(2).ToList()
        End If
        Dim j = 0
        Dim nameParts As New List(Of String) From {t(0).Text}
        While j + 2 < t.Count + 1 AndAlso j + 1 < t.Count AndAlso t(j + 1).IsOp(".")
            If j + 2 < t.Count AndAlso t(j + 2).IsOp(".") Then
                nameParts.Add("") : j += 1
            ElseIf j + 2 < t.Count Then
                nameParts.Add(t(j + 2).Text) : j += 2
            Else
                Exit While
            End If
        End While
        If t(0).Kind = TK.Var AndAlso nameParts.Count = 1 Then
            ' EXEC @procName
            nameParts(0) = ResultSet.AsText(Scalar(New List(Of Tok) From {t(0)}))
        End If
        Dim args = ReadArgs(t.Skip(j + 1).ToList())
        Dim db = If(nameParts.Count >= 3, nameParts(0), Nothing)
        Dim rv = CallProcedure(nameParts.Last(), db, args)
        If retVar IsNot Nothing Then Assign(retVar, CLng(rv))
        If captured Is Nothing Then
            Out.ReturnStatus(rv)
            Out.Done(If(procDepth > 0, CByte(&HFF), CByte(&HFE)), TokenWriter.DoneMore, &HE0, 0)
        End If
    End Sub

    ''' Runs T-SQL text one level down (a procedure body, sp_executesql, EXEC of a string).
    Private Function RunNested(sql As String, scope As Dictionary(Of String, Object), types As Dictionary(Of String, String), isProc As Boolean) As Integer
        Dim savedVars = vars, savedTypes = New Dictionary(Of String, String)(varTypes, StringComparer.OrdinalIgnoreCase)
        Dim savedNoCount = noCount
        vars = scope
        varTypes.Clear()
        For Each kv In types
            varTypes(kv.Key) = kv.Value
        Next
        procDepth += 1
        Try
            RunList(Parse(Lexer.Tokenize(sql)))
            Return 0
        Catch ex As ReturnSignal
            Return ex.Value
        Finally
            procDepth -= 1
            vars = savedVars
            varTypes.Clear()
            For Each kv In savedTypes
                varTypes(kv.Key) = kv.Value
            Next
            If isProc Then noCount = savedNoCount
        End Try
    End Function

    Private Function CallProcedure(name As String, db As String, args As List(Of Arg)) As Integer
        Select Case name.ToLowerInvariant()
            Case "sp_executesql"
                If args.Count = 0 Then Throw New SqlError(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
                Dim scope As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                If args.Count > 1 AndAlso Not Funcs.IsNull(args(1).Value) Then
                    Dim defs = ParseParams(ResultSet.AsText(args(1).Value))
                    Dim positional = args.Skip(2).Where(Function(a) a.Name Is Nothing).ToList()
                    For n = 0 To defs.Count - 1
                        Dim d = defs(n)
                        Dim a = args.Skip(2).FirstOrDefault(Function(x) String.Equals(x.Name, d.Name, StringComparison.OrdinalIgnoreCase))
                        If a Is Nothing AndAlso n < positional.Count Then a = positional(n)
                        types(d.Name) = d.Type
                        scope(d.Name) = If(a Is Nothing OrElse Funcs.IsNull(a.Value), DBNull.Value, Funcs.ConvertTo(d.Type, a.Value, 0))
                    Next
                End If
                ' Unlike SQL Server, this does not copy OUTPUT arguments back into the caller's
                ' variables after sp_executesql.
                Return RunNested(ResultSet.AsText(args(0).Value), scope, types, False)
            Case "sp_rename"
                Dim oldName = ResultSet.AsText(args(0).Value), newName = ResultSet.AsText(args(1).Value)
                Dim kind = If(args.Count > 2, ResultSet.AsText(args(2).Value).ToUpperInvariant(), "OBJECT")
                Dim parts = Lexer.Tokenize(oldName).Where(Function(x) Not x.IsOp(".")).Select(Function(x) x.Text).ToList()
                If kind = "COLUMN" Then
                    NonQuery("ALTER TABLE [" & parts(parts.Count - 2) & "] RENAME COLUMN [" & parts.Last() & "] TO [" & newName & "]")
                ElseIf kind = "INDEX" Then
                    Dim sql = CStr(Query("SELECT sql FROM sqlite_master WHERE type = 'index' AND name = '" & parts.Last().Replace("'", "''") & "' COLLATE NOCASE").Rows(0)(0))
                    NonQuery("DROP INDEX [" & parts.Last() & "]")
                    NonQuery(sql.Replace("[" & parts.Last() & "]", "[" & newName & "]"))
                ElseIf NonQuery("UPDATE __procedures SET name = '" & newName.Replace("'", "''") & "' WHERE name = '" & parts.Last().Replace("'", "''") & "'") = 0 Then
                    ' As SQL Server, the rename doesn't look into the views that name the table.
                    NonQuery("PRAGMA legacy_alter_table = ON")
                    Try
                        NonQuery("ALTER TABLE [" & parts.Last() & "] RENAME TO [" & newName & "]")
                    Finally
                        NonQuery("PRAGMA legacy_alter_table = OFF")
                    End Try
                    DateTriggers("[" & newName & "]")
                End If
                Out.Message(False, 15477, 10, "Caution: Changing any part of an object name could break scripts and stored procedures.", "sp_rename", 1)
                Return 0
            Case "sp_pkeys"
                ' A table's primary key, a row a column: the columns its CREATE TABLE declares PRIMARY KEY
                ' (not the AUTOINCREMENT one an identity becomes) or those of the index that ADD
                ' CONSTRAINT PK_... made.
                Dim t = ResultSet.AsText(If(args.FirstOrDefault(Function(a) String.Equals(a.Name, "table_name", StringComparison.OrdinalIgnoreCase)), args(0)).Value).Replace("'", "''")
                Dim s = If(db Is Nothing, "main", SchemaFor(db).Trim("["c, "]"c)), q = "'" & If(db, Database).Replace("'", "''") & "' AS TABLE_QUALIFIER, 'dbo' AS TABLE_OWNER, '" & t & "' AS TABLE_NAME, "
                ' TABLE_OWNER is always dbo here, and a key declared in CREATE TABLE always gets
                ' PK_ followed by the table name as its PK_NAME, whereas SQL Server reports the
                ' table's schema and the constraint's own name.
                Send(Query("SELECT " & q & "name AS COLUMN_NAME, pk AS KEY_SEQ, 'PK_" & t & "' AS PK_NAME FROM pragma_table_info('" & t & "', '" & s & "') WHERE pk > 0 AND (SELECT sql FROM [" & s & "].sqlite_master WHERE type = 'table' AND name = '" & t & "' COLLATE NOCASE) NOT LIKE '%AUTOINCREMENT%' " &
                           "UNION ALL SELECT " & q & "i.name, i.seqno + 1, l.name FROM pragma_index_list('" & t & "', '" & s & "') l JOIN pragma_index_info(l.name, '" & s & "') i WHERE l.name LIKE 'PK\_%' ESCAPE '\' ORDER BY 5"))
                Return 0
            ' Each of these only returns 0 here, with no argument checks, results or messages,
            ' whereas SQL Server carries them out; sp_configure with no arguments, for one, lists
            ' the options there.
            Case "sp_dboption", "sp_configure", "sp_msset_oledb_prop", "sp_addextendedproperty", "sp_dropextendedproperty", "sp_updateextendedproperty",
                 "sp_updatestats", "sp_addlogin", "sp_grantdbaccess", "sp_grantlogin", "sp_addsrvrolemember", "sp_addrolemember", "sp_changedbowner", "sp_defaultdb", "sp_recompile"
                Return 0   ' server and database options: accepted
        End Select
        ' A user procedure: in the named or current database, then in master for sp_ names.
        Dim schema = If(db IsNot Nothing, SchemaFor(db), "main")
        Dim found = Query("SELECT params, body FROM " & schema & ".__procedures WHERE name = '" & name.Replace("'", "''") & "'")
        If found.Rows.Count = 0 AndAlso name.StartsWith("sp_", StringComparison.OrdinalIgnoreCase) AndAlso schema = "main" AndAlso Not String.Equals(Database, "master", StringComparison.OrdinalIgnoreCase) Then
            found = Query("SELECT params, body FROM " & SchemaFor("master") & ".__procedures WHERE name = '" & name.Replace("'", "''") & "'")
        End If
        If found.Rows.Count = 0 Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
        Dim procDefs = ParseParams(ResultSet.AsText(found.Rows(0)(0)))
        Dim procScope As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim procTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim pos = 0
        For Each a In args
            Dim d = If(a.Name IsNot Nothing, procDefs.FirstOrDefault(Function(x) String.Equals(x.Name, a.Name, StringComparison.OrdinalIgnoreCase)), If(pos < procDefs.Count, procDefs(pos), Nothing))
            If a.Name Is Nothing Then pos += 1
            ' A named argument that matches no parameter also gives 8144 here, whereas SQL Server
            ' gives 8145, saying the name is not a parameter of the procedure.
            If d Is Nothing Then Throw New SqlError(8144, "Procedure or function " & name & " has too many arguments specified.")
            procScope(d.Name) = If(Funcs.IsNull(a.Value), DBNull.Value, Funcs.ConvertTo(d.Type, a.Value, 0))
        Next
        For Each d In procDefs
            procTypes(d.Name) = d.Type
            If Not procScope.ContainsKey(d.Name) Then
                If d.DefaultToks Is Nothing Then Throw New SqlError(201, "Procedure or function '" & name & "' expects parameter '@" & d.Name & "', which was not supplied.")
                procScope(d.Name) = Scalar(d.DefaultToks)
            End If
        Next
        Dim rv = RunNested(ResultSet.AsText(found.Rows(0)(1)), procScope, procTypes, True)
        ' OUTPUT arguments take the parameters' last values.
        pos = 0
        For Each a In args
            Dim d = If(a.Name IsNot Nothing, procDefs.FirstOrDefault(Function(x) String.Equals(x.Name, a.Name, StringComparison.OrdinalIgnoreCase)), If(pos < procDefs.Count, procDefs(pos), Nothing))
            If a.Name Is Nothing Then pos += 1
            ' Any argument marked OUTPUT is written back, because ParseParams drops the
            ' parameter's own OUTPUT keyword, whereas SQL Server raises an error when the
            ' parameter was not declared OUTPUT.
            If a.OutVar IsNot Nothing AndAlso d IsNot Nothing Then vars(a.OutVar) = procScope(d.Name)
        Next
        Return rv
    End Function

    ''' An RPC request: sp_executesql with its parameters, or a stored procedure by name.
    Private Sub CallRpc(proc As String, params As List(Of KeyValuePair(Of String, Object)))
        batchFailed = False
        CheckGenerations()
        Dim args = params.Select(Function(p) New Arg With {.Name = If(p.Key = "", Nothing, p.Key.TrimStart("@"c)), .Value = p.Value}).ToList()
        If proc.ToLowerInvariant() = "sp_executesql" Then
            For n = 0 To Math.Min(1, args.Count - 1)
                args(n).Name = Nothing
            Next
        End If
        Dim rv = 0
        Try
            rv = CallProcedure(proc, Nothing, args)
        Catch ex As SqlError
            Report(ex.Number, ex.Message, "EXEC " & proc)
        Catch ex As Mono.Data.Sqlite.SqliteException
            Report(ErrorNumber(ex.Message), CleanMessage(ex.Message), "EXEC " & proc)
        End Try
        Out.ReturnStatus(rv)
        Out.Done(&HFE, If(batchFailed, TokenWriter.DoneError, 0US), 0, 0)
    End Sub

    ' ---- BACKUP, RESTORE, BULK INSERT ----

    ''' The value after KEY = in a WITH list or FROM/TO clause.
    Private Function OptionValue(t As List(Of Tok), key As String) As String
        For j = 0 To t.Count - 3
            If t(j).Is_(key) AndAlso t(j + 1).IsOp("=") Then Return TextValue(t(j + 2))
        Next
        Return Nothing
    End Function

    Private Sub RunBackup(t As List(Of Tok))
        If Not t(1).Is_("DATABASE") Then Return   ' BACKUP LOG: nothing to keep
        Dim name = If(t(2).Kind = TK.Var, TextValue(t(2)), t(2).Text)
        Dim disk = OptionValue(t, "DISK")
        If disk Is Nothing Then Throw New SqlError(3206, "Backup device does not exist. Only BACKUP ... TO DISK is supported by this stand-in.")
        Dim w = Lexer.FindTop(t, 3, "WITH")
        ' Only NAME is read from the WITH list; INIT, FORMAT, COMPRESSION and the rest are ignored
        ' here, whereas SQL Server applies them.
        Catalog.Backup(name, disk, If(w > 0, OptionValue(t.Skip(w).ToList(), "NAME"), Nothing))
        ' SQL Server's 3014 message also gives the pages processed, the seconds taken and the
        ' speed, but this text is fixed.
        Out.Message(False, 3014, 0, "BACKUP DATABASE successfully processed.", "", 1)
    End Sub

    Private Sub RunRestore(t As List(Of Tok))
        Dim disk = OptionValue(t, "DISK")
        Select Case t(1).Up
            Case "HEADERONLY"
                Dim rs = Catalog.HeaderOnly(disk)
                If fmtOnly Then rs.Rows.Clear()
                Send(rs)
            Case "FILELISTONLY"
                Dim rs = Catalog.FileListOnly(disk)
                If fmtOnly Then rs.Rows.Clear()
                Send(rs)
            Case "VERIFYONLY"
                Catalog.HeaderOnly(disk)
                Out.Message(False, 3262, 0, "The backup set on file 1 is valid.", "", 1)
            Case "DATABASE"
                Dim name = If(t(2).Kind = TK.Var, TextValue(t(2)), t(2).Text)
                Dim moves As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim replace = False
                Dim w = Lexer.FindTop(t, 3, "WITH")
                If w > 0 Then
                    For Each o In Lexer.SplitCommas(t.Skip(w + 1).ToList())
                        ' Only MOVE and REPLACE are read; NORECOVERY, FILE, STATS and other
                        ' options are ignored here, whereas SQL Server honours them.
                        If o.Count >= 4 AndAlso o(0).Is_("MOVE") Then moves(TextValue(o(1))) = TextValue(o(3))
                        If o.Count = 1 AndAlso o(0).Is_("REPLACE") Then replace = True
                    Next
                End If
                If String.Equals(name, Database, StringComparison.OrdinalIgnoreCase) Then
                    Throw New SqlError(3101, "Exclusive access could not be obtained because the database is in use.")
                End If
                Dim n = Catalog.Find(name)
                If n IsNot Nothing AndAlso attached.ContainsKey(n) Then
                    NonQuery("DETACH DATABASE " & attached(n))
                    attached.Remove(n) : attachedGen.Remove(n)
                End If
                Catalog.Restore(name, disk, moves, replace)
                Out.Message(False, 3014, 0, "RESTORE DATABASE successfully processed.", "", 1)
            Case Else
                ' RESTORE LOG and the like: nothing to do
        End Select
    End Sub

    Private Sub RunBulkInsert(t As List(Of Tok))
        ' BULK INSERT table FROM 'file' [WITH (FIELDTERMINATOR = ',', ROWTERMINATOR = '\n', FIRSTROW = n)]
        Dim fromAt = Lexer.FindTop(t, 2, "FROM")
        Dim table = TableName(t.GetRange(2, fromAt - 2))
        Dim file = Catalog.LocalPath(TextValue(t(fromAt + 1)))
        If Not IO.File.Exists(file) Then Throw New SqlError(4860, "Cannot bulk load. The file """ & TextValue(t(fromAt + 1)) & """ does not exist.")
        Dim opts = t.Skip(fromAt + 2).ToList()
        Dim field = If(OptionValue(opts, "FIELDTERMINATOR"), vbTab).Replace("\t", vbTab)
        Dim rowTerm = If(OptionValue(opts, "ROWTERMINATOR"), "\n").Replace("\r", vbCr).Replace("\n", vbLf)
        Dim firstRow = CInt(Val(If(OptionValue(opts, "FIRSTROW"), "1")))
        Dim content = IO.File.ReadAllText(file, System.Text.Encoding.Default)
        If rowTerm = vbLf Then content = content.Replace(vbCrLf, vbLf)
        ' An empty field always becomes NULL here, whereas SQL Server without KEEPNULLS puts in
        ' the column's default when it has one; options other than the three read above are
        ' ignored.
        Dim rows = content.Split({rowTerm}, StringSplitOptions.None).Skip(firstRow - 1).Where(Function(l) l <> "").
            Select(Function(l) l.Split({field}, StringSplitOptions.None).Select(Function(v) If(v = "", DBNull.Value, CObj(v))).ToArray()).ToList()
        InsertRows(table, rows)
        SendCount(rows.Count)
    End Sub
End Class
