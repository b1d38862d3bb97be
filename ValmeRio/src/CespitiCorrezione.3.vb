' Writes the form's values to the database through the shared ADO connection cn. Registra_PN adds
' two matching rows to PartitaDoppia for one entry number: one against the account read for the
' selected contact, one against C_Conto, with the same amount on opposite sides. SalvataggioAmm
' adds or updates one row in cespitiammortamenti. Both methods read the form's text boxes and
' class fields such as C_Valuta and Sede_Passaggio, and Registra_PN sets Sede_Passaggio for new
' entries. Each method cancels any pending row and closes its recordset (rrcd4 or rrcd1) in
' Finally, whether the write succeeds or fails.
Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

    Private Sub Registra_PN()
        ' Set only when this call opens a transaction. The Finally block rolls back exactly when
        ' it is still True, which means the commit was not reached.
        Dim InTransazione As Boolean = False
        ' The entry number text is converted to a number here. Below zero takes the new-entry
        ' path: it calls AggiornaProgressivoPrimaNotaserie with iii, books under Id_SedeGlobale
        ' and shows iii in N_pn. That path opens no transaction.
        If N_pn.Text < 0 Then
            AggiornaProgressivoPrimaNotaserie(iii)
            Sede_Passaggio = Id_SedeGlobale
            N_pn.Text = iii
        Else
            ' For an existing entry, all its rows for this office are deleted first and both lines
            ' are written again. Saving twice therefore replaces the entry instead of doubling it.
            ' The delete and the rewrite share one transaction, so a rewrite that fails leaves the
            ' old rows in place.
            iii = N_pn.Text
            cn.BeginTrans()
            InTransazione = True
            sql = "delete from PartitaDoppia where numerotransazione =" & iii & " and idsede = " & Sede_Passaggio
            EseguiSqlComm(sql)
        End If

        ' The recordset is used only as a target for AddNew. Both rows are added through it and
        ' share the office and the number in iii.
        sql = "select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        rrcd4.AddNew()
        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        ' The office of competence comes from Sede_progetto when the project id is above 10000001
        ' and is otherwise C_SedeAmm. The second row repeats the same choice.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then

            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)


        Else

            rrcd4.Fields("idsedecompetenza").Value = C_SedeAmm
        End If

        rrcd4.Fields("idsedeamm").Value = C_SedeAmm

        'Registra Contatto al posto del conto 


        rrcd4.Fields("idContatto").Value = C_Contatto
        ' This row books against the account that IdContoRiLeggi returns for the contact. Group
        ' and project are then derived from that account.
        rrcd4.Fields("idconto").Value = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = DataTransazione.Text

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = iii

        rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
        ' ADO field names ignore case, so this replaces the dataFattura value set above. The
        ' stored invoice date is therefore DataInstallazione.
        rrcd4.Fields("DataFattura").Value = DataInstallazione.Text


        ' Ref_Nr keeps at most the first 40 characters of the title, and Description at most 60.
        rrcd4.Fields("Ref_Nr").Value = Microsoft.VisualBasic.Left(Titolo.Text, 40)
        rrcd4.Fields("Description").Value = Microsoft.VisualBasic.Left(Titolo.Text, 60)


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' This row puts the amount on the prelievi side. The native amount comes from Importo only
        ' for currency ids above 1001; otherwise it stays 0 until the copy from the euro columns
        ' below.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = Importo.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = Euro.Text
        ' Negative amounts move to the other side as positive values. For example, Euro = -50
        ' gives eurodepositi 50 here. The second row then gets europrelievi 50, so the two rows
        ' still mirror each other.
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


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' With currency id 1001, the native columns are copied from the euro columns after the
        ' sign handling, so they end up equal.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        ' Report amounts are the native amounts times the F_TassoRendiconto rate for currency,
        ' report date and project. TassoCambio stores the inverse of that rate. For example, 200
        ' at rate 0.5 gives Darerendiconto 100 and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        ' Each row is saved by its own Update. Only on the replace path can the enclosing
        ' transaction undo a saved row when a later step fails.
        rrcd4.Update()


        ' The second row books the same amounts on the depositi side against C_Conto, with contact
        ' 0.
        rrcd4.AddNew()
        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = DataTransazione.Text

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = Microsoft.VisualBasic.Left(Titolo.Text, 40)
        rrcd4.Fields("Description").Value = Microsoft.VisualBasic.Left(Titolo.Text, 60)

        rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
        rrcd4.Fields("DataFattura").Value = DataInstallazione.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idconto").Value = C_Conto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then

            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)


        Else

            rrcd4.Fields("idsedecompetenza").Value = C_SedeAmm
        End If


        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = Importo.Text
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        rrcd4.Fields("eurodepositi").Value = Euro.Text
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


        ' Only this row can carry a badge. The badge is taken from the contact when F_UsaBadge
        ' accepts the account.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
        End If


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0

        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Update()


        ' The commit comes after the close. Clearing InTransazione at once keeps the Finally block
        ' from rolling back a committed transaction.
        rrcd4.Close()
        If InTransazione Then cn.CommitTrans() : InTransazione = False
        Finally
            ' The recordset is still open here only when an error interrupted the writes, so a
            ' half-filled row is cancelled before closing.
            If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
                If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
                rrcd4.Close()
            End If
            If InTransazione Then cn.RollbackTrans()
        End Try
    End Sub

    Private Sub SalvataggioAmm()


        ' Any failing step, such as date text that cannot be converted, stops the save and the
        ' error is passed to the caller. The recordset is closed and the pending row discarded.


        If IsNt(N_transizione) Then N_transizione = -1


        ' N_riga selects the row to edit. When no row has that idautonumber a new one is added, so
        ' one call both creates and updates.
        With rrcd1

            .Open("select * from cespitiammortamenti where idautonumber = " & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Try

            If .EOF Then

                .AddNew()

            End If


            .Fields("idcespite").Value = Id_Cespite

            ' This holds -1 when the IsNt check above replaced the value.
            .Fields("numerotransazione").Value = N_transizione

            ' Sede_Passaggio is the shared office field that Registra_PN also writes and sets for
            ' new entries.
            .Fields("idsede").Value = Sede_Passaggio

            .Fields("DataInizio").Value = Inizio.Text

            .Fields("DataFine").Value = Fine.Text

            .Fields("idprogetto").Value = C_ProgettoAmm


            .Fields("idconto").Value = C_ContoFondoAmm

            .Fields("idcondizioni").Value = C_Conservazione

            ' The description is built from the raw text of Inizio and Fine, without reformatting
            ' the dates.
            .Fields("descrizione").Value = "Amm. dal " & Inizio.Text & " al " & Fine.Text

            .Fields("IdValuta").Value = C_Valuta

            .Fields("importo").Value = ImportoAmm.Text

            .Fields("Euro").Value = EuroAmm.Text


            ' C_ContoQuotaAmm goes to idcquota, while idconto above holds C_ContoFondoAmm.
            .Fields("idcquota").Value = C_ContoQuotaAmm


            ' The transaction date comes from DataAmm, separate from the DataInizio and DataFine
            ' period.
            .Fields("dataTransazione").Value = DataAmm.Text


            .Update()

            .Close()
            Finally
                ' An open recordset here means an error came before the close above. Any pending
                ' new or edited row is cancelled so it is not left half written.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    If .EditMode <> ADODB.EditModeEnum.adEditNone Then .CancelUpdate()
                    .Close()
                End If
            End Try

        End With


        ' The reset to 0 runs only when the save succeeded.
        N_transizione = 0


    End Sub
End Class
