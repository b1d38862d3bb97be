' Stand-in for Microsoft SQL Server: a batch split into statements (with IF, WHILE, BEGIN...END) and run on SQLite.
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Splits a T-SQL batch into Stmt trees and runs them one statement at a time on the session's
''' SQLite connection to the current database. A Stmt is a simple statement's tokens, an IF or WHILE
''' condition with its body and ELSE, or a BEGIN...END block. When one statement fails, the error
''' goes to the client and the next statement still runs. RETURN and loop exits travel as
''' ReturnSignal and LoopSignal exceptions, which RunList passes upward. Variables come from the
''' scope dictionary that is swapped in for the batch, and they are bound as SQLite parameters.
''' Result sets go to Out unless they are being captured for INSERT ... EXEC.
''' </summary>
Public Class Stmt
    Public Kind As String = "SIMPLE"      ' SIMPLE, BLOCK, IF, WHILE
    Public Toks As List(Of Tok)           ' the statement, or the condition of IF/WHILE
    Public Body As New List(Of Stmt)
    Public ElseBody As List(Of Stmt)
End Class

Partial Public Class Session
    Private Db As SqliteConnection
    Private dbGen As Integer
    Private ReadOnly attached As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly attachedGen As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private batchFailed As Boolean
    Private tranCount As Integer
    Private noCount As Boolean
    Private rowCount As Long
    Private lastError As Integer
    ''' Result sets kept for INSERT ... EXEC instead of being sent.
    Private captured As List(Of ResultSet)
    <ThreadStatic> Public Shared PendingError As Exception
    ''' The SQLite text last run, for the log of statements that failed.
    Private lastSqlite As String

    Private Class ReturnSignal
        Inherits Exception
        Public Value As Integer
    End Class
    Private Class LoopSignal
        Inherits Exception
        Public Break As Boolean
    End Class

    Private Shared ReadOnly Starts As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "USE", "EXEC", "EXECUTE", "IF", "ELSE", "BEGIN", "END", "DECLARE",
        "SET", "PRINT", "BACKUP", "RESTORE", "TRUNCATE", "GRANT", "DENY", "REVOKE", "RETURN", "WHILE", "BULK", "COMMIT", "ROLLBACK", "SAVE",
        "GO", "DBCC", "RAISERROR", "BREAK", "CONTINUE", "WAITFOR", "CHECKPOINT", "RECONFIGURE"}

    ' ---- connection to the current database ----

    Public Sub OpenDb()
        Db = Catalog.OpenFile(Catalog.FilePath(Database))
        dbGen = Catalog.Generation(Database)
        attached.Clear() : attachedGen.Clear()
        Catalog.Exec(Db, "CREATE TABLE IF NOT EXISTS __procedures (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)")
        tranCount = 0
    End Sub

    Public Sub CloseDb()
        If Db IsNot Nothing Then Db.Dispose() : Db = Nothing
    End Sub

    ''' Reopens the connection when another session dropped or restored a database it uses.
    Private Sub CheckGenerations()
        Dim stale = Catalog.Generation(Database) <> dbGen
        For Each kv In attachedGen
            If Catalog.Generation(kv.Key) <> kv.Value Then stale = True
        Next
        If stale Then
            CloseDb()
            If Catalog.Find(Database) Is Nothing Then Database = "master"
            OpenDb()
        End If
    End Sub

    Private Sub UseDatabase(name As String)
        Dim n = Catalog.Find(name)
        If n Is Nothing Then Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        If tranCount > 0 Then Throw New SqlError(226, "USE statement not allowed within multi-statement transaction.")
        Dim old = Database
        CloseDb()
        Database = n
        OpenDb()
        Out.EnvChange(1, n, old)
    End Sub

    ' ---- batches ----

    Public Sub Execute(sql As String, scope As Dictionary(Of String, Object))
        batchFailed = False
        lastSqlite = Nothing
        CheckGenerations()
        Dim stmts As List(Of Stmt)
        Try
            stmts = Parse(Lexer.Tokenize(sql))
        Catch ex As SqlError
            Report(ex.Number, ex.Message, sql)
            Return
        End Try
        Dim saved = vars
        vars = scope
        Try
            RunList(stmts)
        Catch ex As ReturnSignal
        Finally
            vars = saved
        End Try
    End Sub

    Private Sub Report(number As Integer, message As String, sql As String)
        batchFailed = True
        lastError = number
        ' Every error is sent with severity 16 and state 1, whereas SQL Server sends some errors
        ' at other levels, such as syntax error 102 at severity 15.
        Out.Message(True, number, 16, message, "", 1)
        Out.Done(DoneToken, TokenWriter.DoneError Or TokenWriter.DoneMore, 0, 0)
        Try
            File.AppendAllText(Path.Combine(Catalog.DataDir, "unsupported.log"), Date.Now.ToString("s") & " [" & Database & "] " & message.Replace(vbLf, " ") & vbLf & "    " & sql.Replace(vbLf, vbLf & "    ") & vbLf & If(lastSqlite IsNot Nothing, "  as SQLite: " & lastSqlite.Replace(vbLf, " ") & vbLf, ""))
            lastSqlite = Nothing
        Catch
        End Try
    End Sub

    Private ReadOnly Property DoneToken As Byte
        Get
            Return If(procDepth > 0, CByte(&HFF), CByte(&HFD))
        End Get
    End Property

    Private Sub RunList(stmts As List(Of Stmt))
        For Each s In stmts
            Try
                RunStmt(s)
            Catch ex As ReturnSignal
                Throw
            Catch ex As LoopSignal
                Throw
            Catch ex As SqlError
                Report(ex.Number, ex.Message, Lexer.Join(s.Toks))
            Catch ex As SqliteException
                Report(ErrorNumber(ex.Message), CleanMessage(ex.Message), Lexer.Join(s.Toks))
            Catch ex As Exception When TypeOf ex IsNot IOException
                Report(50000, ex.Message, Lexer.Join(s.Toks))
            End Try
        Next
    End Sub

    Private Shared Function CleanMessage(m As String) As String
        Dim i = m.IndexOf(vbLf)
        Dim s = If(i >= 0, m.Substring(i + 1), m)
        If s.StartsWith("no such table: ") Then Return "Invalid object name '" & s.Substring(15).Replace("main.", "") & "'."
        If s.StartsWith("no such column: ") Then Return "Invalid column name '" & s.Substring(16) & "'."
        Dim mx = Text.RegularExpressions.Regex.Match(s, "^(table|view|index|trigger) (.+) already exists$")
        If mx.Success Then Return "There is already an object named '" & mx.Groups(2).Value.Trim("["c, "]"c) & "' in the database."
        If s.StartsWith("UNIQUE constraint failed") Then Return "Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key (" & s.Substring(25) & ")."
        Dim nc = Text.RegularExpressions.Regex.Match(s, "^table \S+ has no column named (.+)$")
        If nc.Success Then Return "Invalid column name '" & nc.Groups(1).Value & "'."
        If s.StartsWith("NOT NULL constraint failed: ") Then Return "Cannot insert the value NULL into column '" & s.Substring(28) & "'; column does not allow nulls. INSERT fails."
        Return s
    End Function

    Private Shared Function ErrorNumber(m As String) As Integer
        If m.Contains("no such table") Then Return 208
        If m.Contains("no such column") OrElse m.Contains("has no column named") Then Return 207
        If m.Contains("already exists") Then Return 2714
        If m.Contains("UNIQUE constraint") Then Return 2627
        If m.Contains("NOT NULL constraint") Then Return 515
        If m.Contains("syntax error") Then Return 102
        Return 50000
    End Function

    ' ---- parsing into statements ----

    Private Function Parse(t As List(Of Tok)) As List(Of Stmt)
        Dim i = 0
        Dim r As New List(Of Stmt)
        While i < t.Count
            Dim s = ParseOne(t, i)
            If s IsNot Nothing Then r.Add(s)
        End While
        Return r
    End Function

    Private Function ParseOne(t As List(Of Tok), ByRef i As Integer) As Stmt
        ' GO tokens are skipped like semicolons; SQL Server itself does not accept GO, which only
        ' client tools treat as a batch separator.
        While i < t.Count AndAlso (t(i).IsOp(";") OrElse t(i).Is_("GO"))
            i += 1
        End While
        If i >= t.Count Then Return Nothing
        Dim k = t(i)
        If k.Is_("IF", "WHILE") Then
            Dim s As New Stmt With {.Kind = k.Up}
            Dim e = StatementEnd(t, i + 1, True)
            s.Toks = t.GetRange(i + 1, e - i - 1)
            i = e
            Dim body = ParseOne(t, i)
            If body IsNot Nothing Then s.Body.Add(body)
            While i < t.Count AndAlso t(i).IsOp(";")
                i += 1
            End While
            If k.Is_("IF") AndAlso i < t.Count AndAlso t(i).Is_("ELSE") Then
                i += 1
                s.ElseBody = New List(Of Stmt)
                Dim eb = ParseOne(t, i)
                If eb IsNot Nothing Then s.ElseBody.Add(eb)
            End If
            Return s
        End If
        If k.Is_("BEGIN") AndAlso Not (i + 1 < t.Count AndAlso t(i + 1).Is_("TRAN", "TRANSACTION", "DISTRIBUTED")) Then
            Dim s As New Stmt With {.Kind = "BLOCK", .Toks = New List(Of Tok) From {k}}
            i += 1
            ' BEGIN TRY and BEGIN CATCH each become a plain BLOCK, so errors inside TRY are
            ' reported rather than caught and the CATCH body always runs after it, unlike SQL
            ' Server, which runs CATCH only when TRY raised an error.
            Dim tryBlock = i < t.Count AndAlso t(i).Is_("TRY", "CATCH")
            If tryBlock Then i += 1
            Do
                While i < t.Count AndAlso t(i).IsOp(";")
                    i += 1
                End While
                If i >= t.Count Then Throw New SqlError(102, "Incorrect syntax near 'BEGIN': END expected.")
                If t(i).Is_("END") Then i += 1 : Exit Do
                Dim inner = ParseOne(t, i)
                If inner IsNot Nothing Then s.Body.Add(inner)
            Loop
            If tryBlock AndAlso i < t.Count AndAlso t(i).Is_("TRY", "CATCH") Then i += 1
            If s.Body.Count = 0 Then Throw New SqlError(102, "Incorrect syntax near 'END'.")
            Return s
        End If
        If k.Is_("END", "ELSE") Then Throw New SqlError(156, "Incorrect syntax near the keyword '" & k.Text & "'.")
        Dim en = StatementEnd(t, i + 1, False)
        Dim st As New Stmt With {.Toks = t.GetRange(i, en - i)}
        i = en
        Return st
    End Function

    ''' Where the statement that starts before from ends: at ; or at the next statement's first word.
    Private Function StatementEnd(t As List(Of Tok), from As Integer, condition As Boolean) As Integer
        Dim first = If(condition, "IF", t(from - 1).Up)
        If first = "CREATE" OrElse first = "ALTER" Then
            Dim j = from
            If j < t.Count AndAlso t(j).Is_("OR") Then j += 2
            If j < t.Count AndAlso t(j).Is_("PROC", "PROCEDURE", "VIEW", "FUNCTION", "TRIGGER") Then Return t.Count
        End If
        Dim d = 0, cases = 0
        Dim seenSet = False, seenSource = False
        For j = from To t.Count - 1
            Dim k = t(j)
            If k.IsOp("(") Then d += 1
            If k.IsOp(")") Then d -= 1
            If d > 0 Then Continue For
            If d < 0 Then Return j
            If k.IsOp(";") Then Return j
            If k.Kind <> TK.Word Then Continue For
            Dim u = k.Up
            If u = "CASE" Then cases += 1 : Continue For
            If u = "END" AndAlso cases > 0 Then cases -= 1 : Continue For
            If cases > 0 Then Continue For
            Dim prev = If(j > 0, t(j - 1).Up, "")
            If Not Starts.Contains(u) Then
                If u = "VALUES" Then seenSource = True
                Continue For
            End If
            Select Case u
                Case "SELECT"
                    If prev = "UNION" OrElse prev = "ALL" OrElse prev = "EXCEPT" OrElse prev = "INTERSECT" Then Continue For
                    If first = "INSERT" AndAlso Not seenSource Then seenSource = True : Continue For
                    If first = "DECLARE" AndAlso prev = "FOR" Then Continue For
                Case "EXEC", "EXECUTE"
                    If first = "INSERT" AndAlso Not seenSource Then seenSource = True : Continue For
                Case "SET"
                    If first = "UPDATE" AndAlso Not seenSet Then seenSet = True : Continue For
                    ' ALTER DATABASE x SET option
                    If first = "ALTER" Then Continue For
                Case "ROLLBACK", "COMMIT"
                    ' ... SET SINGLE_USER WITH ROLLBACK IMMEDIATE
                    If prev = "WITH" Then Continue For
                    If prev = "DELETE" OrElse prev = "UPDATE" Then Continue For
                Case "INSERT", "UPDATE", "DELETE"
                    ' SET option ON ends before the INSERT that follows it.
                    If prev = "ON" AndAlso first <> "SET" OrElse prev = "," OrElse prev = "FOR" OrElse prev = "BULK" Then Continue For
                Case "DROP"
                    If first = "ALTER" Then Continue For
                Case "ALTER"
                    If first = "ALTER" AndAlso j + 1 < t.Count AndAlso t(j + 1).Is_("COLUMN") Then Continue For
                Case "BEGIN"
                    If first = "IF" Then Return j
            End Select
            If condition AndAlso u = "SELECT" Then Continue For
            Return j
        Next
        Return t.Count
    End Function

    ' ---- running statements ----

    Private Sub RunStmt(s As Stmt)
        Select Case s.Kind
            Case "BLOCK" : RunList(s.Body)
            Case "IF"
                If Truth(s.Toks) Then
                    RunList(s.Body)
                ElseIf s.ElseBody IsNot Nothing Then
                    RunList(s.ElseBody)
                End If
            Case "WHILE"
                Dim n = 0
                While Truth(s.Toks)
                    n += 1
                    ' SQL Server puts no limit on the number of WHILE iterations; this cap stops
                    ' the loop with error 50000 after a million passes.
                    If n > 1000000 Then Throw New SqlError(50000, "WHILE loop ran too long.")
                    Try
                        RunList(s.Body)
                    Catch ex As LoopSignal
                        If ex.Break Then Exit While
                    End Try
                End While
            Case Else : RunSimple(s.Toks)
        End Select
    End Sub

    Private Function Truth(cond As List(Of Tok)) As Boolean
        Dim q As New List(Of Tok) From {Raw("SELECT CASE WHEN")}
        q.AddRange(Expr(cond))
        q.Add(Raw("THEN 1 ELSE 0 END"))
        Dim rs = Query(Lexer.Join(q))
        Return rs.Rows.Count > 0 AndAlso Funcs.ToDouble(rs.Rows(0)(0)) = 1
    End Function

    ' ---- SQLite ----

    Private Function NewCommand(sql As String) As SqliteCommand
        Dim cmd = Db.CreateCommand()
        cmd.CommandText = sql
        lastSqlite = sql
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sql, "(?<![\w@])@([A-Za-z_#][\w#$]*)")
            Dim name = m.Groups(1).Value
            If InsideString(sql, m.Index) Then Continue For
            If cmd.Parameters.Contains("@" & name) Then Continue For
            Dim v As Object = Nothing
            If Not vars.TryGetValue(name, v) Then Throw New SqlError(137, "Must declare the scalar variable ""@" & name & """.")
            cmd.Parameters.AddWithValue("@" & name, If(v, DBNull.Value))
        Next
        Return cmd
    End Function

    Private Shared Function InsideString(sql As String, at As Integer) As Boolean
        Dim q = 0
        For i = 0 To at - 1
            If sql(i) = "'"c Then q += 1
        Next
        Return q Mod 2 = 1
    End Function

    Private Sub CheckPending()
        If PendingError IsNot Nothing Then
            Dim e = PendingError
            PendingError = Nothing
            Throw e
        End If
    End Sub

    Public Function NonQuery(sql As String) As Integer
        PendingError = Nothing
        Using cmd = NewCommand(sql)
            Dim n = cmd.ExecuteNonQuery()
            CheckPending()
            Return n
        End Using
    End Function

    ''' The reader's GetSchemaTable(wantUniqueInfo, wantDefaultValue), which is not public: without the
    ''' index look-ups it tells a column's AUTOINCREMENT at a fiftieth of the full one's cost.
    Private Shared ReadOnly SchemaWithoutIndexes As Reflection.MethodInfo = GetType(SqliteDataReader).GetMethod("GetSchemaTable", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, {GetType(Boolean), GetType(Boolean)}, Nothing)

    ''' Runs a query and reads all its rows, with the columns typed as SQL Server would.
    Public Function Query(sql As String) As ResultSet
        PendingError = Nothing
        Dim rs As New ResultSet
        Using cmd = NewCommand(sql)
            Using rd = cmd.ExecuteReader()
                Dim decls As New List(Of String)
                For i = 0 To rd.FieldCount - 1
                    decls.Add(rd.GetDataTypeName(i))
                Next
                ' Mono's reader names every integer column INTEGER: an identity is the one SQLite keeps as AUTOINCREMENT.
                Dim info = If(decls.Contains("INTEGER"), CType(SchemaWithoutIndexes.Invoke(rd, {False, False}), DataTable), Nothing)
                While rd.Read()
                    Dim row(rd.FieldCount - 1) As Object
                    For i = 0 To rd.FieldCount - 1
                        Dim v As Object
                        Try
                            v = rd.GetValue(i)
                        Catch ex As FormatException
                            v = rd.GetString(i)
                        End Try
                        row(i) = Norm(v)
                    Next
                    rs.Rows.Add(row)
                    CheckPending()
                End While
                CheckPending()
                For i = 0 To rd.FieldCount - 1
                    Dim name = rd.GetName(i)
                    If name.StartsWith("__c") Then name = ""
                    Dim c = Column.FromDecl(name, decls(i))
                    If c IsNot Nothing AndAlso decls(i) = "INTEGER" Then c.Identity = info.Rows(i)("IsAutoIncrement").Equals(True)
                    If c IsNot Nothing AndAlso decls(i).ToUpperInvariant() = "INTEGER" Then c.Size = If(rs.Rows.Any(Function(r) TypeOf r(i) Is Long AndAlso Math.Abs(CLng(r(i))) > Integer.MaxValue), 8, 4)
                    rs.Columns.Add(If(c, Column.FromValues(name, rs.Rows, i)))
                Next
            End Using
        End Using
        Return rs
    End Function

    ''' A value read from SQLite as this stand-in keeps it (integers as Long, datetimes as canonical text).
    Public Shared Function Norm(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is Date Then Return Funcs.Canon(CDate(v))
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        If TypeOf v Is Single Then Return CDbl(v)
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        Return v
    End Function

    ''' Sends a result set (or keeps it for INSERT ... EXEC).
    Private Sub Send(rs As ResultSet)
        rowCount = rs.Rows.Count
        If captured IsNot Nothing Then captured.Add(rs) : Return
        rs.Write(Out)
        Out.Done(DoneToken, TokenWriter.DoneMore Or If(noCount, 0US, TokenWriter.DoneCount), &HC1, rs.Rows.Count)
    End Sub

    Private Sub SendCount(n As Integer)
        rowCount = n
        Out.Done(DoneToken, TokenWriter.DoneMore Or If(noCount, 0US, TokenWriter.DoneCount), &HC3, n)
    End Sub

    ' ---- transactions ----

    Public Sub BeginTran()
        If tranCount = 0 Then Catalog.Exec(Db, "BEGIN")
        tranCount += 1
    End Sub

    Public Sub CommitTran(all As Boolean)
        If tranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        tranCount = If(all, 0, tranCount - 1)
        If tranCount = 0 Then Catalog.Exec(Db, "COMMIT")
    End Sub

    Public Sub RollbackTran()
        If tranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        tranCount = 0
        Catalog.Exec(Db, "ROLLBACK")
    End Sub
End Class
