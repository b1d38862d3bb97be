' Splits each outflow paid from an envelope into proportional ledger entries converted to euro at
' that outflow's own rate. It walks the per-PC Uscite table in date order, keeping rows whose
' transaction and site match a BusteTestaPagamento header. For each outflow it computes its share
' of the envelope's deposits not yet consumed. It then adds a scaled copy of each unconsumed
' envelope ledger row, reduces the source row by the same amount, and adds a completed Uscite row
' whose idoriginefifo ties it to the copies. Shared recordsets and counters carry state between
' iterations, and errors show a message box and resume at the next statement.
Imports ADODB

Imports System.Data.SqlClient

Partial Module GestionecambiProgetto

    ''' <summary>
    ''' The recordsets rrcd2, rrcd3 and RcdClone are opened and closed here, so they must be closed
    ''' on entry, because ADO raises an error when Open is called on an open recordset.
    ''' </summary>
    Public Sub BusteFiFo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)
        On Error GoTo L4
        Dim RIncassi As Recordset
        ' RIncassi refers to the same object as rrcd0, so rrcd0 is the recordset opened, walked
        ' and closed here.
        RIncassi = rrcd0
        sql = "SELECT "
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " Idautonumber, "
        sql = sql & vbCrLf & " Data, "
        sql = sql & vbCrLf & " IdOrigine, "
        sql = sql & vbCrLf & " idOrigineFifo, "
        sql = sql & vbCrLf & " numerotransazione, "
        sql = sql & vbCrLf & " idsede, "
        sql = sql & vbCrLf & " idValuta, "
        sql = sql & vbCrLf & " Definito, "
        sql = sql & vbCrLf & " idConto, "
        sql = sql & vbCrLf & " idContoCp, "
        sql = sql & vbCrLf & " Entrate, "
        sql = sql & vbCrLf & " EntrateEuro, "
        sql = sql & vbCrLf & " Uscite, "
        sql = sql & vbCrLf & " UsciteEuro, "
        sql = sql & vbCrLf & " Tasso, "
        sql = sql & vbCrLf & " TassoResiduo, "
        sql = sql & vbCrLf & " Residuo, "
        sql = sql & vbCrLf & " ResiduoEuro, "
        sql = sql & vbCrLf & " IsoValuta, "
        sql = sql & vbCrLf & " Description, "
        sql = sql & vbCrLf & " Fatto"
        sql = sql & vbCrLf & " FROM        Uscite" & NomePc & "  U"
        ' EXISTS keeps only outflows whose numerotransazione and idsede match an envelope payment
        ' header, so every row walked below should find at least one bustetesta row.
        sql = sql & vbCrLf & " WHERE     EXISTS"
        sql = sql & vbCrLf & "                          (SELECT     numerotransazione, idSedeLocale"
        sql = sql & vbCrLf & "                            FROM          BusteTestaPagamento  Btp"
        sql = sql & vbCrLf & "                            WHERE      (numerotransazione = U.numerotransazione) AND (idSedeLocale = U.idsede))"
        sql = sql & vbCrLf & " ORDER BY Data"
        ' A keyset cursor with pessimistic locking is needed because each outflow row is updated
        ' in place (fatto) as the loop passes it.
        RIncassi.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        P = 0
        PP = 0
        ' MoveLast makes RecordCount exact before the step is computed, and the step spreads 10000
        ' over the rows; for example, 400 outflows give P = 25, and 3 give 3333.333333.
        If Not (RIncassi.EOF) Then
            RIncassi.MoveLast()
            P = RIncassi.RecordCount
            P = Math.Round(10000 / P, 6)
            RIncassi.MoveFirst()
        End If
        ' The empty first branch means no progress bar is shown when Gestione_BudgetTabUn is
        ' loaded, even if one of the other forms is also loaded.
        If IsLd("Gestione_BudgetTabUn") Then
        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If

        Do While Not RIncassi.EOF
            If RIncassi.EOF Then Exit Do
            ImportoValuta = RIncassi.Fields("Uscite").Value
            ImportoEuro = RIncassi.Fields("usciteeuro").Value
            ' Outflows with a zero or negative amount in either currency are skipped, which also
            ' keeps the division below from dividing by zero; they are still flagged fatto at L3.
            If ImportoEuro <= 0 Then GoTo L3
            If ImportoValuta <= 0 Then GoTo L3
            ' Tasso is currency units per euro, taken from the outflow itself; for example, 1500
            ' in currency against 1000 euro gives 1.5, and every share booked for this outflow is
            ' converted at that rate.
            Dim Tasso As Double = ImportoValuta / ImportoEuro
            ' rrcd2 first holds the envelope header, which supplies the envelope's
            ' numerotransazione and idsedelocale for the queries that follow.
            sql = "SELECT    bustetesta.*"
            sql = sql & vbCrLf & " FROM         BusteTestaPagamento INNER JOIN"
            sql = sql & vbCrLf & "                       bustetesta ON BusteTestaPagamento.IdBusta = bustetesta.IdBusta"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (BusteTestaPagamento.numerotransazione =" & RIncassi.Fields("numerotransazione").Value & ") "
            sql = sql & vbCrLf & "  AND (BusteTestaPagamento.idSedeLocale = " & RIncassi.Fields("idsede").Value & ") "
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

            ' The NOT EXISTS filter leaves out deposit rows already split off for an earlier
            ' outflow, so the sum is what remains of the envelope.
            sql = "Select sum (ImportoDepositi) As dare from PartitadoppiaFiFo"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (numerotransazione =" & rrcd2.Fields("numerotransazione").Value & ") "
            sql = sql & vbCrLf & "  AND (idSede = " & rrcd2.Fields("idsedelocale").Value & ") "
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT * FROM Uscite" & NomePc & " U WHERE U.idoriginefifo = PartitadoppiaFiFo.numerotransazionetemp) "
            RcdClone.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            Proporzione = 0
            If Not (RcdClone.EOF) Then
                If Not (IsNt(RcdClone.Fields("dare").Value)) Then
                    ' Proporzione is the fraction of the envelope covered by this outflow: outflow
                    ' amount over the envelope's summed FIFO deposits not yet booked to an earlier
                    ' outflow (each share booked below gets an Uscite row whose idoriginefifo is its
                    ' numerotransazionetemp). For example, an outflow of 300 against deposits
                    ' totalling 1200 gives 0.25, and a next one of 900 against the 900 left gives 1.
                    Proporzione = RIncassi.Fields("Uscite").Value / RcdClone.Fields("dare").Value
                End If
            End If
            RcdClone.Close()
            ' A zero proportion covers both a missing sum and an empty result, and it skips the
            ' outflow without touching the ledger.
            If Proporzione = 0 Then
                rrcd2.Close()
                GoTo L3
            End If

            ' This query selects the envelope's ledger rows that are still unconsumed. It runs
            ' only after the header values have been read from rrcd2, because rrcd2 is reopened on
            ' it.
            sql = "Select * from " & NomeContabilità
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (numerotransazione =" & rrcd2.Fields("numerotransazione").Value & ") "
            sql = sql & vbCrLf & "  AND (idSede = " & rrcd2.Fields("idsedelocale").Value & ") "
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT * FROM Uscite" & NomePc & " U WHERE U.idoriginefifo = " & NomeContabilità & ".numerotransazionetemp) "

            ' These two updates stamp the envelope's transaction and site onto the outflow's own
            ' FIFO rows as their cost source.
            Ssql = "update partitadoppiafifo set numerotransazionecosto = " & rrcd2.Fields("numerotransazione").Value
            Ssql = Ssql & " where numerotransazione = " & RIncassi.Fields("numerotransazione").Value
            Ssql = Ssql & " and idsede = " & RIncassi.Fields("idsede").Value
            cn.Execute(Ssql)

            Ssql = "update partitadoppiafifo set idsedecosto = " & rrcd2.Fields("idsedelocale").Value
            Ssql = Ssql & " where numerotransazione = " & RIncassi.Fields("numerotransazione").Value
            Ssql = Ssql & " and idsede = " & RIncassi.Fields("idsede").Value
            cn.Execute(Ssql)

            rrcd2.Close()
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            ' NumFifo is bumped once per outflow, so every copy made for this outflow and its
            ' Uscite row share one value.
            NumFifo += 1
            GoTo L2
