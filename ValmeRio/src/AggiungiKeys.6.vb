' Builds T-SQL statements in the shared module-level sql variable and runs them to reorganize or
' rebuild indexes, add clustered primary keys, and create single-column nonclustered indexes. Each
' routine overwrites sql before executing, so sql always holds the last statement built. Routines
' using AddKeySynchro and Add_IndexSynchro run on cn_Synchro, while the others run on cn. Failures
' are handled differently in each routine: some just end, AddKey shows the error text,
' AddKeySynchro hands the statement to SalvaInTxtComando, and Add_Index retries the statement with
' DROP_EXISTING = ON.
Partial Module AggiungiKeys
    Private Sub ReorganizeClustered(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo ErrorHandler
        sql = ""
        ' The index name is PK_ plus the table name, which matches the constraint name used by
        ' AddKey. The Chiave argument is not read here.
        sql = "ALTER INDEX [PK_" & Tabella
        ' Like with no wildcards matches only the whole name. For example, "GruppiCogeRiclCee"
        ' targets [PK_GruppiCogeRiclCee_1] instead of [PK_GruppiCogeRiclCee].
        If Tabella Like "GruppiCogeRiclCee" Then
            sql = sql & "_1"
        End If
        sql = sql & "]"
        sql = sql & vbCrLf & "  ON [" & Tabella & "]"
        sql = sql & vbCrLf & "  REORGANIZE "
        ' "*partitadoppia*" matches the text anywhere in the name, and "conti*" matches names that
        ' start with "conti". For example, a table named "contiClienti" also gets LOB_COMPACTION =
        ' ON, which compacts large-object pages during the reorganize.
        If Tabella Like "*partitadoppia*" Or Tabella Like "conti*" Then
            sql = sql & vbCrLf & "  WITH ( LOB_COMPACTION = ON )"
        End If



        cn.Execute(sql)
        Exit Sub
ErrorHandler:

    End Sub
    Private Sub RestoreIndex(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo ErrorHandler
        ' Here Chiave is the index name itself. The index is rebuilt offline on every partition,
        ' with the sort done in the user database rather than tempdb.
        sql = "ALTER INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " REBUILD PARTITION = ALL "
        sql = sql & vbCrLf & " WITH ( "
        sql = sql & vbCrLf & " PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF "
        sql = sql & vbCrLf & " )"


        cn.Execute(sql)
        Exit Sub
ErrorHandler:

    End Sub
    Private Sub AddKey(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo ErrorHandler
        ' The string holds two transactions: one that sets the session options, then one that adds
        ' the constraint, and both are sent in a single Execute call.
        sql = " BEGIN TRANSACTION"
        sql = sql & vbCrLf & " SET QUOTED_IDENTIFIER ON"
        sql = sql & vbCrLf & " SET ARITHABORT ON"
        sql = sql & vbCrLf & " SET NUMERIC_ROUNDABORT OFF"
        sql = sql & vbCrLf & " SET CONCAT_NULL_YIELDS_NULL ON"
        sql = sql & vbCrLf & " SET ANSI_NULLS ON"
        sql = sql & vbCrLf & " SET ANSI_PADDING ON"
        sql = sql & vbCrLf & " SET ANSI_WARNINGS ON"
        sql = sql & vbCrLf & " COMMIT"

        sql = sql & vbCrLf & " BEGIN TRANSACTION"
        ' The table name and Chiave are inserted without brackets, so Chiave can be a column list
        ' such as "Id, Anno". The constraint is named PK_<Tabella>.
        sql = sql & vbCrLf & " ALTER TABLE " & Tabella & " ADD CONSTRAINT"
        sql = sql & vbCrLf & " PK_" & Tabella & " PRIMARY KEY CLUSTERED "
        sql = sql & vbCrLf & " (" & Chiave & ") WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sql = sql & vbCrLf & " COMMIT"
        cn.Execute(sql)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Private Sub AddKeySynchro(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo ErrorHandler
        sql = " BEGIN TRANSACTION"
        sql = sql & vbCrLf & " SET QUOTED_IDENTIFIER ON"
        sql = sql & vbCrLf & " SET ARITHABORT ON"
        sql = sql & vbCrLf & " SET NUMERIC_ROUNDABORT OFF"
        sql = sql & vbCrLf & " SET CONCAT_NULL_YIELDS_NULL ON"
        sql = sql & vbCrLf & " SET ANSI_NULLS ON"
        sql = sql & vbCrLf & " SET ANSI_PADDING ON"
        sql = sql & vbCrLf & " SET ANSI_WARNINGS ON"
        sql = sql & vbCrLf & " COMMIT"

        sql = sql & vbCrLf & " BEGIN TRANSACTION"
        sql = sql & vbCrLf & " ALTER TABLE " & Tabella & " ADD CONSTRAINT"
        sql = sql & vbCrLf & " PK_" & Tabella & " PRIMARY KEY CLUSTERED "
        sql = sql & vbCrLf & " ( " & Chiave & ") WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sql = sql & vbCrLf & " COMMIT"
        ' This mirrors AddKey but runs against cn_Synchro. On failure, the handler passes the
        ' built statement to SalvaInTxtComando instead of showing a message.
        cn_Synchro.Execute(sql)
        Exit Sub
ErrorHandler:
        SalvaInTxtComando(sql)
        Exit Sub
    End Sub
    Private Sub Add_IndexSynchro(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo ErrorHandler
        sql = ""
        ' sql starts empty, so the statement begins with a line break. The index takes its name
        ' from the column Chiave and covers only that column.
        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql = sql & vbCrLf & " IGNORE_DUP_KEY = OFF, "
        sql = sql & vbCrLf & " DROP_EXISTING = OFF, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"

        cn_Synchro.Execute(sql)
        Exit Sub
ErrorHandler:
    End Sub
    Public Sub Add_Index(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo ErrorHandler
        sql = ""
        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql = sql & vbCrLf & " IGNORE_DUP_KEY = OFF, "
        sql = sql & vbCrLf & " DROP_EXISTING = OFF, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"

        ' The first attempt uses DROP_EXISTING = OFF, so it fails if an index with this name
        ' already exists.
        cn.Execute(sql)
        Exit Sub
ErrorHandler:
        ' The retry is identical except for DROP_EXISTING = ON, which rebuilds the existing index
        ' in place. An error raised in this handler goes back to the caller.
        sql = ""
        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql = sql & vbCrLf & " IGNORE_DUP_KEY = OFF, "
        sql = sql & vbCrLf & " DROP_EXISTING = ON, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"

        cn.Execute(sql)
    End Sub
End Module
