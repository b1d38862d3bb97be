' Closes an accounting period by posting closing and opening double-entry rows into PartitaDoppia
' from the balances held in the chiusura table on cn_temp. Aggiorna_Lgg first stamps the date
' typed in DataDefinitiva on the contatorepd row. For each non-zero balance it then posts a
' closing pair: one row reversing the balance on its own account and one on IDC_Partita. Balances
' with IDC_Partita_Apertura > 0 then get an opening pair dated the next day. Both passes share one
' cn transaction, and transaction numbers come from AggiornaProgressivoPrimaNotaserie, with the
' used range passed to P_AggiornaLocoSerie.
Partial Friend Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form
#Region "Procedure"

    ''' <summary>
    ''' Runs the whole closing in one call. It validates the date, updates contatorepd, runs the
    ''' closing pass and then the opening pass, commits, and finally rebuilds the balance queries
    ''' through CreaQueryBilanci. Each posted row is built in full on rrcd4 and saved with Update
    ''' before the next AddNew.
    ''' </summary>
    Private Sub Aggiorna_Lgg()
        Dim df As Double
        Dim I As Date
        Dim NumContatori As Double

        ' An invalid date stops everything before any table is touched, and focus returns to the
        ' field so the user can correct it.
        If Not IsDate(DataDefinitiva.Text) Then
            MsgBox(S_WrongDate)
            DataDefinitiva.Focus()
            Exit Sub
        End If
        NumContatori = 0
        ' contatorepd is treated as a single-row table: when it is empty a new row is added,
        ' otherwise the first row is used.
        rrcd0.Open("contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        With rrcd0
            If .EOF Then
                .AddNew()
            Else
                .MoveFirst()
            End If
            ' The stored Contatore starts the total shown in the Contatore label. A null value
            ' leaves it at 0.
            If Not IsDBNull(.Fields("Contatore").Value) Then NumContatori = .Fields("Contatore").Value
            ' Iddate and its Update happen before cn.BeginTrans, so a later rollback of the
            ' entries leaves this date written.
            .Fields("Iddate").Value = CDate(DataDefinitiva.Text)
            .Update()
            .Close()
        End With

        ProgressBar1.Visible = True
        ProgressBar2.Visible = True
        ApriDbSede.Apri_SCTemp()

        TblInput = "chiusura"

        ' Every row of chiusura is read in the closing pass. Zero balances are filtered inside the
        ' loop, not by the query.
        rrcd0.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Passo_attuale1 = 0
        ProgressBar1.Value = 0
        ' MoveLast on the keyset cursor comes before RecordCount is read, and MoveFirst is done
        ' again before the loop. With 8 rows and a Maximum of 100, Passi1 is 12.5 per row.
        rrcd0.MoveLast()
        Passi1 = ProgressBar1.Maximum / rrcd0.RecordCount
        ' NumContatori becomes the stored counter plus the chiusura rows, and the opening pass
        ' adds its own count later. With a counter of 40 and 25 rows, the label reads "df di 65"
        ' during closing.
        NumContatori = NumContatori + rrcd0.RecordCount
        ProgressBar1.Value = 0
        ' The idtransazione = 0 filter opens PartitaDoppia only as a target for AddNew. New rows
        ' are appended without loading the existing ones.
        TblOutput = "Select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The closing and opening entries are written in one transaction. From here any run-time
        ' error jumps to AggInsUtil, which rolls them all back and passes the error on.
        cn.BeginTrans()
        On Error GoTo AggInsUtil

        rrcd0.MoveFirst()

        Do While Not rrcd0.EOF
            ' A row is skipped only when both importo and Euro are non-numeric or zero. Importo 0
            ' with Euro 5 is posted, and so is importo 5 with Euro 0. A skipped row still advances
            ' the progress bar.
            If (Not IsNumeric(rrcd0.Fields("importo").Value) OrElse rrcd0.Fields("importo").Value = 0) And (Not IsNumeric(rrcd0.Fields("Euro").Value) OrElse rrcd0.Fields("Euro").Value = 0) Then

            Else
                'Definizione numero di transazione
                AggiornaProgressivoPrimaNotaserie(df)
                Me.Enabled = True
                'Identificazione primo e ultimo numero 
                If IsNt(NrInizio) Then NrInizio = df
                NrInizioC = NrInizio
                NrFine = df
                Contatore.Text = df & " di " & NumContatori
                Contatore.Refresh()
                ' The handler stays in force for the opening loop too.
                On Error GoTo AggInsUtil
                'Annullamento delle precedenti  scritture
                rrcd4.AddNew()
                ' The first row of the pair goes on the balance's own account and keeps its
                ' contact. A null idContatto becomes 0.
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                Else
                    rrcd4.Fields("idContatto").Value = 0
                End If
                rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdMacro").Value
                ' idprogetto comes from the account through Progetto_Collegato, while
                ' idprogettorendiconto is copied from the balance row.
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd4.Fields("DataReport").Value = rrcd4.Fields("dataTransazione").Value

                ' idsede is the global site for every row written, while the two competence and
                ' administrative site ids are copied from the balance.
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = df
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("Description").Value = "Chiusura periodo contabile"
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                ' Correzione, Spunta and Definito are set on all four kinds of rows this method
                ' writes.
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Spunta").Value = True
                rrcd4.Fields("Definito").Value = True
                ' The closing entry reverses the balance on the account itself. Euro = 150 posts
                ' europrelievi 150 here, and eurodepositi 150 on the IDC_Partita row below. Euro =
                ' -80 posts eurodepositi 80 here and europrelievi 80 on the counterpart. The
                ' importo columns follow the sign of Euro, not their own. When Euro is 0, they
                ' follow the sign of importo.
                If (rrcd0.Fields("Euro").Value > 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value > 0)) Then
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importo").Value
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Euro").Value
                End If

                ' The DValuta column goes to AValuta when positive and to DValuta as a positive
                ' number when negative, following the same reversal as Euro. A DValuta of 0 sets
                ' neither column.
                If (rrcd0.Fields("DValuta").Value > 0) Then
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If

                If (rrcd0.Fields("Euro").Value < 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value < 0)) Then
                    rrcd4.Fields("importodepositi").Value = (rrcd0.Fields("importo").Value * -1)
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = (rrcd0.Fields("Euro").Value * -1)
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If (rrcd0.Fields("DValuta").Value < 0) Then
                    rrcd4.Fields("DValuta").Value = (rrcd0.Fields("DValuta").Value * -1)
                    rrcd4.Fields("AValuta").Value = 0
                End If

                ' Badge is copied only when F_UsaBadge accepts the account of the row being built.
                ' The counterpart row tests its own account, so the two rows of a pair can differ.
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                    rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                ' For IdValuta 1001 the importo columns are overwritten with the euro columns, so
                ' both sets carry the Euro amounts.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                With rrcd4
                    .Fields("Darerendiconto").Value = 0
                    .Fields("AvereRendiconto").Value = 0
                    ' IsoValuta is resolved from the report currency of idprogettorendiconto.
                    ' TassoCambio is fixed at 1 and both rendiconto columns are set to 0.
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1
                End With
                rrcd4.Update()

                ' The counterpart row goes on IDC_Partita, with IdGruppo looked up through
                ' Conto_Collegato and no contact, so the pair balances.
                rrcd4.AddNew()
                rrcd4.Fields("idconto").Value = rrcd0.Fields("IDC_Partita").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd4.Fields("idContatto").Value = 0
                C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd4.Fields("DataReport").Value = rrcd4.Fields("dataTransazione").Value
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = df
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("Description").Value = "Chiusura periodo contabile"
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Spunta").Value = True
                rrcd4.Fields("Definito").Value = True
                ' This row mirrors the first row: a positive Euro of 150 is posted as eurodepositi
                ' 150 here, against europrelievi 150 on the account row.
                If (rrcd0.Fields("Euro").Value > 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value > 0)) Then
                    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importo").Value
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("Euro").Value
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If (rrcd0.Fields("DValuta").Value > 0) Then
                    rrcd4.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    rrcd4.Fields("AValuta").Value = 0
                End If

                If (rrcd0.Fields("Euro").Value < 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value < 0)) Then
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = (rrcd0.Fields("importo").Value * -1)
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = (rrcd0.Fields("Euro").Value * -1)
                End If

                If (rrcd0.Fields("DValuta").Value < 0) Then
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = (rrcd0.Fields("DValuta").Value * -1)
                End If
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                    rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If

                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                With rrcd4
                    .Fields("Darerendiconto").Value = 0
                    .Fields("AvereRendiconto").Value = 0
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1
                End With

                rrcd4.Update()
            End If
            ' The bar wraps instead of overflowing. With a step of 12.5 and a Maximum of 100, the
            ' value climbs to 100, and the next row resets it to 0 because 100 + 12.5 would exceed
            ' the Maximum. Assigning the Double to Value rounds it to an Integer.
            Passo_attuale1 = Passo_attuale1 + Passi1
            If (Passo_attuale1 + Passi1 > ProgressBar1.Maximum) Then
                Passo_attuale1 = 0
            End If
            ProgressBar1.Value = Passo_attuale1
            On Error GoTo AggInsUtil
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd4.Close()
        ' The closing-pass number range is recorded before NrInizio and NrFine are cleared, so the
        ' opening pass starts a fresh range. NrInizioC still holds the closing start.
        P_AggiornaLocoSerie(NrInizio, NrFine, Id_SedeGlobale)
        NrInizio = Nothing
        NrFine = Nothing

        TblOutput = "Select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The opening pass covers only balances that name an opening counterpart account in
        ' IDC_Partita_Apertura.
        TblInput = "select * from chiusura where IDC_Partita_Apertura> 0"
        rrcd0.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar2.Value = 0

        rrcd0.MoveLast()
        Passo_attuale1 = 0
        ' The opening pass uses ProgressBar2 with its own step, and its row count is added to
        ' NumContatori for the label.
        Passi1 = ProgressBar2.Maximum / rrcd0.RecordCount
        NumContatori = NumContatori + rrcd0.RecordCount
        ProgressBar2.Visible = True

        rrcd0.MoveFirst()
        Do While Not rrcd0.EOF
            I = DateSerial(Year(DataDefinitiva.Text), Month(DataDefinitiva.Text), Day(DataDefinitiva.Text) + 1)
            If (Not IsNumeric(rrcd0.Fields("importo").Value) OrElse rrcd0.Fields("importo").Value = 0) And (Not IsNumeric(rrcd0.Fields("Euro").Value) OrElse rrcd0.Fields("Euro").Value = 0) Then

            Else

                AggiornaProgressivoPrimaNotaserie(df)
                If IsNt(NrInizio) Then NrInizio = df
                NrFine = df
                Contatore.Text = df & " di " & NumContatori
                Contatore.Refresh()
                ' The opening row on the account restores the balance with its original sign: a
                ' positive Euro becomes eurodepositi. Its dates are I, not the balance's
                ' dataTransazione.
                rrcd4.AddNew()
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdMacro").Value
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                Else
                    rrcd4.Fields("idContatto").Value = 0
                End If
                C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = df
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("DataReport").Value = I
                rrcd4.Fields("dataTransazione").Value = I
                rrcd4.Fields("Description").Value = "Apertura periodo contabile"
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Spunta").Value = True
                rrcd4.Fields("Definito").Value = True

                ' These sign rules match the counterpart of the closing pair, so the opening row
                ' undoes that row's effect on the account.
                If (rrcd0.Fields("Euro").Value > 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value > 0)) Then
                    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importo").Value
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("Euro").Value
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If (rrcd0.Fields("DValuta").Value > 0) Then
                    rrcd4.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    rrcd4.Fields("AValuta").Value = 0
                End If

                If (rrcd0.Fields("Euro").Value < 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value < 0)) Then
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = (rrcd0.Fields("importo").Value * -1)
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = (rrcd0.Fields("Euro").Value * -1)
                End If

                If (rrcd0.Fields("DValuta").Value < 0) Then
                    rrcd4.Fields("AValuta").Value = (rrcd0.Fields("DValuta").Value * -1)
                    rrcd4.Fields("DValuta").Value = 0
                End If

                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                    rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If

                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                With rrcd4
                    .Fields("Darerendiconto").Value = 0
                    .Fields("AvereRendiconto").Value = 0
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1
                End With
                rrcd4.Update()
                ' The counterpart's account ends as IDC_Partita_Apertura, assigned after the
                ' Id_contoApertura lookup. IdGruppo and idprogetto follow from that final account.
                rrcd4.AddNew()
                rrcd4.Fields("idconto").Value = Id_contoApertura()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


                rrcd4.Fields("idconto").Value = rrcd0.Fields("IDC_Partita_Apertura").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd4.Fields("idContatto").Value = 0
                C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = df
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("DataReport").Value = I
                rrcd4.Fields("dataTransazione").Value = I
                rrcd4.Fields("Description").Value = "Apertura periodo contabile"
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Spunta").Value = True
                rrcd4.Fields("Definito").Value = True
                ' The counterpart takes the opposite side: a positive Euro goes to europrelievi
                ' and a negative Euro goes to eurodepositi as its absolute value.
                If (rrcd0.Fields("Euro").Value > 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value > 0)) Then
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importo").Value
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Euro").Value
                End If
                If (rrcd0.Fields("Euro").Value < 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value < 0)) Then
                    rrcd4.Fields("importodepositi").Value = (rrcd0.Fields("importo").Value * -1)
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = (rrcd0.Fields("Euro").Value * -1)
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                ' A negative DValuta becomes a positive DValuta and a positive one goes to
                ' AValuta. This matches the first row of the closing pair.
                If (rrcd0.Fields("DValuta").Value < 0) Then
                    rrcd4.Fields("DValuta").Value = (rrcd0.Fields("DValuta").Value * -1)
                    rrcd4.Fields("AValuta").Value = 0
                End If

                If (rrcd0.Fields("DValuta").Value > 0) Then
                    rrcd4.Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                    rrcd4.Fields("DValuta").Value = 0
                End If
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                    rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                With rrcd4
                    .Fields("Darerendiconto").Value = 0
                    .Fields("AvereRendiconto").Value = 0
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1
                End With
                rrcd4.Update()
                rrcd4.Update()
            End If
            Passo_attuale1 = Passo_attuale1 + Passi1
            If (Passo_attuale1 + Passi1 > ProgressBar2.Maximum) Then
                Passo_attuale1 = 0
            End If
            ProgressBar2.Value = Passo_attuale1
            rrcd0.MoveNext()
        Loop
        ' The commit happens only after both passes finish. Execution then falls through into
        ' Uscita for cleanup.
        cn.CommitTrans()

' Resume Next lets cleanup continue past recordsets that are already closed.
Uscita:
        On Error Resume Next
        rrcd0.Close() : rrcd20.Close() : rrcd4.Close()
        Close_rrcd()
        ' After the opening pass, NrInizio and NrFine hold only the opening-pass numbers, and this
        ' call records that second range.
        P_AggiornaLocoSerie(NrInizio, NrFine, Id_SedeGlobale)

        CreaQueryBilanci()
        Exit Sub

' A failed statement drops the pending row and every entry of the run, and the error goes to the
' caller, which stops the closing.
AggInsUtil:
        ' The exception is captured before any cleanup call can overwrite Err.
        Dim exErr As Exception = Err.GetException()
        ' A row started with AddNew but not yet updated is cancelled first, so the rollback and
        ' closing do not meet a pending edit.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        cn.RollbackTrans()
        Close_rrcd()
        ' Rethrowing hands the original exception to the caller, and the Uscita cleanup is not run
        ' on this path.
        Throw exErr


    End Sub

#End Region
End Class
