' Builds a per-workstation scratch copy of the chosen project's budget and then opens the budget
' management screen on it. ComBudget1_Click first prunes the project's real budget table to the
' report currency, refreshes report codes and account names from conti and drops rows for accounts
' that no longer exist. It then drops and recreates TmpRevision plus NomePc and fills it row by
' row through two ADO recordsets: rrcd0 reads the real budget table and rrcd1 writes the scratch
' table. Id_Progetto must already hold the project, and the shared strings Nome_tabella, sql,
' TblInput and TblOutput are overwritten along the way.
Imports ADODB
Partial Friend Class Avvio_budget
	Inherits System.Windows.Forms.Form
	
	
	Private Sub ComBudget1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget1.Click
        ' The permission check comes first, so a user without insert rights changes nothing, not
        ' even the real budget table pruned below.
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' No project selected: leaves without any message.
        If IsNt(Id_Progetto) = True Then Exit Sub

        ' Nome_tabella is concatenated into every statement that follows. Nomebudget in the other
        ' part of this class fills the same variable from the same lookup.
        Nome_tabella = VerificaEsistenzaBudget.F_TabBudget(Id_Progetto)
        ' Existence is checked by table name here, while ComBudget13_Click checks through
        ' VerificaBudget with the project id.
        If VerificaEsistenzaBudget.VerificaBudgetNome(Nome_tabella) = False Then
            MsgBox(S_NoBudget)
            Exit Sub
        End If
        Dim mIdvaluta As Double
        ' This is the same report-currency lookup that ComBudget13_Click compares with 1001 to
        ' choose BudgetProposal or BudgetApproved.
        mIdvaluta = ValutaIdeale.F_ValutaReport(Id_Progetto)
        ' Keeps only rows in the project's report currency; every row with another idvaluta is
        ' deleted from the real budget table.
        TblInput = "delete from " & Nome_tabella & " where not idvaluta = " & mIdvaluta
        ' This delete runs before the two updates and the copy, so everything after it sees only
        ' rows in the report currency.
        cn.Execute(TblInput)
        ' Copies ContoReport from conti only where conti holds a non-null value, so a row whose
        ' account has no report code keeps its own.
        sql = "UPDATE " & Nome_tabella & " SET ContoReport = (Select Contoreport from conti where idconto = " & Nome_tabella & ".idconto)"
        sql = sql & vbCrLf & " WHERE NOT (Select Contoreport from conti where idconto = " & Nome_tabella & ".idconto) IS NULL"
        cn.Execute(sql)

        ' Same rule as for ContoReport: NomeConto is overwritten only where conti has a non-null
        ' name, and other rows keep their own.
        sql = "UPDATE " & Nome_tabella & " SET Nomeconto = (Select NomeConto from conti where idconto = " & Nome_tabella & ".idconto)"
        sql = sql & vbCrLf & " WHERE NOT (Select NomeConto from conti where idconto = " & Nome_tabella & ".idconto) IS NULL"
        cn.Execute(sql)

        ' Runs after both updates and drops rows whose idconto no longer exists in conti; those
        ' rows could not take a value from the updates anyway.
        sql = "DELETE FROM " & Nome_tabella & " Where not exists (Select IdConto from conti where idconto = " & Nome_tabella & ".idconto)"
        cn.Execute(sql)

        ' The bar is shown before the scratch table is rebuilt, and its value is sized only later,
        ' once the source rows are counted.
        ProgressBar1.Visible = True
        TblInput = Nome_tabella
        ' Resume Next covers only the drop, which fails when no scratch table exists yet, for
        ' example on a workstation's first run. The next On Error switches to L1 for everything
        ' after it.
        On Error Resume Next
        ' The table name carries NomePc, so each workstation has its own scratch table and
        ' concurrent users do not overwrite each other.
        sql = "drop TABLE [TmpRevision" & NomePc & "]"
        cn.Execute(sql)
        On Error GoTo L1
        ' The columns mirror those read from the budget table in the copy loop below, and ID is an
        ' identity column, so the loop never sets it.
        sql = "CREATE TABLE [TmpRevision" & NomePc & "] ("
        sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IDValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [TipoConto] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [IdTipoConto] int NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        ' Every amount, flag and quota column is NOT NULL. Values copied in later must therefore
        ' never be Null.
        sql = sql & vbCrLf & " [XRate] money NOT NULL default 1,"
        sql = sql & vbCrLf & " [Expenses_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_6] money NOT NULL default 0,"

        sql = sql & vbCrLf & " [euroexpenses_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_6] money NOT NULL default 0,"

        sql = sql & vbCrLf & " [Budget_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetApproved] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetProposal] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised5] money NOT NULL default 0,"
        ' PContribution and O_Contribution are bit columns. The loop below copies them with a 0
        ' for a Null source.
        sql = sql & vbCrLf & " [PContribution] bit Not Null default 0,"
        sql = sql & vbCrLf & " [O_Contribution] bit Not Null default 0,"
        sql = sql & vbCrLf & " [QuotaTerzi] decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaOng] decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaAltri] decimal(9, 2) not NULL default 0"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' If the drop failed and the CREATE reports an error through L1, execution resumes here
        ' and this delete still empties the existing table, so the copy starts from no rows either
        ' way.
        EseguiSqlComm("delete from TmpRevision" & NomePc)
        TblOutput = "TmpRevision" & NomePc
        Close_rrcd()

        ' Reads the project's 'Revision' entries in DateReport.
        TblOutput = "SELECT DateReport.ID, DateReport.IdData, DateReport.KindOfReport"
        ' The project id is matched against DateReport.id, and only entries whose KindOfReport is
        ' exactly Revision are read.
        TblOutput = TblOutput & "  FROM DateReport"
        TblOutput = TblOutput & "  where DateReport.id = "
        TblOutput = TblOutput & Id_Progetto
        TblOutput = TblOutput & " and DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Revision'"

        ' A keyset cursor with pessimistic locking lets the loop below delete rows through the
        ' recordset.
        rrcd0.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        iii = 0
        ' With no Revision entries, control jumps straight to L2, so the recordset is still closed
        ' before it is reopened on the budget table.
        If rrcd0.EOF = True Then
            GoTo L2
        Else
            rrcd0.MoveFirst()
        End If
        ' Removes Revision entries with no IdData. iii counts every row visited, including deleted
        ' ones.
        Do While rrcd0.EOF = False
            If IsNt(rrcd0.Fields("iddata").Value) = True Then
                rrcd0.Delete(AffectEnum.adAffectCurrent)
            Else

            End If
            iii = iii + 1
            rrcd0.MoveNext()
        Loop
