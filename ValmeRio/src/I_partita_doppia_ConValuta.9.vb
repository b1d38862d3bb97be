' Drives keyboard entry for a double-entry form that holds each movement twice: a currency amount
' (ImportoDepositi, ImportoPrelievi) and a converted amount (Eurodepositi, Europrelievi). The
' Enter handlers prefill an empty field from the saldo or saldoeuro balance when DataGrid2 has
' rows, then select the whole text. The KeyPress, KeyUp and Leave handlers pass amounts through
' ControllaVirgola and FormatNumber, zero the opposite side and move focus on. Pressing Enter in a
' converted field calls Salvataggio, then uses Errore and Risposta to choose between
' Command1_Click and Prepara_inserimento. NumeroFattura is checked against partitadoppia for a
' duplicate invoice number, and Option10 to Option12 act as one radio group that reloads DCBItem.
Option Strict Off
Option Explicit On

Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    Private Sub Eurodepositi_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        ' Option Strict is Off, so comparing saldoeuro.Text with 0 converts the text at run time.
        ' Non-numeric text would raise, and this makes the handler skip that statement and go on.
        On Error Resume Next
        If DataGrid2.RowCount > 0 Then
            If IsNothing.IsNt(Eurodepositi.Text) Then
                ' The prefill is the absolute value of the balance. For example, saldoeuro "-150"
                ' is negated to 150 and formatted with two decimals. A positive balance is copied
                ' as it stands.
                If saldoeuro.Text < 0 Then
                    Eurodepositi.Text = FormatNumber((saldoeuro.Text * -1), 2, TriState.False)
                Else
                    Eurodepositi.Text = saldoeuro.Text
                End If
            End If
        End If
        ' Both branches can overwrite the prefill above. It survives only when C_Valuta is not
        ' 1001 and the conversion condition below is false.
        If C_Valuta = 1001 Then
            Eurodepositi.Text = FormatNumber((ImportoDepositi.Text), 2, TriState.False)
        Else
            ' This is a single-line If, so both colon-joined statements depend on the condition.
            ' The converted amount comes from Cambio with the currency in DataCombo3 and the
            ' invoice date, and the currency amount is then reformatted.
            If Not IsNothing.IsNt(ImportoDepositi.Text) And Not IsNothing.IsNt(DataFattura.Text) Then Eurodepositi.Text = FormatNumber(Cambio(DataCombo3.Text, ImportoDepositi.Text, DataFattura.Text), 2, TriState.False) : ImportoDepositi.Text = FormatNumber(ImportoDepositi.Text, 2, TriState.False)
        End If
        With Eurodepositi
            ' Selecting the whole text lets the next keystroke replace the value instead of
            ' appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        ' Only Enter (13) triggers processing. Any other key falls through and is left to the
        ' control.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Eurodepositi.Text) And Not IsNothing.IsNt(Eurodepositi.Text) Then
                ' The text is copied into the shared ImportoConVirgola field and passed to
                ' ControllaVirgola. The value read back from that field is what gets formatted.
                Me.ImportoConVirgola = Eurodepositi.Text
                Call ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
                ' When C_Valuta is 1001 the currency field mirrors the converted one, with no
                ' conversion applied.
                If C_Valuta = 1001 Then
                    ImportoDepositi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
                End If
                ' Entering a deposit clears the converted withdrawal, so only one side of the
                ' movement carries an amount.
                Europrelievi.Text = FormatNumber(0, 2, TriState.False)
            Else
                Eurodepositi.Text = FormatNumber(0, 2, TriState.False)
            End If
            ' Non-numeric text in the currency deposit counts as no amount, so the comparison
            ' below does not raise.
            On Error Resume Next
            ' A positive amount on either deposit field marks the movement as a deposit, and both
            ' withdrawal fields are zeroed before saving. Otherwise focus moves to Europrelievi so
            ' the amount can be entered as a withdrawal.
            If Eurodepositi.Text > 0 Or (IsNumeric(ImportoDepositi.Text) AndAlso ImportoDepositi.Text > 0) Then
                Europrelievi.Text = 0
                ImportoPrelievi.Text = 0
                ' Errore is cleared before Salvataggio. The confirmation and reset logic below
                ' runs only if it is still False afterwards.
                Errore = False
                Salvataggio()
                If Errore = False Then
                    ' The S_Salvo question is asked when IsNothing.IsNt reports true for both
                    ' balances and false for Eurodare. The same test is repeated with Dare, and if
                    ' neither matches, the form is reset and focus returns to DCBItem. Yes runs
                    ' Command1_Click, and No runs Prepara_inserimento.
                    If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And Not IsNothing.IsNt(Eurodare.Text) Then
                        Cursor = Cursors.Default
                        Risposta = MsgBox(S_Salvo, vbQuestion + vbYesNo)
                        If Risposta = CStr(vbYes) Then
                            Command1_Click(Command1, New System.EventArgs())
                        Else
                            Call Prepara_inserimento()
                        End If
                        Cursor = Cursors.Default
                    Else
                        If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And Not IsNothing.IsNt(Dare.Text) Then
                            Cursor = Cursors.Default
                            Risposta = MsgBox(S_Salvo, vbQuestion + vbYesNo)
                            If Risposta = CStr(vbYes) Then
                                Command1_Click(Command1, New System.EventArgs())
                            Else
                                Call Prepara_inserimento()
                            End If
                            Cursor = Cursors.Default
                        Else
                            Call Prepara_inserimento()
                            DCBItem.Enabled = True
                            DCBItem.Focus()
                        End If
                    End If
                End If
            Else
                Europrelievi.Enabled = True
                Europrelievi.Focus()
            End If
        End If
        ' KeyAscii is never changed in this handler, so the character is written back unchanged.
        ' The Handled check below only matters if the key was Chr(0).
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Eurodepositi_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Eurodepositi.KeyUp
        ' e.Shift is Boolean, so comparing it with 0 means Shift is not held. F9 converts with
        ' CambioUIC using the date in Data and rounds to two decimals. It first sends focus to
        ' DataCombo3 or Data when the currency or date is not usable.
        If e.KeyCode = System.Windows.Forms.Keys.F9 And (e.Shift = 0) Then
            If IsNothing.IsNt(C_Valuta) Then
                DataCombo3.Focus()
            Else
                If Not IsNothing.IsNt(ImportoDepositi.Text) Then
                    If IsDate(Data.Text) Then
                        Eurodepositi.Text = FormatNumber(Math.Round(CambioUIC((DataCombo3.Text), (ImportoDepositi.Text), Data.Text), 2), 2, TriState.False)
                    Else
                        Data.Focus()
                    End If
                End If
            End If
        End If
        ' F10 converts with Cambio using the invoice date. Unlike F9, it makes no checks on
        ' currency, amount or date beforehand.
        If e.KeyCode = System.Windows.Forms.Keys.F10 And (e.Shift = 0) Then
            Eurodepositi.Text = FormatNumber(Cambio((DataCombo3.Text), (ImportoDepositi.Text), DataFattura.Text), 2, TriState.False)
        End If
    End Sub
    ''' <summary>
    ''' This mirrors Eurodepositi_KeyUp for the withdrawal side, reading ImportoPrelievi instead of
    ''' ImportoDepositi.
    ''' </summary>
    Private Sub EuroPrelievi_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Europrelievi.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.F9 And (e.Shift = 0) Then
            If IsNothing.IsNt(C_Valuta) Then
                DataCombo3.Focus()
            Else
                If Not IsNothing.IsNt(ImportoPrelievi.Text) Then
                    If IsDate(Data.Text) Then
                        Europrelievi.Text = FormatNumber(Math.Round(CambioUIC((DataCombo3.Text), (ImportoPrelievi.Text), Data.Text), 2), 2, TriState.False)
                    Else
                        Data.Focus()
                    End If
                End If
            End If
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F10 And (e.Shift = 0) Then
            Europrelievi.Text = FormatNumber(Cambio((DataCombo3.Text), (ImportoPrelievi.Text), DataFattura.Text), 2, TriState.False)
        End If
    End Sub
    Private Sub Europrelievi_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Europrelievi.DoubleClick
        ' Double-click converts only when C_Valuta is above 1001, and it also reformats the
        ' currency amount to two decimals.
        If Not IsNothing.IsNt(ImportoPrelievi.Text) And C_Valuta > 1001 And Not IsNothing.IsNt(DataFattura.Text) Then
            Europrelievi.Text = FormatNumber(Cambio(DataCombo3.Text, ImportoPrelievi.Text, DataFattura.Text), 2, TriState.False)
            ImportoPrelievi.Text = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
        End If
    End Sub
    Private Sub Europrelievi_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter
        On Error Resume Next
        If DataGrid2.RowCount > 0 Then
            If IsNothing.IsNt(Europrelievi.Text) Then
                ' Both branches yield the absolute balance. For example, saldoeuro "-80" gives 80
                ' and "80" gives 80, so the withdrawal is prefilled the same way as the deposit
                ' side.
                If saldoeuro.Text > 0 Then
                    Europrelievi.Text = FormatNumber(saldoeuro.Text, 2, TriState.False)
                Else
                    Europrelievi.Text = FormatNumber((saldoeuro.Text * -1), 2, TriState.False)
                End If
            End If
        End If
        ' This is the same override as the deposit Enter handler. With C_Valuta 1001 the currency
        ' withdrawal is copied, otherwise Cambio converts it when the amount and invoice date are
        ' present.
        If C_Valuta = 1001 Then
            Europrelievi.Text = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
        Else
            If Not IsNothing.IsNt(ImportoPrelievi.Text) And Not IsNothing.IsNt(DataFattura.Text) Then Europrelievi.Text = FormatNumber(Cambio(DataCombo3.Text, ImportoPrelievi.Text, DataFattura.Text), 2, TriState.False) : ImportoPrelievi.Text = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
        End If
        With Europrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Europrelievi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' A valid withdrawal zeroes both deposit fields with the literal "0,00", which uses a
            ' comma as decimal separator. Text that is not a valid amount becomes 0 with two
            ' decimals.
            If Not IsNothing.IsNt(Europrelievi.Text) And IsNumeric(Europrelievi.Text) Then
                Me.ImportoConVirgola = Europrelievi.Text
                Call ControllaVirgola(ImportoConVirgola)
                Europrelievi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
                If C_Valuta = 1001 Then
                    ImportoPrelievi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
                End If
                Eurodepositi.Text = "0,00"
                ImportoDepositi.Text = "0,00"

            Else
                Europrelievi.Text = FormatNumber(0, 2, TriState.False)
            End If
            ' Unlike the deposit side, Salvataggio is called here even when the withdrawal ended
            ' up as zero.
            Errore = False
            Salvataggio()
            If Errore = False Then
                If Errore = False Then
                    ' These branches mirror the deposit confirmation but test Euroavere and then
                    ' avere. When neither test matches, the form is reset without moving focus.
                    If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And Not IsNothing.IsNt(Euroavere.Text) Then
                        Cursor = Cursors.Default
                        Risposta = MsgBox(S_Salvo, vbQuestion + vbYesNo)
                        If Risposta = CStr(vbYes) Then
                            Command1_Click(Command1, New System.EventArgs())
                        Else
                            Call Prepara_inserimento()
                            Cursor = Cursors.Default
                            DCBItem.Focus()
                        End If
                    Else
                        If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And Not IsNothing.IsNt(avere.Text) Then
                            Cursor = Cursors.Default
                            Risposta = MsgBox(S_Salvo, vbQuestion + vbYesNo)
                            If Risposta = CStr(vbYes) Then
                                Command1_Click(Command1, New System.EventArgs())
                            Else
                                Call Prepara_inserimento()
                                Cursor = Cursors.Default
                                DCBItem.Focus()
                            End If
                        Else
                            Call Prepara_inserimento()
                        End If
                    End If
                Else

                End If
            Else

            End If


        Else

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Importodepositi_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Enter
        ' The grid is checked for Nothing before RowCount is read. Then an empty field is
        ' prefilled from the saldo balance with its sign dropped.
        If DataGrid2 IsNot Nothing Then
            If DataGrid2.RowCount > 0 Then
                If IsNothing.IsNt(ImportoDepositi.Text) Then
                    If saldo.Text < 0 Then
                        ImportoDepositi.Text = FormatNumber((saldo.Text * -1), 2, TriState.False)
                    Else
                        ImportoDepositi.Text = saldo.Text
                    End If
                End If
            End If
        End If
        With ImportoDepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Importodepositi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoDepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Non-numeric input is replaced with 0 formatted to two decimals. That keeps the
            ' numeric comparison that follows from failing on text.
            If IsNumeric(ImportoDepositi.Text) Then
                Me.ImportoConVirgola = ImportoDepositi.Text
                Call ControllaVirgola(ImportoConVirgola)
                ImportoDepositi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
            Else
                ImportoDepositi.Text = FormatNumber(0, 2, TriState.False)
            End If
            ' A positive currency deposit zeroes the currency withdrawal and moves to
            ' Eurodepositi. Zero or a negative amount moves to ImportoPrelievi instead.
            If ImportoDepositi.Text > 0 Then
                ImportoPrelievi.Text = 0
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()

            Else
                ImportoPrelievi.Enabled = True
                ImportoPrelievi.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Importodepositi_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Leave
        ' Leave reformats a numeric amount just as Enter does, but does not move focus. Errors
        ' raised during formatting are skipped.
        On Error Resume Next
        If IsNumeric(ImportoDepositi.Text) Then
            Me.ImportoConVirgola = ImportoDepositi.Text
            Call ControllaVirgola(ImportoConVirgola)
            ImportoDepositi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
        End If
    End Sub
    Private Sub Importoprelievi_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Enter
        If DataGrid2 IsNot Nothing Then
            If DataGrid2.RowCount > 0 Then
                If IsNothing.IsNt(ImportoPrelievi.Text) Then
                    ' The prefill is the absolute saldo. For example, -45 gives 45 and 45 stays
                    ' 45.
                    If saldo.Text > 0 Then
                        ImportoPrelievi.Text = FormatNumber(saldo.Text, 2, TriState.False)
                    Else
                        ImportoPrelievi.Text = FormatNumber((saldo.Text * -1), 2, TriState.False)
                    End If
                End If
            End If
        End If
        With ImportoPrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Importoprelievi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoPrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab (9) is handled here as well as Enter, so tabbing out also normalizes the amount and
        ' routes focus.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(ImportoPrelievi.Text) Then
                Me.ImportoConVirgola = ImportoPrelievi.Text
                Call ControllaVirgola(ImportoConVirgola)
                ImportoPrelievi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
            End If
            If Not IsNumeric(ImportoPrelievi.Text) Then
                ImportoPrelievi.Text = FormatNumber(0, 2, TriState.False)
            End If
            ' If IsNothing.IsNt reports false for ImportoDepositi, the deposit route continues at
            ' Eurodepositi. Otherwise a positive withdrawal zeroes the deposit and moves to
            ' Europrelievi. Zero leaves focus where it is.
            If Not IsNothing.IsNt(ImportoDepositi.Text) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()

            Else
                If ImportoPrelievi.Text > 0 Then
                    ImportoDepositi.Text = "0,00"
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                Else
                End If
            End If
        Else
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ImportoPrelievi_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ImportoPrelievi.KeyUp
        ' KeyValue 9 is Tab. The routing matches the KeyPress handler, except that the zero case
        ' falls back to Eurodepositi.
        If e.KeyValue = 9 Then
            If Not IsNothing.IsNt(ImportoDepositi.Text) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()

            Else
                If ImportoPrelievi.Text > 0 Then
                    ImportoDepositi.Text = "0,00"
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                Else
                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub Importoprelievi_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Leave
        ' Leaving the field always normalizes it and runs the same focus routing as the Tab
        ' handling. Focus therefore moves on even when the field is left with the mouse.
        On Error Resume Next
        If IsNumeric(ImportoPrelievi.Text) Then
            Me.ImportoConVirgola = ImportoPrelievi.Text
            Call ControllaVirgola(ImportoConVirgola)
            ImportoPrelievi.Text = FormatNumber(Me.ImportoConVirgola, 2, TriState.False)
        End If
        If Not IsNothing.IsNt(ImportoDepositi.Text) Then
            Eurodepositi.Enabled = True
            Eurodepositi.Focus()
        Else
            If ImportoPrelievi.Text > 0 Then
                ImportoDepositi.Text = "0,00"
                Europrelievi.Enabled = True
                Europrelievi.Focus()
            Else
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            End If
        End If
    End Sub
    Private Sub NumeroFattura_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        With NumeroFattura
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' The duplicate check runs only when IsNothing.IsNt reports false for both the number
            ' and C_Contatto. Otherwise focus goes straight to DataFattura.
            If Not IsNothing.IsNt(NumeroFattura.Text) And Not IsNothing.IsNt(C_Contatto) Then
                TblInput = " select *"
                TblInput = TblInput & " from partitadoppia"
                TblInput = TblInput & " where"
                ' The query looks for existing rows of this contact whose purchase invoice number
                ' matches the typed text through LIKE. The text is first passed through
                ' ModuliUniversali.Controlla_Likestringa, and the contact id is concatenated into
                ' the SQL.
                TblInput = TblInput & " idcontatto = " & C_Contatto
                TblInput = TblInput & " and "
                TblInput = TblInput & " numerofatturaacquisto like '" & ModuliUniversali.Controlla_Likestringa(NumeroFattura.Text) & "'"
                ' Each branch below closes rrcd0 before moving focus, so the recordset is closed
                ' before it is reopened by the next check.
                rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF = False Then
                    ' The five language strings are set immediately before S_Ask is displayed.
                    ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
                    ENG = "Invoice number already exists, double it?"
                    ESP = "Ya existe el número de la factura, el doble que?"
                    POR = "Número da fatura já existe, duplicá-la?"
                    FRA = "Numéro de facture existe déjà, le doubler?"
                    ' Yes accepts the duplicate number and continues to DataFattura. No keeps
                    ' focus here with the number selected for correction.
                    If MsgBox(S_Ask, vbQuestion + vbYesNo) = vbYes Then
                        rrcd0.Close()
                        DataFattura.Focus()
                    Else
                        rrcd0.Close()
                        With NumeroFattura
                            .Select(0, Len(.Text))
                        End With
                    End If
                Else
                    rrcd0.Close()
                    DataFattura.Focus()
                End If
            Else
                DataFattura.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
    End Sub
    Private Sub Option10_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        ' Checking one option unchecks the other two and reloads DCBItem through CaricaDcBitem.
        ' The unchecked options also raise CheckedChanged, but with Checked False, so each
        ' selection reloads DCBItem once.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub
    Private Sub Ref_Nr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ref_Nr.Enter
        ' Selecting the whole reference lets new typing replace it.
        With Ref_Nr
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
