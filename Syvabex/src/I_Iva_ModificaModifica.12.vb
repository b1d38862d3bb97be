' Drives an edit form for VAT register entries. Each field checks its value when Enter is pressed
' and then moves focus onward: Data to the project or office combo, DataFattura to Data_report and
' then NumeroFattura, DataCombo2 to ComboBox1, and DataCombo3 to one of the amount boxes.
' Confirming an amount calls Salvataggio, CalcolaContropartite, CalcolaTotaliPCP and Azzera in
' that order. Prepara_inserimento runs only if Errore is still False after those calls. The
' handlers share C_Contatto, C_Pagamento, C_Valuta, C_traiva and tipoiva, and work on a
' per-machine temporary table named templgg plus NomePc.
Imports ADODB

Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Empties the table named by NomeTempTotali, re-lays out the form and sets the four total
    ''' fields back to "0,00".
    ''' </summary>
    Private Sub Elimina_tmp()
        ' Any failure here, such as a missing table, is ignored, so the total fields are reset in
        ' every case.
        On Error Resume Next
        sql = "delete  from templgg" & NomePc
        sql = "delete  from " & NomeTempTotali
        ModuliUniversali.EseguiSqlComm(sql)
        Ridimensiona()
        Dare.Text = "0,00"
        avere.Text = "0,00"
        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"
    End Sub
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        With Data
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        ' Only code 13 (Enter) is acted on; every other key passes through to the textbox
        ' unchanged.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim stringaAGGIUSTATA As String
            stringaAGGIUSTATA = Data.Text
            ' Formatta_data rewrites the typed text in place and sets the shared valida flag; on
            ' invalid input the text is selected so the user can simply retype it.
            ModuliUniversali.Formatta_data(stringaAGGIUSTATA, valida)
            If valida = False Then
                With Data
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
                Exit Sub
            Else
                Data.Text = stringaAGGIUSTATA
            End If
            ' The check applies only when both Data_definitiva and the typed date are present; for
            ' example, with Data_definitiva 31/12 a typed 15/12 is rejected and focus stays on
            ' Data.
            If IsNt(Data_definitiva) = False And IsNt(Data.Text) = False Then
                If Data_definitiva > CType(Data.Text, Date) Then
                    MsgBox("data Errata!!!!!")
                    Exit Sub
                End If
            End If
            ' With a project selected, DataDefinitivaLeggi must accept the date, otherwise focus
            ' is returned to Data.
            If IsNt(C_Progetto) = False Then
                If Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(Data.Text)) Then
                Else
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
            End If
            ' The project combo comes next in the tab flow only when it is enabled; otherwise
            ' focus skips to the office combo.
            If DcProgetto.Enabled = True Then
                DcProgetto.Focus()
            Else
                ComboSedeAmm.Focus()
            End If
        End If
    End Sub
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        With Data_report
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim stringaAGGIUSTATA As String
            ' Declared locally, so this handler leaves untouched the valida flag that
            ' Data_KeyPress relies on.
            Dim valida As Boolean
            stringaAGGIUSTATA = Data_report.Text
            ModuliUniversali.Formatta_data(stringaAGGIUSTATA, valida)
            If valida = False Then
                Data_report.Focus()
                Exit Sub
            Else
                Data_report.Text = stringaAGGIUSTATA

                ' ControllaDate checks the registration date against the report date for the
                ' current project and office; when it fails, focus goes back to Data, not to
                ' Data_report.
                If Funzioni_datadefinitiva.ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_Progetto, Identificasede.Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
                ' A report date outside the project's validity only raises a warning; the flow
                ' still continues and unlocks the detail frame below.
                If Funzioni_datadefinitiva.DataValiditaProgetto(CDate(Data_report.Text), C_Progetto) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If

                ' Entering the detail rows (frame, grid, invoice number) is possible only after a
                ' report date has been accepted.
                Frame2.Enabled = True
                DataGrid2.Visible = True
                NumeroFattura.Focus()
            End If
        End If
    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        ' F8 without Shift reloads the contact list, filtered by the typed text matched anywhere
        ' in the company name, in the badge, or in both joined by a space; for example, "ros"
        ' lists every contact whose name or badge contains "ros".
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(DataCombo2, sql, "NomeSocieta", "idcontatto")
            On Error Resume Next
            ' After the reload, the combo text is put back to the name of the contact already held
            ' in C_Contatto; any error from here to the end of the handler is ignored.
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        ' F9 without Shift sets Ripeti and opens the Anagrafica form, showing a busy cursor while
        ' it loads.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            Ripeti = True
            Me.Cursor = Cursors.AppStarting

            Call LoadForm("Anagrafica", True)
            Me.Cursor = Cursors.Default

        End If
    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' A commit with no selected value leaves the contact and payment unchanged.
        If DataCombo2.SelectedValue Is Nothing Then
        Else
            On Error Resume Next
            C_Contatto = DataCombo2.SelectedValue
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
            'Nel caso di cambio di conto mi aggiorno anche il pagamento se non e' definito
            If IsNt(C_Pagamento) Then
                C_Pagamento = CaricaValoriControlli.CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
            End If
            ' The payment description is shown whether C_Pagamento was just loaded from the
            ' contact or had already been set.
            ComboBox1.Text = CaricaValoriControlli.CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
            ComboBox1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On entry the combo shows the stored contact, fills in the payment only if none is set yet,
    ''' then selects all text for overwriting.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If IsNt(C_Contatto) = False Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
            If IsNt(C_Pagamento) Then
                C_Pagamento = CaricaValoriControlli.CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
            End If
            ComboBox1.Text = CaricaValoriControlli.CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        End If

        With DataCombo2
            .SelectionStart = 0
            .SelectionLength = Len(DataCombo2.Text)
        End With
    End Sub
    ''' <summary>
    ''' Unlike the Enter and selection handlers, pressing Enter here always replaces C_Pagamento
    ''' with the contact's default payment, even if one had already been chosen.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            On Error Resume Next
            If IsNt(C_Contatto) = False Then
                C_Pagamento = CaricaValoriControlli.CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
                ComboBox1.Text = CaricaValoriControlli.CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
                ComboBox1.Focus()
            End If
        End If
    End Sub
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

        ' The UPDATE has no WHERE clause, so the currency is written to every row of the temporary
        ' table.
        EseguiSqlComm("update TempLgg" & NomePc & " set idValuta = " & C_Valuta)
        If IsNt(C_Valuta) = False Then
            ' Currency 1001 routes focus to the euro boxes, any other currency to the
            ' currency-amount boxes; withdrawals are chosen when C_traiva is 1 and tipoiva is "A"
            ' or "VR", deposits otherwise. For example, 1001 with C_traiva 1 and tipoiva "A"
            ' focuses Europrelievi.
            If C_Valuta = 1001 Then
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then

                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                Else


                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()
                End If
            Else
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                Else
                    ImportoDepositi.Enabled = True
                    ImportoDepositi.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DataCombo3
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' A missing or non-numeric currency ends the handler before it writes to the temporary
            ' table.
            If IsNt(C_Valuta) = True Then Exit Sub
            If IsNumeric(C_Valuta) = False Then Exit Sub
            ModuliUniversali.EseguiSqlComm("update TempLgg" & NomePc & " set idValuta = " & C_Valuta)
            ' For currency 1001 the euro columns are copied into the currency columns on every
            ' row, so both sets of amounts match.
            If C_Valuta = 1001 Then
                ModuliUniversali.EseguiSqlComm("update TempLgg" & NomePc & " set importodepositi = eurodepositi")
                ModuliUniversali.EseguiSqlComm("update TempLgg" & NomePc & " set importoprelievi = europrelievi")
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                Else

                    ' In the deposit branch both boxes are enabled, but focus goes to the deposit
                    ' box.
                    Europrelievi.Enabled = True

                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()
                End If
            Else

                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()

                Else
                    ImportoPrelievi.Enabled = True
                    ImportoDepositi.Enabled = True
                    ImportoDepositi.Focus()


                End If

            End If

        End If
    End Sub
    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        ' Entering the invoice date requires a valid registration date that is not before
        ' Data_definitiva; otherwise focus is sent back to Data.
        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongData, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        Else
        End If
        If CDate(Data.Text) < Data_definitiva Then
            MsgBox(S_WrongData, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        Else
        End If
        ' For tipoiva "V" or "VR" the invoice date is always forced to the registration date;
        ' other types get it only as a default when the box is empty.
        If tipoiva = "V" Or tipoiva = "VR" Then
            DataFattura.Text = Data.Text
        End If
        If IsNt(DataFattura.Text) Then
            DataFattura.Text = Data.Text
        End If
        With DataFattura
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            Val_Data = DataFattura.Text
            ModuliUniversali.Formatta_data(Val_Data, valida)
            If valida = False Then
                MsgBox(S_WrongData, MsgBoxStyle.Critical)
                Exit Sub
            Else
            End If
            DataFattura.Text = Val_Data
            ' The invoice date may not be later than the registration date; for example, a
            ' registration date of 10/03 with an invoice date of 12/03 is rejected.
            If CDate(Data.Text) < CDate(DataFattura.Text) Then
                MsgBox(S_WrongData, MsgBoxStyle.Critical)
                Exit Sub
            Else
            End If
            ' The accepted invoice date becomes the default report date.
            Data_report.Text = DataFattura.Text
            Data_report.Focus()
        End If
    End Sub
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        With Eurodepositi
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Empty or non-numeric input becomes 0,00; otherwise the value goes through
            ' ControllaVirgola and is formatted to two decimals.
            If IsNumeric(Eurodepositi.Text) = True And IsNt(Eurodepositi.Text) = False Then
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                ' In currency 1001 the euro amount is mirrored into the currency deposit box.
                If C_Valuta = 1001 Then
                    ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
                End If
            Else
                Eurodepositi.Text = FormatNumber(0, 2)
            End If
            ' A row carries either a deposit or a withdrawal, so entering a deposit zeroes both
            ' withdrawal boxes.
            If IsNt(Eurodepositi.Text) = False Then
                ImportoPrelievi.Text = "0,00"
                Europrelievi.Text = "0,00"
            End If

            ' From here, errors in the save and recalculation chain are ignored and the following
            ' steps still run.
            On Error Resume Next
            ' The row is saved only when some deposit amount is positive; with 0,00 in both boxes,
            ' focus moves to Europrelievi so a withdrawal can be entered instead.
            If CDbl(Eurodepositi.Text) > 0 Or CDbl(ImportoDepositi.Text) > 0 Then
                Errore = False
                Salvataggio()


                CalcolaContropartite()
                CalcolaTotaliPCP()
                Azzera()


                If Errore = False Then
                    Prepara_inserimento()
                Else
                End If

                Me.Cursor = Cursors.Default


                DCIvaTrattamento.Focus()

                Exit Sub
            Else
                Europrelievi.Enabled = True
                Europrelievi.Focus()

            End If
        End If
    End Sub
    Private Sub Europrelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter
        With Europrelievi
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Unlike the deposit handler, there is no positive-amount check: pressing Enter saves the row
    ''' even when the withdrawal is 0,00.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(Europrelievi.Text) = False And IsNumeric(Europrelievi.Text) = True Then
                ImportoConVirgola = Europrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)
                If C_Valuta = 1001 Then
                    ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
                End If
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            ' Entering a withdrawal zeroes both deposit boxes, keeping each row one-sided.
            If IsNt(Europrelievi.Text) = False Then
                ImportoDepositi.Text = "0,00"
                Eurodepositi.Text = "0,00"
            End If
            Errore = False
            Salvataggio()
            CalcolaContropartite()
            CalcolaTotaliPCP()
            Azzera()
            If Errore = False Then
                Prepara_inserimento()
            Else
            End If
            Me.Cursor = Cursors.Default


            DCIvaTrattamento.Focus()

        Else
        End If
    End Sub
    Private Sub I_Iva_ModificaModifica_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The grid follows the form width with a 19-pixel margin; Label21 is pinned at the
        ' top-left at full form width, and its height is not changed.
        DataGrid2.Width = Me.Width - 19
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub
    ''' <summary>
    ''' Clears the amount boxes and the per-row state (account, VAT treatment, row number, badge) so
    ''' the next row starts empty, then returns focus to the treatment combo.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        DCBItem.Text = "Seleziona"
        On Error Resume Next
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        DCIvaTrattamento.Text = "Seleziona"
        ' C_traiva is set to 0 before VisualizzaTrattamentoIva so the display is refreshed with no
        ' treatment selected.
        C_traiva = 0
        VisualizzaTrattamentoIva()
        C_Conto = 0
        C_traiva = 0
        TraIva.Text = ""
        N_riga = 0
        N_Badge = ""
        tuttibi = 0
        Me.Cursor = Cursors.Default
        DCIvaTrattamento.Focus()
    End Sub
    ''' <summary>
    ''' Sums the four amount columns of the temporary table and shows them as totals: column 0
    ''' (deposits) in Dare, column 1 (withdrawals) in avere, and columns 2 and 3 as the euro
    ''' equivalents.
    ''' </summary>
    Private Sub CalcolaContropartite()
        Dim rs_mg As Recordset
        rs_mg = New Recordset

        On Error GoTo ErrorHandler

        rs_mg.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi,Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, _
                                           CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        Dim TotaleAvere As Double
        Dim TotaleDare As Double
        Dim TotaleAvere_e As Double
        Dim TotaleDare_e As Double


        Euroavere.Text = "0,00"
        Eurodare.Text = "0,00"

        ' SUM returns Null on an empty table, which is shown as 0,00.
        If IsNt(rs_mg.Fields(0).Value) = False Then
            Dare.Text = FormatNumber(rs_mg.Fields(0).Value, 2)
        Else
            Dare.Text = "0,00"
        End If
        ' The totals are read back from the formatted text, so they follow the same two-decimal
        ' rounding that the user sees.
        TotaleDare = System.Math.Round((CDbl(Dare.Text) + 0), 2)

        If IsNt(rs_mg.Fields(1).Value) = False Then

            avere.Text = FormatNumber(rs_mg.Fields(1).Value, 2)
        Else
            avere.Text = "0,00"
        End If
        TotaleAvere = System.Math.Round((CDbl(avere.Text) + 0), 2)
        ' The balance is Dare minus avere, rounded to two decimals; for example, deposits 100 and
        ' withdrawals 30,50 give 69,50.
        Totale = System.Math.Round((TotaleDare - TotaleAvere), 2)

        saldo.Text = FormatNumber(Totale, 2)
        If IsNt(rs_mg.Fields(2).Value) = False Then

            Eurodare.Text = FormatNumber(rs_mg.Fields(2).Value, 2)
        Else
            Eurodare.Text = "0,00"
        End If
        TotaleDare_e = System.Math.Round((CDbl(Eurodare.Text) + 0), 2)

        If IsNt(rs_mg.Fields(3).Value) = False Then
            Euroavere.Text = FormatNumber(rs_mg.Fields(3).Value, 2)
        Else
            Euroavere.Text = "0,00"
        End If
        rs_mg.Close()
        TotaleAvere_e = System.Math.Round((CDbl(Euroavere.Text) + 0), 2)
        ' The euro balance is computed the same way and kept in Totale_e.
        Totale_e = System.Math.Round((TotaleDare_e - TotaleAvere_e), 2)

        saldoeuro.Text = FormatNumber(Totale_e, 2)
        Exit Sub
ErrorHandler:
        ' Resume Next carries on with the statement after the one that failed, so the remaining
        ' totals are still filled in after the message.
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class
