' Deletes one journal transaction, identified by number and branch, together with the records that
' depend on it. A chain of guards runs first: input presence, the delete permission, branch rules,
' ticked rows, ControllaDate, VAT section, correction flag and date limits. Each guard returns
' before any write, and every guard but the first three shows a message. For the partitadoppia
' ledger the entry's rows are removed, then payroll, withholding, purchase, transfer, co-funder
' and payment tables are cleaned, either by transaction number and branch or by sweeping rows
' whose parent row no longer exists. Link rows in partitadoppiaCollegate pull further transactions
' into the same cascade and are deleted as they are processed. Other ledgers lose only their own
' rows, and both paths end by reconciling withholding payment headers and calling
' AggiornaScadCanc, with all writes going through EseguiSqlComm on connection cn.
Partial Module Controlla_primanota
    ''' <summary>
    ''' Deletes journal entry NumeroPn of branch SedePn with every record that hangs off it. Each
    ''' check below exits before anything is written, so a refused deletion leaves the database
    ''' untouched. Neither ByRef argument is assigned here.
    ''' </summary>
    Public Sub CancellaPn(ByRef NumeroPn As Double, ByRef SedePn As Double)
        ' The first three guards exit silently, with no message, when IsNt returns True for the
        ' entry number, the branch or the module-level ledger name NomeContabilità. They run
        ' before the permission check, so an empty input never reaches the user as a permission
        ' warning.
        If IsNt(NumeroPn) Then Exit Sub
        If IsNt(SedePn) Then Exit Sub
        ' NomeContabilità is read here and again later to pick between the partitadoppia cascade
        ' and the plain delete on another table, so it must be set before this sub is called.
        If IsNt(NomeContabilità) Then Exit Sub

        ' The permission check comes before any database access, so an unauthorised user gets the
        ' message even for an entry that does not exist.
        If AB_Cancella = False Then
            ' AB_Cancella is not declared in this sub. Only a value of False stops here, so the
            ' permission must be loaded before the sub is called.
            MsgBox(S_NonAutorizzato, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' Primanota is opened and closed several times: once for the ticked-row check, once for
        ' the first-row read, and later, under the second name myrec, for both link-row queries.
        ' Each Open needs the Close before it to have run.
        Dim Primanota As New ADODB.Recordset

        ' From here on a runtime error does not leave the sub. Execution resumes at the next
        ' statement, so every later step runs even if an earlier query raised.
        On Error Resume Next

        ' Entries of branch 1 can be deleted only while working as branch 1.
        If SedePn = 1 And SedePn <> Id_SedeGlobale Then
            ' The branch checks compare the entry's branch with the shared working branch
            ' Id_SedeGlobale. Example: SedePn 1 while working as branch 3 stops here; SedePn 1
            ' while working as branch 1 goes on to the next check.
            MsgBox(S_WarnDatiProtetti, vbOKOnly)
            Exit Sub
        End If

        ' A branch that is not a coordination branch may not delete a coordination branch's entry.
        ' Branch 1 is the exception.
        If Not F_Coordinamento(Id_SedeGlobale) And F_Coordinamento(SedePn) And Id_SedeGlobale <> 1 Then
            ' Example: working as ordinary branch 4 on an entry of coordination branch 2, all
            ' three terms are True and the deletion is refused. Working as branch 1, the last term
            ' is False, so branch 1 never stops here.
            MsgBox(S_WarnDatiProtetti, vbOKOnly)
            Exit Sub
        End If

        ' An entry of a coordination branch may be deleted only by that same branch or by branch
        ' 1. Entries of ordinary branches pass all three branch checks.
        If F_Coordinamento(SedePn) And SedePn <> Id_SedeGlobale And Id_SedeGlobale <> 1 Then
            ' Example: working as coordination branch 5 on an entry of coordination branch 2, the
            ' previous check passes because branch 5 is a coordination branch, but this one
            ' refuses. Working as branch 2 or as branch 1 passes both.
            MsgBox(S_WarnDatiProtetti, vbOKOnly)
            Exit Sub
        End If

        ' One ticked row (spunta -1 or 1) anywhere in the transaction blocks deleting the whole
        ' transaction. This check runs only for the partitadoppia ledger.
        If LCase(NomeContabilità) = "partitadoppia" Then
            ' Only whether a matching row exists matters. The four selected columns are not read
            ' from this recordset.
            sql = "select spunta,datatransazione,DataReport,idprogettorendiconto from partitadoppia"
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsede = " & SedePn
            sql = sql & vbCrLf & " and ( spunta = -1 or spunta=1) "
            Primanota.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A single ticked row is enough to refuse, whether its spunta is -1 or 1 and whatever
            ' its dates or project.
            If Not Primanota.EOF Then
                MsgBox(S_WarnRcdSpuntatoNoDel, vbOKOnly)
                Primanota.Close()
                ' The recordset is closed before leaving so that the object is not left open with
                ' its pessimistic lock.
                Exit Sub
            End If
        End If
        Primanota.Close()

        ' This read always goes to partitadoppia, whatever NomeContabilità holds. The first row
        ' returned supplies the transaction date, report date and project for every check below.
        TblInput = "select * from partitadoppia where NumeroTransazione = " & NumeroPn
        TblInput = TblInput & " and idsede = " & SedePn
        ' If no row matches, the three field reads below raise, On Error Resume Next skips them
        ' and the variables keep their defaults: Date's minimum value for both dates and 0 for the
        ' project. The later date comparisons then use those defaults.
        Primanota.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim TrovaDataTransazione As Date = Primanota.Fields("dataTransazione").Value
        Dim TrovaDataReport As Date = Primanota.Fields("DataReport").Value
        ' The project read from this first row is also passed to LaDataDefProgetto further down,
        ' so the first row sets both ControllaDate's project and the project-level date limit.
        Dim TrovaProgetto As Double = Primanota.Fields("idprogettorendiconto").Value
        ' With no matching row, the ControllaDate, VAT and correction checks are skipped
        ' altogether, and only the date comparisons after this block remain.
        If Not Primanota.EOF Then
            ' ControllaDate gets the transaction date, report date, project and branch. A False
            ' result refuses the deletion with S_WrongDate.
            If Funzioni_datadefinitiva.ControllaDate(TrovaDataTransazione, TrovaDataReport, TrovaProgetto, SedePn) = False Then
                ' MsgBoxStyle.Critical is used for this refusal and the VAT one, while the branch
                ' and date refusals use the plain OK-only box.
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Primanota.Close()
                Exit Sub
            End If

            ' A transaction carrying a VAT section cannot be deleted from here. Only the first
            ' row's SezIva is looked at.
            Dim TrovaSezIva As Double = Primanota.Fields("SezIva").Value
            If Not IsNt(TrovaSezIva) Then
                MsgBox(S_NotDelVat, MsgBoxStyle.Critical)
                Primanota.Close()
                Exit Sub
            End If

            ' A row with a Correzione value gets the system-record warning and is left in place.
            Dim TrovaSezCorrezioni As Double = Primanota.Fields("Correzione").Value
            ' As with SezIva, Correzione is taken from the first row only, so a correction value
            ' sitting on a later row of the same transaction is not seen by this check.
            If Not IsNt(TrovaSezCorrezioni) Then
                MsgBox(S_WArnSyStemRecordDontTouch, vbOKOnly)
                Primanota.Close()
                Exit Sub
            End If
        End If
        ' After this Close no recordset is open. The three values read above are all that the
        ' remaining checks have to work with.
        Primanota.Close()


        ' LaDataDef and F_DataEsercizio take no arguments, so these two limits are the same for
        ' every entry. Only DataDef depends on the entry, through the project read from its first
        ' row.
        Dim LaData As Date = LaDataDef()
        Dim DataEsercizio As Date = F_DataEsercizio()
        Dim DataDef As Date = LaDataDefProgetto(TrovaProgetto)

        ' The transaction date must fall strictly after LaDataDef and not before F_DataEsercizio.
        ' Example: with LaDataDef 31/12/2023, an entry dated 31/12/2023 is refused and one dated
        ' 01/01/2024 passes, provided the financial year starts on or before that day.
        If TrovaDataTransazione < LaData Then
            ' Dates carry a time part. Example: a transaction date of 31/12/2023 10:00 against a
            ' LaData of 31/12/2023 00:00 is neither smaller nor equal, so it passes both of the
            ' first two tests.
            MsgBox(S_WrongDate & vbCrLf & S_WarnNoDelAllowd, vbOKOnly)
            Exit Sub
        ElseIf TrovaDataTransazione = LaData Then
            ' The < test and this = test show the same message, so together they act as a single
            ' <= test against LaData.
            MsgBox(S_WrongDate & vbCrLf & S_WarnNoDelAllowd, vbOKOnly)
            Exit Sub
        ElseIf TrovaDataTransazione < DataEsercizio Then
            ' Example: with F_DataEsercizio 01/01/2024 and LaData 30/11/2023, a transaction dated
            ' 15/12/2023 passes the first two tests and is refused here.
            MsgBox(S_WrongDate & vbCrLf & S_WarnNoDelAllowd, vbOKOnly)
            Exit Sub
        End If

        ' The report date must fall strictly after the definitive date of the entry's project.
        ' Example: with DataDef 30/06/2024, a report date of 30/06/2024 is refused and 01/07/2024
        ' passes.
        If TrovaDataReport < DataDef Then
            ' This pair likewise acts as a <= test, here on the report date. An entry can pass all
            ' the transaction-date tests and still be refused for its report date.
            MsgBox(S_WrongDate & vbCrLf & S_WarnNoDelAllowd, vbOKOnly)
            Exit Sub
        ElseIf TrovaDataReport = DataDef Then
            MsgBox(S_WrongDate & vbCrLf & S_WarnNoDelAllowd, vbOKOnly)
            Exit Sub
        End If


        ' CercaTrans is reused for every TransfersHQ lookup below, so it must be closed after each
        ' use before it can be opened again.
        Dim CercaTrans As New ADODB.Recordset
        ' TrovaNumtransazioneDC is shared by every transfer lookup. It is assigned only when a
        ' transfer row is found, and it is tested right after that assignment, so an earlier
        ' lookup's value never decides a later one.
        Dim TrovaNumtransazioneDC As Double
        TrovaNumtransazioneDC = 0


        ' cerco e cancello partita doppia collegate

        If LCase(NomeContabilità) Like "partitadoppia" Then

            ' The entry's own rows go first. The orphan sweeps further down (supplier payments,
            ' customer receipts, withholding payments) find their targets by the absence of
            ' partitadoppia rows, so they must run after this delete.
            sql = "delete from " & NomeContabilità

            ' This branch is entered because the lowercased ledger name matched partitadoppia with
            ' Like. The pattern has no wildcard characters, so the name matches in any letter case
            ' and this delete targets the partitadoppia table.
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsede = " & SedePn

            EseguiSqlComm(sql)

            ' Payroll tables name the branch column differently: BustePaga2024 uses idsede,
            ' BusteTesta uses idsedelocale.
            sql = "delete from BustePaga2024  WHERE NumeroTransazione = " & NumeroPn
            sql = sql & vbCrLf & " And idsede = " & SedePn

            ' BustePaga2024 rows are removed for this entry only. No sweep of orphaned rows
            ' follows for that table.
            EseguiSqlComm(sql)


            sql = "delete from BusteTesta  WHERE Bustetesta.NumeroTransazione = " & NumeroPn
            sql = sql & vbCrLf & " And idsedelocale = " & SedePn

            EseguiSqlComm(sql)

            ' These sweeps remove payslip details, tax lines and payments whose header is gone.
            ' They act on the whole table, not just this transaction, and must follow the header
            ' delete to catch its children.
            sql = "delete from bustedettaglio where not exists"
            sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

            EseguiSqlComm(sql)
            ' Payslip tax lines follow the same rule as the details: they go when no BusteTesta
            ' row with their idbusta remains.
            sql = "delete from bustepagairpef where not exists"
            sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

            EseguiSqlComm(sql)

            ' Payslip payments are swept last, matching on idBusta in the same way as the two
            ' sweeps before.
            sql = "delete from BusteTestaPagamento"
            sql = sql & vbCrLf & " where not exists (select idBusta from "
            sql = sql & vbCrLf & "  BusteTesta"
            sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
            sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
            sql = sql & vbCrLf & " )"
            EseguiSqlComm(sql)


            ' Clearing DataNotaDebito must come before the link is reset to 0 below. This WHERE
            ' still finds the notes through their link to NumeroPn, and after the reset it could
            ' not.
            sql = "Update NoteDiDebito set DataNotaDebito = null WHERE NoteDiDebito.IdNumeroTransazioneRegistrato = " & NumeroPn
            sql = sql & vbCrLf & " And IdSedeRegistrato = "
            sql = sql & SedePn
            EseguiSqlComm(sql)

            ' Debit notes registered by this entry are unlinked, not deleted, so they can be
            ' registered again.
            sql = "Update NoteDiDebito set IdNumeroTransazioneRegistrato = 0 WHERE NoteDiDebito.IdNumeroTransazioneRegistrato = " & NumeroPn
            sql = sql & vbCrLf & " And IdSedeRegistrato = "
            sql = sql & SedePn

            EseguiSqlComm(sql)

            ' Runs after the unlink above. It clears the branch on every debit note whose
            ' transaction link is 0, in all branches.
            sql = "Update NoteDiDebito set IdSedeRegistrato = 0 WHERE NoteDiDebito.IdNumeroTransazioneRegistrato = 0"
            ' Example: a note registered to transaction 340 of branch 2 first gets link 0 from the
            ' update above, then branch 0 here. A note in any branch whose link was already 0 also
            ' ends with branch 0.
            EseguiSqlComm(sql)


            'vedo se ha trasfertHq
            sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & NumeroPn
            sql = sql & vbCrLf & " And idsede1 = "
            sql = sql & SedePn
            With CercaTrans
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' Only the first matching transfer row is read. If several TransfersHQ rows carry
                ' this transaction and branch, the counter-entries of the later ones are not
                ' looked up.
                If Not .EOF Then
                    TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                    If Not IsNt(TrovaNumtransazioneDC) Then
                        ' The counter-entry is deleted in branch SedePn, the same branch that was
                        ' used to find the transfer row through idsede1.
                        sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                        sql = sql & vbCrLf & " And idsede = "
                        sql = sql & SedePn
                        EseguiSqlComm(sql)
                    End If
                End If
                ' The Close is needed before the same CercaTrans object is opened again in the
                ' link-row cascades further down.
                .Close()
            End With
            ' The transfer row is removed only after its counter-entry, because the counter-entry
            ' number is read from it.
            sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & NumeroPn
            sql = sql & vbCrLf & " And idsede1 = "
            sql = sql & SedePn
            EseguiSqlComm(sql)


            ' Project archive rows use idsede1 for the branch, as TransfersHQ does.
            sql = "delete from progettiarchivio  WHERE progettiarchivio.NumeroTransazione = " & NumeroPn
            sql = sql & vbCrLf & " And idsede1 = "
            sql = sql & SedePn
            EseguiSqlComm(sql)


            ' A payment whose idtransazione no longer matches any partitadoppia row is deleted.
            ' Because of the idtransazione>0 test inside the subquery, rows with idtransazione 0
            ' or below are deleted too.
            sql = "delete from   fornitoripagamenti  "
            ' Example: a payment with idtransazione 57 is deleted when no partitadoppia row
            ' carries 57. It stays if any partitadoppia row carries 57, in any branch, because the
            ' subquery does not compare branches.
            sql = sql & vbCrLf & " where not exists( select * from partitadoppia where partitadoppia.idtransazione = fornitoripagamenti.idtransazione and fornitoripagamenti.idtransazione>0)"
            EseguiSqlComm(sql)


            ' Same rule as for supplier payments, applied to customer receipts.
            sql = "delete from   clientiincassi  "
            sql = sql & vbCrLf & " where not exists( select * from partitadoppia where partitadoppia.idtransazione = clientiincassi.idtransazione and clientiincassi.idtransazione > 0)"
            EseguiSqlComm(sql)


            ' Co-funder and depreciation rows are matched on idsede, as partitadoppia is, and no
            ' orphan sweep follows for either table.
            TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & NumeroPn
            TblInput = TblInput & " and idsede = " & SedePn
            EseguiSqlComm(TblInput)

            TblInput = "delete from cespitiammortamenti where NumeroTransazione = " & NumeroPn
            TblInput = TblInput & " and idsede = " & SedePn
            EseguiSqlComm(TblInput)


            ' Withholding headers of this entry are deleted. Their details, tax lines and payments
            ' are swept next by the missing header id.
            sql = "delete from percipientitesta "
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsedelocale = " & SedePn
            EseguiSqlComm(sql)

            ' This sweep covers the whole table, so any withholding detail in any branch whose
            ' header is gone is removed, not only those of this entry.
            sql = "delete from percipientidettaglio where not exists"
            sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

            EseguiSqlComm(sql)

            ' Tax lines are removed both by transaction number and, below, by missing header. This
            ' catches lines whose header belongs to another transaction.
            sql = "delete from percipientiirpef "
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsede = " & SedePn

            EseguiSqlComm(sql)
            ' This sweep catches tax lines left by headers deleted in any branch, including ones
            ' whose own transaction number differs from NumeroPn.
            sql = "delete from percipientiirpef where not exists"
            sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

            EseguiSqlComm(sql)


            ' The two payment sweeps use different keys: this one drops payments whose withholding
            ' header is gone, and the next drops payments whose transaction and branch pair no
            ' longer appears in partitadoppia.
            sql = "delete from PercipientiTestaPagamento where not exists"
            sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = PercipientiTestaPagamento.idpercipienti)"
            EseguiSqlComm(sql)

            ' A withholding payment survives only while some partitadoppia row with its
            ' transaction number and branch still exists.
            sql = " DELETE FROM PercipientiTestaPagamento"
            sql = sql & vbCrLf & " WHERE not exists (Select numerotransazione from partitadoppia "
            sql = sql & vbCrLf & " where partitadoppia.numerotransazione = percipientitestapagamento.numerotransazione"
            sql = sql & vbCrLf & " and partitadoppia.idsede = percipientitestapagamento.idsede"
            sql = sql & vbCrLf & " )"
            EseguiSqlComm(sql)


            ' This header delete uses the same number and branch as the BusteTesta delete further
            ' up, so by now it finds nothing for this entry. The three sweeps after it find only
            ' rows that were already without a header.
            sql = "delete from bustetesta "
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsedelocale = " & SedePn
            EseguiSqlComm(sql)

            sql = "delete from bustedettaglio where not exists"
            sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

            EseguiSqlComm(sql)

            sql = "delete from bustepagairpef where not exists"
            sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

            EseguiSqlComm(sql)

            sql = "delete from BusteTestaPagamento"
            sql = sql & vbCrLf & " where not exists (select idBusta from "
            sql = sql & vbCrLf & "  BusteTesta"
            sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
            sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
            sql = sql & vbCrLf & " )"
            EseguiSqlComm(sql)

            ' Purchase records are keyed by idsedelocale, their payments by idsede.
            sql = "delete from acquisti "
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsedelocale = " & SedePn
            ' Purchase rows of this entry are deleted directly, with no sweep of dependent rows by
            ' purchase id.
            EseguiSqlComm(sql)

            sql = "delete from acquistipagamenti "
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsede = " & SedePn
            EseguiSqlComm(sql)

            ' This delete uses the same condition as the TransfersHQ delete made after the
            ' counter-entry lookup, so for this entry it has nothing left to remove.
            sql = "delete from Transfershq"
            sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " and idsede1 = " & SedePn
            EseguiSqlComm(sql)

            ' The update zeroes amount, transaction and branch on every supplier payment that has
            ' no matching partitadoppia row or has an idtransazione of 0 or below. Example: a row
            ' with idtransazione 0 matches the condition and ends with importopagato 0,
            ' idtransazione 0 and idsede 0.
            sql = "update  fornitoripagamenti set importopagato = 0, idtransazione = 0, idsede = 0 "
            sql = sql & vbCrLf & " where not exists( select * from partitadoppia where partitadoppia.idtransazione = fornitoripagamenti.idtransazione and fornitoripagamenti.idtransazione>0)"
            EseguiSqlComm(sql)

            ' The same reset is applied to customer receipts, with the same condition as their
            ' earlier delete.
            sql = "update  clientiincassi set importopagato = 0, idtransazione = 0, idsede = 0 "
            sql = sql & vbCrLf & " where not exists( select * from partitadoppia where partitadoppia.idtransazione = clientiincassi.idtransazione and clientiincassi.idtransazione > 0)"
            EseguiSqlComm(sql)


            ' myrec is the same object as Primanota. Primanota was closed above, so it can be
            ' opened again here for the linked-entry query.
            Dim myrec As ADODB.Recordset = Primanota

            ' This finds every link row in which the entry appears in any of the four slots,
            ' except split ('riparti') forms, which are handled separately below. Every
            ' transaction named in those slots is deleted with its dependants in this branch.
            sql = "select * from partitadoppiaCollegate "
            ' The parentheses make the idsede test apply to all four slot comparisons. Without
            ' them the branch would be tested only together with numerotransazione3. NOT applies
            ' only to the LIKE on form.
            sql = sql & vbCrLf & " where not form like '%riparti%' and ("
            sql = sql & vbCrLf & " numerotransazione = " & NumeroPn
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & NumeroPn
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & NumeroPn
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione3 = " & NumeroPn
            sql = sql & vbCrLf & " ) and idsede = " & SedePn
            ' The keyset cursor with pessimistic locking makes the recordset updatable, which the
            ' myrec.Delete at the end of each pass needs.
            myrec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' TransazColl holds one slot value at a time and is reassigned before each of the four
            ' slot cascades of a link row.
            Dim TransazColl As Double
            ' Each pass handles one link row: a cascade for each filled slot, then the delete of
            ' the link row itself.
            Do While Not myrec.EOF


                ' The slot may hold NumeroPn itself. Its rows are already gone, so the deletes
                ' below then affect no rows.
                TransazColl = myrec.Fields("numerotransazione").Value
                ' When IsNt returns True for the slot value, the whole cascade for that slot is
                ' skipped.
                If Not IsNt(TransazColl) Then
                    ' Each slot gets the same cascade: the entry, the transfer counter-entry, the
                    ' transfer, co-funders, extra and currency rows, withholding and payroll
                    ' records.
                    sql = "delete from partitadoppia"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)


                    'vedo se ha trasfertHq
                    sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    ' A slot removes the transaction it names plus, through the first TransfersHQ
                    ' row found, one counter-entry. At most two partitadoppia transactions are
                    ' removed per slot.
                    With CercaTrans
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then
                            TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                            If Not IsNt(TrovaNumtransazioneDC) Then
                                sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                                sql = sql & vbCrLf & " And idsede = "
                                sql = sql & SedePn
                                EseguiSqlComm(sql)
                            End If
                        End If
                        .Close()
                    End With
                    sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    EseguiSqlComm(sql)

                    TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    'accrediti dell'istituto cassiere in partitadoppiaextra
                    TblInput = "delete from partitadoppiaextra where NumeroTransazione = " & TransazColl
                    ' partitadoppiaextra and partitadoppiaValuta rows are removed only in these
                    ' slot cascades. The entry's own delete further up does not touch those two
                    ' tables.
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)


                    'valuta
                    TblInput = "delete from partitadoppiaValuta where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    ' Linked transactions do not get the acquisti, acquistipagamenti,
                    ' progettiarchivio, cespitiammortamenti, BustePaga2024, debit-note or
                    ' payment-reset steps that the entry itself gets.
                    sql = "delete from percipientitesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from percipientidettaglio where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

                    EseguiSqlComm(sql)
                    ' Within a linked transaction, withholding payments are deleted directly by
                    ' transaction number, besides the sweep by missing header.
                    sql = "delete from PercipientiTestaPagamento "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)

                    ' The payroll headers of the linked transaction go before the three sweeps
                    ' that follow, because those sweeps look for rows whose header is gone.
                    sql = "delete from bustetesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustedettaglio where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from bustepagairpef where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from BusteTestaPagamento"
                    sql = sql & vbCrLf & " where not exists (select idBusta from "
                    sql = sql & vbCrLf & "  BusteTesta"
                    sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
                    sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
                    sql = sql & vbCrLf & " )"
                    EseguiSqlComm(sql)

                    ' This uses the same condition as the TransfersHQ delete near the top of this
                    ' slot's cascade, so it normally finds nothing more.
                    sql = "delete from Transfershq"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede1 = " & SedePn
                    EseguiSqlComm(sql)
                End If


                ' The second slot runs the same cascade as the first, step for step. A change to
                ' one copy must be made in all six copies: four in this loop and two in the split
                ' loop.
                TransazColl = myrec.Fields("numerotransazione1").Value
                If Not IsNt(TransazColl) Then
                    sql = "delete from partitadoppia"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)


                    'vedo se ha trasfertHq
                    sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    ' CercaTrans was closed at the end of the previous slot's lookup, so it can be
                    ' opened again here.
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    With CercaTrans
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then
                            TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                            If Not IsNt(TrovaNumtransazioneDC) Then
                                sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                                sql = sql & vbCrLf & " And idsede = "
                                sql = sql & SedePn
                                EseguiSqlComm(sql)
                            End If
                        End If
                        .Close()
                    End With
                    sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    EseguiSqlComm(sql)

                    TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    'accrediti dell'istituto cassiere in partitadoppiaextra
                    TblInput = "delete from partitadoppiaextra where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)


                    'valuta
                    TblInput = "delete from partitadoppiaValuta where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    sql = "delete from percipientitesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from percipientidettaglio where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from PercipientiTestaPagamento "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustetesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustedettaglio where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from bustepagairpef where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from BusteTestaPagamento"
                    sql = sql & vbCrLf & " where not exists (select idBusta from "
                    sql = sql & vbCrLf & "  BusteTesta"
                    sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
                    sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
                    sql = sql & vbCrLf & " )"
                    EseguiSqlComm(sql)

                    sql = "delete from Transfershq"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede1 = " & SedePn
                    EseguiSqlComm(sql)
                End If

                ' Example: with NumeroPn 121 and a link row holding 120, 121, 122 and an empty
                ' fourth slot, cascades run for 120, for 121 (whose rows are already gone, so
                ' nothing happens) and for 122, and the fourth slot is skipped.
                TransazColl = myrec.Fields("numerotransazione2").Value
                If Not IsNt(TransazColl) Then
                    sql = "delete from partitadoppia"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)


                    'vedo se ha trasfertHq
                    sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    With CercaTrans
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then
                            TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                            If Not IsNt(TrovaNumtransazioneDC) Then
                                sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                                sql = sql & vbCrLf & " And idsede = "
                                sql = sql & SedePn
                                EseguiSqlComm(sql)
                            End If
                        End If
                        .Close()
                    End With
                    sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    EseguiSqlComm(sql)

                    TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    'accrediti dell'istituto cassiere in partitadoppiaextra
                    TblInput = "delete from partitadoppiaextra where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)


                    'valuta
                    TblInput = "delete from partitadoppiaValuta where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    sql = "delete from percipientitesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from percipientidettaglio where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from PercipientiTestaPagamento "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustetesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustedettaglio where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from bustepagairpef where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from BusteTestaPagamento"
                    sql = sql & vbCrLf & " where not exists (select idBusta from "
                    sql = sql & vbCrLf & "  BusteTesta"
                    sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
                    sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
                    sql = sql & vbCrLf & " )"
                    EseguiSqlComm(sql)

                    sql = "delete from Transfershq"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede1 = " & SedePn
                    EseguiSqlComm(sql)
                End If

                ' Fourth and last slot. After it the link row itself is deleted and the cursor
                ' moves on.
                TransazColl = myrec.Fields("numerotransazione3").Value
                If Not IsNt(TransazColl) Then
                    sql = "delete from partitadoppia"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)


                    'vedo se ha trasfertHq
                    sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    With CercaTrans
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then
                            TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                            If Not IsNt(TrovaNumtransazioneDC) Then
                                sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                                sql = sql & vbCrLf & " And idsede = "
                                sql = sql & SedePn
                                EseguiSqlComm(sql)
                            End If
                        End If
                        .Close()
                    End With
                    sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    EseguiSqlComm(sql)

                    TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    'accrediti dell'istituto cassiere in partitadoppiaextra
                    TblInput = "delete from partitadoppiaextra where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)


                    'valuta
                    TblInput = "delete from partitadoppiaValuta where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    sql = "delete from percipientitesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from percipientidettaglio where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from PercipientiTestaPagamento "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustetesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustedettaglio where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from bustepagairpef where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from BusteTestaPagamento"
                    sql = sql & vbCrLf & " where not exists (select idBusta from "
                    sql = sql & vbCrLf & "  BusteTesta"
                    sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
                    sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
                    sql = sql & vbCrLf & " )"
                    EseguiSqlComm(sql)

                    sql = "delete from Transfershq"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede1 = " & SedePn
                    EseguiSqlComm(sql)
                End If
                ' The link row is deleted through the keyset cursor opened with pessimistic
                ' locking. MoveNext then moves past the deleted record.
                myrec.Delete()
                myrec.MoveNext()
            Loop
            ' Closing here lets the same object be opened for the split-link query below.
            myrec.Close()


            ' A split group is removed only when this entry is its first slot. Deleting a
            ' secondary entry of a split leaves the group and its other entries alone.
            sql = "select * from partitadoppiaCollegate "
            sql = sql & vbCrLf & " where form like '%riparti%' and ("
            ' Only the first slot is compared here, unlike the four-slot test above. The branch
            ' test is outside these parentheses and applies to the whole filter.
            sql = sql & vbCrLf & " numerotransazione = " & NumeroPn

            sql = sql & vbCrLf & " ) and idsede = " & SedePn
            ' The same keyset cursor and pessimistic lock allow the Delete at the end of each
            ' pass.
            myrec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not myrec.EOF


                ' Only the first two slots of a split link are cascaded here. numerotransazione2
                ' and numerotransazione3 are not read in this loop.
                TransazColl = myrec.Fields("numerotransazione").Value
                ' By the query's filter, TransazColl equals NumeroPn here. Its partitadoppia rows
                ' are already gone, so this cascade mainly removes the entry's remaining extra and
                ' currency rows.
                If Not IsNt(TransazColl) Then
                    sql = "delete from partitadoppia"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)


                    'vedo se ha trasfertHq
                    sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    ' TransfersHQ rows for NumeroPn were deleted earlier in this branch, so for
                    ' the first slot this lookup finds no row and no counter-entry is removed.
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    With CercaTrans
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then
                            TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                            If Not IsNt(TrovaNumtransazioneDC) Then

                                sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                                sql = sql & vbCrLf & " And idsede = "
                                sql = sql & SedePn
                                EseguiSqlComm(sql)
                            End If
                        End If
                        .Close()
                    End With
                    sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    EseguiSqlComm(sql)

                    TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    'accrediti dell'istituto cassiere in partitadoppiaextra
                    TblInput = "delete from partitadoppiaextra where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)


                    'valuta
                    TblInput = "delete from partitadoppiaValuta where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    sql = "delete from percipientitesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from percipientidettaglio where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from PercipientiTestaPagamento "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustetesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustedettaglio where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from bustepagairpef where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from BusteTestaPagamento"
                    sql = sql & vbCrLf & " where not exists (select idBusta from "
                    sql = sql & vbCrLf & "  BusteTesta"
                    sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
                    sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
                    sql = sql & vbCrLf & " )"
                    EseguiSqlComm(sql)

                    sql = "delete from Transfershq"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede1 = " & SedePn
                    EseguiSqlComm(sql)
                End If

                TransazColl = myrec.Fields("numerotransazione1").Value
                ' The second slot of a split names another transaction of the group, which is
                ' removed here with its dependants in branch SedePn.
                If Not IsNt(TransazColl) Then
                    sql = "delete from partitadoppia"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)


                    'vedo se ha trasfertHq
                    sql = "select * from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    With CercaTrans
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then
                            TrovaNumtransazioneDC = .Fields("NumeroTransazioneDC").Value
                            If Not IsNt(TrovaNumtransazioneDC) Then
                                sql = "delete from  partitadoppia  WHERE NumeroTransazione = " & .Fields("NumeroTransazioneDC").Value
                                sql = sql & vbCrLf & " And idsede = "
                                sql = sql & SedePn
                                EseguiSqlComm(sql)
                            End If
                        End If
                        .Close()
                    End With
                    sql = "delete from  TransfersHQ  WHERE TransfersHQ.NumeroTransazione = " & TransazColl
                    sql = sql & vbCrLf & " And idsede1 = "
                    sql = sql & SedePn
                    EseguiSqlComm(sql)

                    TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    'accrediti dell'istituto cassiere in partitadoppiaextra
                    TblInput = "delete from partitadoppiaextra where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)


                    'valuta
                    TblInput = "delete from partitadoppiaValuta where NumeroTransazione = " & TransazColl
                    TblInput = TblInput & " and idsede = " & SedePn
                    EseguiSqlComm(TblInput)

                    sql = "delete from percipientitesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from percipientidettaglio where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn

                    EseguiSqlComm(sql)
                    sql = "delete from percipientiirpef where not exists"
                    sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"

                    EseguiSqlComm(sql)
                    sql = "delete from PercipientiTestaPagamento "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustetesta "
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsedelocale = " & SedePn
                    EseguiSqlComm(sql)

                    sql = "delete from bustedettaglio where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from bustepagairpef where not exists"
                    sql = sql & vbCrLf & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

                    EseguiSqlComm(sql)

                    sql = "delete from BusteTestaPagamento"
                    sql = sql & vbCrLf & " where not exists (select idBusta from "
                    sql = sql & vbCrLf & "  BusteTesta"
                    sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
                    sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
                    sql = sql & vbCrLf & " )"
                    EseguiSqlComm(sql)

                    sql = "delete from Transfershq"
                    sql = sql & vbCrLf & " where numerotransazione = " & TransazColl
                    sql = sql & vbCrLf & " and idsede1 = " & SedePn
                    EseguiSqlComm(sql)
                End If
                ' Deleting the link row stops the group from being found again after its entries
                ' are gone.
                myrec.Delete()
                myrec.MoveNext()
            Loop
            ' Once closed, the recordset is not opened again in this sub.
            myrec.Close()


            ' Setting myrec to Nothing drops only this variable's reference. Primanota still
            ' refers to the same object.
            myrec = Nothing
        Else
            ' For any other ledger table only the entry's rows are deleted. No linked records are
            ' touched and no ticked check runs.
            TblInput = "delete from " & NomeContabilità & " where NumeroTransazione = " & NumeroPn
            ' The table name comes straight from NomeContabilità, so this delete targets whichever
            ' table that variable names. Only the entry's own rows go, and nothing else is removed
            ' before the common steps below.
            TblInput = TblInput & " and idsede = " & SedePn
            EseguiSqlComm(TblInput)
        End If

        ' cancello tutti pagamenti che non sono collegati alla tb testa
        ' se per caso vado a cancellare qualcosa lo recupero poi con controllapn

        sql = "delete from PercipientiTestaPagamento where not exists"
        ' From here on the steps run for every ledger, including the plain-delete path. They act
        ' on the withholding tables as a whole, not just on this entry.
        sql = sql & vbCrLf & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = PercipientiTestaPagamento.idpercipienti)"
        EseguiSqlComm(sql)

        ' This test checks partitadoppia whatever ledger was chosen above, so any payment whose
        ' transaction and branch pair has no partitadoppia row is removed.
        sql = " DELETE FROM PercipientiTestaPagamento"
        sql = sql & vbCrLf & " WHERE not exists (Select numerotransazione from partitadoppia "
        sql = sql & vbCrLf & " where partitadoppia.numerotransazione = percipientitestapagamento.numerotransazione"
        sql = sql & vbCrLf & " and partitadoppia.idsede = percipientitestapagamento.idsede"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)


        ' Null advances become 0 across all headers before the updates that depend on the payment
        ' date.
        sql = "update percipientitesta set AccontiPagamenti = 0 where AccontiPagamenti is null"

        EseguiSqlComm(sql)

        ' Headers with no payments left lose their payment date. This must run before the two
        ' updates below, which branch on DataPagamento.
        sql = "update percipientitesta set DataPagamento = Null WHERE not exists (select idPercipienti from PercipientiTestaPagamento"
        sql = sql & vbCrLf & " where idPercipienti = percipientitesta.idpercipienti )"
        EseguiSqlComm(sql)


        ' An unpaid header has no advance.
        sql = "update percipientitesta set AccontiPagamenti = 0 WHERE DataPagamento IS NULL"
        EseguiSqlComm(sql)

        'accredito accontoPagamento nelle testate
        sql = "update percipientitesta set AccontiPagamenti = NettoInPercipienti where NOT DataPagamento IS NULL"
        ' Example: a header with NettoInPercipienti 800 that still has a payment date ends with
        ' AccontiPagamenti 800. The same header without a date was set to 0 by the update above
        ' and stays at 0.
        EseguiSqlComm(sql)
        ' Called last, once every related row has been deleted or updated.
        AggiornaScadCanc()

    End Sub


End Module
