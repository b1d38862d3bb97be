' Fills the per-machine work table Journal & NomePc with the debit and credit sides of ledger
' transactions, read from the table named by NomeContabilità. A set-based INSERT first copies the
' net debit lines that match the date range, the project filter and the closing-account rule. A
' recordset loop then attaches each net credit line of those same transactions to a row that has
' no credit yet, or adds a credit-only row. Closing UPDATE statements recompute TassoCambio, fill
' missing debit accounts and set BadgeD. All steps share the module-level sql string, the
' connection cn and the recordsets rrcd0 and rrcd1.
Imports ADODB
Imports System.Linq
Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' DataInizio and DataFine bound the debit lines, inclusive at both ends. C_Progetto narrows
    ''' both sides to one project unless IsNt flags it.
    ''' </summary>
    Public Sub ExpJournal2_2C(DataInizio As Date, DataFine As Date, C_Progetto As Double)
        ' The errore handler shows the message and resumes at the next statement, so a failed step
        ' is reported and the rest still runs.
        On Error GoTo errore
        
        sql = "INSERT INTO "
        sql = sql & vbCrLf & "  Journal" & NomePc & " ("
        sql = sql & vbCrLf & "  ID_D"
        sql = sql & vbCrLf & ",  ID_A"
        sql = sql & vbCrLf & ",  dataTransazione "
        sql = sql & vbCrLf & ",  DataReport "
        sql = sql & vbCrLf & ",  datafattura"
        sql = sql & vbCrLf & ",  description"
        sql = sql & vbCrLf & ",  Ref_nr"
        sql = sql & vbCrLf & ",  idcontoD "
        sql = sql & vbCrLf & ",  idcontattoD "
        sql = sql & vbCrLf & ",  IdValuta"
        sql = sql & vbCrLf & ",  numerotransazione"
        sql = sql & vbCrLf & ",  idsede"
        sql = sql & vbCrLf & ",  idprogetto"
        sql = sql & vbCrLf & ",  Numerofatturaacquisto"
        sql = sql & vbCrLf & ",  importoD"
        sql = sql & vbCrLf & ",  EuroD"
        sql = sql & vbCrLf & ",  DareRendiconto"
        sql = sql & vbCrLf & ",  importoA"
        sql = sql & vbCrLf & ",  EuroA"
        sql = sql & vbCrLf & ",  AvereRendiconto"
        sql = sql & vbCrLf & ",  TassoCambio"
        sql = sql & vbCrLf & ",  idcontoA "
        sql = sql & vbCrLf & ",  idcontattoA "
        sql = sql & vbCrLf & ",  BadgeD"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "select   "
        ' The ledger line id goes into ID_D while ID_A stays 0; the credit columns are filled
        ' later by the loop.
        sql = sql & vbCrLf & " PD.IdTransazione "
        sql = sql & vbCrLf & ",  0"
        sql = sql & vbCrLf & ",  PD.dataTransazione "
        sql = sql & vbCrLf & ",  PD.DataReport "
        sql = sql & vbCrLf & ",  PD.datafattura"
        sql = sql & vbCrLf & ",  PD.description"
        sql = sql & vbCrLf & ",  PD.Ref_nr"
        sql = sql & vbCrLf & ",  PD.idconto "
        sql = sql & vbCrLf & ",  PD.idcontatto "
        sql = sql & vbCrLf & ",  PD.IdValuta"
        sql = sql & vbCrLf & ",  PD.numerotransazione"
        sql = sql & vbCrLf & ",  PD.idsede"
        ' The stored idprogetto comes from idprogettoRendiconto, while the project filter below
        ' tests PD.idprogetto.
        sql = sql & vbCrLf & ",  PD.idprogettoRendiconto"
        sql = sql & vbCrLf & ",  PD.Numerofatturaacquisto"
        'raddoppiazione
        sql = sql & vbCrLf & ",  PD.importoDepositi-PD.importoPrelievi"
        sql = sql & vbCrLf & ",  PD.EuroDepositi-PD.EuroPrelievi"
        sql = sql & vbCrLf & ",  PD.DareRendiconto-PD.AvereRendiconto"
        sql = sql & vbCrLf & ",  0"
        sql = sql & vbCrLf & ",  0"
        sql = sql & vbCrLf & ",  0"
        sql = sql & vbCrLf & ",  PD.TassoCambio"
        sql = sql & vbCrLf & ",  0 "
        sql = sql & vbCrLf & ",  0 "
        sql = sql & vbCrLf & ",  PD.Badge"
        sql = sql & vbCrLf & "  from "
        sql = sql & NomeContabilità & " PD "
        sql = sql & vbCrLf & "  where ("
        ' DataRep decides whether the range applies to the report date or the transaction date.
        If DataRep Then
            sql = sql & vbCrLf & " PD.DataReport "
        Else
            sql = sql & vbCrLf & " PD.datatransazione "
        End If
        sql = sql & vbCrLf & "   between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & ")  "
        ' The test is non-zero, not positive, so a line with EuroDepositi 0 and EuroPrelievi 50 is
        ' copied with EuroD -50.
        sql = sql & vbCrLf & " and   (PD.EuroDepositi-PD.EuroPrelievi <>0)"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & "  (PD.idprogetto=" & C_Progetto
            If S_Unione Then
                Dim Stringa_Union_Progetto As String = Stringa_UnioneP
                ' The extra project condition names the ledger table, so the table name is swapped
                ' for the PD alias. It is appended inside the same parentheses as the idprogetto
                ' test.
                Stringa_Union_Progetto = Replace(Stringa_Union_Progetto, NomeContabilità, "PD")
                sql = sql & Stringa_Union_Progetto
            End If
            sql = sql & vbCrLf & " )"
        End If
        ' Drops every line of a transaction (same numerotransazione and idsede) that has any line
        ' on the account returned by Id_contoChiusuraE.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PD.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PD.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))"
        cn.Execute(sql)
        
        ' The credit-side query has no date test of its own. The EXISTS clause below limits it to
        ' transactions already in the journal, which carry the date and closing-account rules.
        sql = "select   "
        sql = sql & vbCrLf & "  PA.IdTransazione"
        sql = sql & vbCrLf & ",  PA.dataTransazione "
        sql = sql & vbCrLf & ",  PA.DataReport "
        sql = sql & vbCrLf & ",  PA.datafattura"
        sql = sql & vbCrLf & ",  PA.description"
        sql = sql & vbCrLf & ",  PA.Ref_nr"
        sql = sql & vbCrLf & ",  PA.IdValuta"
        sql = sql & vbCrLf & ",  PA.numerotransazione"
        sql = sql & vbCrLf & ",  PA.idsede"
        sql = sql & vbCrLf & ",  PA.idprogettoRendiconto as idprogetto"
        sql = sql & vbCrLf & ",  PA.Numerofatturaacquisto"
        ' Credit amounts are netted the other way round, so 80 withdrawn against 0 deposited gives
        ' ImportoA 80.
        sql = sql & vbCrLf & ",  PA.importoPrelievi-PA.importoDepositi AS ImportoA"
        sql = sql & vbCrLf & ",  PA.EuroPrelievi-PA.EuroDepositi as EuroA"
        sql = sql & vbCrLf & ",  PA.AvereRendiconto-PA.DareRendiconto AS AvereRendiconto"
        sql = sql & vbCrLf & ",  PA.TassoCambio"
        sql = sql & vbCrLf & ",  PA.idconto "
        sql = sql & vbCrLf & ",  PA.idcontatto "
        sql = sql & vbCrLf & ",  PA.Badge"
        
        sql = sql & vbCrLf & "  from "
        sql = sql & NomeContabilità & " PA "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "    (PA.EuroPrelievi-PA.EuroDepositi <>0)"
        ' A credit line must carry C_Progetto as its reporting project but not as its own
        ' idprogetto.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & "  (PA.idprogettorendiconto=" & C_Progetto
            If S_Unione Then
                Dim Stringa_Union_Progetto As String = Stringa_Unione
                Stringa_Union_Progetto = Replace(Stringa_Union_Progetto, "idprogettorendiconto", "PA.idprogettorendiconto")
                sql = sql & Stringa_Union_Progetto
            End If

            sql = sql & vbCrLf & " )  "
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " NOT (PA.idprogetto=" & C_Progetto
            If S_Unione Then
                Dim Stringa_Union_Progetto As String = Stringa_UnioneP
                Stringa_Union_Progetto = Replace(Stringa_Union_Progetto, NomeContabilità, "PA")
                sql = sql & Stringa_Union_Progetto
            End If

            sql = sql & vbCrLf & " )  "
        End If
        sql = sql & vbCrLf & " AND EXISTS (Select Numerotransazione from Journal" & NomePc & " P where Numerotransazione = PA.Numerotransazione"
        sql = sql & vbCrLf & "  and idsede = PA.idsede)"
        
        ' If the credit query cannot open, errore1 jumps to exit_err and skips the loop, but the
        ' UPDATE steps still run.
        On Error GoTo errore1
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim avanza As Double = 0
        Dim avanza1 As Double = 0
        On Error GoTo errore
        If IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar3.Visible = True
            ' Moving to the last record and back comes before reading RecordCount for the step
            ' size. For example, Maximum 100 with 4 records gives 25 per record.
            If Not rrcd0.EOF Then
                rrcd0.MoveLast()
                avanza = Gestione_BudgetReportAndSAL.ProgressBar3.Maximum / rrcd0.RecordCount
                rrcd0.MoveFirst()
            End If
        End If
        Do While Not rrcd0.EOF
           
            With rrcd1
                ' Looks for a row of the same transaction whose credit side is still empty.
                sql = "Select * From Journal" & NomePc
                sql = sql & vbCrLf & "where numerotransazione=" & rrcd0.Fields("numerotransazione").Value
                sql = sql & vbCrLf & "and idsede =" & rrcd0.Fields("idsede").Value
                
                sql = sql & vbCrLf & "and (ImportoA =0 or ImportoA is NULL)"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' With no free row, a credit-only row is added with ID_D and all debit amounts set
                ' to 0.
                If .EOF Then
                    .AddNew()
                    .Fields("ID_A").Value = rrcd0.Fields("IdTransazione").Value
                    .Fields("ID_D").Value = 0
                    .Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    .Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                    .Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                    .Fields("datafattura").Value = rrcd0.Fields("datafattura").Value
                    .Fields("description").Value = rrcd0.Fields("description").Value
                    .Fields("Ref_nr").Value = rrcd0.Fields("Ref_nr").Value
                    .Fields("idcontoD").Value = 0
                    .Fields("idcontattoD").Value = 0
                    .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                    .Fields("Numerofatturaacquisto").Value = rrcd0.Fields("Numerofatturaacquisto").Value
                    .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                    .Fields("importoD").Value = 0
                    .Fields("EuroD").Value = 0
                    .Fields("DareRendiconto").Value = 0
                    .Fields("BadgeA").Value = rrcd0.Fields("Badge").Value
                End If
                ' These fields are set in both branches. With an existing row, the first free
                ' debit row gets this credit. Once importoA is non-zero, a later credit line of
                ' the same transaction moves on to the next free row.
                .Fields("importoA").Value = rrcd0.Fields("importoA").Value
                .Fields("EuroA").Value = rrcd0.Fields("EuroA").Value
                .Fields("AvereRendiconto").Value = rrcd0.Fields("AvereRendiconto").Value
                .Fields("idcontoA").Value = rrcd0.Fields("idconto").Value
                .Fields("idcontattoA").Value = rrcd0.Fields("idcontatto").Value
                .Fields("BadgeA").Value = rrcd0.Fields("Badge").Value
                ' Closing rrcd1 after Update lets the next iteration reopen it with a new query.
                .Update()
                .Close()
            End With
            If IsLd("Gestione_BudgetReportAndSAL") Then
                avanza1 = avanza1 + avanza
                ' Guards against rounding pushing the running total past Maximum, which would make
                ' the Value assignment fail. In that case it steps back by two increments.
                If avanza1 > Gestione_BudgetReportAndSAL.ProgressBar3.Maximum Then avanza1 = avanza1 - (avanza * 2)
                Gestione_BudgetReportAndSAL.ProgressBar3.Value = CInt(avanza1)
            End If

            rrcd0.MoveNext()
        Loop
        If IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar3.Visible = False
        End If
        rrcd0.Close()
