' Handles keyboard-driven entry of one VAT registration row: pressing Enter in a field checks or
' formats its value, enables the next field and moves focus to it. The currency combo decides
' whether amounts go into the Importo boxes or the Euro boxes. tipoiva and C_traiva decide whether
' the deposit side or the withdrawal side opens first. A finished amount triggers Salvataggio,
' CalcolaContropartite, CalcolaTotaliPCP, Azzera and Prepara_inserimento, then returns focus to
' DCIvaTrattamento for the next row. The handlers share form-level state (C_Valuta, tipoiva,
' ImportoConVirgola, Errore, TblInput, the rrcd0 recordset) and a per-machine temp table named
' TempLgg plus NomePc.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_IvaIntra
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' On Enter, stores the chosen currency in the temp table and opens the amount fields. For
    ''' "A"/"VR" with C_traiva = 1 only the withdrawal box opens. With C_traiva &gt; 1 both boxes
    ''' open but focus starts on deposits. "V"/"AR" mirror this. If C_traiva is below 1 or tipoiva
    ''' matches none of the four, no amount field is enabled.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty or non-numeric currency stops here, before any update, so the temp table
            ' keeps its previous idValuta.
            If IsNt(C_Valuta) Or Not IsNumeric(C_Valuta) Then Exit Sub
            ' The update has no WHERE clause, so every row of this machine's temp table gets the
            ' same currency.
            EseguiSqlComm("update TempLgg" & NomePc & " set idValuta = " & C_Valuta)
            ' With 1001 the temp table's amount columns are overwritten from its euro columns and
            ' only the Euro boxes are opened. Any other currency routes entry to the Importo boxes
            ' instead.
            If C_Valuta = 1001 Then
                EseguiSqlComm("update TempLgg" & NomePc & " set importodepositi = eurodepositi")
                EseguiSqlComm("update TempLgg" & NomePc & " set importoprelievi = europrelievi")
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True ' e parto classica
                    Europrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True ' <>per tasse >1 su A o vendite registrati
                    Eurodepositi.Enabled = True ' <>per tasse >1 su A o vendite registrati
                    Eurodepositi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Eurodepositi.Enabled = True ' parto classica
                    Eurodepositi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Eurodepositi.Enabled = True ' <>per tasse >1 su V o acquisti registrati
                    Europrelievi.Enabled = True ' <>per tasse >1 su V o acquisti registrati
                    Europrelievi.Focus()
                End If
            Else
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True ' e parto classica
                    ImportoPrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True ' <>per tasse >1 su A o vendite registrati
                    ImportoDepositi.Enabled = True ' <>per tasse >1 su A o vendite registrati
                    ImportoDepositi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoDepositi.Enabled = True ' parto classica
                    ImportoDepositi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoDepositi.Enabled = True ' <>per tasse >1 su V o acquisti registrati
                    ImportoPrelievi.Enabled = True ' <>per tasse >1 su V o acquisti registrati
                    ImportoPrelievi.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Guards the invoice date: the registration date in Data must be a valid date and not earlier
    ''' than Data_definitiva, otherwise focus is sent back to Data.
    ''' </summary>
    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongData(), MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        If Data.Text < Data_definitiva Then
            MsgBox(S_WrongData(), MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        ' prendo la data dell'Registrazione
        If tipoiva = "V" Or tipoiva = "VR" Then DataFattura.Text = Data.Text
        If IsNt(DataFattura.Text) Then DataFattura.Text = Data.Text
        With DataFattura
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, Formatta_data normalises the typed date into Val_Data and sets valida. An invalid
    ''' date leaves focus here. The normalised text is written back and also copied into Data_report
    ''' before moving on.
    ''' </summary>
    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Val_Data = DataFattura.Text
            Formatta_data(Val_Data, valida) : If Not valida Then MsgBox(S_WrongData(), MsgBoxStyle.Critical) : Exit Sub
            DataFattura.Text = Val_Data
            ' An invoice date later than the registration date is rejected, while equal dates
            ' pass. For example, registration 10/03 with invoice 12/03 shows the error and stays
            ' here.
            If CDate(Data.Text) < CDate(DataFattura.Text) Then MsgBox(S_WrongData(), MsgBoxStyle.Critical) : Exit Sub
            Data_report.Text = DataFattura.Text
            Data_report.Focus()
        End If
    End Sub
    ''' <summary>
    ''' When empty, prefills the euro deposit with the absolute value of saldoeuro, e.g. saldoeuro
    ''' -150 gives "150,00". A positive balance is copied as text without reformatting.
    ''' </summary>
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        If IsNt(Eurodepositi.Text) Then
            If saldoeuro.Text < 0 Then
                Eurodepositi.Text = FormatNumber(saldoeuro.Text * -1, 2, TriState.False)
            Else
                Eurodepositi.Text = saldoeuro.Text
            End If
            ' If a currency amount is already present and C_Valuta is above 1001, the result of
            ' Cambio() replaces the balance-based prefill.
            If Not IsNt(ImportoDepositi.Text) And C_Valuta > 1001 Then
                Eurodepositi.Text = FormatNumber(Cambio(), 2, TriState.False)
            End If
        End If
        With Eurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, formats the euro deposit to two decimals, or sets it to 0,00 if it is not numeric.
    ''' With currency 1001 the same value is mirrored into ImportoDepositi, since both boxes then
    ''' hold one amount.
    ''' </summary>
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Eurodepositi.Text) And Not IsNt(Eurodepositi.Text) Then
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                ' formatto metto le 2 cifre decimali e virgola
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                If C_Valuta = 1001 Then ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' passo ...perchè non c'è nessun deposito
                Eurodepositi.Text = FormatNumber(0, 2)
            End If
            ' A deposit zeroes both withdrawal boxes, so a saved row carries only one side.
            If Not IsNt(Eurodepositi.Text) Then
                ImportoPrelievi.Text = "0,00"
                Europrelievi.Text = "0,00"
            End If
            ' From here a runtime error does not stop the handler; the failing statement is
            ' skipped and execution continues with the next one.
            On Error Resume Next
            ' A positive amount in either deposit box saves the row. Errore is cleared first so a
            ' failure from a previous row cannot block Prepara_inserimento. Totals are
            ' recalculated after the save and before Azzera clears the inputs.
            If Eurodepositi.Text > 0 Or ImportoDepositi.Text > 0 Then
                Errore = False
                Salvataggio()
                CalcolaContropartite() : CalcolaTotaliPCP()
                Azzera()
                If Not Errore Then Prepara_inserimento()
                Cursor = System.Windows.Forms.Cursors.Default
                DCIvaTrattamento.Focus()
            Else
                ' A zero deposit means the row is a withdrawal, so entry continues on the euro
                ' withdrawal box.
                Europrelievi.Enabled = True    ' ok passo all'altro
                Europrelievi.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' When empty, prefills the euro withdrawal with the absolute value of saldoeuro: 200 gives
    ''' "200,00" and -200 also gives "200,00".
    ''' </summary>
    Private Sub Europrelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter
        If IsNt(Europrelievi.Text) Then
            If saldoeuro.Text > 0 Then
                Europrelievi.Text = FormatNumber(saldoeuro.Text, 2, TriState.False)
            Else
                Europrelievi.Text = FormatNumber(saldoeuro.Text * -1, 2, TriState.False)
            End If

            If Not IsNt(ImportoPrelievi.Text) And C_Valuta > 1001 Then
                Europrelievi.Text = FormatNumber(Cambio(), 2, TriState.False)
            End If
        End If
        With Europrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Unlike the euro deposit handler, Enter here always saves the row, even when the amount is
    ''' zero, because this is the last amount field in the sequence.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNt(Europrelievi.Text) And IsNumeric(Europrelievi.Text) Then
                ImportoConVirgola = Europrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                ' formatto metto le 2 cifre decimali e virgola
                Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)
                If C_Valuta = 1001 Then ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' passo ...perchè non c'è nessun prelievo
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            ' A withdrawal zeroes both deposit boxes, the mirror of the deposit handler.
            If Not IsNt(Europrelievi.Text) Then
                ImportoDepositi.Text = "0,00"
                Eurodepositi.Text = "0,00"
            End If
            ' se qui c'è un importo "finale" lo do per valido dirinamente
            ' e lo salvo e vado avanti con il successivo numero
            Errore = False : Salvataggio()
            CalcolaContropartite() : CalcolaTotaliPCP()
            Azzera()
            If Not Errore Then Prepara_inserimento()
            Cursor = System.Windows.Forms.Cursors.Default
            DCIvaTrattamento.Focus()
        End If
    End Sub
    ''' <summary>
    ''' When empty, prefills the deposit with the absolute value of saldo. A positive saldo is
    ''' copied unformatted.
    ''' </summary>
    Private Sub Importodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Enter
        If IsNt(ImportoDepositi.Text) Then
            If saldo.Text < 0 Then
                ImportoDepositi.Text = FormatNumber(saldo.Text * -1, 2, TriState.False)
            Else
                ImportoDepositi.Text = saldo.Text
            End If
        End If
        With ImportoDepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, formats the currency deposit to two decimals, with 0,00 for non-numeric text. A
    ''' positive deposit clears the withdrawal and moves on to the euro deposit to capture the euro
    ''' value. Otherwise entry moves to the withdrawal box.
    ''' </summary>
    Private Sub Importodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoDepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImportoDepositi.Text) Then
                ImportoConVirgola = ImportoDepositi.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' passo ...perchè non c'è nessun deposito
                ImportoDepositi.Text = FormatNumber(0, 2)
            End If
            ' With Option Strict Off the text is converted to a number for this comparison.
            If ImportoDepositi.Text > 0 Then
                ImportoPrelievi.Text = 0
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                ImportoPrelievi.Enabled = True    ' ok passo all'altro
                ImportoPrelievi.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs however focus leaves, including by mouse. It reformats a numeric deposit and zeroes
    ''' both withdrawal boxes, so a deposit typed without pressing Enter still keeps the row
    ''' one-sided.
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
    ''' When empty, prefills the withdrawal with the absolute value of saldo, e.g. saldo -80 gives
    ''' "80,00".
    ''' </summary>
    Private Sub Importoprelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Enter
        If IsNt(ImportoPrelievi.Text) Then
            If saldo.Text > 0 Then
                ImportoPrelievi.Text = FormatNumber(saldo.Text, 2, TriState.False)
            Else
                ImportoPrelievi.Text = FormatNumber(saldo.Text * -1, 2, TriState.False)
            End If
        End If
        With ImportoPrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, formats the withdrawal, with 0,00 when it is not numeric. If a deposit is present,
    ''' focus goes to the euro deposit instead. With no deposit, a positive withdrawal zeroes the
    ''' deposit and moves to the euro withdrawal. A zero withdrawal with no deposit leaves focus
    ''' where it is.
    ''' </summary>
    Private Sub Importoprelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoPrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' se importo è numerico lo formatto
            If IsNumeric(ImportoPrelievi.Text) Then
                ImportoConVirgola = ImportoPrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            End If
            If Not IsNumeric(ImportoPrelievi.Text) Then
                ImportoPrelievi.Text = FormatNumber(0, 2)
            End If
            ' a questo punto c'è il deposito passo al successivo
            If Not IsNt(ImportoDepositi.Text) Then
                Eurodepositi.Enabled = True    ' ok passo all'altro
                Eurodepositi.Focus()
            Else ' non c'è il deposito lo azzero e passo allo scontinuo
                If ImportoPrelievi.Text > 0 Then
                    ImportoDepositi.Text = "0,00" ' azzero importo  deposito
                    Europrelievi.Enabled = True    ' e mando al successivo
                    Europrelievi.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the deposit Leave handler: a numeric withdrawal is reformatted and both deposit
    ''' boxes are zeroed.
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
    ''' For "V"/"VR" the invoice number is skipped and entry jumps straight to the VAT treatment.
    ''' </summary>
    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        If tipoiva = "V" Or tipoiva = "VR" Then DCIvaTrattamento.Focus() : Exit Sub
        With NumeroFattura
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, looks for an existing partitadoppia row with the same contact and purchase invoice
    ''' number. The number passes through Controlla_Likestringa before going into the LIKE pattern.
    ''' Choosing Yes on a duplicate continues to DataFattura; No reselects the number for retyping.
    ''' Neither choice goes to NrPr. With no match, or with an empty number or contact, entry moves
    ''' to NrPr.
    ''' </summary>
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNt(NumeroFattura.Text) And Not IsNt(C_Contatto) Then
                ' faccio una ricerca per vedere se è già stato inserito(un importo Maggiore) con lo stesso numero Fattura
                TblInput = " select *"
                TblInput = TblInput & " from partitadoppia"
                TblInput = TblInput & " where"
                TblInput = TblInput & " idcontatto = " & C_Contatto
                TblInput = TblInput & " and "
                TblInput = TblInput & " numerofatturaacquisto like '" & Controlla_Likestringa((NumeroFattura.Text)) & "'"
                ' rrcd0 is a shared recordset that Visualizza_Valuta also opens, so every path
                ' below closes it before leaving this handler.
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    ' The five language strings are set before S_Ask() is called for the yes/no
                    ' prompt.
                    ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
                    ENG = "Invoice number already exists, double it?"
                    ESP = "Ya existe el número de la factura, el doble que?"
                    POR = "Número da fatura já existe, duplicá-la?"
                    FRA = "Numéro de facture existe déjà, le doubler?"
                    If MsgBox(S_Ask(), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = vbYes Then
                        rrcd0.Close()
                        DataFattura.Focus()
                    Else
                        rrcd0.Close()
                        With NumeroFattura
                            .Select(0, Len(.Text))
                        End With
                    End If
                    Exit Sub
                End If
                rrcd0.Close()
            End If
            NrPr.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Readies the form for the next row: clears inputs, resizes, restores the default cursor, and
    ''' resets tuttibi and C_ValutaOld to 0.
    ''' </summary>
    Private Sub Prepara_inserimento()
        Azzera()
        Ridimensiona()
        tuttibi = 0
        Cursor = System.Windows.Forms.Cursors.Default
        C_ValutaOld = 0
    End Sub
    ''' <summary>
    ''' Shows the currency description. If C_Valuta is already set it is used directly. Otherwise
    ''' the first distinct non-null idValuta in the temp table is taken.
    ''' </summary>
    Private Sub Visualizza_Valuta()
        If Not IsNt(C_Valuta) Then DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta) : Exit Sub
        TblInput = "Select idValuta from TempLgg" & NomePc & " where not idValuta is null group by idValuta"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Errors are ignored from here on. With an empty temp table the read fails silently,
        ' C_Valuta keeps its previous value, and the description is looked up with it.
        On Error Resume Next
        rrcd0.MoveFirst()
        C_Valuta = rrcd0("IdValuta").Value
        rrcd0.Close()
        Me.DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub
    ''' <summary>
    ''' Option10, Option11 and Option12 act as one exclusive group: checking one unchecks the other
    ''' two and reloads through CaricaDcBitem. The unchecked buttons fire with Checked False, so the
    ''' list is not reloaded twice.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Ref_Nr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ref_Nr.Enter
        With Ref_Nr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter moves from the reference number to the row description, enabling that field first.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DescrizioneRiga.Enabled = True
            DescrizioneRiga.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter moves from NrPr to the VAT treatment, the next step after the invoice number.
    ''' </summary>
    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DCIvaTrattamento.Focus()
        End If
    End Sub
    Private Sub NrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
