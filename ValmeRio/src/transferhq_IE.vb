' Writes or clears exchange-rate difference entries in the partitadoppia table for a transfer, and
' fills the DCDestin combo with contacts. Aggiorna_LggDiffCambiTransfers takes the difference from
' DiffCambioCambiati and the date from Iddate. When a transaction number is already known, it
' deletes that number's rows, then adds two offsetting rows and finally calls P_AggiornaLoco.
' Carica_CoFinanziatore and CaricaDonor each build a query in the shared sql field, load it into
' DCDestin through CaricaCB, and then show the contact held in C_Contatto. The methods share the
' connection cn, the recordset rrcd4 and several form-level C_ fields.
Partial Friend Class Transferhq_IE
    Inherits System.Windows.Forms.Form

    ''//RIFERIMENTO DEL CODICE PER IL RENDICONTO

    Private Sub Aggiorna_LggDiffCambiTransfers()
        '// calcoilo le deifferenze cambio

        On Error GoTo ERR_P_Aggiorna_LGG_Differenze_Cambio_Transfers
        ' Stays 0 when the difference is empty, so the final P_AggiornaLoco call then receives 0.
        Dim DefaultNumerotransazione As Double
        Dim rs As New ADODB.Recordset

        '//devo sapere se è l'aggiornamento di un valore da cambiare oppure è una nuova riga

        If IsNt(DiffCambioCambiati.Text) Then
            If Not IsNt(NumeroTransazioneDC) And Not IsNt(Sede_Passaggio) Then
                sql = "delete from partitadoppia where numerotransazione = " & NumeroTransazioneDC & " and idsede = " & Sede_Passaggio
                cn.Execute(sql)
            End If

        Else

            ' With no number yet, a transfer for another sede reuses the form's own transaction
            ' number. One for the global sede gets a number through AggiornaProgressivoPrimaNota,
            ' shows it, and keeps it in NumeroTransazioneDC so that a later call takes the update
            ' branch.
            If IsNt(NumeroTransazioneDC) Then
                If Sede_Passaggio <> Id_SedeGlobale Then
                    DefaultNumerotransazione = Numerotransazione.Text
                    Sede_PassaggioT = Sede_Passaggio
                Else
                    AggiornaProgressivoPrimaNota(DefaultNumerotransazione)
                    MsgBox(S_InfoRcdNrDC() & DefaultNumerotransazione)
                    NumeroTransazioneDC = DefaultNumerotransazione
                    Sede_PassaggioT = Id_SedeGlobale
                End If
            Else
                ' With an existing number, its rows are deleted before being rewritten, so saving
                ' twice replaces the pair instead of adding a second one.
                DefaultNumerotransazione = NumeroTransazioneDC

                Sede_PassaggioT = Sede_Passaggio

                '//io vorrei cancellare il campo gemello per aggiornare il valore giusto


                sql = "delete from partitadoppia where numerotransazione =" & NumeroTransazioneDC & " and idsede = " & Sede_PassaggioT

                cn.Execute(sql)

            End If
            ' The query only serves to open an updatable recordset on partitadoppia for AddNew; in
            ' ADO, cursor type 1 is keyset and lock type 2 is pessimistic.
            TblOutput = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(TblOutput, cn, 1, 2)
            rrcd4.AddNew()
            rrcd4("idprogetto").Value = 10000001
            rrcd4("dataTransazione").Value = Iddate.Text
            rrcd4("dataFattura").Value = Iddate.Text
            rrcd4("Description").Value = "Differenze cambio"
            rrcd4("Ref_Nr").Value = ""

            ' The first row of the pair is posted to the account from F_ContoTransfers, with the
            ' difference entered as a withdrawal.
            rrcd4("idconto").Value = F_ContoTransfers()
            rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

            rrcd4("DataReport").Value = Iddate.Text

            rrcd4("eurodepositi").Value = 0
            ' Adding 0 turns the text into a number. Example: a difference of 12.5 goes to
            ' europrelievi here and to eurodepositi in the second row, so the two rows balance.
            rrcd4("europrelievi").Value = DiffCambioCambiati.Text + 0


            rrcd4("importodepositi").Value = 0
            rrcd4("importoprelievi").Value = 0

            ' A negative amount is moved to the opposite column with its sign flipped, so stored
            ' amounts are zero or positive. Example: europrelievi -12.5 ends as eurodepositi 12.5
            ' and europrelievi 0.
            If rrcd4("importodepositi").Value < 0 Then
                rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
                rrcd4("importodepositi").Value = 0
            End If

            If rrcd4("importoprelievi").Value < 0 Then
                rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
                rrcd4("importoprelievi").Value = 0
            End If
            If rrcd4("eurodepositi").Value < 0 Then
                rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
                rrcd4("eurodepositi").Value = 0
            End If

            If rrcd4("europrelievi").Value < 0 Then
                rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
                rrcd4("europrelievi").Value = 0
            End If

            rrcd4("IdValuta").Value = C_Valuta_2_C
            rrcd4("Spunta").Value = 0
            rrcd4("Definito").Value = True
            rrcd4("Correzione").Value = 0

            rrcd4("idsede").Value = Sede_PassaggioT

            rrcd4("numerotransazione").Value = DefaultNumerotransazione
            rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C


            ' Rendiconto project ids above 10000001 take their competence sede from the project;
            ' others fall back to C_SedeC.
            If rrcd4("idprogettorendiconto").Value > 10000001 Then
                rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
            Else
                rrcd4("IdSedeCompetenza").Value = C_SedeC
            End If

            ' C_SedeAmm is a form-level value, so this default also holds for the second row and
            ' for later calls.
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeC

            End If
            rrcd4("IdSedeAmm").Value = C_SedeAmm

            ' From here to the end, a failing statement is skipped and execution continues, so
            ' later errors never jump to the label.
            On Error Resume Next
            rrcd4("DValuta").Value = 0
            rrcd4("AValuta").Value = 0
            ' Only for currency id 1001 are the euro amounts copied into the importo columns. For
            ' any other currency importo stays 0, so Darerendiconto and AvereRendiconto below come
            ' out 0.
            If rrcd4("IdValuta").Value = 1001 Then
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value

            End If
            ' Multiplying by 0 means DValuta and AValuta are stored as 0.
            rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
            rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

            ' Report amounts are importo times the rate F_TassoRendiconto gives for the currency,
            ' report date and rendiconto project. TassoCambio holds the inverse of that rate;
            ' example: a rate of 0.8 gives TassoCambio 1.25.
            rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
            rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
            rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

            rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
            rrcd4.Update()

            ' The second row has the same date, currency, number and sedes, but is posted to
            ' C_ContoDiffC with the difference entered as a deposit, mirroring the first row.
            rrcd4.AddNew()
            rrcd4("idprogetto").Value = 10000001
            rrcd4("dataTransazione").Value = Iddate.Text
            rrcd4("dataFattura").Value = Iddate.Text
            rrcd4("Description").Value = "Differenze cambio"
            rrcd4("Ref_Nr").Value = ""

            rrcd4("idconto").Value = C_ContoDiffC
            rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

            rrcd4("DataReport").Value = Iddate.Text

            rrcd4("IdValuta").Value = C_Valuta_2_C
            rrcd4("Definito").Value = True
            rrcd4("importodepositi").Value = 0
            rrcd4("importoprelievi").Value = 0


            rrcd4("importodepositi").Value = 0
            ' Example: a difference of -12.5 becomes europrelievi 12.5 after the sign checks
            ' below, matching eurodepositi 12.5 in the first row.
            rrcd4("eurodepositi").Value = (DiffCambioCambiati.Text + 0)
            rrcd4("europrelievi").Value = 0

            If rrcd4("importodepositi").Value < 0 Then
                rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
                rrcd4("importodepositi").Value = 0
            End If

            If rrcd4("importoprelievi").Value < 0 Then
                rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
                rrcd4("importoprelievi").Value = 0
            End If
            If rrcd4("eurodepositi").Value < 0 Then
                rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
                rrcd4("eurodepositi").Value = 0
            End If

            If rrcd4("europrelievi").Value < 0 Then
                rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
                rrcd4("europrelievi").Value = 0
            End If
            rrcd4("idsede").Value = Sede_PassaggioT

            rrcd4("numerotransazione").Value = DefaultNumerotransazione
            rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            If rrcd4("idprogettorendiconto").Value > 10000001 Then
                rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
            Else
                rrcd4("IdSedeCompetenza").Value = C_SedeC
            End If

            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeC

            End If
            rrcd4("IdSedeAmm").Value = C_SedeAmm

            On Error Resume Next
            rrcd4("DValuta").Value = 0
            rrcd4("AValuta").Value = 0
            If rrcd4("IdValuta").Value = 1001 Then
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value

            End If
            rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
            rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

            rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
            rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


            rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

            rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

            rrcd4.Update()
        End If