exit_err:
        ' Resets the handler to errore, because arriving here through errore1 leaves that handler
        ' active.
        On Error GoTo errore
        ' The rates are zeroed first, so rows that no later step touches end at 0.
        sql = "Update Journal" & NomePc & " Set TassoCambio =0"
        cn.Execute(sql)
        ' Derives the rate from amount over reporting value. For example, importoD 1200 against
        ' DareRendiconto 1000 gives 1.2. Rows with a zero denominator keep 0.
        sql = "Update Journal" & NomePc & " Set TassoCambio = (importoD+importoA) / (DareRendiconto+AvereRendiconto) where not (DareRendiconto+AvereRendiconto) =0"
        cn.Execute(sql)
        ' Where the ledger has a non-null TassoCambio for the same transaction and sede, its
        ' maximum overwrites the derived ratio.
        sql = "Update Journal" & NomePc & " Set TassoCambio = "
        sql = sql & vbCrLf & " (SELECT Max(TassoCambio) From " & NomeContabilità
        sql = sql & vbCrLf & " where numerotransazione = Journal" & NomePc & ".numerotransazione"
        sql = sql & vbCrLf & " AND IdSede = Journal" & NomePc & ".IdSede )"

        sql = sql & vbCrLf & "WHERE NOT  (SELECT Max(TassoCambio) From " & NomeContabilità
        sql = sql & vbCrLf & " where numerotransazione = Journal" & NomePc & ".numerotransazione"
        sql = sql & vbCrLf & " AND IdSede = Journal" & NomePc & ".IdSede ) IS NULL"
        cn.Execute(sql)

        ' Fills debit accounts still at 0 or NULL, including those on credit-only rows. It takes
        ' the lowest idconto of a partitadoppia line of the transaction whose account has idMastro
        ' 4 and a non-zero net deposit.
        sql = "Update Journal" & NomePc & " Set IdContoD = (Select Min(p.idconto) from partitadoppia P "
        sql = sql & vbCrLf & " INNER JOIN COnti C on C.idconto=p.idconto "

        sql = sql & vbCrLf & " where P.numerotransazione = Journal" & NomePc & ".numerotransazione"
        sql = sql & vbCrLf & " AND P.IdSede = Journal" & NomePc & ".IdSede"
        sql = sql & vbCrLf & " and C.idMastro = 4 "
        sql = sql & vbCrLf & " AND P.ImportoDepositi-P.importoprelievi <>0"

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & "  (P.idprogetto=" & C_Progetto & " )  "
        End If

        ' When no line qualifies, the subquery yields NULL, so IdContoD becomes NULL instead of 0.
        sql = sql & vbCrLf & " ) Where IdContoD = 0 or IdContoD IS NULL"
        cn.Execute(sql)

        ' Badges are compared as text against '0'. The WHERE limits the update to transactions
        ' with at least one such badge, and that replaces any BadgeD copied earlier with the
        ' highest badge.
        sql = "Update Journal" & NomePc & " Set BadgeD = (Select MAX(Badge) from partitadoppia P "
        sql = sql & vbCrLf & " where P.numerotransazione = Journal" & NomePc & ".numerotransazione"
        sql = sql & vbCrLf & " AND P.IdSede = Journal" & NomePc & ".IdSede "
        sql = sql & vbCrLf & " AND Badge > '0')"

        sql = sql & vbCrLf & " Where NOT (Select Min(Badge) from partitadoppia P "
        sql = sql & vbCrLf & " where P.numerotransazione = Journal" & NomePc & ".numerotransazione"
        sql = sql & vbCrLf & " AND P.IdSede = Journal" & NomePc & ".IdSede AND Badge > '0' ) IS NULL"
        
        cn.Execute(sql)

' Keeps the normal path from falling into the error handlers below.
Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
errore1:
        MsgBox(Err.Description)
        ' Continues at exit_err, so the rate and account updates still run after a failed open.
        Resume exit_err
    End Sub

End Module