L2:
        rrcd0.Close()


        ' TblInput now holds a SELECT on the real budget table, replacing the table name stored in
        ' it earlier.
        TblInput = "Select * from " & Nome_tabella

        TblOutput = "Select * from TmpRevision" & NomePc
        ' rrcd1 is the write target (the scratch table) and rrcd0 is the source. Both need
        ' updatable cursors, because the loop adds rows to rrcd1 and also writes into rrcd0
        ' fields.
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ProgressBar1.Visible = True

        ' Sizes the progress step. With Maximum 100 and 4 rows, Passi becomes 25 and the bar runs
        ' 25, 50, 75. After this block Passi holds the step width, not the row count. An empty
        ' table skips sizing and the copy loop.
        If Not rrcd0.EOF Then
            ' MoveLast runs before RecordCount is read so that the count covers the whole keyset;
            ' MoveFirst below returns to the first row for the copy.
            rrcd0.MoveLast()
            Passo_attuale = 0
            Passi = rrcd0.RecordCount
            ' With a single row, Passi stays 1 and the bar starts at half. With Maximum 100 it
            ' shows 50, and after that row Passo_attuale becomes 0 + 1 = 1, so the bar shows 1.
            If Passi = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum / 2
            Else
                ProgressBar1.Value = ProgressBar1.Maximum / Passi
                Passi = ProgressBar1.Maximum / Passi
            End If
            rrcd0.MoveFirst()
        End If
        Do While Not rrcd0.EOF
            ' Only accounts that GestisciBudgetTmp.Spesa accepts are copied. Other rows are
            ' skipped but still advance the bar.
            If GestisciBudgetTmp.Spesa(rrcd0.Fields("idconto").Value) = True Then
                ' AddNew opens an empty scratch row; columns left unset take their defaults, 0 for
                ' amounts and 1 for XRate.
                rrcd1.AddNew()

                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value

                rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
                rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                ' These assignments set the same fields as the lines just above with the same
                ' source values, so the values stored do not change.
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value

                rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
                rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
                rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
                ' BudgetProposal gets BudgetApproved here, or 0 when it is not numeric. The
                ' assignment further down replaces this with the source's own BudgetProposal.
                If Not IsNumeric(rrcd0.Fields("BudgetApproved").Value) Then
                    rrcd1.Fields("BudgetProposal").Value = 0
                Else
                    rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetApproved").Value
                End If
                ' The report code is stored trimmed, which replaces the untrimmed copy made a few
                ' lines above. This matters for the '%.0' delete after the loop, because trailing
                ' spaces would stop a code from matching.
                rrcd1.Fields("ContoReport").Value = Trim(rrcd0.Fields("ContoReport").Value)


                ' The expense, euro-expense and per-period budget amounts are copied as they are,
                ' without the Null-to-0 step used for the other columns.
                rrcd1.Fields("Expenses_1_1").Value = rrcd0.Fields("Expenses_1_1").Value
                rrcd1.Fields("Expenses_2_1").Value = rrcd0.Fields("Expenses_2_1").Value
                rrcd1.Fields("Expenses_1_2").Value = rrcd0.Fields("Expenses_1_2").Value
                rrcd1.Fields("Expenses_2_2").Value = rrcd0.Fields("Expenses_2_2").Value
                rrcd1.Fields("Expenses_1_3").Value = rrcd0.Fields("Expenses_1_3").Value
                rrcd1.Fields("Expenses_2_3").Value = rrcd0.Fields("Expenses_2_3").Value
                rrcd1.Fields("Expenses_1_4").Value = rrcd0.Fields("Expenses_1_4").Value
                rrcd1.Fields("Expenses_2_4").Value = rrcd0.Fields("Expenses_2_4").Value
                rrcd1.Fields("Expenses_1_5").Value = rrcd0.Fields("Expenses_1_5").Value
                rrcd1.Fields("Expenses_2_5").Value = rrcd0.Fields("Expenses_2_5").Value
                rrcd1.Fields("expenses_1_6").Value = rrcd0.Fields("expenses_1_6").Value
                rrcd1.Fields("expenses_2_6").Value = rrcd0.Fields("expenses_2_6").Value
                rrcd1.Fields("euroexpenses_1_1").Value = rrcd0.Fields("euroexpenses_1_1").Value
                rrcd1.Fields("euroexpenses_2_1").Value = rrcd0.Fields("euroexpenses_2_1").Value
                rrcd1.Fields("euroexpenses_1_2").Value = rrcd0.Fields("euroexpenses_1_2").Value
                rrcd1.Fields("euroexpenses_2_2").Value = rrcd0.Fields("euroexpenses_2_2").Value
                rrcd1.Fields("euroexpenses_1_3").Value = rrcd0.Fields("euroexpenses_1_3").Value
                rrcd1.Fields("euroexpenses_2_3").Value = rrcd0.Fields("euroexpenses_2_3").Value
                rrcd1.Fields("euroexpenses_1_4").Value = rrcd0.Fields("euroexpenses_1_4").Value
                rrcd1.Fields("euroexpenses_2_4").Value = rrcd0.Fields("euroexpenses_2_4").Value
                rrcd1.Fields("euroexpenses_1_5").Value = rrcd0.Fields("euroexpenses_1_5").Value
                rrcd1.Fields("euroexpenses_2_5").Value = rrcd0.Fields("euroexpenses_2_5").Value
                rrcd1.Fields("euroexpenses_1_6").Value = rrcd0.Fields("euroexpenses_1_6").Value
                rrcd1.Fields("euroexpenses_2_6").Value = rrcd0.Fields("euroexpenses_2_6").Value

                rrcd1.Fields("Budget_1_1").Value = rrcd0.Fields("Budget_1_1").Value
                rrcd1.Fields("Budget_2_1").Value = rrcd0.Fields("Budget_2_1").Value
                rrcd1.Fields("Budget_1_2").Value = rrcd0.Fields("Budget_1_2").Value
                rrcd1.Fields("Budget_2_2").Value = rrcd0.Fields("Budget_2_2").Value
                rrcd1.Fields("Budget_1_3").Value = rrcd0.Fields("Budget_1_3").Value
                rrcd1.Fields("Budget_2_3").Value = rrcd0.Fields("Budget_2_3").Value
                rrcd1.Fields("Budget_1_4").Value = rrcd0.Fields("Budget_1_4").Value
                rrcd1.Fields("Budget_2_4").Value = rrcd0.Fields("Budget_2_4").Value
                rrcd1.Fields("Budget_1_5").Value = rrcd0.Fields("Budget_1_5").Value
                rrcd1.Fields("Budget_2_5").Value = rrcd0.Fields("Budget_2_5").Value
                rrcd1.Fields("Budget_1_6").Value = rrcd0.Fields("Budget_1_6").Value
                rrcd1.Fields("Budget_2_6").Value = rrcd0.Fields("Budget_2_6").Value
                ' These zeros are written into rrcd0, the source row, not the scratch row. ADO
                ' saves an edited record when the cursor moves off it, so the real budget table
                ' also gets 0 for these revision fields. The copies further down then never carry
                ' a Null.
                If Not IsNumeric(rrcd0.Fields("BudgetRevised1").Value) Then rrcd0.Fields("BudgetRevised1").Value = 0
                If Not IsNumeric(rrcd0.Fields("Revision1").Value) Then rrcd0.Fields("Revision1").Value = 0
                If Not IsNumeric(rrcd0.Fields("BudgetRevised2").Value) Then rrcd0.Fields("BudgetRevised2").Value = 0
                If Not IsNumeric(rrcd0.Fields("Revision2").Value) Then rrcd0.Fields("Revision2").Value = 0
                If Not IsNumeric(rrcd0.Fields("BudgetRevised3").Value) Then rrcd0.Fields("BudgetRevised3").Value = 0
                If Not IsNumeric(rrcd0.Fields("Revision3").Value) Then rrcd0.Fields("Revision3").Value = 0
                If Not IsNumeric(rrcd0.Fields("BudgetRevised4").Value) Then rrcd0.Fields("BudgetRevised4").Value = 0
                If Not IsNumeric(rrcd0.Fields("Revision4").Value) Then rrcd0.Fields("Revision4").Value = 0
                If Not IsNumeric(rrcd0.Fields("BudgetRevised5").Value) Then rrcd0.Fields("BudgetRevised5").Value = 0
                If Not IsNumeric(rrcd0.Fields("Revision5").Value) Then rrcd0.Fields("Revision5").Value = 0
                ' This first pass sets only the Null cases. The block after it repeats the test
                ' and also copies the non-Null values, so the flags and quotas end up the same
                ' even without this pass.
                If IsNt(rrcd0.Fields("PContribution").Value) Then
                    rrcd1.Fields("PContribution").Value = 0
                Else

                End If
                If IsNt(rrcd0.Fields("O_contribution").Value) Then
                    rrcd1.Fields("O_contribution").Value = 0
                Else

                End If
                If IsNt(rrcd0.Fields("QuotaOng").Value) Then
                    rrcd1.Fields("QuotaOng").Value = 0
                Else

                End If

                If IsNt(rrcd0.Fields("QuotaTerzi").Value) Then
                    rrcd1.Fields("QuotaTerzi").Value = 0
                Else

                End If


                If IsNt(rrcd0.Fields("QuotaAltri").Value) Then
                    rrcd1.Fields("QuotaAltri").Value = 0
                Else

                End If
                ' This block decides the final values: a Null source gives 0, otherwise the source
                ' value is copied.
                If IsNt(rrcd0.Fields("PContribution").Value) Then
                    rrcd1.Fields("PContribution").Value = 0
                Else
                    rrcd1.Fields("PContribution").Value = rrcd0.Fields("PContribution").Value
                End If

                If IsNt(rrcd0.Fields("O_contribution").Value) Then
                    rrcd1.Fields("O_contribution").Value = 0
                Else
                    rrcd1.Fields("O_contribution").Value = rrcd0.Fields("O_contribution").Value
                End If

                If IsNt(rrcd0.Fields("QuotaOng").Value) Then
                    rrcd1.Fields("QuotaOng").Value = 0
                Else
                    rrcd1.Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
                End If

                If IsNt(rrcd0.Fields("QuotaTerzi").Value) Then
                    rrcd1.Fields("QuotaTerzi").Value = 0
                Else
                    rrcd1.Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
                End If


                If IsNt(rrcd0.Fields("QuotaAltri").Value) Then
                    rrcd1.Fields("QuotaAltri").Value = 0
                Else
                    rrcd1.Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value
                End If

                ' This line decides the stored proposal. It replaces the BudgetApproved value set
                ' earlier, and unlike that step it has no test for a non-numeric value.
                rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetProposal").Value

                ' A Null or text BudgetApproved gives 0. Any numeric value, including a negative
                ' one, is copied unchanged.
                If Not IsNumeric(rrcd0.Fields("BudgetApproved").Value) Then rrcd1.Fields("BudgetApproved").Value = 0 Else rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value

                ' Each revision value is read from rrcd0 after the zeroing above, so a Null in the
                ' source reaches the scratch row as 0.
                rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetRevised1").Value
                rrcd1.Fields("Revision1").Value = rrcd0.Fields("Revision1").Value
                rrcd1.Fields("BudgetRevised2").Value = rrcd0.Fields("BudgetRevised2").Value
                rrcd1.Fields("Revision2").Value = rrcd0.Fields("Revision2").Value

                rrcd1.Fields("BudgetRevised3").Value = rrcd0.Fields("BudgetRevised3").Value
                rrcd1.Fields("Revision3").Value = rrcd0.Fields("Revision3").Value

                rrcd1.Fields("BudgetRevised4").Value = rrcd0.Fields("BudgetRevised4").Value
                rrcd1.Fields("Revision4").Value = rrcd0.Fields("Revision4").Value

                rrcd1.Fields("BudgetRevised5").Value = rrcd0.Fields("BudgetRevised5").Value
                rrcd1.Fields("Revision5").Value = rrcd0.Fields("Revision5").Value

                ' Update writes the scratch row. If it fails, L1 shows the error and Resume Next
                ' continues with the progress step, so the copy goes on with the next source row.
                rrcd1.Update()
            End If
            ' The step is added only while the total stays below Maximum, so Value never exceeds
            ' the bar's range. With Passi 25 on 4 rows the bar shows 25, 50, 75, 75.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then Passo_attuale = Passo_attuale + Passi
            ' The bar gets the capped running total on every row, copied or skipped.
            ProgressBar1.Value = Passo_attuale
            rrcd0.MoveNext()
        Loop
        ' Both recordsets are closed before the SQL delete and before the next screen opens.
        rrcd0.Close()
        rrcd1.Close()
        ProgressBar1.Visible = False
        ' Runs after the copy and removes rows whose report code ends in ".0".
        TblInput = "delete from TmpRevision" & NomePc & " where contoreport like '%.0'"
        EseguiSqlComm(TblInput)
        ProgressBar1.Visible = False
        ' The management screen is opened only after TmpRevision is fully built and pruned.
        TreatForms.LoadForm("gestione_budget", True)
        ' The form is hidden rather than closed, as in the other buttons of this class, so Ripeti
        ' in the Activated handler is not reset by this path.
        Me.Hide()
        Me.Cursor = Cursors.Default
        Exit Sub
' Shows the error and resumes at the next statement, so one failing step is reported and the rest
' of the build continues.
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
	
End Class
