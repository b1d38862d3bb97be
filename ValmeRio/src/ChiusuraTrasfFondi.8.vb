' Posts closing ledger entries that move a project's transferred funds through a transfers
' account, a transitory account and a sends account. Aggiorna_Lgg_Ricevuti reads the transfers
' account's net balance per currency and seat pair from partitadoppia, for the project in the
' selected grid row. It applies those groups one by one until the running total reaches the
' EuroInviatiC_Trasf figure. For each group it writes two transactions of two rows each: one in
' the group's own currency and seats, and one in currency 1001 at the project's seat. It relies on
' shared form state: C_rig, the date and description fields, the connection cn, the recordsets
' rrcd2 and rrcd4, and the running totals, two of which it resets itself.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports System.Drawing.Printing

Partial Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the grouped balances into rrcd2 and picks a loop by the sign of EuroInviatiC_Trasf.
    ''' Each pass takes a whole group, or only the part still needed to reach the sent total, and
    ''' writes it through rrcd4. Every row goes through the same steps: AddNew, fill the fields,
    ''' normalise signs, then Update. Each transaction is numbered with iii and then passed to
    ''' P_AggiornaLoco. Every exit goes through chiudi, so both recordsets are closed whether the
    ''' run ends normally or by error.
    ''' </summary>
    Private Sub Aggiorna_Lgg_Ricevuti()
        ' When IsNt returns True for the sent total, the method leaves before any recordset is
        ' opened, so no cleanup is needed.
        If IsNt(EuroInviatiC_Trasf) Then Exit Sub
        ' iii carries the transaction number. It is handed to AggiornaProgressivoPrimaNotaserie
        ' before each transaction, stamped as numerotransazione on every row of that transaction,
        ' and then passed to P_AggiornaLoco.
        iii = 0
        ' From here on, any runtime error jumps to errori, which reports it and then continues at
        ' chiudi for cleanup.
        On Error GoTo errori

        ' Importo is the net euro movement (deposits minus withdrawals) and ImportoV is the same
        ' movement in the currency's own units. There is one result row per currency and seat
        ' pair. The loops negate Importo, so the amount they count as received is the net
        ' withdrawal on the transfers account.
        sql = "select sum(Eurodepositi-europrelievi) as Importo,sum(importodepositi-importoprelievi) as ImportoV, idValuta,idsedecompetenza,idsedeamm"
        sql = sql & vbCrLf & " from partitadoppia"
        ' The account id and the grid's project id are concatenated straight into the SQL text, so
        ' both must be numeric for the query to parse.
        sql = sql & vbCrLf & " where (idconto = " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
        ' The window runs from the exercise start Id_DataEsercizio to DataFine. If DataFine.Text
        ' is not a valid date, CDate raises and control goes to errori before anything is posted.
        sql = sql & vbCrLf & " and datatransazione between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(CDate(DataFine.Text))
        ' There is no ORDER BY, so groups consume the sent total in whatever order the database
        ' returns them. Only the group that crosses the limit is cut short.
        sql = sql & vbCrLf & " GROUP BY idValuta,idsedecompetenza,idsedeamm"
        ' EuroGiratiC_Trasf is the amount already allocated and EuroRicevutiC_Trasf is the running
        ' sum of received amounts. Both start at 0 on every call, and they stay equal until the
        ' row that crosses the sent total.
        EuroGiratiC_Trasf = 0
        EuroRicevutiC_Trasf = 0
        ' rrcd2 is only read and advanced with MoveNext; nothing is written back through it.
        rrcd2.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        ' A zero sent total enters this branch, but the loop test 0 < 0 fails at once. Nothing is
        ' posted and chiudi just closes rrcd2.
        If EuroInviatiC_Trasf >= 0 Then
            ' Stops at end of data or once the allocated total reaches the sent total. The
            ' crossing row sets EuroGiratiC_Trasf equal to EuroInviatiC_Trasf, so that row is
            ' always the last one processed.
            Do While rrcd2.EOF = False And EuroGiratiC_Trasf < EuroInviatiC_Trasf
                ' The filter idtransazione = 0 is used only to open an updatable partitadoppia
                ' recordset for AddNew. The code never reads any row it might return.
                sql = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, adOpenKeyset, adLockPessimistic)
                ' Called before any row is added. The value iii holds afterwards is what both rows
                ' of this first transaction carry.
                AggiornaProgressivoPrimaNotaserie(iii)
                EuroDaGirareC_TRasf = 0
                ' Adds the group's received amount, which is the negated net euro movement rounded
                ' to 2 decimals. For example, Importo -600 adds 600.
                EuroRicevutiC_Trasf = EuroRicevutiC_Trasf + Math.Round(rrcd2.Fields("importo").Value * -1, 2)
                ' Example: the sent total is 1000. Group A has Importo -600, so received and
                ' allocated both become 600 and the whole group is taken. Group B has Importo
                ' -700, so received becomes 1300, which exceeds 1000, and the cut branch applies.
                If EuroRicevutiC_Trasf > EuroInviatiC_Trasf Then
                    ' The partial amount is allocated minus sent, e.g. 600 - 1000 = -400. It is
                    ' negative, like a whole-group amount. Importo cannot be 0 here, because
                    ' received equalled allocated, which was below the sent total, before this
                    ' group was added.
                    EuroDaGirareC_TRasf = Math.Round(EuroGiratiC_Trasf - EuroInviatiC_Trasf, 2)
                    ' The currency amount is scaled by the group's own ratio. With ImportoV -1400
                    ' and Importo -700 the ratio is 2, so -400 becomes -800.
                    ValutaDaGirareC_Trasf = Math.Round(EuroDaGirareC_TRasf * (rrcd2.Fields("importov").Value / rrcd2.Fields("importo").Value), 2)
                    ' Setting allocated equal to sent ends the loop after this pass.
                    EuroGiratiC_Trasf = EuroInviatiC_Trasf
                Else
                    ' For a whole group, allocated grows by the same amount as received. The
                    ' amount to post keeps the group's original sign, e.g. -600.
                    EuroGiratiC_Trasf = EuroGiratiC_Trasf + Math.Round(rrcd2.Fields("importo").Value * -1, 2)
                    EuroDaGirareC_TRasf = Math.Round(rrcd2.Fields("importo").Value, 2)
                    ValutaDaGirareC_Trasf = Math.Round(rrcd2.Fields("importov").Value, 2)
                End If
                '1) uscita da conto di trasferimento
                rrcd4.AddNew()
                ' Every row gets the fixed idprogetto 10000001. The grid's project is carried in
                ' idprogettorendiconto instead.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                ' The first transaction takes its seats from the balance group, so it sits where
                ' the funds were recorded.
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd2.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd2.Fields("IdSedeAmm").Value
                ' The same DataTransazione text fills all three date fields of every row.
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                ' Every row written by this method is stored with Definito set to -1.
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                ' Both rows of this transaction share the number drawn at the start of the pass.
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = 0
                ' The amounts are placed on the withdrawals side first. The checks below move them
                ' to the other side when they are negative.
                rrcd4.Fields("importoprelievi").Value = ValutaDaGirareC_Trasf
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = EuroDaGirareC_TRasf
                ' These four checks turn a negative amount into a positive one on the opposite
                ' side. For example, europrelievi -600 becomes eurodepositi 600 with europrelievi
                ' 0. Each check only fires on a negative value, so an amount already moved is not
                ' moved back.
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                ' Applies the same normalisation to the currency columns holding
                ' ValutaDaGirareC_Trasf.
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' This first row is booked on the transfers account. Its IdGruppo is looked up
                ' from that account through Conto_Collegato.
                rrcd4.Fields("idconto").Value = F_ContoTransfers()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                ' Under Resume Next, a failure on any of these field writes is skipped and the row
                ' is still saved. Multiplying by 0 means DValuta and AValuta always end as 0.
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' For currency 1001 the currency columns are overwritten with the euro columns.
                ' The scaled ValutaDaGirareC_Trasf is then not kept.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                ' The handler is restored before Update. If the save fails, control reaches
                ' chiudi, where CancelUpdate discards the pending row.
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ
                '2) ingresso in conto transitorio per giroconto (entrata)
                rrcd4.AddNew()
                ' The second row repeats the first with the amounts on the deposits side, so the
                ' two rows offset each other. With -600, the transfers account gets eurodepositi
                ' 600 and this row gets europrelievi 600.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd2.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd2.Fields("IdSedeAmm").Value
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = ValutaDaGirareC_Trasf
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("europrelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' The offsetting side of the first transaction goes to the transitory account.
                rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ
                rrcd4.Close()
                ' Runs after both rows of the first transaction are saved and before the next
                ' number is drawn.
                P_AggiornaLoco(iii, Id_SedeGlobale)
                ' The recordset is reopened and a new number is drawn, so the second transaction
                ' gets its own numerotransazione.
                sql = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, adOpenKeyset, adLockPessimistic)
                AggiornaProgressivoPrimaNotaserie(iii)
                rrcd4.AddNew()
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                ' The second transaction takes its seats from the project via Sede_progetto rather
                ' than from the balance group.
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                ' Currency is fixed to 1001, and both column pairs carry the euro amount
                ' EuroDaGirareC_TRasf.
                rrcd4.Fields("IdValuta").Value = 1001
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = 0
                ' The withdrawal side of the transitory account: -600 normalises to eurodepositi
                ' 600. This offsets the row written to the same account in the first transaction,
                ' so the transitory account nets to zero in euro.
                rrcd4.Fields("importoprelievi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = EuroDaGirareC_TRasf
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' Same transitory account as the second row of the first transaction, on the
                ' opposite side.
                rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' The copy has no condition here because this row's currency is always 1001.
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ
                rrcd4.AddNew()
                ' The fourth row puts the offsetting amount on the sends account. With -600 it
                ' ends as europrelievi 600.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = 1001
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("europrelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' The sends account closes the chain. The euro amount leaves it, and the transfers
                ' account records the same amount on its deposits side.
                rrcd4.Fields("idconto").Value = F_ContoInvii()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                ' Moves rrcd2 to the next group before the recordset for this pass is closed.
                rrcd2.MoveNext()
                rrcd4.Close()
                On Error Resume Next
                rrcd4.Close()
                On Error GoTo errori
                ' Runs after the second transaction, with its own number, mirroring the call after
                ' the first.
                P_AggiornaLoco(iii, Id_SedeGlobale)
            Loop
        Else
            ' Negative sent totals use this mirror loop, where amounts and comparisons have the
            ' opposite sign.
            On Error GoTo errori
            ' Continues while the allocated total is still above the negative sent total.
            Do While rrcd2.EOF = False And EuroGiratiC_Trasf > EuroInviatiC_Trasf
                sql = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, adOpenKeyset, adLockPessimistic)
                EuroDaGirareC_TRasf = 0
                ' Received amounts accumulate as negated net movements, exactly as in the other
                ' branch.
                EuroRicevutiC_Trasf = EuroRicevutiC_Trasf + Math.Round(rrcd2.Fields("importo").Value * -1, 2)
                ' Example: the sent total is -500. Importo 200 makes received and allocated -200,
                ' so the whole group is taken. Importo 400 makes received -600, which is below
                ' -500, so the group is cut.
                If EuroRicevutiC_Trasf < EuroInviatiC_Trasf Then
                    ' The partial amount is (-500 - (-200)) * -1 = 300, i.e. allocated minus sent,
                    ' which is positive here.
                    EuroDaGirareC_TRasf = Math.Round((EuroInviatiC_Trasf - EuroGiratiC_Trasf) * -1, 2)
                    ' Importo cannot be 0 here, because received equalled allocated, which was
                    ' above the sent total, before this group was added.
                    ValutaDaGirareC_Trasf = Math.Round(EuroDaGirareC_TRasf * (rrcd2.Fields("importov").Value / rrcd2.Fields("importo").Value), 2)
                    EuroGiratiC_Trasf = EuroInviatiC_Trasf
                Else
                    ' A whole group keeps its own sign as the amount to post, e.g. 200.
                    EuroGiratiC_Trasf = EuroGiratiC_Trasf + Math.Round(rrcd2.Fields("importo").Value * -1, 2)
                    EuroDaGirareC_TRasf = Math.Round(rrcd2.Fields("importo").Value, 2)
                    ValutaDaGirareC_Trasf = Math.Round(rrcd2.Fields("importov").Value, 2)
                End If
                ' In this branch the number is drawn after the amounts are computed, but still
                ' before the first AddNew, so every row of the transaction still carries it.
                AggiornaProgressivoPrimaNotaserie(iii)
                '1) uscita da conto di trasferimento
                rrcd4.AddNew()
                ' The rows below repeat the four-row pattern of the other branch. Positive amounts
                ' now stay where they are placed, and the sign checks move only negative ones.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd2.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd2.Fields("IdSedeAmm").Value
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ValutaDaGirareC_Trasf
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = EuroDaGirareC_TRasf
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' The transfers account again, now receiving the withdrawals side when the amount
                ' is positive.
                rrcd4.Fields("idconto").Value = F_ContoTransfers()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ
                '2) ingresso in conto transitorio per giroconto (uscita)
                rrcd4.AddNew()
                ' Mirror row on the transitory account, booked with the group's own seats and
                ' currency like the row before it.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd2.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd2.Fields("IdSedeAmm").Value
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = ValutaDaGirareC_Trasf
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("europrelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' Same transitory account as in the other branch, booked on the deposits side for
                ' a positive amount.
                rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ
                rrcd4.Close()
                ' Runs after both rows of the first transaction are saved, before the second
                ' transaction's number is drawn.
                P_AggiornaLoco(iii, Id_SedeGlobale)
                sql = "select * from partitadoppia where idtransazione =0"
                ' Reopened so the second transaction can draw its own number and add its rows.
                rrcd4.Open(sql, cn, adOpenKeyset, adLockPessimistic)
                AggiornaProgressivoPrimaNotaserie(iii)
                rrcd4.AddNew()
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                ' The project's seat again replaces the group's seats for the euro-only
                ' transaction.
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                ' Currency is fixed to 1001; both column pairs are filled from the euro amount.
                rrcd4.Fields("IdValuta").Value = 1001
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = EuroDaGirareC_TRasf
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' The withdrawal side of the transitory account offsets the deposit made there in
                ' the first transaction.
                rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ
                rrcd4.AddNew()
                ' The final row places the offsetting deposit on the sends account.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = 1001
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4.Fields("europrelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                ' Same sends account as the other branch. Here a positive amount stays as a
                ' deposit.
                rrcd4.Fields("idconto").Value = F_ContoInvii()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                'TRAZZ
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo errori
                rrcd4.Update()
                'fine TRAZZ

                rrcd2.MoveNext()
                ' rrcd2 has already moved on. The recordset is closed before the next pass reopens
                ' it.
                rrcd4.Close()
                ' Runs after the second transaction, keeping the same pairing as the other branch.
                P_AggiornaLoco(iii, Id_SedeGlobale)
            Loop
        End If
' Normal completion falls through to this label as well, so the cleanup below runs on every path
' after the query opens.
chiudi:
            ' Resume Next lets the closes go ahead even when a recordset is already closed or was
            ' never opened.
            On Error Resume Next
            ' Discards a row left in AddNew state by an error, so Close does not try to save it.
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
            rrcd2.Close()
        Exit Sub
' After the message, no further entries are posted, the entry being written is cancelled and both
' recordsets are closed. The entries already updated stay written.
errori:

        MsgBox(Err.Description)
        ' Clears the error and continues at chiudi, so the method returns without raising to its
        ' caller.
        Resume chiudi
    End Sub
End Class
