' Handles data entry for payments to payees: a contact is picked in DataCombo1, the dates are
' checked, and the detail rows are kept in the work table named by Tabella_Percipienti. Enter
' moves the user from one field to the next in a fixed order. The flow runs from the contact to
' the register date, the report date, the invoice date, the invoice number and then the project.
' Most state lives in shared fields such as C_Contatto, C_Conto, c_conto1, ArrContoIrpef,
' C_SedeAmm and Errore_Dati, which are read and written by routines outside this class. Command2
' saves the entry through Registra, then clears the form and the work tables for the next entry.
Imports ADODB

Partial Friend Class PercipientiInserimento_14
	Inherits System.Windows.Forms.Form

        Private Sub Command2_Click(sender As Object, e As System.EventArgs) Handles Command2.Click
            ' A blank gross-pay field is taken to mean there are no detail rows, so nothing is
            ' saved.
            If IsNt(Me.Emolumentolordo.Text) = True Then
                MsgBox(S_NoRcd)
                Exit Sub
            End If

            'Trap Data Error
            If Not IsDate(Me.DataPercipienti.Text) OrElse Not IsDate(Me.DataReport.Text) OrElse ControllaDate((Me.DataPercipienti.Text), (Me.DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Me.DataPercipienti.Focus()
                Exit Sub
            End If


            ' A report date outside the project's validity window only shows a warning; execution
            ' falls through and the save goes ahead.
            If DataValiditaProgetto(CDate(Me.DataReport.Text), C_ProgettoRendiconto) Then
            Else
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)

            End If


            If IsNt(Me.DataFattura.Text) = True Then
                Me.DataFattura.Focus()
                Exit Sub
            End If

            ' An IRPEF amount with no withholding account blocks the save and sends focus to the
            ' account picker. The next test drops a leftover account when there is no amount, so
            ' an account is never stored without an amount.
            If IsNt(Me.ImpIrpef.Text) = False And IsNt(ArrContoIrpef) = True Then
                Me.DcRitenuta.Focus()
                Exit Sub
            End If
            If IsNt(Me.ImpIrpef.Text) = True And IsNt(ArrContoIrpef) = False Then
                ArrContoIrpef = Nothing
            End If


            ' When no administrative seat is set but a competence seat is, the competence seat is
            ' copied in and its city is shown. The method then exits, so the user sees the choice
            ' before pressing save again.
            If IsNt(C_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
                C_SedeAmm = C_SedeCompetenza

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    ComboSede.Focus()
                End If
                Exit Sub

            End If

            ' With no seat at all, focus goes to whichever seat combo UsaSedeAmm says is in use,
            ' and nothing is saved.
            If IsNt(C_SedeAmm) = True Then
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    ComboSede.Focus()

                End If
                Exit Sub

            End If
            Me.Cursor = Cursors.AppStarting
            ' The flag is cleared first, so only a failure reported while Registra runs keeps the
            ' form as it is. Otherwise the form would be wiped after a failed save.
            Errore_Dati = False
            Call Registra()
            Me.Cursor = Cursors.Default
            If Errore_Dati = True Then
                Exit Sub
            End If

            ' After a good save the header, detail and totals are reset, and focus returns to the
            ' contact picker for the next entry.
            Call Azzera()
            Call Azzera_dettaglio()
            DataCombo1.Enabled = True
            DataCombo1.Focus()
            DataCombo1.Text = ""
            DcProgetto.Text = ""
            NrPr.Text = ""
            TotaleImponibile.Text = 0
            TotaleImponibile.Text = "0,00"
            ' Empties the header work table, whose name carries the NomePc suffix, and the detail
            ' work table, so the next entry starts with no rows.
            EseguiSqlComm("delete  from PercipientiTesta" & NomePc)
            EseguiSqlComm("delete  from " & Tabella_Percipienti)

            Close_rrcd()

        End Sub

        Private Sub Command3_Click(sender As Object, e As System.EventArgs) Handles Command3.Click
            ' Deletion needs the AB_Cancella permission and an explicit Yes from the user.
            If AB_Cancella = False Then
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            If IsNt(DataGrid1.Rows.Count) = True Then
                Exit Sub
            End If
            ' Only the grid's current row is deleted, matched on its IdAutonumber cell.
            Stringa_elimina = "delete  from " & Tabella_Percipienti & " where idautonumber =" & CLng(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value)
            EseguiSqlComm(Stringa_elimina)

            ' From here on, errors are ignored while the grid is resized, the detail fields are
            ' cleared and the gross-pay total is recomputed.
            On Error Resume Next
            Call Ridimensiona_dettaglio()
            Call Azzera_dettaglio()
            S_Totaleemolumento()
            DCBItem.Enabled = True
            DCBItem.Focus()
            Exit Sub

        End Sub

    Private Sub Command7_Click(sender As Object, e As System.EventArgs) Handles Command7.Click

            ' Before closing, NULL amounts in the IRPEF and header tables are set to 0, so later
            ' sums over these columns do not meet NULLs. Errors in these updates are ignored, and
            ' the form closes either way.
            Close_rrcd()
            On Error Resume Next
            sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
            cn.Execute(sql)
            sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
            cn.Execute(sql)

            sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
            cn.Execute(sql)

            sql = " UPDATE PercipientiTesta set NettoInPercipienti = 0 where NettoInPercipienti   IS NULL"
            cn.Execute(sql)

            sql = " UPDATE PercipientiTesta set AccontiPagamenti = 0 WHERE AccontiPagamenti IS NULL"
            cn.Execute(sql)

            Me.Close()
            Exit Sub


    End Sub

    Private Sub DataPercipienti_Enter(sender As Object, e As System.EventArgs) Handles DataPercipienti.Enter

            With Me.DataPercipienti
                .Select(0, Len(.Text))

            End With

        End Sub

        Private Sub DataPercipienti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPercipienti.KeyPress
            Dim KeyAscii As Short = Asc((eventArgs.KeyChar))
            Dim Data_uscita As Boolean

            ' Only Enter is acted on. The key is marked handled so the text box does not process
            ' it further.
            If KeyAscii = 13 Then
                eventArgs.Handled = True
                ' A date cannot be confirmed until a contact's account has been resolved; focus
                ' goes back to the contact picker.
                If IsNt(C_Conto) = True Then
                    Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)

                    DataCombo1.Focus()
                    Exit Sub
                End If

                Dim Data_entrata As String = Me.DataPercipienti.Text
                ' Formatta_data is given the typed text and its result is read back from both
                ' variables. Data_uscita tells whether the text was a usable date, and
                ' Data_entrata holds the form written back into the field.
                Formatta_data(Data_entrata, Data_uscita)


                If Data_uscita = False Then
                    With Me.DataPercipienti
                        .Select(0, Len(.Text))
                    End With
                    Me.DataPercipienti.Focus()
                    Exit Sub

                Else
                    Me.DataPercipienti.Text = Data_entrata
                End If


                ' DataDefinitivaLeggi can reject a date that is otherwise valid; the user stays on
                ' the date field.
                If DataDefinitivaLeggi(CDate(Me.DataPercipienti.Text)) = False Then
                    MsgBox(S_WrongDate)
                    Me.DataPercipienti.Focus()
                    Exit Sub
                End If

                Frame1.Visible = True
                Frame3.Visible = True


                ' Focus is moved several times, but the last call wins, so the report date field
                ' ends up with focus.
                Call Prepara_inserimento()
                Me.DataReport.Enabled = True
                Me.DataReport.Focus()
                Me.Combo1.Enabled = True
                Me.DataPercipienti.Enabled = True
                Me.DataPercipienti.Focus()
                Me.DataReport.Focus()
            End If

        End Sub

        Private Sub DataPercipienti_Leave(sender As Object, e As System.EventArgs) Handles DataPercipienti.Leave
            Me.DataReport.Enabled = True
        End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        Dim Rs As New ADODB.Recordset

        If DataCombo1.SelectedValue Is Nothing Then
        Else
            ' The selected value becomes the current contact id, and the text box is set to the
            ' display text of the chosen item.
            C_Contatto = DataCombo1.SelectedValue
            DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

            If IsNt(C_Contatto) = False Then

                ' The contact's IRPEF withholding account is looked up, and its name and report
                ' code are shown in DcRitenuta.
                ArrContoIrpef = FF_Irpef(C_Contatto)
                DcRitenuta.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef)
                Variabile_passaggio = C_Contatto
                ' After each lookup the account field takes the value Variabile_passaggio holds
                ' once the call returns, in place of the call's return value. The same pattern
                ' fills c_conto1 from IdContoRiLeggi_1.
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                C_Conto = Variabile_passaggio

                Variabile_passaggio = C_Contatto

                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                c_conto1 = Variabile_passaggio

                ' Errors in enabling the frames and moving focus are ignored, so the contact is
                ' kept even if a control is not ready.
                On Error Resume Next

                Frame1.Enabled = True
                Frame3.Enabled = True
                Combo1.Visible = True
                Combo1.Enabled = True
                DataPercipienti.Enabled = True
                DataPercipienti.Focus()

            End If
        End If

    End Sub

    Private Sub DataCombo1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo1.KeyPress

            Dim Rs As New ADODB.Recordset
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True

                ' Enter does nothing until a contact has been chosen. With one set, the company
                ' name is reloaded into the box and both accounts are resolved again.
                If IsNt(C_Contatto) = True Then
                    Exit Sub
                End If

                If IsNt(C_Contatto) = False Then

                    DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                    Variabile_passaggio = C_Contatto
                    C_Conto = IdContoRiLeggi(Variabile_passaggio)
                    C_Conto = Variabile_passaggio

                    Variabile_passaggio = C_Contatto

                    c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                    c_conto1 = Variabile_passaggio

                    On Error Resume Next

                    Frame1.Enabled = True
                    Frame3.Enabled = True
                    Combo1.Visible = True
                    Combo1.Enabled = True
                    DataPercipienti.Enabled = True
                    DataPercipienti.Focus()

            End If
        End If
    End Sub

    Private Sub DataCombo1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo1.KeyUp
        ' Arrow Up or Down without Shift takes the combo text as a contact id. The text is then
        ' replaced by that contact's company name, and the two accounts are resolved as on
        ' selection.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Down And eventArgs.Shift = 0 Then
            On Error Resume Next
            C_Contatto = DataCombo1.Text
            If IsNt(C_Contatto) = False Then

                DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                Variabile_passaggio = C_Contatto
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                C_Conto = Variabile_passaggio

                Variabile_passaggio = C_Contatto

                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                c_conto1 = Variabile_passaggio

                DataPercipienti.Focus()

            End If
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Up And eventArgs.Shift = 0 Then
            On Error Resume Next
            C_Contatto = DataCombo1.Text
            If IsNt(C_Contatto) = False Then

                DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                Variabile_passaggio = C_Contatto
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                C_Conto = Variabile_passaggio

                Variabile_passaggio = C_Contatto

                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                c_conto1 = Variabile_passaggio

                DataPercipienti.Focus()

            End If
        End If
        ' F3 opens the contact registry with Id_Fornitore reset to 0 and hides this form rather
        ' than closing it.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = Cursors.AppStarting
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

    End Sub

    Private Sub Description_Enter(sender As Object, e As System.EventArgs) Handles Description.Enter
        ' An empty description is prefilled from "Compenso " plus a space and the contact name.
        ' For example, with a contact named Rossi the text becomes "Compenso  Rossi" with two
        ' spaces.
        If IsNt(Me.Description.Text) = True Then
            On Error Resume Next

            Me.Description.Text = "Compenso "

            Me.Description.Text = Me.Description.Text & " " & Me.DataCombo1.Text
        End If

        With Me.Description
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress

        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If IsNt(Me.Description.Text) = True Then
                Exit Sub
            End If
            ' The description is cut to its first 60 characters before it is stored and shown
            ' again. A longer text silently loses the rest.
            Cd_descrizione = Mid(Me.Description.Text, 1, 60)
            Me.Description.Text = Cd_descrizione
            Me.Ref_Nr.Focus()
        End If

    End Sub

    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc((eventArgs.KeyChar))
        ' Enter on the progressive number moves straight to the taxable total.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Me.TotaleImponibile.Focus()

        End If

    End Sub

    Private Sub NrPr_Enter(sender As Object, e As System.EventArgs) Handles NrPr.Enter

        With Me.NrPr
            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next

        ' The grid's row count is checked through IsNt before any row is read.
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        ' The scroll position and current row are saved in shared fields before
        ' Visualizza_dettaglio loads that row into the detail fields.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Call Visualizza_dettaglio()

        DCBItem.Enabled = True
        DCBItem.Focus()

    End Sub

    Private Sub NumeroFattura_Enter(sender As Object, e As System.EventArgs) Handles NumeroFattura.Enter

        With Me.NumeroFattura
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc((eventArgs.KeyChar))

        ' Enter or Tab on the invoice number moves on to the project picker.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Me.DcProgetto.Focus()
        End If
    End Sub

    Private Sub DataFattura_Enter(sender As Object, e As System.EventArgs) Handles DataFattura.Enter
        ' An empty invoice date is prefilled with the register date.
        If IsNt(Me.DataFattura.Text) = True Then Me.DataFattura.Text = Me.DataPercipienti.Text
        With Me.DataFattura
            .Select(0, Len(.Text))

        End With
    End Sub

    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc((eventArgs.KeyChar))

        Dim Data_uscita As Boolean

        If KeyAscii = 13 Then
            eventArgs.Handled = True


            Dim Data_entrata As String = Me.DataFattura.Text
            ' The date is normalised the same way as the register date. An unusable value keeps
            ' focus and selects the text, and a good one moves to the invoice number.
            Formatta_data(Data_entrata, Data_uscita)


            If Data_uscita = False Then
                With Me.DataFattura
                    .Select(0, Len(.Text))
                End With
                Me.DataFattura.Focus()
                Exit Sub
            End If

            Me.DataFattura.Text = Data_entrata
            Me.NumeroFattura.Focus()
        End If
    End Sub

    Private Sub DataReport_Enter(sender As Object, e As System.EventArgs) Handles DataReport.Enter

        ' An empty report date defaults to the register date.
        If IsNt(Me.DataReport.Text) = True Then Me.DataReport.Text = Me.DataPercipienti.Text

        With Me.DataReport
            .Select(0, Len(.Text))

        End With
    End Sub

    Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim KeyAscii As Short = Asc((eventArgs.KeyChar))

        Dim Data_uscita As Boolean

        ' Tab is swallowed and focus stays on the report date, so the field is left only through
        ' Enter.
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            Me.DataReport.Focus()
        End If

        If KeyAscii = 13 Then
            eventArgs.Handled = True


            Dim Data_entrata As String = Me.DataReport.Text
            Formatta_data(Data_entrata, Data_uscita)


            If Data_uscita = False Then
                With Me.DataReport
                    .Select(0, Len(.Text))
                End With
                Me.DataReport.Focus()
                Exit Sub
            End If

            Me.DataReport.Text = Data_entrata

            'Trap Data Error
            If Not IsDate(Me.DataPercipienti.Text) Then
                Me.DataPercipienti.Focus() : Exit Sub
            End If
            ' A report date that fails ControllaDate clears the chosen project as well, so the
            ' project has to be picked again after the date is corrected.
            If ControllaDate((Me.DataPercipienti.Text), (Me.DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Me.DcProgetto.Text = ""
                Me.DataReport.Focus()
                Exit Sub
            End If
            Me.DataFattura.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub AliquotaIrpef_Enter(sender As Object, e As System.EventArgs) Handles AliquotaIrpef.Enter
        ' A blank IRPEF rate starts as "0,00", with a comma as the decimal separator.
        If IsNt(Me.AliquotaIrpef.Text) = True Then AliquotaIrpef.Text = "0,00"
        With Me.AliquotaIrpef
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub AliquotaIrpef_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AliquotaIrpef.KeyPress
        Dim KeyAscii As Short = Asc((eventArgs.KeyChar))

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' An empty or non-numeric rate keeps focus on the field. A zero rate is accepted.
            If AliquotaIrpef.Text = "" Then
                With Me.AliquotaIrpef
                    .Select(0, Len(.Text))
                End With
                Me.AliquotaIrpef.Focus()
                Exit Sub
            Else

                If IsNumeric(AliquotaIrpef.Text) = False Then
                    With Me.AliquotaIrpef
                        .Select(0, Len(.Text))
                    End With
                    Me.AliquotaIrpef.Focus()
                    Exit Sub
                End If
                ImportoConVirgola = Me.AliquotaIrpef.Text
                ' ControllaVirgola adjusts the text held in ImportoConVirgola. FormatNumber then
                ' fixes it to two decimals under the current culture before it is written back.
                ControllaVirgola(ImportoConVirgola)
                Me.AliquotaIrpef.Text = FormatNumber(ImportoConVirgola, 2)
                Me.Description.Enabled = True
                Me.Description.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub Eurodepositi_Enter(sender As Object, e As System.EventArgs) Handles Eurodepositi.Enter

        With Me.Eurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc((eventArgs.KeyChar))

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Eurodepositi.Text = "" Then
                With Me.Eurodepositi
                    .Select(0, Len(.Text))
                End With
                Me.Eurodepositi.Focus()
                Exit Sub
            Else
                ' Unlike the rate, the deposit amount must be non-zero as well as numeric. OrElse
                ' keeps CDbl from running on text that is not a number.
                If IsNumeric(Eurodepositi.Text) = False OrElse CDbl(Eurodepositi.Text) = 0 Then
                    With Me.Eurodepositi
                        .Select(0, Len(.Text))
                    End With
                    Me.Eurodepositi.Focus()
                    Exit Sub
                End If
                ImportoConVirgola = Me.Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                ' The amount is shown with two decimals, and entry then moves on to the IRPEF
                ' rate, which leads to the description.
                Me.Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                Me.AliquotaIrpef.Enabled = True
                Me.AliquotaIrpef.Focus()
                Exit Sub

            End If
        End If
    End Sub

End Class