' Reached by falling through after normal completion or by an error raised before On Error Resume
' Next. In every case the recordset is closed and P_AggiornaLoco runs, with the global sede rather
' than Sede_PassaggioT.
ERR_P_Aggiorna_LGG_Differenze_Cambio_Transfers:
        If Not Err.Number = 0 Then MsgBox(Err.Description)
        On Error Resume Next
        rrcd4.Close()
        P_AggiornaLoco(DefaultNumerotransazione, Id_SedeGlobale)

    End Sub
    ''' <summary>
    ''' Fills DCDestin with the contacts that have a co-financed budget on the C_ContoSpese_C
    ''' account; without that account the combo is left as it is.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        '// dobbiamo caricare il cassoricerca finanziaria
        If IsNt(C_ContoSpese_C) Then Exit Sub


        ' Grouping by id and name gives one entry per contact, even when it has several budget
        ' rows for the account.
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"

        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoSpese_C
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"

        ' CaricaCB shows nomesocietà in the list and keeps idcontatto as the value.
        CaricaCB(DCDestin, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        ' Reselects the previously chosen contact by looking up its name.
        If Not IsNt(C_Contatto) Then
            DCDestin.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

    End Sub


    ''' <summary>
    ''' Fills DCDestin with contacts labelled by company name and badge, optionally narrowed by the
    ''' bank account. It then selects a contact found by badge or one already held.
    ''' </summary>
    Private Sub CaricaDonor()
        On Error Resume Next
        sql = "SELECT "
        sql = sql & vbCrLf & " contatti.idContatto, "
        sql = sql & vbCrLf & " contatti.NomeSocietà  + ' ' + contatti.Badge as nomesocietà"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " contatti "

        sql = sql & vbCrLf & " INNER JOIN  tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "

        ' The text F_IdTipo returns for C_ContoBanca_C is appended right after the join, so it
        ' must form valid SQL in that place.
        If Not IsNt(C_ContoBanca_C) Then sql = sql & vbCrLf & F_IdTipo(C_ContoBanca_C)

        ' Ordering uses the same expression as the displayed label, so the list is sorted by what
        ' the user sees.
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " contatti.NomeSocietà  + ' ' + contatti.Badge "

        CaricaCB(DCDestin, sql, "nomesocietà", "idcontatto")

' Reached by falling through. Err still holds any error skipped under Resume Next above, and its
' message is shown here.
ERR_CaricaGrid_Fornitori:
        If Not Err.Number = 0 Then MsgBox(Err.Description)
        On Error Resume Next

        ' A badge in N_Badge replaces C_Contatto with the id CaricaLikeValore finds for it;
        ' otherwise the existing C_Contatto is kept.
        If Not IsNt(N_Badge) Then C_Contatto = CaricaLikeValore("contatti", "idcontatto", "badge", N_Badge)

        If Not IsNt(C_Contatto) Then

            ' The text set here is the plain company name, not the name and badge shown in the
            ' list.
            DCDestin.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

    End Sub

End Class