L0:
            ' Filtering on numerotransazione = 0 opens the ledger table only to get a recordset to
            ' call AddNew on.
            sql = "Select * from " & NomeContabilità
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  (numerotransazione =0) "
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            rrcd3.AddNew()
            rrcd3.Fields("NumeroTransazioneTemp").Value = NumFifo
            rrcd3.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
            rrcd3.Fields("dataTransazione").Value = rrcd2.Fields("dataTransazione").Value
            rrcd3.Fields("dataFattura").Value = rrcd2.Fields("datafattura").Value
            rrcd3.Fields("idconto").Value = rrcd2.Fields("idconto").Value
            rrcd3.Fields("idContatto").Value = rrcd2.Fields("idContatto").Value
            rrcd3.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
            ' Each copy takes Proporzione of the source amounts, rounded to cents; for example,
            ' 1200 deposits at 0.25 give 300.
            rrcd3.Fields("importodepositi").Value = Math.Round(rrcd2.Fields("importodepositi").Value * Proporzione, 2)
            rrcd3.Fields("importoprelievi").Value = Math.Round(rrcd2.Fields("importoprelievi").Value * Proporzione, 2)
            rrcd3.Fields("Description").Value = rrcd2.Fields("Description").Value
            rrcd3.Fields("Ref_Nr").Value = rrcd2.Fields("Ref_Nr").Value
            ' Euro amounts divide the copied currency amounts by the outflow's rate; for example,
            ' 300 at Tasso 1.5 gives 200 euro, which also becomes Darerendiconto.
            rrcd3.Fields("eurodepositi").Value = Math.Round(rrcd3.Fields("importodepositi").Value / Tasso, 2)
            rrcd3.Fields("europrelievi").Value = Math.Round(rrcd3.Fields("importoprelievi").Value / Tasso, 2)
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
            ' The outflow's rate replaces the TassoCambio copied from the source row, and the
            ' later IsoValuta assignment overrides the copied code with "Euro".
            rrcd3.Fields("TassoCambio").Value = Tasso
            rrcd3.Fields("DValuta").Value = rrcd2.Fields("DValuta").Value
            rrcd3.Fields("AValuta").Value = rrcd2.Fields("AValuta").Value
            rrcd3.Fields("Darerendiconto").Value = rrcd3.Fields("eurodepositi").Value
            rrcd3.Fields("AvereRendiconto").Value = rrcd3.Fields("europrelievi").Value
            With rrcd3
                .Fields("Darerendiconto").Value = .Fields("eurodepositi").Value
                .Fields("AvereRendiconto").Value = .Fields("europrelievi").Value
                .Fields("IsoValuta").Value = "Euro"
            End With
            rrcd3.Update()
            ' The source row keeps the remainder, computed from the same rounded share, so the
            ' copy and the remainder add back to the old amount; for example, 1200 leaves 900.
            rrcd2.Fields("importodepositi").Value = rrcd2.Fields("importodepositi").Value - Math.Round(rrcd2.Fields("importodepositi").Value * Proporzione, 2)
            rrcd2.Fields("importoprelievi").Value = rrcd2.Fields("importoprelievi").Value - Math.Round(rrcd2.Fields("importoprelievi").Value * Proporzione, 2)

            rrcd2.Update()

            On Error GoTo L4
            ' A new Uscite row records the share that was booked. Its idoriginefifo equal to
            ' NumFifo is what the NOT EXISTS filters match, so later outflows skip these copies.
            RcdClone.Open("uscite" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            RcdClone.AddNew()
            RcdClone.Fields("data").Value = rrcd3.Fields("DataReport").Value
            RcdClone.Fields("idorigine").Value = rrcd3.Fields("idorigine").Value
            RcdClone.Fields("idoriginefifo").Value = NumFifo
            RcdClone.Fields("numerotransazione").Value = rrcd3.Fields("numerotransazione").Value
            RcdClone.Fields("idsede").Value = rrcd3.Fields("idsede").Value
            RcdClone.Fields("IdValuta").Value = rrcd3.Fields("IdValuta").Value
            ' IsoValuta comes from CaricaValore with the valute table, its descrizione and id
            ' columns, and the copy's currency id.
            RcdClone.Fields("IsoValuta").Value = CaricaValore("valute", "descrizione", "id", rrcd3.Fields("IdValuta").Value)
            RcdClone.Fields("idconto").Value = rrcd3.Fields("idconto").Value
            RcdClone.Fields("definito").Value = rrcd3.Fields("definito").Value
            ' Deposits on the copy become Uscite and withdrawals become Entrate, with no residual
            ' left, because the share is fully consumed.
            RcdClone.Fields("Uscite").Value = rrcd3.Fields("importodepositi").Value
            RcdClone.Fields("usciteeuro").Value = rrcd3.Fields("eurodepositi").Value
            RcdClone.Fields("Entrate").Value = rrcd3.Fields("importoprelievi").Value
            RcdClone.Fields("entrateeuro").Value = rrcd3.Fields("europrelievi").Value
            RcdClone.Fields("Tasso").Value = Tasso
            RcdClone.Fields("TassoResiduo").Value = Tasso
            RcdClone.Fields("Residuo").Value = 0
            RcdClone.Fields("ResiduoEuro").Value = 0
            RcdClone.Fields("Description").Value = rrcd3.Fields("Description").Value
            RcdClone.Fields("fatto").Value = True
            RcdClone.Update()
            RcdClone.Close()

            rrcd3.Close()
L1:
            ' The inner bar advances by P1 for each envelope row and wraps back to P1 once it
            ' passes 10000.
            PP1 += P1
            If PP1 > 10000 Then PP1 = P1
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
            End If

            rrcd2.MoveNext()
L2:
            ' This is the loop test for the envelope rows. On first entry it is reached straight
            ' from the reopen, so an envelope with no unconsumed rows goes straight to closing
            ' rrcd2.
            If rrcd2.EOF = False Then GoTo L0
            rrcd2.Close()

L3:

            ' The outer bar wraps to P when rounding pushes it past 10000, for example after 3
            ' steps of 3333.333333 it stays at 9999.999999.
            PP += P
            If PP > 10000 Then PP = P
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If

            ' Every outflow reached here is marked done, including those skipped for a zero amount
            ' or a zero proportion.
            RIncassi.Fields("fatto").Value = -1
            RIncassi.Update()
            RIncassi.MoveNext()
        Loop
        RIncassi.Close()
        RIncassi = Nothing
        Exit Sub
L4:

        ' Resume Next continues at the statement after the one that failed, so the loop goes on
        ' with whatever state the shared recordsets were left in.
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
