' Drives keyboard-led entry on a form that registers an invoice against a contact, a currency and
' deposit or withdrawal amounts. Each Enter handler prefills its field from shared state or a
' balance and selects the text; each KeyPress handler acts only on the Enter key (13), validating
' or reformatting the value and moving focus to the next control. The handlers share the
' form-level C_Contatto, C_Pagamento, C_Valuta, C_traiva and tipoiva, and write C_Valuta to the
' workstation's TempLgg table. Filling one side zeroes the other, and Enter on the Euro amount
' fields saves and resets the form.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_Iva
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When a contact is set, shows its company name plus badge, reloads C_Pagamento from the
    ''' contact and shows that payment description in ComboBox1. With On Error Resume Next, a
    ''' failing lookup skips only that assignment and the previous text stays. Selecting all the
    ''' text lets typing replace it, as in the other Enter handlers.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsNt(C_Contatto) Then
            On Error Resume Next
            DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
            C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
            ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        End If
        With DataCombo2
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Setting Handled stops the Enter character from reaching the combo. Payment terms are
    ''' reloaded for the current contact before focus moves to ComboBox1; with no contact set, the
    ''' key is swallowed and focus stays.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            e.Handled = True
            On Error Resume Next
            If Not IsNt(C_Contatto) Then
                C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
                ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
                ComboBox1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen currency id, writes it to the workstation's temp table and opens one
    ''' amount field. For example, C_Valuta 1001 with C_traiva 1 and tipoiva "V" focuses
    ''' Eurodepositi, while any other currency with tipoiva "A" focuses ImportoPrelievi.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        ' The table name is built from NomePc, so each machine updates its own TempLgg table. The
        ' id is concatenated as a bare number.
        EseguiSqlComm("update TempLgg" & NomePc & " set idValuta = " & C_Valuta)
        If Not IsNt(C_Valuta) Then
            ' For "A" and "VR", the withdrawal field is opened whether C_traiva is 1 or greater.
            ' For "V" and "AR", the deposit field is opened only when C_traiva is 1. If tipoiva
            ' matches none of the four codes, or C_traiva is below 1, no field is enabled.
            If C_Valuta = 1001 Then
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()

                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()

                End If
            Else
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoDepositi.Enabled = True
                    ImportoDepositi.Focus()

                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the description of the currency currently held in C_Valuta from the valute table,
    ''' whatever the last selection was.
    ''' </summary>
    Private Sub DataCombo3_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataCombo3.Enter
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Handled is set before the checks, so an unset or non-numeric C_Valuta still swallows Enter
    ''' and ends there.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True

            If IsNt(C_Valuta) Or Not IsNumeric(C_Valuta) Then Exit Sub

            EseguiSqlComm("update TempLgg" & NomePc & " set idValuta = " & C_Valuta)

            If C_Valuta = 1001 Then
                ' In the temp table, these statements copy the Euro columns into the importo
                ' columns so that both hold the same amounts for currency 1001.
                EseguiSqlComm("update TempLgg" & NomePc & " set importodepositi = Eurodepositi")
                EseguiSqlComm("update TempLgg" & NomePc & " set importoprelievi = Europrelievi")
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()

                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Eurodepositi.Enabled = True
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()

                End If
            Else
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoDepositi.Enabled = True
                    ImportoDepositi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoDepositi.Enabled = True
                    ImportoDepositi.Focus()

                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoDepositi.Enabled = True
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Data must hold a valid date no earlier than Data_definitiva; otherwise a critical message
    ''' (style 16) is shown and focus returns to Data. For "V"/"VR" the invoice date is always
    ''' overwritten with Data; for other types it is filled only when empty.
    ''' </summary>
    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongData, 16)
            Data.Focus()
        Else
            If CDate(Data.Text) < Data_definitiva Then
                MsgBox(S_WrongData, 16)
                Data.Focus()
            Else
                If tipoiva = "V" Or tipoiva = "VR" Then DataFattura.Text = Data.Text

                If IsNt(DataFattura.Text) Then DataFattura.Text = Data.Text
                With DataFattura
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' valida is read after Formatta_data has processed Val_Data. An invoice date later than Data
    ''' is rejected; for example, Data 10/03 with an invoice date of 12/03 fails, while equal dates
    ''' pass. An accepted date is copied to Data_report, which then gets focus.
    ''' </summary>
    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            Val_Data = DataFattura.Text
            Formatta_data(Val_Data, valida)
            If Not valida Then
                MsgBox(S_WrongData, 16)
            Else
                DataFattura.Text = Val_Data
                If CDate(Data.Text) < CDate(DataFattura.Text) Then
                    MsgBox(S_WrongData, 16)
                Else
                    Data_report.Text = DataFattura.Text
                    Data_report.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty field is prefilled with the absolute value of saldoeuro, so -150 becomes 150.
    ''' TriState.False omits the leading zero, so 0.5 shows without the 0 before the separator. When
    ''' ImportoDepositi is filled and C_Valuta is above 1001, the prefill is replaced by Cambio.
    ''' </summary>
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter

        If IsNt(Eurodepositi.Text) Then
            If CDbl(saldoeuro.Text) < 0 Then
                Eurodepositi.Text = FormatNumber(CDbl(saldoeuro.Text) * -1, 2, TriState.False)
            Else
                Eurodepositi.Text = saldoeuro.Text
            End If
            If Not IsNt(ImportoDepositi.Text) And C_Valuta > 1001 Then Eurodepositi.Text = FormatNumber(Cambio, 2, TriState.False)
        End If
        With Eurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Numeric text is normalised with ControllaVirgola and formatted to two decimals, and for
    ''' currency 1001 it is mirrored into ImportoDepositi. Any other text becomes zero. The
    ''' withdrawal fields are then set to "0,00", so only one side carries an amount.
    ''' </summary>
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If IsNumeric(Eurodepositi.Text) And Not IsNt(Eurodepositi.Text) Then
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                If C_Valuta = 1001 Then ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Eurodepositi.Text = FormatNumber(0, 2)
            End If
            If Not IsNt(Eurodepositi.Text) Then
                ImportoPrelievi.Text = "0,00"
                Europrelievi.Text = "0,00"
            End If

            ' A failing amount check below is skipped rather than raised; errors while saving
            ' are raised as on the withdrawal side.
            On Error Resume Next
            ' The save runs only when either deposit amount is positive. With both at zero it does
            ' not run, and entry continues on Europrelievi.
            If CDbl(Eurodepositi.Text) > 0 Or CDbl(ImportoDepositi.Text) > 0 Then
                On Error GoTo 0
                ' Errore is cleared before Salvataggio so that only failures from this save block
                ' Prepara_inserimento. Counterparts and totals are recalculated after the save,
                ' and Azzera runs whether or not an error occurred.
                Errore = False
                Salvataggio()
                CalcolaContropartite()
                CalcolaTotaliPCP()
                Azzera()
                If Not Errore Then
                    Prepara_inserimento()
                End If
                Cursor = System.Windows.Forms.Cursors.Default
                DCIvaTrattamento.Focus()
            Else
                Europrelievi.Enabled = True
                Europrelievi.Focus()
            End If
        End If
    End Sub

    Private Sub Europrelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter
        If IsNt(Europrelievi.Text) Then
            If CDbl(saldoeuro.Text) > 0 Then
                Europrelievi.Text = FormatNumber(saldoeuro.Text, 2, TriState.False)
            Else
                Europrelievi.Text = FormatNumber(CDbl(saldoeuro.Text) * -1, 2, TriState.False)
            End If
            If Not IsNt(ImportoPrelievi.Text) And C_Valuta > 1001 Then Europrelievi.Text = FormatNumber(Cambio, 2, TriState.False)
        End If
        With Europrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Mirrors the deposit handler. The save chain here runs on every Enter, even when the
    ''' withdrawal is zero, because there is no positive-amount check as on the deposit side.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If Not IsNt(Europrelievi.Text) And IsNumeric(Europrelievi.Text) Then
                ImportoConVirgola = Europrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)
                If C_Valuta = 1001 Then ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            ' Clearing the deposit fields before saving keeps the record one-sided.
            If Not IsNt(Europrelievi.Text) Then
                ImportoDepositi.Text = "0,00"
                Eurodepositi.Text = "0,00"
            End If
            Errore = False
            Salvataggio()

            CalcolaContropartite()
            CalcolaTotaliPCP()
            Azzera()

            If Not Errore Then
                Prepara_inserimento()
            End If
            Cursor = System.Windows.Forms.Cursors.Default
            DCIvaTrattamento.Focus()
        Else

        End If
    End Sub

    ''' <summary>
    ''' An empty field takes the absolute value of saldo; for example, -80.5 becomes 80.5 formatted
    ''' to two decimals. Unlike the Euro field, there is no Cambio override here.
    ''' </summary>
    Private Sub Importodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Enter
        If IsNt(ImportoDepositi.Text) Then
            If CDbl(saldo.Text) < 0 Then
                ImportoDepositi.Text = FormatNumber(CDbl(saldo.Text) * -1, 2, TriState.False)
            Else
                ImportoDepositi.Text = saldo.Text
            End If
        End If
        With ImportoDepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' A positive deposit sets ImportoPrelievi to the integer 0, shown as "0" and not "0,00", and
    ''' moves on to Eurodepositi. A zero or non-numeric deposit sends focus to ImportoPrelievi
    ''' instead.
    ''' </summary>
    Private Sub Importodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoDepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If IsNumeric(ImportoDepositi.Text) Then
                ImportoConVirgola = ImportoDepositi.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImportoDepositi.Text = FormatNumber(0, 2)
            End If
            If CDbl(ImportoDepositi.Text) > 0 Then
                ImportoPrelievi.Text = 0
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                ImportoPrelievi.Enabled = True
                ImportoPrelievi.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs however focus leaves the field, so amounts reached by mouse are formatted too.
    ''' Non-numeric text is left unchanged, and errors during formatting are silently skipped.
    ''' </summary>
    Private Sub Importodepositi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Leave
        On Error Resume Next
        If IsNumeric(ImportoDepositi.Text) Then
            ImportoConVirgola = ImportoDepositi.Text
            ControllaVirgola(ImportoConVirgola)
            ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            If Not IsNt(ImportoConVirgola) Then
                ImportoPrelievi.Text = "0,00"
                Europrelievi.Text = "0,00"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prefills with the absolute value of saldo, the same way as the deposit field, and selects
    ''' the text.
    ''' </summary>
    Private Sub Importoprelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Enter
        If IsNt(ImportoPrelievi.Text) Then
            If CDbl(saldo.Text) > 0 Then
                ImportoPrelievi.Text = FormatNumber(saldo.Text, 2, TriState.False)
            Else
                ImportoPrelievi.Text = FormatNumber(CDbl(saldo.Text) * -1, 2, TriState.False)
            End If
        End If
        With ImportoPrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Non-numeric text ends as zero. When ImportoDepositi is filled, focus goes to Eurodepositi
    ''' whatever the withdrawal is; otherwise a positive withdrawal clears the deposit and focuses
    ''' Europrelievi, and a zero leaves focus in place.
    ''' </summary>
    Private Sub Importoprelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoPrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If IsNumeric(ImportoPrelievi.Text) Then
                ImportoConVirgola = ImportoPrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            End If
            If Not IsNumeric(ImportoPrelievi.Text) Then ImportoPrelievi.Text = FormatNumber(0, 2)
            If Not IsNt(ImportoDepositi.Text) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                If CDbl(ImportoPrelievi.Text) > 0 Then
                    ImportoDepositi.Text = "0,00"
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                Else
                End If
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Counterpart of the deposit Leave handler: a formatted withdrawal zeroes both deposit fields.
    ''' </summary>
    Private Sub Importoprelievi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Leave
        On Error Resume Next
        If IsNumeric(ImportoPrelievi.Text) Then
            ImportoConVirgola = ImportoPrelievi.Text
            ControllaVirgola(ImportoConVirgola)
            ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            If Not IsNt(ImportoConVirgola) Then
                ImportoDepositi.Text = "0,00"
                Eurodepositi.Text = "0,00"
            End If
        End If
    End Sub
    ''' <summary>
    ''' For "V" and "VR" the invoice number field is skipped and focus jumps to DCIvaTrattamento.
    ''' </summary>
    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        If tipoiva = "V" Or tipoiva = "VR" Then
            DCIvaTrattamento.Focus()
        Else

            With NumeroFattura
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Only when both the number and the contact are set does the handler look in partitadoppia for
    ''' the same contact with a matching numerofatturaacquisto. Controlla_Likestringa processes the
    ''' typed text before it goes into the LIKE pattern.
    ''' </summary>
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If Not IsNt(NumeroFattura.Text) And Not IsNt(C_Contatto) Then
                TblInput = " select *"
                TblInput = TblInput & " from partitadoppia"
                TblInput = TblInput & " where"
                TblInput = TblInput & " idcontatto = " & C_Contatto
                TblInput = TblInput & " and "
                TblInput = TblInput & " numerofatturaacquisto like '" & Controlla_Likestringa((NumeroFattura.Text)) & "'"
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    ' The language variables are assigned before S_Ask is shown. Style 36 gives
                    ' Yes/No buttons with a question icon, and the result 6 means Yes.
                    ITA = "E' già stata registrata una fattura con lo stesso numero" & Chr(13) & Chr(10) & _
                          "Vuoi registrare ugualmente ?"
                    ENG = "Invoice number already exists, double it?"
                    ESP = "Ya existe el número de la factura, el doble que?"
                    POR = "Número da fatura já existe, duplicá-la?"
                    FRA = "Numéro de facture existe déjà, le doubler?"
                    ' Yes keeps the duplicate and continues to DataFattura, while No reselects the
                    ' number for correction. Each path closes rrcd0 before leaving, because ADO
                    ' raises an error when an already open recordset is opened again.
                    If MsgBox(S_Ask, 36) = 6 Then
                        rrcd0.Close()
                        DataFattura.Focus()
                        Exit Sub
                    Else
                        rrcd0.Close()
                        With NumeroFattura
                            .Select(0, Len(.Text))
                        End With
                        Exit Sub
                    End If
                Else
                    rrcd0.Close()
                End If
            End If
            ' Reached when there is no duplicate or the number or contact is empty.
            DCIvaTrattamento.Focus()
        End If
    End Sub
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        ' The handler also fires on unchecking, but then does nothing. Reading Checked on an
        ' Object sender is late-bound and depends on Option Strict Off.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
End Class
