' Builds a per-PC scratch table listing every project from the synchro database whose Id exceeds
' 10000001, comparing each project's budget total, revision increases, revision decreases and
' account row count between the synchro connection (cn_Synchro) and the main connection (cn).
' CaricaBudgetSynchro recreates the table, walks the project recordset rrcd2 and appends one row
' per project through rrcd1, reusing rrcd0 for every aggregate query and closing it before the
' next open. On the main side it first rewrites Conti.FirstBudget and Conti.Revisions from the
' project's budget table, so the figures read back afterwards reflect that refresh. Set-based
' updates then mark rows for selection.
Imports System.Math
Imports ADODB
Imports stdole
Imports Microsoft

Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Private Sub CaricaBudgetSynchro()
        ' On a first run the table does not exist yet, so the drop fails; that error is ignored.
        On Error Resume Next
        sql = "drop table " & NomeTabellaSql("TempNomiBudget" & NomePc)
        cn.Execute(sql)
        ' From here a failing statement jumps to LS_Err, which shows the message and resumes at
        ' the following statement, so one bad query leaves fields at their defaults and processing
        ' goes on.
        On Error GoTo LS_Err


        ' Hq and Sql columns are filled from cn, Import, Rev and plain Budget columns from
        ' cn_Synchro; the closing updates compare these pairs.
        sql = "create table [TempNomiBudget" & NomePc & "] ("
        sql = sql & vbCrLf & " [IDAutonumber] int Not NULL identity(1,1),"
        sql = sql & vbCrLf & " [Descrizione] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Id] int NULL,"
        sql = sql & vbCrLf & " [SelBudget] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [Sel] BIT NOT NULL Default '1',"
        sql = sql & vbCrLf & " [FieldPrev] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [IdWhat] int NULL,"
        sql = sql & vbCrLf & " [RigheHq] int NULL,"
        sql = sql & vbCrLf & " [RigheImport] int NULL,"
        sql = sql & vbCrLf & " [ImpIdWhat] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [ImpCambi] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [Curr] nvarchar(5) NULL,"
        sql = sql & vbCrLf & " [Budget] Decimal(18,2) NULL,"

        sql = sql & vbCrLf & " [BudgetSql] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AumentiRev1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [StornoRev1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AumentiSql1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [StornoSql1] Decimal(18,2) NULL"

        sql = sql & vbCrLf & " ,  [IsoValReportLoco] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [IsoValReportHq] NVarchar(5) NULL"

        sql = sql & vbCrLf & " ,  [ReportLoco] Decimal(18, 2) NULL"
        sql = sql & vbCrLf & " ,  [ReportHQ] Decimal(18, 2) NULL"

        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

        ' The Description column of each project holds the name of that project's budget table,
        ' read below into Nomebudget.
        TblInput = "SELECT P.ID, P.TitoloBreve,P.Description,P.IdValutaReport, V.Descrizione, P.FieldPrev, P.IdWhat FROM  progetti P INNER JOIN valute V ON P.IdValutaReport = V.Id where   P.id > 10000001 "

        rrcd2.Open(TblInput, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.Open("TempNomiBudget" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When either recordset failed to open, LS_Err has shown why and the loop is skipped.
        Do While rrcd2.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd2.EOF
            ' An empty Nomebudget skips both comparison blocks, so the row keeps only the project
            ' columns copied next.
            If IsDBNull(rrcd2.Fields("Description").Value) Then
                Nomebudget = ""
            Else
                Nomebudget = Trim(rrcd2.Fields("Description").Value)
            End If


            On Error GoTo LS_Err
            With rrcd1
                .AddNew()
                .Fields("descrizione").Value = rrcd2.Fields("titolobreve").Value
                .Fields("id").Value = rrcd2.Fields("id").Value
                .Fields("IdWhat").Value = rrcd2.Fields("IdWhat").Value
                .Fields("ImpIdWhat").Value = rrcd2.Fields("FieldPrev").Value
                .Fields("ImpCambi").Value = rrcd2.Fields("FieldPrev").Value
                .Fields("FieldPrev").Value = rrcd2.Fields("FieldPrev").Value
                .Fields("curr").Value = rrcd2.Fields("descrizione").Value

                ' Synchro-side figures: total budget plus all five revisions, and the account
                ' count.
                If Nomebudget <> "" AndAlso VerificaTabellaInLoco(Nomebudget) Then ' se esiste almeno una riga nella tabella Budget Loco
                    sql = "select "
                    ' A report currency Id above 1001 sums BudgetProposal, otherwise
                    ' BudgetApproved; the same switch is used on the main side.
                    If rrcd2.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    End If
                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "
                    sql = sql & vbCrLf & " From " & NomeTabellaSql(Nomebudget)
                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' An aggregate without GROUP BY returns one row even for an empty table; SUM
                    ' over no rows is NULL, so budget may be stored as NULL while RigheImport gets
                    ' 0.
                    If Not rrcd0.EOF Then
                        .Fields("budget").Value = rrcd0.Fields("budget").Value
                        ' Main-side columns start at 0 so a project whose table exists only on the
                        ' synchro side still compares, e.g. BudgetSql 0 against Budget 500 sets
                        ' SelBudget later.
                        .Fields("AumentiRev1").Value = 0
                        .Fields("StornoRev1").Value = 0
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = 0
                        .Fields("RigheImport").Value = 0
                        .Fields("RigheImport").Value = rrcd0.Fields("Righe").Value

                    End If
                    rrcd0.Close()
                    sql = "select "
                    ' Increases and decreases are split by sign: revisions +200, -50 and -30 give
                    ' AumentiRev1 200 and StornoRev1 80 (the second query negates its sum).
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2.Fields("id").Value
                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        ' With no matching accounts the SUM is NULL and the 0 set above is kept.
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("AumentiRev1").Value = rrcd0.Fields("Rev1").Value
                        End If
                        .Fields("StornoRev1").Value = 0
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0

                    End If
                    rrcd0.Close()
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2.Fields("id").Value
                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("StornoRev1").Value = rrcd0.Fields("Rev1").Value
                        End If
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                    End If
                    rrcd0.Close()
                    sql = "select "
                    sql = sql & vbCrLf & "Count(IdConto) as Righe "
                    sql = sql & vbCrLf & " From " & NomeTabellaSql(Nomebudget)
                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        .Fields("RigheHq").Value = 0
                        .Fields("RigheImport").Value = rrcd0.Fields("Righe").Value

                    End If
                    rrcd0.Close()

                End If

                ' Main-side figures, taken only when the budget table also exists in the main
                ' database.
                If Nomebudget <> "" AndAlso VerificaTabellaInMainDB(Nomebudget) Then ' se esiste updato a livello di conti 
                    ' Correlated subquery per account; accounts with no row in the budget table
                    ' get NULL here, cleared just below.
                    sql = "Update conti Set FirstBudget = (Select "
                    If rrcd2.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal) "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved) "
                    End If
                    sql = sql & vbCrLf & " from " & NomeTabellaSql(Nomebudget) & " where idconto = conti.idconto ) "
                    sql = sql & vbCrLf & " where idprogetto = " & rrcd2.Fields("id").Value

                    cn.Execute(sql)

                    sql = "Update conti Set Revisions = (Select  "
                    sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) As Rev "
                    sql = sql & vbCrLf & " from " & NomeTabellaSql(Nomebudget) & " where idconto = conti.idconto ) "
                    sql = sql & vbCrLf & " where idprogetto = " & rrcd2.Fields("id").Value

                    cn.Execute(sql)
                    ' These two updates replace NULLs across the whole Conti table, not only the
                    ' current project's accounts.
                    sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
                    cn.Execute(sql)
                    sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
                    cn.Execute(sql)
                    sql = "select "
                    If rrcd2.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(Budgetproposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    End If

                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "
                    sql = sql & vbCrLf & " From " & NomeTabellaSql(Nomebudget)
                    ' Same total and count as on the synchro side, now read from cn into BudgetSql
                    ' and RigheHq.
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        .Fields("budgetSql").Value = rrcd0.Fields("budget").Value
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = rrcd0.Fields("Righe").Value

                    End If
                    rrcd0.Close()

                    ' Reads the Revisions values rewritten above, so these queries must run after
                    ' the two Conti updates.
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2.Fields("id").Value
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("AumentiSql1").Value = rrcd0.Fields("Rev1").Value
                        End If
                    End If
                    rrcd0.Close()
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2.Fields("id").Value
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("StornoSql1").Value = rrcd0.Fields("Rev1").Value
                        End If
                    End If
                    rrcd0.Close()
                End If
                ' Commits the row; when neither block ran, the numeric columns stay NULL and none
                ' of the SelBudget comparisons below match it.
                .Update()
            End With

            rrcd2.MoveNext()
        Loop

        rrcd1.Close()
        rrcd2.Close()


        ' Each of the four updates sets SelBudget where the main figure is below the synchro
        ' figure; a NULL on either side makes the comparison fail, leaving SelBudget 0.
        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE RigheHq< RigheImport"
        cn.Execute(sql)

        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE BudgetSql< Budget"
        cn.Execute(sql)

        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE AumentiSql1< AumentiRev1"
        cn.Execute(sql)
        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE StornoSql1<StornoRev1"
        cn.Execute(sql)
        ' Rows with FieldPrev 0 get both import flags and Sel set; rows with FieldPrev 1 already
        ' carry both import flags from the copy in the loop.
        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET ImpIdWhat = 1, ImpCambi = 1"
        sql = sql & vbCrLf & " WHERE FieldPrev =0"
        cn.Execute(sql)


        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET Sel= 1"
        sql = sql & vbCrLf & " WHERE FieldPrev =0"
        cn.Execute(sql)

        Exit Sub
' Resume Next continues with the statement after the failing one, including inside the loop, so a
' row can still be updated after a failed field assignment.
LS_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Wraps a name in square brackets and doubles any closing bracket inside it, so "Bud]get"
    ''' becomes "[Bud]]get]" and cannot end the identifier early.
    ''' </summary>
    Private Shared Function NomeTabellaSql(ByVal nome As String) As String
        Return "[" & Replace(nome, "]", "]]") & "]"
    End Function

End Class
