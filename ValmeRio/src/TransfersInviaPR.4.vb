' Drives a form for entering a transfer to a project: the user picks a project, a competence seat
' and an administrative seat, a currency, amounts and dates, and Command1 checks and posts them.
' The seat handlers share C_SedeC and C_SedeAmm and fill them the same way: the administrative
' seat defaults to the competence seat, and its city is then shown in ComboSedeAmm. Enter and Tab
' key handlers chain focus from the seat combos to DataCombo3 and grossbirr. Load leaves Frame4
' and Frame5 disabled until an administrative seat is committed or confirmed. Load either shows an
' existing record through Visualizza or starts a blank insert, and can prefill from a
' PartitaDoppia transaction given by N_transizione and Sede_Passaggio; FormClosed clears those
' globals.
Partial Friend Class TransfersInviaPR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a committed pick from the list changes C_SedeC, and a null SelectedValue leaves all
    ''' state as it was. Text is then rewritten so the combo shows the chosen city rather than
    ''' whatever was typed.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        ' The administrative seat is copied from the competence seat only while IsNothing.IsNt is
        ' true for C_SedeAmm, so a seat already chosen in ComboSedeAmm is not overwritten by a
        ' later change here.
        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        If Not IsNothing.IsNt(C_SedeC) Then
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' Funzioni.UsaSedeAmm is the same test Load uses to show or hide ComboSedeAmm, so
            ' focus goes there only when that combo is shown, and to DataCombo3 otherwise.
            If Funzioni.UsaSedeAmm Then
                ComboSedeAmm.Focus()
            Else
                DataCombo3.Focus()
            End If
        End If
    End Sub

    Private Sub ComboSede_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' On entering the combo, a project id above 10000001 replaces C_SedeC with
        ' Funzioni.Sede_progetto's seat, overriding an earlier pick. The test is strict, so
        ' 10000050 takes the project's seat while 10000001 itself leaves the choice to the user.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeC = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)

            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If

            If Not IsNothing.IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub ComboSede_KeyPress(eventSender As System.Object, e As KeyPressEventArgs) Handles ComboSede.KeyPress
        ' Codes 13 and 9 are Enter and Tab. Marking the key Handled keeps it from reaching the
        ' combo, then the same seat defaulting as a list pick runs without reading the list.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            If Not IsNothing.IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Committing an administrative seat is what enables Frame4 and Frame5, which Load disables.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        Frame4.Enabled = True
        Frame5.Enabled = True
        DataCombo3.Focus()
    End Sub
    Private Sub ComboSedeAmm_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ' Entering the combo with no administrative seat fills in the competence seat. The text is
        ' then fully selected so typing replaces it.
        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub
    Private Sub ComboSedeAmm_KeyPress(eventSender As System.Object, e As KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            ' Enter or Tab moves on and unlocks the frames only once C_SedeAmm is set; otherwise
            ' focus stays here.
            If Not IsNothing.IsNt(C_SedeAmm) Then
                Frame4.Enabled = True
                Frame5.Enabled = True
                DataCombo3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order. The first failing one focuses its control and ends the click,
    ''' so each click reports one problem, and posting starts only after every check has passed.
    ''' </summary>
    Private Sub Command1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Click
        If Not IsDate(IdDataBilancio.Text) Then
            IdDataBilancio.Focus()
            Exit Sub
        End If
        ' An invalid report date is filled from the balance date and the click ends, so a second
        ' click is needed to post.
        If Not IsDate(Iddate.Text) Then
            Iddate.Text = IdDataBilancio.Text
            Exit Sub
        End If
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' A missing competence seat is taken from the project when the id is above 10000001;
        ' otherwise the user is sent to ComboSede.
        If IsNothing.IsNt(C_SedeC) Then
            If C_progetto_Crendiconto_C > 10000001 Then
                C_SedeC = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)
            Else
                ComboSede.Focus()
                Exit Sub
            End If
        End If

        ' A missing administrative seat gets the competence seat, but the click still stops at
        ' ComboSedeAmm so the default is seen before posting.
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Description.Text) Then
            Description.Focus()
            Exit Sub
        End If
        ' ControllaDate receives both dates, the project and Sede_Passaggio; a false result blocks
        ' posting with the S_WrongDate message.
        If Not Funzioni_datadefinitiva.ControllaDate(IdDataBilancio.Text, Iddate.Text, C_progetto_Crendiconto_C, Sede_Passaggio) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ContoTransfers) Then
            DCBanca1.Focus()
            Exit Sub
        End If

        ' An expense account is demanded only when IsNothing.IsNt is false for Bankcharges.Text.
        If IsNothing.IsNt(C_ContoSpese_C) And Not IsNothing.IsNt(Bankcharges.Text) Then
            DcSpese.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_ContoBanca_C) Then
            DCBanca1.Focus()
            Exit Sub
        End If

        ' For bank accounts where ValutaIdeale.F_UsaContatto is true, a contact in C_contatto is
        ' also required.
        If ValutaIdeale.F_UsaContatto(C_ContoBanca_C) And IsNothing.IsNt(C_contatto) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        TblInput3 = "TransfersHQ"

        If Not Funzioni_datadefinitiva.ControllaDate(IdDataBilancio.Text, Iddate.Text, C_progetto_Crendiconto_C, Sede_Passaggio) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If

        If Not IsNumeric(ExchangeRate.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            ExchangeRate.Focus()
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            NetTransferred.Focus()
            Exit Sub
        End If
        If Not IsNumeric(grossbirr.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            grossbirr.Focus()
            Exit Sub
        End If
        If Not IsNumeric(received.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            received.Focus()
            Exit Sub
        End If

        ' In this file C_Valuta_2_C is set only by DataCombo3's commit and Load's Replicate
        ' branch, so a value of 0 sends the user back to DataCombo3.
        If C_Valuta_2_C = 0 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataCombo3.Focus()
            Exit Sub
        End If
        ' From here any runtime error jumps to ErrSalva. InvertiSegno runs once before the save
        ' calls when Check3 is checked, and ErrSalva calls it once more on failure, so the two
        ' calls pair up.
        On Error GoTo ErrSalva
        If Check3.CheckState = CheckState.Checked Then
            InvertiSegno()
        End If
        'salvo   
        AggLgg_Trasf_HqToHq()
        Close_rrcd()
        Salva_Trasf_HqToHq()
        ' Later errors are raised normally instead of reaching ErrSalva, which would call
        ' InvertiSegno a second time after a save that did succeed.
        On Error GoTo 0


        ' After a successful post the ids and contact are zeroed and the amount fields reset to
        ' "0,00", ready for another entry.
        Numerotransazione.Text = CStr(0)
        Id_Transferhq = 0
        C_contatto = 0
        Iddate.Text = ""
        grossbirr.Text = "0,00"
        NetTransferred.Text = "0,00"
        ExchangeRate.Text = "0,00"
        NetTransferred.Text = "0,00"
        Bankcharges.Text = "0,00"
        received.Text = "0,00"
        Cursor = System.Windows.Forms.Cursors.Default
        Inserimento = False
        ' A form opened on an existing transaction (N_transizione set) closes right after saving.
        If Not IsNothing.IsNt(N_transizione) Then
            N_transizione = 0
            Sede_Passaggio = 0
            Me.Close()
            Exit Sub
        End If

        N_transizione = 0
        Sede_Passaggio = 0
        If Check3.CheckState = CheckState.Checked Then
            Check3.CheckState = CheckState.Unchecked
        End If

        ' Otherwise the form closes when IsLd is true for any of the listed names; if none
        ' matches, it stays open with the cleared fields.
        If IsLd("Find_error") Then
            Close()
            Exit Sub
        End If
        If IsLd("Find_error_badge") Then
            Close()
            Exit Sub
        End If
        If IsLd("MovimentiFiltri_Pd") Then
            Close()
            Exit Sub
        End If
        If IsLd("movimenti_contiNR") Then
            Close()
            Exit Sub
        End If
        If IsLd("e_Transferhq") Then
            Close()
            Exit Sub
        End If
        If Check3.CheckState = CheckState.Checked Then
            Check3.CheckState = CheckState.Unchecked
            Exit Sub
        End If

        If IsLd("movimentisal") Then
            Close()
            Exit Sub
        End If
        If IsLd("correzione_contabilità") Then
            Close()
            Exit Sub
        End If
        If IsLd("MovimentiFiltri_Pd") Then
            Close()
            Exit Sub
        End If
        If IsLd("movimenti_contabilità_Cerca") Then
            Close()
            Exit Sub
        End If
        If IsLd("movimentisal") Then
            Close()
            Exit Sub
        End If
        If IsLd("e_Transferhq") Then
            Close()
            Exit Sub
        End If
        If IsLd("movimentiBadge_filtra") Then
            Close()
            Exit Sub
        End If
        If IsLd("movimenti_Badge") Then
            Close()
            Exit Sub
        End If
        If IsLd("movimenti_mastri_trasf") Then
            Close()
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrSalva:
        ' A failed posting keeps the entry on screen, with the signs as they were typed.
        Cursor = System.Windows.Forms.Cursors.Default
        If Check3.CheckState = CheckState.Checked Then InvertiSegno()
        ' The click ends here, so the typed values remain on screen for another attempt.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub
    Private Sub Command4_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The currency id stored here is the value Command1 requires to be nonzero.
        C_Valuta_2_C = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        grossbirr.Focus()
    End Sub

    Private Sub DataCombo3_KeyPress(eventSender As System.Object, e As KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            grossbirr.Focus()
        End If
    End Sub

    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave


    End Sub
    Private Sub Description_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Description.Enter
        Dim Obj As System.Windows.Forms.TextBox
        Obj = Description
        ' Selecting the whole text lets typing replace it.
        Obj.Select(0, Len(Obj.Text))
        Obj = Nothing
    End Sub

    Private Sub Description_KeyPress(eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab moves to DCBanca1 only once a description exists; an empty one keeps focus
        ' here.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(Description.Text) Then DCBanca1.Focus()
        End If
    End Sub
    Private Sub ExchangeRate_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ExchangeRate.Enter
        ' A non-numeric gross amount is reset to "0,00" so the division below has a number to work
        ' with.
        If Not IsNumeric(grossbirr.Text) Then
            grossbirr.Text = "0,00"
        End If
        ' The rate is recomputed on entry as gross over net, to six decimals: a grossbirr of 1500
        ' and a NetTransferred of 1000 give 1.5 shown as 1.500000 in the current number format. A
        ' zero or non-numeric net amount leaves the rate as typed, avoiding division by zero.
        If IsNumeric(NetTransferred.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
            ExchangeRate.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)
        End If
    End Sub

    Private Sub ExchangeRate_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles ExchangeRate.Leave
        ' Dots become commas, so "1.25" becomes "1,25", the same form as the "0,00" values the
        ' code writes. A value still not numeric is reselected and keeps focus. Frame5 is shown
        ' either way.
        ExchangeRate.Text = Replace(ExchangeRate.Text, ".", ",")
        If Not IsNumeric(ExchangeRate.Text) Then
            With ExchangeRate
                .Select(0, Len(.Text))
            End With
            ExchangeRate.Focus()
        End If
        Frame5.Visible = True
    End Sub

    Private Sub TransfersInviaPR_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, any step that fails, such as a query, is skipped and loading
        ' continues.
        On Error Resume Next

        Check3.CheckState = CheckState.Unchecked
        C_SedeAmm = 0
        ' Sede_Passaggio is set to 0 when unset, because it is concatenated into the SQL below and
        ' passed to ControllaDate.
        If IsNothing.IsNt(Sede_Passaggio) Then
            Sede_Passaggio = 0
        End If

        Carica_Conti_C()

        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "
        TblInput = TblInput & " ORDER BY Valute.Descrizione"
        CaricaValoriControlli.CaricaCB(DataCombo3, TblInput, "descrizione", "id")

        'testo con combo


        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        ComboSede.Text = "Seleziona"
        C_SedeC = 0

        ' The competence seat starts from C_SedeCompetenza when that is set, otherwise from 0, and
        ' ComboSede shows the matching city.
        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            C_SedeC = C_SedeCompetenza
        End If
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)

        'lato contabile
        PD_ContoPrestitiPr = Funzioni_leggi_conto_fornitori.F_ContoPrestitiAProgetti
        ' The transfer account falls back to F_ContoTransfers when F_ContoPrestitiAProgetti gives
        ' nothing.
        If IsNothing.IsNt(PD_ContoPrestitiPr) Then

            PD_ContoPrestitiPr = Funzioni_leggi_conto_fornitori.F_ContoTransfers
        End If

        DcTransfer.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", PD_ContoPrestitiPr)
        ' With a project preset, the form takes that project and calls Visualizza. With a nonzero
        ' Id_Transferhq, it shows that record with Inserimento False. Otherwise it clears the ids
        ' and starts an insert.
        If Not IsNothing.IsNt(Id_Progetto) Then
            C_progetto_Crendiconto_C = Id_Progetto
            C_progetto_C = Id_Progetto



            Visualizza()

        ElseIf Id_Transferhq <> 0 Then
            Inserimento = False
            Visualizza()
        Else
            'Inserisci
            C_SedeC = 0
            C_progetto_Crendiconto_C = 0
            C_progetto_C = 0
            C_progetto_C = 0
            C_ContoBanca_C = 0
            C_ContoSpese_C = 0
            Numerotransazione.Text = CStr(0)


            Inserimento = True


        End If
        ' Both frames stay disabled until ComboSedeAmm commits a seat or confirms one with Enter
        ' or Tab.
        Frame4.Enabled = False
        Frame5.Enabled = False
        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        TraduciFormTransfersInviaPR()
        C_SedeOrigine = 0
        C_SedeDestino = 0
        C_contatto = 0
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)

        ' When UsaSedeAmm is false, ComboSedeAmm and its label are hidden, and the seat handlers
        ' send focus past it to DataCombo3.
        If Funzioni.UsaSedeAmm Then
            ComboSedeAmm.Visible = True
            Label14.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label14.Visible = False

        End If
        With DcTransfer
            .Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", Funzioni_leggi_conto_fornitori.F_ContoTransfers)
        End With
        If Not IsNothing.IsNt(N_transizione) Then
            ' For an existing transaction, the first PartitaDoppia row with this number and seat
            ' supplies the balance date, the report date and the project. Both values are
            ' concatenated into the SQL text through CStr.
            sql = "SELECT * FROM PartitaDoppia "
            sql = sql & vbNewLine & " WHERE NumeroTransazione = " & CStr(N_transizione)
            sql = sql & vbNewLine & " and idsede = " & CStr(Sede_Passaggio)
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                IdDataBilancio.Text = rrcd0.fields("dataTransazione").Value
                Iddate.Text = rrcd0.fields("DataReport").Value
                C_progetto_Crendiconto_C = rrcd0.fields("idprogettorendiconto").Value
            End If
            rrcd0.Close()
        End If

        If Not IsNothing.IsNt(N_transizione) Then
            sql = "SELECT * FROM PartitaDoppia "
            sql = sql & vbNewLine & " WHERE NumeroTransazione = " & CStr(N_transizione)
            sql = sql & vbNewLine & " and idsede = " & CStr(Sede_Passaggio)
            ' A second query takes the contact from the first row of the same transaction whose
            ' idContatto is above 0, and shows its name in DcDonor.
            sql = sql & vbNewLine & " and idContatto > 0 "
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then

                C_contatto = rrcd0.fields("IdContatto").Value
                DcDonor.Text = CaricaValoriControlli.CaricaValore("Contatti", "Nomesocietà +' ' +Badge", "idcontatto", C_contatto)


            End If
            rrcd0.Close()
        End If
        Dim DATA1 As Date
        Dim DATA2 As Date


        ' When both dates and the project are known, ControllaDate is checked at load, and a false
        ' result closes the form before any editing.
        If Not IsNothing.IsNt(IdDataBilancio.Text) And Not IsNothing.IsNt(Iddate.Text) And Not IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DATA1 = IdDataBilancio.Text
            DATA2 = Iddate.Text

            If Not Funzioni_datadefinitiva.ControllaDate(DATA1, DATA2, C_progetto_Crendiconto_C, Sede_Passaggio) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
                Me.Close()
                Exit Sub

            End If
        End If
        ' The Replicate prefill copies project, currency and seats from the Id_ globals. It then
        ' zeroes those globals and empties the transaction number, so each value is used only
        ' once.
        If IsLd("i_partita_doppiaAmantiXls") And Not IsNothing.IsNt(Id_Valuta) And Replicate = True Then
            C_progetto_Crendiconto_C = Id_Progetto
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            C_Valuta_2_C = Id_Valuta
            DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)

            C_SedeAmm = Id_SedeAmm
            C_SedeC = Id_SedeAmm
            ' The same rule as elsewhere applies: a project id above 10000001 supplies the
            ' competence seat, while the administrative seat keeps Id_SedeAmm.
            If Id_Progetto > 10000001 Then
                C_SedeC = Funzioni.Sede_progetto(Id_Progetto)

            End If
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)

            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            DcTransfer.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", Funzioni_leggi_conto_fornitori.F_ContoTransfers)

            Id_conto = 0
            Id_Progetto = 0
            Id_SedeAmm = 0
            Id_Valuta = 0
            Numerotransazione.Text = ""

            Iddate.Focus()

        End If
        ' Replicate is cleared on every load, so the prefill needs it set again before the next
        ' opening.
        Replicate = False
        If Not IsNothing.IsNt(Id_Transferhq) Then
            Visualizza()
        End If
        IdDataBilancio.Focus()


    End Sub

    Private Sub TransfersInviaPR_FormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' Clearing these globals stops the next opening of the form from reloading this
        ' transaction or record; any error here is ignored.
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0

        Back_Form()

    End Sub

    Private Sub Grossbirr_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles grossbirr.Enter
        Dim Obj As System.Windows.Forms.TextBox
        Obj = grossbirr
        ' Selecting the whole amount lets a new value replace it when typed.
        Obj.Select(0, Len(Obj.Text))
        Obj = Nothing
    End Sub


End Class
