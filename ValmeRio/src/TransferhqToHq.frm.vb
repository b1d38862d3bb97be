' Runs a data-entry form that records a transfer of funds: a gross amount, a net amount, an
' exchange rate and optional bank charges, booked against a project, a site and accounts. Load
' fills the combo boxes and picks a start mode from shared variables set by the caller: an
' existing transaction number, a project id, a record id or replicate mode. FormClosed clears
' those variables again. Key and focus handlers lead the user through the fields in order and keep
' the exchange rate equal to gross divided by net. Command1 validates every field, runs the save
' routines, then either closes the form or clears it for another entry, depending on which other
' forms are open.
Imports ADODB

Partial Class TransferhqToHq
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from Id_Progetto in Load next to C_progetto_Crendiconto_C, and reset to 0 for a new
    ''' entry; the validation and save steps here read C_progetto_Crendiconto_C instead.
    ''' </summary>
    Dim C_progetto_C As Double '(è il progetto della sede competente C_SedeCompetenza)


    ''' <summary>
    ''' Validates the fields in screen order. The first field that fails gets focus and the handler
    ''' exits, so nothing is saved until every check passes.
    ''' </summary>
    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        If Not IsDate(IdDataBilancio.Text) Then
            IdDataBilancio.Focus()
            Exit Sub
        End If
        ' A missing report date is not an error: it takes the balance date.
        If Not IsDate(Iddate.Text) Then
            Iddate.Text = IdDataBilancio.Text
        End If



        If IsNt(C_progetto_Crendiconto_C) = True Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' When no site is chosen, a project id above 10000000 lets Sede_progetto supply the site.
        ' Any lower id forces the user to pick one from ComboSede.
        If IsNt(C_SedeC) = True Then
            If C_progetto_Crendiconto_C > 10000000 Then
                C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
            Else
                ComboSede.Focus()
                Exit Sub
            End If
        End If

        ' The admin site is defaulted to the competent site, but the handler still exits with
        ' ComboSedeAmm focused, so the user sees the default and must click again to save.
        If IsNt(C_SedeAmm) = True Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Focus()
            Exit Sub
        End If

        If IsNt(Description.Text) = True Then
            Description.Focus()
            Exit Sub
        End If

        If Not ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) Then   '- ControllaDate deve funzionare sulla data bilancio
            MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If

        If IsNt(F_ContoTransfersDaLoco()) = True Then
            DCBanca1.Focus()
            Exit Sub
        End If

        ' An expense account is required only when Bankcharges holds a value.
        If IsNt(C_ContoSpese_C) = True Then
            If IsNt(Bankcharges.Text) = False Then
                DcSpese.Focus()
                Exit Sub
            End If
        End If

        If IsNt(C_ContoBanca_C) = True Then
            DCBanca1.Focus()
            Exit Sub
        End If

        ' TblInput3 is shared state and is set here, before the save routines below run.
        TblInput3 = "TransfersHQ"
        If Not ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) Then   '- ControllaDate deve funzionare sulla data bilancio
            MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If

        If IsNumeric(ExchangeRate.Text) = False Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            ExchangeRate.Focus()
            Exit Sub
        End If


        If IsNumeric(NetTransferred.Text) = False Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If IsNumeric(NetTransferred.Text) = False Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            NetTransferred.Focus()
            Exit Sub
        End If

        If IsNumeric(grossbirr.Text) = False Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            grossbirr.Focus()
            Exit Sub
        End If

        If IsNumeric(received.Text) = False Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            received.Focus()
            Exit Sub
        End If

        ' C_Valuta_2_C is filled only by DataCombo3_SelectionChangeCommitted (or by replicate mode
        ' in Load), so 0 means no currency was picked.
        If C_Valuta_2_C = 0 Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            DataCombo3.Focus()
            Exit Sub
        End If

        Me.Cursor = Cursors.AppStarting
        ' InvertiSegno runs before the save calls, so they see whatever it changes.
        If Check3.CheckState = CheckState.Checked Then
            InvertiSegno()
        End If

        ' These three calls run in this fixed order: AggLgg_Trasf_HqToHq, then Close_rrcd, then
        ' Salva_Trasf_HqToHq.
        AggLgg_Trasf_HqToHq()
        Close_rrcd()
        Salva_Trasf_HqToHq()

        ' After saving, the amounts go back to zero and Inserimento is set to False, ready for the
        ' next entry. The literals use a comma as the decimal separator, the same one
        ' ExchangeRate_Leave converts to.
        Numerotransazione.Text = CStr(0)
        Id_Transferhq = 0
        Me.Cursor = Cursors.Default



        C_Contatto = 0


        DataCombo2.Text = ""
        grossbirr.Text = "0,00"
        NetTransferred.Text = "0,00"
        ExchangeRate.Text = "0,00"
        NetTransferred.Text = "0,00"
        Bankcharges.Text = "0,00"
        received.Text = "0,00"
        Inserimento = False

        ' When the form was opened for an existing transaction number, the shared transaction and
        ' site values are cleared and the form closes, so the next opening starts clean.
        If IsNt(N_transizione) = False Then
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

        ' The form closes when one of these other forms is open. Find_error_badge is the
        ' exception: the form stays open. If none of them is open, the form also stays open with
        ' cleared fields for another transfer.
        If IsLd("Find_error") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("Find_error_badge") = True Then
            Exit Sub
        End If

        If IsLd("MovimentiFiltri_Pd") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_contiNR") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("e_Transferhq") = True Then
            Me.Close()
            Exit Sub
        End If

        If Check3.CheckState = CheckState.Checked Then
            Check3.CheckState = CheckState.Unchecked
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimentisal") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("correzione_contabilità") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("MovimentiFiltri_Pd") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_contabilità_Cerca") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimentisal") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("e_Transferhq") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimentiBadge_filtra") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_Badge") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_mastri_trasf") = True Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("i_partita_doppiaAmantiXls") = True Then
            Me.Close()
            Exit Sub
        End If


    End Sub

    Private Sub Command4_Click(sender As Object, e As EventArgs) Handles Command4.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Stores the chosen currency id, which Command1 requires to be non-zero, then moves focus to
    ''' the gross amount. A null selection is ignored.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Valuta_2_C = CDbl(DataCombo3.SelectedValue)
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        grossbirr.Focus()
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        ' Enter (13) or Tab (9) is swallowed through Handled and moves focus to the gross amount
        ' instead.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True ' TAB --> CR
            grossbirr.Focus()
        End If
    End Sub

    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

    End Sub

    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter

        With Description

            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' Focus moves on to the bank account only when a description has been typed; with an empty
        ' box, focus stays.
        If KeyAscii = 13 Or KeyAscii = 9 Then ' * CR o TAB

            eventArgs.Handled = True

            If IsNt(Description.Text) = True Then Exit Sub

            DCBanca1.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Recomputes the rate as gross / net to six decimals each time the field is entered. A
    ''' non-numeric gross is first reset to zero; for example, 1500 / 1200 gives 1,250000.
    ''' </summary>
    Private Sub ExchangeRate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExchangeRate.Enter

        If IsNumeric(grossbirr.Text) = False Then

            grossbirr.Text = "0,00"

        End If

        If IsNt(NetTransferred.Text) = True Then Exit Sub

        ExchangeRate.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)

    End Sub

    Private Sub ExchangeRate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExchangeRate.Leave

        ' Dots become commas so that IsNumeric and later conversions read the value with a comma
        ' decimal separator. A value that still isn't numeric is selected and keeps focus.
        ExchangeRate.Text = Replace(ExchangeRate.Text, ".", ",")

        If IsNumeric(ExchangeRate.Text) = False Then

            With ExchangeRate

                .Select(0, Len(.Text))

            End With

            ExchangeRate.Focus()

        End If

        ' Frame5 is shown once the rate field is left; Load only disabled it and left its
        ' visibility unchanged.
        Frame5.Visible = True

    End Sub

    Private Sub TransferhqToHq_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' With On Error Resume Next, any failing statement in Load is skipped and execution
        ' continues with the next one. For example, a missing Conti row leaves DcTransfer
        ' unchanged instead of raising an error.
        On Error Resume Next
        C_SedeAmm = 0
        If IsNt(Sede_Passaggio) = True Then
            Sede_Passaggio = 0
        End If

        Carica_Conti_C()

        ' Only projects whose chiuso flag is 0 or null are offered.
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        On Error Resume Next

        TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "
        TblInput = TblInput & " ORDER BY Valute.Descrizione"
        CaricaCB(DataCombo3, TblInput, "descrizione", "id")

        On Error Resume Next
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next

        ' The site combo shows the C_SedeCompetenza site when that variable is set; otherwise it
        ' shows the placeholder text and C_SedeC stays 0.
        ComboSede.Text = "Seleziona"
        C_SedeC = 0
        If IsNt(C_SedeCompetenza) = False Then
            C_SedeC = C_SedeCompetenza
        End If

        If IsNt(C_SedeC) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If
        On Error Resume Next

        ' Reads the name of the account returned by F_ContoTransfersDaLoco. The CaricaValore call
        ' further down replaces this text with the name joined to contoreport.
        TblInput = "select * from Conti where IdConto = "
        TblInput = TblInput & F_ContoTransfersDaLoco()
        Dim rs As New Recordset
        rs.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        DcTransfer.Text = rs.Fields("nomeconto").Value
        rs.Close()

        ' Three start modes: a given project id is copied in and shown; otherwise a non-zero
        ' Id_Transferhq opens an existing record for editing; otherwise the project, site and
        ' accounts are reset for a new entry.
        If IsNt(Id_Progetto) = False Then
            C_progetto_Crendiconto_C = Id_Progetto
            C_progetto_C = Id_Progetto
            Visualizza()
        Else
            If Id_Transferhq <> 0 Then
                Inserimento = False
                Visualizza()
            Else
                C_SedeC = 0
                C_progetto_Crendiconto_C = 0
                C_progetto_C = 0
                C_progetto_C = 0
                C_ContoBanca_C = 0
                C_ContoSpese_C = 0

                Numerotransazione.Text = CStr(0)
                Inserimento = True
            End If
        End If

        Frame4.Enabled = False
        Frame5.Enabled = False

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        TraduciFormTransferhqToHq()

        C_SedeOrigine = 0
        C_SedeDestino = 0
        C_Contatto = 0


        ' The table name combines a fixed prefix with the machine name as passed through
        ' Controlla_stringa, giving each PC its own name.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)

        ' The admin site combo and its label appear only when UsaSedeAmm returns True.
        If Funzioni.UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label14.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label14.Visible = False
        End If

        With DcTransfer
            .Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoTransfersDaLoco())

        End With

        Label9.Visible = False
        DataCombo2.Visible = False

        C_Contatto = 0
        ' For an existing transaction, the first PartitaDoppia row with that number and site fills
        ' in both dates and the reporting project.
        If IsNt(N_transizione) = False Then

            sql = "SELECT * FROM PartitaDoppia "
            sql = sql & vbCrLf & " WHERE NumeroTransazione = " & N_transizione
            sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                IdDataBilancio.Text = rrcd0.Fields("dataTransazione").Value
                Iddate.Text = rrcd0.Fields("DataReport").Value
                C_progetto_Crendiconto_C = rrcd0.Fields("idprogettorendiconto").Value


            End If
            rrcd0.Close()

        End If

        ' When both dates and a project are known, ControllaDate checks them against the balance
        ' date. A failure shows the message and closes the form at once.
        If IsNt(IdDataBilancio.Text) = False And IsNt(Iddate.Text) = False And IsNt(C_progetto_Crendiconto_C) = False Then
            If Not ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) Then   '- ControllaDate deve funzionare sulla data bilancio
                MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
                Me.Close()
                Exit Sub
            End If
        End If

        ' Replicate mode copies the project, currency and admin site from shared ids into the
        ' form, derives the site from the project when the id is above 10000000, then zeroes those
        ' shared ids so that a later opening doesn't reuse them.
        If IsLd("i_partita_doppiaAmantiXls") = True And IsNt(Id_Valuta) = False And Replicate = True Then


            C_progetto_Crendiconto_C = Id_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

            C_Valuta_2_C = Id_Valuta
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)

            C_SedeAmm = Id_SedeAmm

            C_SedeC = Id_SedeAmm


            If Id_Progetto > 10000000 Then
                C_SedeC = Sede_progetto(Id_Progetto)
            End If


            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            DcTransfer.Text = CaricaValore("conti", "nomeconto", "idconto", F_ContoTransfersDaLoco())

            Id_conto = 0
            Id_Progetto = 0
            Id_SedeAmm = 0
            Id_Valuta = 0

            Numerotransazione.Text = ""
            Iddate.Focus()


        End If

        ' Replicate is cleared on every load, whether or not replicate mode ran.
        Replicate = False

        If IsNt(Id_Transferhq) = False Then
            Visualizza()
        End If

        IdDataBilancio.Focus()

    End Sub

    ''' <summary>
    ''' Clears the shared transaction, site and record ids so the next opening of the form starts in
    ''' new-entry mode unless the caller sets them again.
    ''' </summary>
    Private Sub TransferhqToHq_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0


        Back_Form()

    End Sub

    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter

        grossbirr.Select(0, Len(grossbirr.Text))

    End Sub

    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' On Enter or Tab, a zero gross amount keeps focus. A non-zero numeric value goes through
        ' ControllaVirgola, is shown with two decimals, and focus moves to the net amount. A
        ' non-numeric value is selected for retyping.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(grossbirr.Text) = True Then

                If (grossbirr.Text = 0) Then

                    grossbirr.Focus()
                    Exit Sub

                End If

                Dim sss As String = grossbirr.Text
                ControllaVirgola(sss)
                grossbirr.Text = FormatNumber(sss, 2)
                NetTransferred.Focus()
            Else
                grossbirr.Select(0, Len(grossbirr.Text))
                grossbirr.Focus()

            End If
        End If
    End Sub


    ''' <summary>
    ''' A non-numeric gross becomes zero, and a non-numeric, non-empty net becomes zero too, before
    ''' the rate is derived. For example, gross 1500 and net 1200 give xRate_C = 1,25, shown as
    ''' 1,250000.
    ''' </summary>
    Private Sub Grossbirr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grossbirr.Leave
        If IsNumeric(grossbirr.Text) = False Then
            grossbirr.Text = "0,00"
        Else
            grossbirr.Text = FormatNumber(grossbirr.Text, 2)
        End If

        If IsNumeric(NetTransferred.Text) = False And IsNt(NetTransferred.Text) = False Then
            NetTransferred.Text = "0,00"
        End If

        ' AndAlso keeps CDbl from running on an empty net field.
        If IsNt(NetTransferred.Text) = False AndAlso CDbl(NetTransferred.Text) <> 0 Then

            xRate_C = CDec(Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6))
            ExchangeRate.Text = FormatNumber(xRate_C, 6)


        Else
            ' With no net amount, or a zero one, the rate defaults to 1.
            xRate_C = 1
            ExchangeRate.Text = FormatNumber(xRate_C, 6)

        End If


    End Sub

    Private Sub IdDataBilancio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdDataBilancio.Enter

        With IdDataBilancio

            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub IdDataBilancio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdDataBilancio.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' On Enter or Tab, the typed text goes through Formatta_data in Val_Data, and the outcome
        ' is read back from valida. Invalid non-empty input is selected and keeps focus. Valid
        ' input is written back, and the report date is set to the same value.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            If IsNt(IdDataBilancio.Text) = True Then Exit Sub

            Val_Data = IdDataBilancio.Text
            Formatta_data(Val_Data, valida)

            If valida = False And IsNt(Val_Data) = False Then

                With IdDataBilancio

                    .Select(0, Len(.Text))

                End With

                IdDataBilancio.Focus()
                Exit Sub

            ElseIf valida = True Then
                IdDataBilancio.Text = Val_Data

                If IsNt(IdDataBilancio.Text) = False Then
                    IdDataBilancio.Text = Val_Data
                    Iddate.Text = IdDataBilancio.Text
                End If

                DcProgetto.Focus()

            End If
            ' Focus moves to the project here even when Formatta_data reports the value invalid
            ' but Val_Data comes back empty.
            DcProgetto.Focus()

        End If

    End Sub

    ''' <summary>
    ''' An empty net amount is prefilled by converting the gross amount with F_CambioInforEuro,
    ''' using the balance date and the currency text; this needs a gross value, a currency and a
    ''' valid date.
    ''' </summary>
    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter


        If IsNt(NetTransferred.Text) = True Then

            If IsNt(grossbirr.Text) = False And IsNt(DataCombo3.Text) = False And IsDate(IdDataBilancio.Text) Then

                NetTransferred.Text = F_CambioInforEuro(Convert.ToDouble(CDec(grossbirr.Text)), CDate(IdDataBilancio.Text), (DataCombo3.Text))

            End If

        End If

        NetTransferred.Select(0, Len(NetTransferred.Text))
    End Sub


    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True


            ' A numeric net amount goes through ControllaVirgola, is shown with two decimals, and
            ' sets the rate to gross / net rounded to six places. Focus then moves to the bank
            ' charges.
            If (IsNumeric(NetTransferred.Text) = True) Then

                Dim vhSS As String = NetTransferred.Text
                ControllaVirgola(vhSS)
                NetTransferred.Text = FormatNumber(vhSS, 2)

                If IsNt(NetTransferred.Text) = False Then
                    ' Unlike the other rate paths, this one writes the rounded value with CStr
                    ' rather than FormatNumber, so trailing zeros are not padded.
                    ExchangeRate.Text = CStr(Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6))
                End If


                Bankcharges.Focus()

            Else

                ' Non-numeric input is replaced with zero, and focus stays on the field.
                NetTransferred.Text = FormatNumber(0, 2)

            End If

        End If
    End Sub

End Class
