' Splits purchase postings across the payments that settled them, FIFO style, and rebooks each
' share in euro at the rate the payment actually achieved. AcquistiFiFo walks the payment outflows
' in Uscite plus NomePc that are linked to AcquistiPagamenti, oldest first, and finds the purchase
' rows for each. For every unbooked accounting row it adds a proportional euro copy, shrinks the
' source row by the same amount and appends a matching Uscite row. That Uscite row, linked through
' NumFifo, hides the copied rows from later queries. The connection, SQL strings, counters and
' recordsets rrcd0, rrcd2, rrcd3 and RcdClone are shared module-level state.
Imports ADODB

Partial Module GestionecambiProgetto

    Public Sub AcquistiFiFo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean,
                            ByRef C_Progetto As Double, ByRef C_Valuta As Double)
        'prende la lista degli acquisti ancora da scrivere ordinati per data
        On Error GoTo errori

        ' RcdSelect is the same object as rrcd0, so closing it at the end also closes rrcd0.
        Dim RcdSelect As ADODB.Recordset = rrcd0
        'ora cerchiamo le uscite per vedere quale è il giroconto da fare
        sql = "SELECT     "
        sql = sql & vbCrLf & " TOP (100) PERCENT Idautonumber"
        sql = sql & vbCrLf & " , Data"
        sql = sql & vbCrLf & " , IdOrigine"
        sql = sql & vbCrLf & " , idOrigineFifo"
        sql = sql & vbCrLf & " , numerotransazione"
        sql = sql & vbCrLf & " , idsede"
        sql = sql & vbCrLf & " , idValuta"
        sql = sql & vbCrLf & " , Definito"
        sql = sql & vbCrLf & " , idConto"
        sql = sql & vbCrLf & " , idContoCp"
        sql = sql & vbCrLf & " , Entrate"
        sql = sql & vbCrLf & " , EntrateEuro"
        sql = sql & vbCrLf & " , Uscite"
        sql = sql & vbCrLf & " , UsciteEuro"
        sql = sql & vbCrLf & " , Tasso"
        sql = sql & vbCrLf & " , TassoResiduo"
        sql = sql & vbCrLf & " , Residuo"
        sql = sql & vbCrLf & " , ResiduoEuro"
        sql = sql & vbCrLf & " , IsoValuta"
        sql = sql & vbCrLf & " , Description"
        sql = sql & vbCrLf & " , Fatto"
        sql = sql & vbCrLf & " FROM        Uscite" & NomePc & "  U"
        sql = sql & vbCrLf & " WHERE     EXISTS"
        sql = sql & vbCrLf & "                          (SELECT     numerotransazione, idsede"
        sql = sql & vbCrLf & "                            FROM          AcquistiPagamenti  Btp"
        sql = sql & vbCrLf & "                            WHERE      (numerotransazione = U.numerotransazione) AND (idsede = U.idsede))"
        sql = sql & vbCrLf & " ORDER BY Data"

        ' Only outflows with at least one AcquistiPagamenti row on the same numerotransazione and
        ' idsede are selected. Ordering by Data makes earlier payments consume purchase amounts
        ' first.
        RcdSelect.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        P = 0
        PP = 0
        If Not RcdSelect.EOF Then
            ' MoveLast makes RecordCount reliable on the keyset cursor. P is each payment's share
            ' of a 10000-step bar: 40 payments give P = 250.
            RcdSelect.MoveLast()
            P = RcdSelect.RecordCount
            P = Math.Round(10000.0# / P, 6)
            RcdSelect.MoveFirst()
        End If
        ' The checks run in order, so when Gestione_BudgetTabUn is loaded no progress bar is
        ' touched, even if a report form is also open.
        If IsLd("Gestione_BudgetTabUn") Then
        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If

        Do While Not RcdSelect.EOF()
            If RcdSelect.EOF Then Exit Do

            ImportoValuta = CDbl(RcdSelect.Fields("Uscite").Value)
            ImportoEuro = CDbl(RcdSelect.Fields("usciteeuro").Value)

            ' Zero or negative amounts jump to avanza2, which skips the split and still marks the
            ' payment as fatto.
            If ImportoEuro <= 0 Then GoTo avanza2

            If ImportoValuta <= 0 Then GoTo avanza2

            ' The achieved rate is currency units per euro: 1200 paid for 1000 euro gives 1.2.
            Dim TassoCambioDefinitivo As Double = ImportoValuta / ImportoEuro

            sql = "SELECT    Acquisti.*"
            sql = sql & vbCrLf & " FROM         AcquistiPagamenti INNER JOIN"
            sql = sql & vbCrLf & "                       acquisti ON AcquistiPagamenti.IdAcquisto = Acquisti.IdAcquisto"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (AcquistiPagamenti.numerotransazione =" & RcdSelect.Fields("numerotransazione").Value & ") "
            sql = sql & vbCrLf & "  AND (AcquistiPagamenti.idsede = " & RcdSelect.Fields("idsede").Value & ") "

            ' Finds the purchase rows tied to this payment through AcquistiPagamenti. The fields
            ' of the current row then key the proportion and the posting queries below.
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Proporzione is the outflow amount over the deposits in the FIFO table for this
            ' transaction not yet booked to an earlier outflow (each share booked below gets an
            ' Uscite row whose idoriginefifo is its numerotransazionetemp). For example, 300 against
            ' 1200 gives 0.25, and a next 900 against the 900 left gives 1. If the sum is null,
            ' Proporzione stays 0.
            sql = "Select sum (ImportoDepositi) As dare from PartitadoppiaFiFo"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (numerotransazione =" & rrcd2.Fields("numerotransazione").Value & ") "
            sql = sql & vbCrLf & "  AND (idSede = " & rrcd2.Fields("idsede").Value & ") "
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT * FROM Uscite" & NomePc & " U WHERE U.idoriginefifo = PartitadoppiaFiFo.numerotransazionetemp) "

            RcdClone.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Proporzione = 0
            If Not RcdClone.EOF Then
                ' The numerator is the payment's own Uscite value, read again from RcdSelect
                ' rather than from ImportoValuta.
                If Not IsNt(RcdClone.Fields("dare").Value) Then Proporzione = RcdSelect.Fields("Uscite").Value / RcdClone.Fields("dare").Value
            End If
            RcdClone.Close()

            If IsNt(Proporzione) Then GoTo avanza


            ' Selects the purchase's accounting rows not yet linked to an Uscite row through
            ' idoriginefifo. Both earlier copies and already split sources are filtered out this
            ' way.
            sql = "Select * from " & NomeContabilità
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (numerotransazione =" & rrcd2.Fields("numerotransazione").Value & ") "
            sql = sql & vbCrLf & "  AND (idSede = " & rrcd2.Fields("idsede").Value & ") "
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT * FROM Uscite" & NomePc & " U WHERE U.idoriginefifo = " & NomeContabilità & ".numerotransazionetemp) "

            ' Tags the payment's own FIFO rows with the purchase transaction and sede they pay
            ' for. Both updates match on the payment's numerotransazione and idsede.
            Ssql = "update partitadoppiafifo set numerotransazionecosto = " & rrcd2.Fields("numerotransazione").Value
            Ssql = Ssql & " where numerotransazione = " & RcdSelect.Fields("numerotransazione").Value
            Ssql = Ssql & " and idsede = " & RcdSelect.Fields("idsede").Value
            cn.Execute(Ssql)

            Ssql = "update partitadoppiafifo set idsedecosto = " & rrcd2.Fields("idsede").Value
            Ssql = Ssql & " where numerotransazione = " & RcdSelect.Fields("numerotransazione").Value
            Ssql = Ssql & " and idsede = " & RcdSelect.Fields("idsede").Value
            cn.Execute(Ssql)

            rrcd2.Close()
            ' rrcd2 is reused: it now holds the accounting rows to split instead of the purchase
            ' rows.
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' One NumFifo value is shared by every copy and Uscite row written for this payment.
            ' It keeps its value between calls.
            NumFifo = NumFifo + 1

            Do While Not rrcd2.EOF()
                sql = "Select * from " & NomeContabilità
                sql = sql & vbCrLf & "  WHERE    "
                sql = sql & vbCrLf & "  (numerotransazione =0) "

                ' The query is used only as a target for AddNew. The new row gets its values from
                ' the current rrcd2 row.
                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rrcd3.AddNew()

                rrcd3.Fields("NumeroTransazioneTemp").Value = NumFifo
                rrcd3.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                rrcd3.Fields("dataTransazione").Value = rrcd2.Fields("dataTransazione").Value
                rrcd3.Fields("dataFattura").Value = rrcd2.Fields("datafattura").Value
                rrcd3.Fields("idconto").Value = rrcd2.Fields("idconto").Value
                rrcd3.Fields("idContatto").Value = rrcd2.Fields("idContatto").Value
                rrcd3.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                ' The currency share is rounded to cents, then converted at the achieved rate. At
                ' 0.25 and rate 1.2, 1200 deposits become 300, and 300 gives 250 euro.
                rrcd3.Fields("importodepositi").Value = Math.Round(rrcd2.Fields("importodepositi").Value * Proporzione, 2)
                rrcd3.Fields("importoprelievi").Value = Math.Round(rrcd2.Fields("importoprelievi").Value * Proporzione, 2)
                rrcd3.Fields("Description").Value = rrcd2.Fields("Description").Value
                rrcd3.Fields("Ref_Nr").Value = rrcd2.Fields("Ref_Nr").Value
                rrcd3.Fields("eurodepositi").Value = Math.Round(rrcd3.Fields("importodepositi").Value / TassoCambioDefinitivo, 2)
                rrcd3.Fields("europrelievi").Value = Math.Round(rrcd3.Fields("importoprelievi").Value / TassoCambioDefinitivo, 2)
                ' The report debit and credit take the newly computed euro amounts, not the
                ' source's.
                rrcd3.Fields("Darerendiconto").Value = rrcd3.Fields("eurodepositi").Value
                rrcd3.Fields("AvereRendiconto").Value = rrcd3.Fields("europrelievi").Value

                rrcd3.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
                rrcd3.Fields("DataReport").Value = rrcd2.Fields("DataReport").Value
                rrcd3.Fields("Spunta").Value = rrcd2.Fields("Spunta").Value
                rrcd3.Fields("Correzione").Value = rrcd2.Fields("Correzione").Value
                rrcd3.Fields("definito").Value = rrcd2.Fields("definito").Value
                rrcd3.Fields("idsede").Value = rrcd2.Fields("idsede").Value
                rrcd3.Fields("idprogettoadmin").Value = rrcd2.Fields("idprogettoadmin").Value
                rrcd3.Fields("ComodoAutoNumberSede").Value = rrcd2.Fields("ComodoAutoNumberSede").Value
                rrcd3.Fields("idsedelocale").Value = rrcd2.Fields("idsedelocale").Value
                rrcd3.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogettorendiconto").Value
                rrcd3.Fields("IdGruppo").Value = rrcd2.Fields("IdGruppo").Value
                rrcd3.Fields("SezIva").Value = rrcd2.Fields("SezIva").Value
                rrcd3.Fields("tipoiva").Value = rrcd2.Fields("tipoiva").Value
                rrcd3.Fields("NumeroFattura").Value = rrcd2.Fields("NumeroFattura").Value
                rrcd3.Fields("NumerofatturaAcquisto").Value = rrcd2.Fields("NumerofatturaAcquisto").Value
                rrcd3.Fields("DataFattura").Value = rrcd2.Fields("DataFattura").Value
                rrcd3.Fields("TraIva").Value = rrcd2.Fields("TraIva").Value
                rrcd3.Fields("Aliquota").Value = rrcd2.Fields("Aliquota").Value
                rrcd3.Fields("QuotaDeduzione").Value = rrcd2.Fields("QuotaDeduzione").Value
                rrcd3.Fields("TassoCambio").Value = rrcd2.Fields("TassoCambio").Value
                rrcd3.Fields("idsedecompetenza").Value = rrcd2.Fields("idsedecompetenza").Value
                rrcd3.Fields("idsedeamm").Value = rrcd2.Fields("idsedeamm").Value
                rrcd3.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value
                rrcd3.Fields("Badge").Value = rrcd2.Fields("Badge").Value
                rrcd3.Fields("IDImpegnoDettaglio").Value = rrcd2.Fields("IDImpegnoDettaglio").Value
                rrcd3.Fields("idorigine").Value = rrcd2.Fields("idorigine").Value
                rrcd3.Fields("DContab").Value = rrcd2.Fields("DContab").Value
                rrcd3.Fields("AContab").Value = rrcd2.Fields("AContab").Value
                ' This overwrites the TassoCambio copied a few lines earlier, so the copy always
                ' carries the achieved rate.
                rrcd3.Fields("TassoCambio").Value = TassoCambioDefinitivo
                rrcd3.Fields("DValuta").Value = rrcd2.Fields("DValuta").Value
                rrcd3.Fields("AValuta").Value = rrcd2.Fields("AValuta").Value
                With rrcd3
                    ' IsoValuta, copied from the source just above, is replaced here. The copy is
                    ' labelled as euro while its currency fields still hold currency amounts.
                    .Fields("IsoValuta").Value = "Euro"
                End With

                rrcd3.Update()

                ' The source keeps value minus the rounded share, so share and remainder add up to
                ' the original exactly. For example, 1200 minus 300 leaves 900. The euro and
                ' report columns shrink by their own rounded share, not by the recomputed euro
                ' amounts.
                rrcd2.Fields("importodepositi").Value = rrcd2.Fields("importodepositi").Value - Math.Round(rrcd2.Fields("importodepositi").Value * Proporzione, 2)
                rrcd2.Fields("importoprelievi").Value = rrcd2.Fields("importoprelievi").Value - Math.Round(rrcd2.Fields("importoprelievi").Value * Proporzione, 2)
                rrcd2.Fields("eurodepositi").Value = rrcd2.Fields("eurodepositi").Value - Math.Round(rrcd2.Fields("eurodepositi").Value * Proporzione, 2)
                rrcd2.Fields("europrelievi").Value = rrcd2.Fields("europrelievi").Value - Math.Round(rrcd2.Fields("europrelievi").Value * Proporzione, 2)
                rrcd2.Fields("Darerendiconto").Value = rrcd2.Fields("Darerendiconto").Value - Math.Round(rrcd2.Fields("Darerendiconto").Value * Proporzione, 2)
                rrcd2.Fields("AvereRendiconto").Value = rrcd2.Fields("AvereRendiconto").Value - Math.Round(rrcd2.Fields("AvereRendiconto").Value * Proporzione, 2)

                rrcd2.Update()

                On Error GoTo errori
                ' Reopens the temporary outflow table on each row, because RcdClone was closed
                ' after the proportion query.
                RcdClone.Open("uscite" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic) ' carica la tabella temporanea uscite

                RcdClone.AddNew()
                RcdClone.Fields("data").Value = rrcd3.Fields("DataReport").Value
                RcdClone.Fields("idorigine").Value = rrcd3.Fields("idorigine").Value
                ' idoriginefifo equal to NumFifo hides the new accounting copy from the NOT EXISTS
                ' filters on the next payments.
                RcdClone.Fields("idoriginefifo").Value = NumFifo
                RcdClone.Fields("numerotransazione").Value = rrcd3.Fields("numerotransazione").Value
                RcdClone.Fields("idsede").Value = rrcd3.Fields("idsede").Value
                RcdClone.Fields("IdValuta").Value = rrcd3.Fields("IdValuta").Value
                ' Unlike the accounting copy, this row's IsoValuta is the currency's description,
                ' looked up from valute by IdValuta.
                RcdClone.Fields("IsoValuta").Value = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", rrcd3.Fields("IdValuta").Value)
                RcdClone.Fields("idconto").Value = rrcd3.Fields("idconto").Value
                RcdClone.Fields("definito").Value = rrcd3.Fields("definito").Value
                ' Deposits are booked as outflows and withdrawals as inflows, in both currency and
                ' euro.
                RcdClone.Fields("Uscite").Value = rrcd3.Fields("importodepositi").Value
                RcdClone.Fields("usciteeuro").Value = rrcd3.Fields("eurodepositi").Value
                RcdClone.Fields("Entrate").Value = rrcd3.Fields("importoprelievi").Value
                RcdClone.Fields("entrateeuro").Value = rrcd3.Fields("europrelievi").Value
                RcdClone.Fields("Tasso").Value = TassoCambioDefinitivo
                RcdClone.Fields("TassoResiduo").Value = TassoCambioDefinitivo
                ' A zero residual and fatto set to True mark the share as fully consumed.
                RcdClone.Fields("Residuo").Value = 0
                RcdClone.Fields("ResiduoEuro").Value = 0
                RcdClone.Fields("Description").Value = rrcd3.Fields("Description").Value
                RcdClone.Fields("fatto").Value = True
                RcdClone.Update() : RcdClone.Close() : rrcd3.Close()

avanza:
                ' The second bar advances by P1 for each accounting row and restarts at P1 once it
                ' passes 10000.
                PP1 = PP1 + P1
                If PP1 > 10000 Then PP1 = P1
                If IsLd("Gestione_BudgetTabUn") Then
                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
                End If
                rrcd2.MoveNext()

            Loop

            rrcd2.Close()
avanza2:

            ' The first bar works the same way per payment, using P from the record count.
            PP += P
            If PP > 10000 Then PP = P
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If
            ' -1 is the numeric True, so the payment is flagged as processed even when it was
            ' skipped.
            RcdSelect.Fields("fatto").Value = -1
            RcdSelect.Update()
            RcdSelect.MoveNext()

        Loop

        RcdSelect.Close() : RcdSelect = Nothing


        Exit Sub
errori:
        ' Resume Next shows the message and continues with the statement after the one that
        ' failed. The rest of the split runs on with whatever state the recordsets are in.
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
