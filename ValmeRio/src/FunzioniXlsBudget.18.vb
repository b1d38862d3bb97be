' Copies the ledger rows of one project, and optionally of linked projects, that fall in a date
' range into the per-machine table Journal plus NomePc, then fills each column pair ColN Debit and
' ColN Credit with amounts for the account and currency assigned to that column. The account ids
' and currency ids per column are read from the current record of the Journal CP and Journal Curr
' tables. The SQL text, the connection cn, the recordsets rrcd1 and rrcd2 and the switches
' S_Unione and DataRep are module state shared with other routines. The insert must run before the
' column updates, because the updates read and write the rows it creates. A progress bar on
' Gestione_BudgetReportAndSAL advances once per column while that form is loaded.
Partial Module FunzioniXlsBudget

    ''' <summary>
    ''' NC is the number of ColN columns to fill, so the CP and Curr tables must expose Col1 through
    ''' ColNC.
    ''' </summary>
    Private Sub ExpJournal2(ByVal DataInizio As Date, ByVal DataFine As Date, ByVal C_Progetto As Double, ByVal NC As Integer)
        'Esporta i conti impegni in Journal 
        Dim Incremento As Double
        Dim Avanzamento As Double
        ' With Resume Next at the handler, a failing statement shows its message and execution
        ' continues with the statement after it, so later steps still run after an earlier one
        ' fails.
        On Error GoTo EXPIMP0
        '-----------------------------------
        sql = "INSERT INTO "
        sql = sql & vbCrLf & "  Journal" & NomePc & " ("

        sql = sql & vbCrLf & "  idconto "
        sql = sql & vbCrLf & ",  idcontatto "
        sql = sql & vbCrLf & ",  IdValuta"
        sql = sql & vbCrLf & ",  DataReport "
        sql = sql & vbCrLf & ",  dataTransazione "
        sql = sql & vbCrLf & ",  datafattura"
        sql = sql & vbCrLf & ",  Numerofatturaacquisto"
        sql = sql & vbCrLf & ",  importodepositi"
        sql = sql & vbCrLf & ",  importoPrelievi"
        sql = sql & vbCrLf & ",  DareRendiconto"
        sql = sql & vbCrLf & ",  TassoCambio"
        sql = sql & vbCrLf & ",  description"
        sql = sql & vbCrLf & ",  contoreport"
        sql = sql & vbCrLf & ",  nomeconto"
        sql = sql & vbCrLf & ",  nomesocietà"
        sql = sql & vbCrLf & ",  numerotransazione"
        sql = sql & vbCrLf & ",  idsede"
        sql = sql & vbCrLf & ",  idprogetto"
        sql = sql & vbCrLf & ",  Ref_nr"
        sql = sql & vbCrLf & ")"
        '-----------------------------------
        sql = sql & vbCrLf & "select   "
        sql = sql & vbCrLf & "  P.idconto "
        sql = sql & vbCrLf & ",  P.idcontatto "
        sql = sql & vbCrLf & ",  p.IdValuta"
        sql = sql & vbCrLf & ",  DataReport "
        sql = sql & vbCrLf & ",  dataTransazione "
        sql = sql & vbCrLf & ",  datafattura"
        sql = sql & vbCrLf & ",  Numerofatturaacquisto"
        sql = sql & vbCrLf & ",  importodepositi"
        sql = sql & vbCrLf & ",  importoPrelievi"
        ' The stored DareRendiconto is the net of the two columns, for example 100 minus 30 gives
        ' 70.
        sql = sql & vbCrLf & ",  (DareRendiconto-AvereRendiconto) as DareRendiconto"
        sql = sql & vbCrLf & ",  TassoCambio"
        sql = sql & vbCrLf & ",  description"
        sql = sql & vbCrLf & ",  contoreport"
        ' This expression fills the nomeconto column by position: the contact's company name when
        ' a contact is set, otherwise the account name.
        sql = sql & vbCrLf & ",  case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end "
        sql = sql & vbCrLf & ",   nomesocietà"

        sql = sql & vbCrLf & ",  numerotransazione"
        sql = sql & vbCrLf & ",  p.idsede"
        sql = sql & vbCrLf & ",  c.idprogetto"
        sql = sql & vbCrLf & ",  p.Ref_nr"
        sql = sql & vbCrLf & "  from "
        sql = sql & NomeContabilità & " P "
        ' The inner join drops ledger rows whose account is not in conti, while the left join
        ' keeps rows that have no contact.
        sql = sql & vbCrLf & "   inner join conti C on p.idconto=c.idconto"
        sql = sql & vbCrLf & "   left join contatti Cc on p.idcontatto=cc.idcontatto"
        sql = sql & vbCrLf & "  where "
        ' When S_Unione is set, Stringa_Unione is appended inside the same parentheses as the
        ' project test, so it extends that condition.
        sql = sql & vbCrLf & "  (p.idprogettorendiconto=" & C_Progetto
        If S_Unione Then
            sql = sql & vbCrLf & Stringa_Unione
        End If
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  and ("
        ' DataRep chooses which date is filtered here and used for sorting below.
        If DataRep Then sql = sql & vbCrLf & " P.DataReport " Else sql = sql & vbCrLf & " P.datatransazione "
        sql = sql & vbCrLf & "   between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & ")  and ("
        ' A row is kept if it has a positive DareRendiconto or if its account belongs to the
        ' project.
        sql = sql & vbCrLf & "  (p.DareRendiconto >0)"
        sql = sql & vbCrLf & "  or " & " (C.idprogetto=" & C_Progetto
        If S_Unione Then
            Dim ST As String
            ' The linked-project clause is written against the ledger table name, so it is
            ' rewritten onto alias C to test the account's project instead.
            ST = Replace(Stringa_UnioneP, NomeContabilità, "C")
            sql = sql & vbCrLf & ST
        End If
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  order BY "
        If DataRep Then sql = sql & vbCrLf & " P.DataReport, " Else sql = sql & vbCrLf & " P.datatransazione, "
        sql = sql & vbCrLf & "  P.numerotransazione,"
        sql = sql & vbCrLf & "  p.idsede"

        cn.Execute(sql)
        '-----------------------------------
        If IsLd("Gestione_BudgetReportAndSAL") And Not IsNt(NC) Then
            With Gestione_BudgetReportAndSAL.ProgressBar3
                .Visible = True
                Incremento = .Maximum / NC
            End With
            Avanzamento = 0
        End If
        '-----------------------------------
        Dim idconto As Double
        Dim Idvaluta As Double
        '-----------------------------------
        Dim RC As ADODB.Recordset = rrcd1
        ' Only the current record of each table is read, and its Col fields name the account and
        ' the currency for each column.
        sql = "  SELECT * FROM Journal" & NomePc & "CP"
        RC.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '-----------------------------------
        sql = "  SELECT * FROM   Journal" & NomePc & "Curr "
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '-----------------------------------
        For i = 1 To NC
            ' Resetting to 0 first matters because, if the read fails, Resume Next leaves 0 rather
            ' than the previous column's account.
            idconto = 0
            idconto = RC.Fields("Col" & i).Value
            Idvaluta = rrcd2.Fields("Col" & i).Value
            '------------------
            If Not IsNt(idconto) Then
                '------------------
                sql = "UPDATE  "
                sql = sql & vbCrLf & "  Journal" & NomePc & " SET"
                ' Each Journal row gets the sum of deposits for its transaction and sede, limited
                ' to this account and currency and to ID equal to the smallest Journal ID of that
                ' transaction and sede. For example, with Journal IDs 10 and 11 in one
                ' transaction, only ID 10 qualifies.
                sql = sql & vbCrLf & " Col" & i & "Debit = (Select Sum(Importodepositi) As IMP from " & NomeContabilità

                sql = sql & vbCrLf & " WHERE"
                sql = sql & vbCrLf & " Numerotransazione = Journal" & NomePc & ".numerotransazione"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " IdSede = Journal" & NomePc & ".IdSede"
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " IdConto = " & idconto
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " IdValuta = " & Idvaluta
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " ID ="
                sql = sql & vbCrLf & " (SELECT Min(id) As MInimo from  Journal" & NomePc & " as BB"
                sql = sql & vbCrLf & " WHERE"
                sql = sql & vbCrLf & " BB.Numerotransazione = Journal" & NomePc & ".numerotransazione"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " BB.IdSede = Journal" & NomePc & ".IdSede"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " )"
                cn.Execute(sql)
                '------------------
                sql = "UPDATE  "
                sql = sql & vbCrLf & "  Journal" & NomePc & " SET"
                ' Where no ledger row matched, the sum is null, so it is set to 0 and every row
                ' holds a number.
                sql = sql & vbCrLf & " Col" & i & "Debit = 0 where Col" & i & "Debit is null"
                cn.Execute(sql)
                '------------------
                sql = "UPDATE  "
                sql = sql & vbCrLf & "  Journal" & NomePc & " SET"
                ' This mirrors the debit step, using withdrawals for the Credit column.
                sql = sql & vbCrLf & " Col" & i & "Credit = (Select Sum(ImportoPrelievi) As IMP from " & NomeContabilità

                sql = sql & vbCrLf & " WHERE"
                sql = sql & vbCrLf & " Numerotransazione = Journal" & NomePc & ".numerotransazione"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " IdSede = Journal" & NomePc & ".IdSede"
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " IdConto = " & idconto
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " IdValuta = " & Idvaluta
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " ID ="
                sql = sql & vbCrLf & " (SELECT Min(id) As MInimo from  Journal" & NomePc & " as BB"
                sql = sql & vbCrLf & " WHERE"
                sql = sql & vbCrLf & " BB.Numerotransazione = Journal" & NomePc & ".numerotransazione"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " BB.IdSede = Journal" & NomePc & ".IdSede"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " )"
                cn.Execute(sql)
                '------------------
                sql = "UPDATE  "
                sql = sql & vbCrLf & "  Journal" & NomePc & " SET"
                sql = sql & vbCrLf & " Col" & i & "Credit = 0 where Col" & i & "Credit is null"
                cn.Execute(sql)
            End If
            '-------------------------------------------------
            Avanzamento = Avanzamento + Incremento
            If IsLd("Gestione_BudgetReportAndSAL") Then
                With Gestione_BudgetReportAndSAL.ProgressBar3
                    ' If rounding pushes the value past the maximum, it wraps back to one step
                    ' instead of raising an out-of-range value.
                    If Avanzamento > .Maximum Then Avanzamento = Incremento
                    .Value = CInt(Avanzamento)
                End With
            End If

        Next
        '----------------------------------------------
        rrcd2.Close()
        RC.Close()
        RC = Nothing
        '----------------------------------
        If IsLd("Gestione_BudgetReportAndSAL") Then Gestione_BudgetReportAndSAL.ProgressBar3.Visible = False
        Exit Sub
' The handler only reports the error and resumes, so the routine never stops partway.
EXPIMP0:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
