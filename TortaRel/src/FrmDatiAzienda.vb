' Reads and writes the single company-details row of the DatiAzienda table. On load, CaricaCB
' fills the lookup combos and Visualizza copies the first row into the boxes. CmdCancel runs
' Salvataggio, which writes the boxes back and closes the form only when no required field failed
' its check. Most of the C_ fields carry the key values picked in the combos (collection and
' payment terms, state, fiscal regime, town) between the SelectionChangeCommitted handlers,
' Visualizza and Salvataggio, because a combo's Text does not hold the key. The remaining handlers
' move focus along a fixed chain on Enter or Tab, and select a box's text on entry.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Partial Friend Class FrmDatiAzienda
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Code of the fiscal regime committed in DcFisco (its value member Code). Salvataggio stores
	''' it as text in RegimeFiscale and stores the combo's display text in RegimeFisco. Visualizza
	''' restores it from RegimeFiscale.
	''' </summary>
	Dim C_RegimeFiscale As String
	''' <summary>
	''' IDPagamento committed in DCPagamento1. Salvataggio stores it as IdIncasso, or 0 when IsNt
	''' holds for it, and Visualizza reloads it from that column.
	''' </summary>
	Dim C_incasso As Double
	''' <summary>
	''' idstato of the state. It is set either from DataCombo2 or from the town row read in
	''' DataCombo1_Leave, and Salvataggio stores it as IdStato.
	''' </summary>
	Dim C_Stato As Double
	''' <summary>
	''' IDPagamento committed in DCPagamento2. Salvataggio stores it in the IDPagamento column.
	''' </summary>
	Dim C_Pagamento As Double
	Dim C_TipoFattura As Double
	''' <summary>
	''' idautonumber of the town last committed in DataCombo1. DataCombo1_Leave queries comuni with
	''' this value, not with the combo's text.
	''' </summary>
	Dim C_Id As Double

	''' <summary>
	''' Selecting the whole text on entry lets the first keystroke replace the old value. Most
	''' _Enter handlers in this form repeat this for their own box.
	''' </summary>
	Private Sub Abi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Abi.Enter
		With Abi
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Abi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Abi.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' 13 is Enter and 9 is Tab. Setting Handled to True stops the key from being typed into
		' the box.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' inserito controllo numerico 16-11-2013
			If IsNumeric(Abi.Text) Then
				' Focus moves on to Cab only for numeric text. For example, "03069" passes, while
				' "A306" shows the S_WrongData message and leaves focus in Abi.
				Cab.Focus()
			Else
				MsgBox(S_WrongData)
			End If
		End If

	End Sub

	Private Sub Banca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Banca.Enter
		With Banca
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Banca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Banca.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' The bank chain runs Abi, Cab, Cin, C_Corrente, Banca, IBAN, BIC, Intestatario and
			' then Check1. Each step moves on Enter, and some also move on Tab.
			IBAN.Focus()
		End If

	End Sub
	Private Sub BIC_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BIC.Enter
		With BIC
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub C_Corrente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_Corrente.Enter
		With C_Corrente
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub C_Corrente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_Corrente.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Banca.Focus()
		End If

	End Sub

	Private Sub Cab_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cab.Enter
		With Cab
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Cab_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cab.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' inserito controllo numerico 16-11-2013
			If IsNumeric(Cab.Text) Then
				' Same rule as for Abi: the text must pass IsNumeric before Cin gets focus.
				Cin.Focus()
			Else
				MsgBox(S_WrongData)
			End If
		End If

	End Sub

	Private Sub BIC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BIC.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' After BIC, focus goes to the account holder box.
			Intestatario.Focus()
		End If

	End Sub

	Private Sub Cap_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cap.Enter
		With Cap
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub CAP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cap.KeyPress
		' se premuto invio, cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter is handled here, and it leads from the CAP to the province box.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			StatoOProvincia.Focus()
		End If

	End Sub

	Private Sub Cin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cin.Enter
		With Cin
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Cin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cin.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter is handled. Cin leads to the current account number.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			C_Corrente.Focus()
		End If

	End Sub

	''' <summary>
	''' This is the save-and-close action. Command4 is the one that closes without saving.
	''' </summary>
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		' su comando, salva e chiude la procedura
		Errore = False
		' Errore is cleared first because Salvataggio only sets it to True on a failed check. The
		' form closes only when Errore stays False, so a missing name or town keeps it open with
		' focus on that box.
		Call Salvataggio()
		If Not Errore Then Me.Close()

	End Sub

	Private Sub Codice_fiscale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_fiscale.Enter
		With Codice_fiscale
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Codice_fiscale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Codice_fiscale.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter leads from the fiscal code to the VAT number box.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			P_iva.Focus()
		End If

	End Sub

	Private Sub Codice_fiscale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_fiscale.Leave
		Dim Valido As Boolean
		' An empty fiscal code is accepted without any check.
		If Codice_fiscale.Text = "" Then
			Exit Sub
		End If
		' The text is upper-cased before the check, so lower-case input is checked and kept in
		' capitals.
		Codice_fiscale.Text = UCase(Codice_fiscale.Text)

		' Text containing letters is checked by CFISC, and all-digit text is checked by
		' ControllaPIva instead.
		If Not IsNumeric(Codice_fiscale.Text) Then
            Call CFISC(Codice_fiscale.Text, Valido)
		Else
            Call ControllaPIva(Codice_fiscale.Text, Valido)
		End If
		
		' Valido starts as False and is passed to the check routine. If it is still False
		' afterwards, focus returns to the box until the code is corrected or cleared.
		If Valido = False Then
			Codice_fiscale.Focus()
		End If

	End Sub
	Private Sub DCPagamento1_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DCPagamento1.SelectionChangeCommitted
        ' SelectedValue is Nothing when no list item is committed. C_incasso then keeps its
        ' previous value.
        If DCPagamento1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The IDPagamento value member is converted to Double here. Salvataggio later writes it to
        ' IdIncasso.
        C_incasso = DCPagamento1.SelectedValue 'databound to value field
        DCPagamento1.Text = DCPagamento1.GetItemText(DCPagamento1.SelectedItem) 'databound to DisplayMember field
        ' After the collection terms, the chain goes to the payment terms combo.
        DCPagamento2.Focus()
    End Sub

	Private Sub DcPagamento1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCPagamento1.KeyUp
		' eventArgs.Shift is Boolean, so Shift = 0 means Shift is not held. F3 opens
		' CondizioniPagamento through LoadForm and hides this form, while DcPagamento2_KeyUp
		' leaves it visible.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            ' The AppStarting cursor is shown while LoadForm runs, then reset to the default.
            Me.Cursor = Cursors.AppStarting

            LoadForm("CondizioniPagamento", True)
            Me.Hide()
            Me.Cursor = Cursors.Default


        End If
		
	End Sub

	Private Sub DCPagamento1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCPagamento1.Enter
		' se nome societa vuoto, va in errore per mancanza dati
        If Nomesocietà.Text = "" Then

					' Collection terms cannot be entered before the company name: entering this
					' combo while the name box is empty sends focus back to Nomesocietà.
					Nomesocietà.Focus()

        Else
            ' When IsNt(C_incasso) is False, the combo text is refreshed from CaricaValore for
            ' that IDPagamento before it is selected.
            If IsNt(C_incasso) = False Then
                DCPagamento1.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_incasso)
            End If
			DCPagamento1.Select(0, Len(DCPagamento1.Text))

        End If


	End Sub
	Private Sub DCPagamento1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCPagamento1.KeyPress
        ' Enter moves on without setting Handled, so the combo still receives the key.
        If Asc(e.KeyChar) = 13 Then DCPagamento2.Focus()
    End Sub

    Private Sub DCPagamento2_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DCPagamento2.SelectionChangeCommitted
        If DCPagamento2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The IDPagamento value member becomes C_Pagamento, which Salvataggio writes to the
        ' IDPagamento column.
        C_Pagamento = DCPagamento2.SelectedValue 'databound to value field
        DCPagamento2.Text = DCPagamento2.GetItemText(DCPagamento2.SelectedItem) 'databound to DisplayMember field
        ' After the payment terms, the chain goes to the fiscal code.
        Codice_fiscale.Focus()
    End Sub
    Private Sub DcPagamento2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCPagamento2.KeyUp
		' Same F3 test as DcPagamento1_KeyUp, but this form stays visible.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = Cursors.AppStarting
            LoadForm("CondizioniPagamento", True)
            Me.Cursor = Cursors.Default
        End If

    End Sub
    Private Sub DCPagamento2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCPagamento2.Enter

        ' Same refresh as in DCPagamento1_Enter, using C_Pagamento.
        If IsNt(C_Pagamento) = False Then
            DCPagamento2.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
        End If
        DCPagamento2.Select(0, Len(DCPagamento2.Text))

    End Sub

    Private Sub DCPagamento2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCPagamento2.KeyPress
        ' Enter moves to the fiscal code without setting Handled.
        If Asc(e.KeyChar) = 13 Then Codice_fiscale.Focus()
    End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		' Closes without calling Salvataggio, so edits made since Visualizza are not written.
		' FormClosed still runs Back_Form.
		Me.Close()
	End Sub

	Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Id = 0.0
        ' The committed idautonumber is what DataCombo1_Leave uses to find the town's CAP,
        ' province and state.
        C_Id = DataCombo1.SelectedValue 'databound to value field
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem) 'databound to DisplayMember field
        ' After the town, the chain goes to the CAP box.
        Cap.Focus()
    End Sub
	Private Sub DataCombo1__KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = Cursors.AppStarting
            ' F3 without Shift opens frmComuni through LoadForm, and this form stays visible.
            LoadForm("frmComuni", True)
            Me.Cursor = Cursors.Default

        End If

    End Sub

	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		DataCombo1.Select(0, Len(DataCombo1.Text))

	End Sub

	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter moves to Cap only when IsNt(DataCombo1.Text) is False.
            If IsNt(DataCombo1.Text) = False Then
                Cap.Focus()
            End If
        End If
	End Sub
	''' <summary>
	''' Leaving the town combo fills CAP, province and state from the comuni row whose idautonumber
	''' is C_Id, so those boxes follow the committed town.
	''' </summary>
	Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave
		If IsNt(DataCombo1.Text) = False Then
            Dim rrwchk As New Recordset
            ' C_Id is a Double concatenated into the text. For C_Id = 57 the query is "select *
            ' from comuni where idautonumber =57".
            sql = "select * from comuni where idautonumber =" & C_Id
            rrwchk.Open(sql, cn, adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no town matches, the CAP, province and state boxes are left untouched.
            If rrwchk.EOF Then
                rrwchk.Close() : Exit Sub
            End If
            If IsNt(rrwchk.Fields("COD_CAP").Value) = False Then
                ' The "00000" format pads the town CAP to five digits, so 1234 becomes "01234".
                ' ApriDbSede.Stringa holds it only for the comparison below.
                ApriDbSede.Stringa = Microsoft.VisualBasic.Format(rrwchk.Fields("COD_CAP").Value, "00000")
                ' Cap is replaced only when its first three characters differ from the padded town
                ' CAP. With a town CAP of "00100", an entered "00187" shares "001" and is kept.
                If Microsoft.VisualBasic.Left(Cap.Text, 3) <> Microsoft.VisualBasic.Left(ApriDbSede.Stringa, 3) Then
                    Cap.Text = rrwchk.Fields("COD_CAP").Value
                End If
                ' These tests rebuild a short CAP to five characters from the raw value. For a raw
                ' 123, Cap.Text "123" first fails the length 4 test, becomes "00123", and then
                ' passes the length 5 test. An empty Cap becomes "00000".
                If Len(Cap.Text) < 1 Then Cap.Text = "00000"
                If Len(Cap.Text) < 2 Then Cap.Text = "0000" & rrwchk.Fields("COD_CAP").Value
                If Len(Cap.Text) < 3 Then Cap.Text = "000" & rrwchk.Fields("COD_CAP").Value
                If Len(Cap.Text) < 4 Then Cap.Text = "00" & rrwchk.Fields("COD_CAP").Value
                If Len(Cap.Text) < 5 Then Cap.Text = "0" & rrwchk.Fields("COD_CAP").Value
            End If
            If IsNt(rrwchk.Fields("DES_PROVIN").Value) = False Then
                ' The comuni DES_PROVIN column fills the province box.
                StatoOProvincia.Text = rrwchk.Fields("DES_PROVIN").Value
            End If
            If IsNt(rrwchk.Fields("IdStato").Value) = False Then
                ' The town's IdStato sets C_Stato and fills both the state text and IdPaese, from
                ' the DescStato and Code columns of stati.
                C_Stato = rrwchk.Fields("IdStato").Value
                DataCombo2.Text = CaricaValore("stati", "DescStato", "idstato", C_Stato)
                IdPaese.Text = CaricaValore("stati", "Code", "idstato", C_Stato)
            End If
            ' The recordset is closed on this path and on the no-match path, so every Leave opens
            ' a fresh one.
            rrwchk.Close() : rrwchk = Nothing
    	End If
	End Sub

	Private Sub DataCombo2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress	
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter or Tab moves to IdPaese only when IsNt(C_Stato) is False. IdPaese is refreshed
		' from the stati Code column first.
		If (KeyAscii = 13 Or KeyAscii = 9) Then
			If IsNt(C_Stato) = False Then
				e.Handled = True
                IdPaese.Text = CaricaValore("stati", "Code", "idstato", C_Stato)
                IdPaese.Focus()
			End If
		End If
	End Sub
	Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' From here on any error is skipped, so a failing conversion or lookup still lets focus
        ' reach IdPaese.
        On Error Resume Next

        ' The idstato value member becomes C_Stato, which Salvataggio writes to IdStato.
        C_Stato = DataCombo2.SelectedValue 'databound to value field
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem) 'databound to DisplayMember field
        IdPaese.Text = CaricaValore("stati", "Code", "idstato", C_Stato)
        IdPaese.Focus()
    End Sub

	Private Sub FrmDatiAzienda_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Errors while filling any combo are skipped, so the form still opens and Visualizza still
		' runs.
		On Error Resume Next
        ' Both payment combos get the same CondizioniPagamento list, showing Descrizione with
        ' IDPagamento as the value. CaricaCB receives the control, the query, the display column
        ' and the value column.
        CaricaCB(DCPagamento2, "SELECT IDPagamento, Descrizione FROM  CondizioniPagamento  order by Descrizione", "Descrizione", "IDPagamento")
        CaricaCB(DCPagamento1, "SELECT IDPagamento, Descrizione FROM  CondizioniPagamento  order by Descrizione", "Descrizione", "IDPagamento")
        ' Fiscal regimes are listed by Code with Nome shown. The committed Code becomes
        ' C_RegimeFiscale.
        CaricaCB(DcFisco, "SELECT Code, Nome FROM  FE_RegimeFiscale  order by Code", "Nome", "Code")

        On Error Resume Next

        ' Towns show des_comune and take idautonumber as the value, which becomes C_Id on commit.
        CaricaCB(DataCombo1, "SELECT * from comuni order by des_comune", "des_comune", "idautonumber")

        On Error Resume Next
        ' Visualizza runs last, after each combo has been given its list.
        Call Visualizza()
    End Sub


    ''' <summary>
    ''' Clears the company, address, town, collection, province, CAP and state boxes and resets the
    ''' collection, payment and state ids to 0. The bank, contact and registration boxes are left as
    ''' they are.
    ''' </summary>
    Private Sub Azzera()
        IdContatto.Text = ""
        Nomesocietà.Text = ""
        Indirizzo.Text = ""
		DataCombo1.Text = ""
		On Error Resume Next
		DCPagamento1.Text = ""
		StatoOProvincia.Text = ""
		Cap.Text = ""
		DataCombo2.Text = ""
		C_Pagamento = 0.0
		C_incasso = 0.0
		C_Stato = 0.0

	End Sub

    ''' <summary>
    ''' Checks the company name and town, then writes every box into the one DatiAzienda row: it
    ''' adds a row when the table is empty, and edits the first row returned otherwise. On a failed
    ''' check it shows S_WrongData, focuses the box and sets Errore, which CmdCancel_Click reads
    ''' before closing.
    ''' </summary>
    Private Sub Salvataggio()

        If IsNt(Nomesocietà.Text) Then
            Risposta = MsgBox(S_WrongData, MsgBoxStyle.Critical)
            Nomesocietà.Focus()
            Errore = True
            Exit Sub
        End If
        
        ' The town is the second required field after the company name.
        If DataCombo1.Text = "" Or IsNt(DataCombo1.Text) Then
            Risposta = MsgBox(S_WrongData, MsgBoxStyle.Critical)
					DataCombo1.Focus()
            Errore = True

            Exit Sub
        End If

        ' The keyset cursor with a pessimistic lock lets the row be changed in place and written
        ' by Update.
        rrcd1.Open("Select * from DatiAzienda", cn, adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' EOF right after Open means the table is empty, so a new row is added. Otherwise the
        ' first row is edited, so saving never adds a second row.
        If rrcd1.EOF Then
            rrcd1.AddNew()
        Else
            rrcd1.MoveFirst()
        End If


        rrcd1.Fields("nome").Value = Nomesocietà.Text

        ' Boxes checked with IsNt and no Else leave their column unchanged when empty. For
        ' example, clearing the fax box keeps the stored numerofax. The bank columns further down
        ' use an Else and store 0 or an empty string instead.
        If IsNt(Indirizzo.Text) = False Then rrcd1.Fields("Via").Value = Indirizzo.Text

        If IsNt(DataCombo1.Text) = False Then rrcd1.Fields("città").Value = DataCombo1.Text

        ' The province is appended to the town in the same città column: the town "Milano" with
        ' province "MI" is stored as "Milano (MI)".
        If IsNt(StatoOProvincia.Text) = False Then rrcd1.Fields("città").Value = rrcd1.Fields("città").Value & " (" & StatoOProvincia.Text & ")"

        If IsNt(Cap.Text) = False Then rrcd1.Fields("cap").Value = Cap.Text

        ' When IsNt holds for an id, 0 is stored, so the row never keeps an older state, payment
        ' or collection id.
        If IsNt(C_Stato) = False Then
            rrcd1.Fields("IdStato").Value = C_Stato
        Else
            rrcd1.Fields("IdStato").Value = 0
        End If

        If IsNt(C_Pagamento) = False Then
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
        Else
            rrcd1.Fields("IDPagamento").Value = 0
        End If

        If IsNt(C_incasso) = False Then
            rrcd1.Fields("IdIncasso").Value = C_incasso
        Else
            rrcd1.Fields("IdIncasso").Value = 0
        End If

        If IsNt(telefonoufficio.Text) = False Then rrcd1.Fields("telefonoufficio").Value = telefonoufficio.Text

        If IsNt(Numerofax.Text) = False Then rrcd1.Fields("numerofax").Value = Numerofax.Text

        If IsNt(Indirizzopostaelettronica.Text) = False Then rrcd1.Fields("indirizzopostaelettronica").Value = Indirizzopostaelettronica.Text

        If IsNt(Web.Text) = False Then rrcd1.Fields("sito").Value = Web.Text

        If IsNt(Codice_fiscale.Text) = False Then rrcd1.Fields("Codicefiscale").Value = Codice_fiscale.Text

        If IsNt(p_iva.Text) = False Then rrcd1.Fields("PartitaIva").Value = p_iva.Text

        If IsNt(Cab.Text) = False Then rrcd1.Fields("Cab").Value = Cab.Text

        ' Abi and Cin store 0 when empty, while IBAN, BIC, CCorrente, Intestatario and Banca store
        ' an empty string.
        If IsNt(Abi.Text) = False Then
            rrcd1.Fields("Abi").Value = Abi.Text
        Else
            rrcd1.Fields("Abi").Value = 0
        End If

        If IsNt(Cin.Text) = False Then
            rrcd1.Fields("Cin").Value = Cin.Text
        Else
            rrcd1.Fields("Cin").Value = 0
        End If

        If IsNt(IBAN.Text) = False Then
            rrcd1.Fields("IBAN").Value = IBAN.Text
        Else
            rrcd1.Fields("IBAN").Value = ""
        End If

        If IsNt(BIC.Text) = False Then
            rrcd1.Fields("BIC").Value = BIC.Text
        Else
            rrcd1.Fields("BIC").Value = ""
        End If

        If IsNt(C_Corrente.Text) = False Then
            rrcd1.Fields("CCorrente").Value = C_Corrente.Text
        Else
            rrcd1.Fields("CCorrente").Value = ""
        End If

        If IsNt(Intestatario.Text) = False Then
            rrcd1.Fields("Intestatario").Value = Intestatario.Text
        Else
            rrcd1.Fields("Intestatario").Value = ""
        End If

        If IsNt(Banca.Text) = False Then
            rrcd1.Fields("Banca").Value = Banca.Text
        Else
            rrcd1.Fields("Banca").Value = ""
        End If
        ' idtipoazienda is reset to 0 on every save.
        rrcd1.Fields("idtipoazienda").Value = 0
        ' These are written unconditionally, so an empty box stores an empty string (0 for the
        ' capital).
        rrcd1.Fields("ModuloFattura").Value = Check1.CheckState
        rrcd1.Fields("OrganoGoverno").Value = OrganoGoverno.Text
        rrcd1.Fields("RappresentanteLegale").Value = RappresentanteLegale.Text
        rrcd1.Fields("CFRappresentanteLegale").Value = CFRappresentanteLegale.Text
        ' An empty capital stores 0. Otherwise the box text is stored as it stands, which is the
        ' two-decimal text after CapitaleSociale_KeyPress.
        rrcd1.Fields("CapitaleSociale").Value = IIf(IsNt(CapitaleSociale.Text), 0, CapitaleSociale.Text)
        rrcd1.Fields("SocioUnico").Value = SocioUnico.CheckState
        rrcd1.Fields("SezioneRU").Value = SezioneRU.Text
        rrcd1.Fields("NumeroREA").Value = NumeroREA.Text
        rrcd1.Fields("IdPaese").Value = IdPaese.Text
        rrcd1.Fields("Codice_FattEl").Value = Codice_FattEl.Text
        rrcd1.Fields("CodiceINPS").Value = CodiceINPS.Text
        rrcd1.Fields("CodiceINAIL").Value = CodiceINAIL.Text
        rrcd1.Fields("StatoLiquidazione").Value = StatoLiquidazione.Text
        ' Appending an empty string stores "" when no regime code has been set.
        rrcd1.Fields("RegimeFiscale").Value = C_RegimeFiscale & ""
        rrcd1.Fields("RegimeFisco").Value = DcFisco.Text
        rrcd1.Fields("AttivitaIG").Value = AttivitaIG.Text
        rrcd1.Fields("Attivita").Value = Attivita.Text
        rrcd1.Fields("Sedi").Value = Sedi.Text
        rrcd1.Fields("PEC").Value = PEC.Text
        ' Update writes the row. Closing rrcd1 and calling Close_rrcd leaves it closed, so it can
        ' be opened again.
        rrcd1.Update()
        rrcd1.Close()
        Close_rrcd()

    End Sub

	''' <summary>
	''' Loads the first DatiAzienda row, ordered by ID, into the boxes and the C_ id fields, and
	''' leaves the form as it is when the table is empty. rwvs refers to the same recordset object
	''' as rrcd1, so both exit paths close rrcd1 and Salvataggio can open it afterwards.
	''' </summary>
	Private Sub Visualizza()
		Dim rwvs As Recordset
		rwvs = rrcd1
		rwvs.Open("select * from DatiAzienda Order by ID", cn, adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rwvs.EOF Then
			rwvs.Close()
			Exit Sub
		End If

		' Each id both sets its C_ field and fills its combo text through CaricaValore. A save
		' without reselecting therefore writes the same id back.
		If IsNt(rwvs.Fields("IDPagamento").Value) = False Then
            C_Pagamento = rwvs.Fields("IDPagamento").Value
            DCPagamento2.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
		End If

		If IsNt(rwvs.Fields("IdIncasso").Value) = False Then
            C_incasso = rwvs.Fields("IdIncasso").Value
            DCPagamento1.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_incasso)
		End If

        If IsNt(rwvs.Fields("nome").Value) = False Then Nomesocietà.Text = rwvs.Fields("nome").Value

        If IsNt(rwvs.Fields("Via").Value) = False Then Indirizzo.Text = rwvs.Fields("Via").Value

		If IsNt(rwvs.Fields("città").Value) = False Then DataCombo1.Text = rwvs.Fields(3).Value

		If IsNt(rwvs.Fields("cap").Value) = False Then Cap.Text = rwvs.Fields("cap").Value

        ' A missing IdStato clears C_Stato and the state text, so no earlier state is kept.
        If IsNt(rwvs.Fields("IdStato").Value) = False Then
            C_Stato = rwvs.Fields("IdStato").Value
            DataCombo2.Text = CaricaValore("stati", "DescStato", "idstato", C_Stato)
        Else
            C_Stato = 0
            DataCombo2.Text = ""
        End If

        If IsNt(C_incasso) = False Then
            DCPagamento1.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_incasso)
        End If

        ' Columns checked with IsNt leave a box unchanged when the column is empty.
        If IsNt(rwvs.Fields("Codicefiscale").Value) = False Then Codice_fiscale.Text = rwvs.Fields("Codicefiscale").Value

        If IsNt(rwvs.Fields("telefonoufficio").Value) = False Then telefonoufficio.Text = rwvs.Fields("telefonoufficio").Value

        If IsNt(rwvs.Fields("numerofax").Value) = False Then Numerofax.Text = rwvs.Fields("numerofax").Value

        If IsNt(rwvs.Fields("indirizzopostaelettronica").Value) = False Then Indirizzopostaelettronica.Text = rwvs.Fields("indirizzopostaelettronica").Value

        If IsNt(rwvs.Fields("sito").Value) = False Then Web.Text = rwvs.Fields("sito").Value

        If IsNt(rwvs.Fields("PartitaIva").Value) = False Then p_iva.Text = rwvs.Fields("PartitaIva").Value

        If IsNt(rwvs.Fields("Abi").Value) = False Then
            Abi.Text = rwvs.Fields("Abi").Value
        End If
        If IsNt(rwvs.Fields("Cab").Value) = False Then Cab.Text = rwvs.Fields("Cab").Value
        If IsNt(rwvs.Fields("CCorrente").Value) = False Then
            C_Corrente.Text = rwvs.Fields("CCorrente").Value
        End If
        If IsNt(rwvs.Fields("Cin").Value) = False Then
            Cin.Text = rwvs.Fields("Cin").Value
        End If
        If IsNt(rwvs.Fields("IBAN").Value) = False Then
            IBAN.Text = rwvs.Fields("IBAN").Value
        End If
        If IsNt(rwvs.Fields("BIC").Value) = False Then
            BIC.Text = rwvs.Fields("BIC").Value
        End If
        If IsNt(rwvs.Fields("Intestatario").Value) = False Then Intestatario.Text = rwvs.Fields("Intestatario").Value
        If IsNt(rwvs.Fields("Banca").Value) = False Then Banca.Text = rwvs.Fields("Banca").Value
        ' From here on the columns are read without the IsNt guard: Salvataggio writes each of
        ' them, so a row it saved holds a value in every one.
        Check1.CheckState = rwvs.Fields("ModuloFattura").Value
        OrganoGoverno.Text = rwvs.Fields("OrganoGoverno").Value
        RappresentanteLegale.Text = rwvs.Fields("RappresentanteLegale").Value
        CFRappresentanteLegale.Text = rwvs.Fields("CFRappresentanteLegale").Value
        CapitaleSociale.Text = rwvs.Fields("CapitaleSociale").Value
        ' Setting SocioUnico's state raises CheckedChanged when the state changes, and that
        ' handler moves focus to SezioneRU.
        SocioUnico.CheckState = rwvs.Fields("SocioUnico").Value
        SezioneRU.Text = rwvs.Fields("SezioneRU").Value
        NumeroREA.Text = rwvs.Fields("NumeroREA").Value
        IdPaese.Text = rwvs.Fields("IdPaese").Value
        Codice_FattEl.Text = rwvs.Fields("Codice_FattEl").Value
        CodiceINPS.Text = rwvs.Fields("CodiceINPS").Value
        CodiceINAIL.Text = rwvs.Fields("CodiceINAIL").Value
        StatoLiquidazione.Text = "LN"
        StatoLiquidazione.Text = rwvs.Fields("StatoLiquidazione").Value
        ' Restoring C_RegimeFiscale lets a save without reselecting write the same Code back. The
        ' RegimeFisco box shows the text CaricaLikeValore returns for that Code.
        C_RegimeFiscale = rwvs.Fields("RegimeFiscale").Value
        DcFisco.Text = rwvs.Fields("RegimeFisco").Value
        RegimeFisco.Text = CaricaLikeValore("FE_RegimeFiscale", "Nome", "Code", C_RegimeFiscale)
        AttivitaIG.Text = rwvs.Fields("AttivitaIG").Value
        Attivita.Text = rwvs.Fields("Attivita").Value
        Sedi.Text = rwvs.Fields("Sedi").Value
        PEC.Text = rwvs.Fields("PEC").Value
        ' Closing here releases the shared recordset for Salvataggio.
        rwvs.Close() : rwvs = Nothing

    End Sub

	Private Sub FrmDatiAzienda_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' Back_Form runs on every close, whether from saving or from Command4, and any error it
		' raises is skipped.
		Back_Form()
	End Sub

	Private Sub Iban_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IBAN.Enter
		With IBAN
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Iban_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IBAN.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter or Tab leads from the IBAN to the BIC.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            BIC.Focus()
        End If
    End Sub

	Private Sub Indirizzo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzo.Enter
		With Indirizzo
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Indirizzo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzo.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			DataCombo1.Focus()
		End If

	End Sub

	Private Sub IndirizzoPostaElettronica_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzopostaelettronica.Enter
		With Indirizzopostaelettronica
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub IndirizzoPostaElettronica_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzopostaelettronica.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			Web.Focus()
		End If

	End Sub

	Private Sub Intestatario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Intestatario.Enter
		With Intestatario
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Intestatario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Intestatario.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' Enter on a holder box for which IsNt holds fills it with the company name before
			' moving to Check1.
			If IsNt(Intestatario.Text) Then
				On Error Resume Next
				' Errors in the copy are skipped, so focus still moves on.
				Intestatario.Text = Nomesocietà.Text
			End If
			Check1.Focus()
		End If

	End Sub

	Private Sub Nomesocietà_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nomesocietà.Enter
		With Nomesocietà
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Nomesocietà_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nomesocietà.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter moves on only when IsNt(Nomesocietà.Text) is False, so the chain cannot start past
		' an empty name.
		If KeyAscii = 13 And IsNt(Nomesocietà.Text) = False Then
			eventArgs.Handled = True
			Indirizzo.Focus()
		End If

	End Sub

	Private Sub NumeroFax_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numerofax.Enter
		With Numerofax
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub NumeroFax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numerofax.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			Indirizzopostaelettronica.Focus()
		End If

	End Sub

	Private Sub P_iva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Enter
		' When the VAT box is empty and the fiscal code is all digits, the fiscal code is copied
		' in. For example, a fiscal code of "01234567890" fills the VAT box with the same text.
		If IsNt(Codice_fiscale.Text) = False And IsNt(p_iva.Text) Then
			If IsNumeric(Codice_fiscale.Text) Then
				p_iva.Text = Codice_fiscale.Text
            End If
        End If
		With p_iva
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub P_iva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles p_iva.KeyPress
		' se premuto invio cambia focus e controllo
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' After the VAT number, the chain continues with OrganoGoverno, as it does from the
			' province box.
			OrganoGoverno.Focus()
		End If

		
	End Sub

	Private Sub P_iva_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Leave		' routine di controllo Partita IVA
		Dim Valido As Boolean
		If p_iva.Text = "" Then
			Exit Sub
		End If		
        ' The extra parentheses pass a copy of the text, so ControllaPIva cannot change
        ' p_iva.Text.
        Call ControllaPIva((p_iva.Text), Valido)
    End Sub

	Private Sub StatoOProvincia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statooprovincia.Enter
		With statooprovincia
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub StatoOProvincia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles statooprovincia.KeyPress
		' se premuto invio sposta il focus
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' Enter or Tab leads from the province box to OrganoGoverno.
			OrganoGoverno.Focus()
		End If

	End Sub

	Private Sub TelefonoUfficio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles telefonoufficio.Enter
		With telefonoufficio
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub TelefonoUfficio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles telefonoufficio.KeyPress
		' se premuto invio cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' The contact chain runs office phone, fax, e-mail, web site and then the invoice
			' combo.
			Numerofax.Focus()
		End If

	End Sub

	Private Sub Web_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Web.Enter
		With Web
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Web_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Web.KeyPress
		' su invio  cambia focus e ritorna valore 0
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' After the web site, focus goes to ComboFattura.
			ComboFattura.Focus()
		End If

	End Sub

    Private Sub OrganoGoverno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OrganoGoverno.Enter
        With OrganoGoverno
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub OrganoGoverno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OrganoGoverno.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves on only when IsNt(OrganoGoverno.Text) is False. The legal representative,
        ' liquidation state, register section, REA number, invoicing code, INPS and INAIL boxes
        ' below follow the same rule.
        If KeyAscii = 13 And IsNt(OrganoGoverno.Text) = False Then
            eventArgs.Handled = True
            RappresentanteLegale.Focus()
        End If

    End Sub

    Private Sub RappresentanteLegale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RappresentanteLegale.Enter
        With RappresentanteLegale
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RappresentanteLegale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RappresentanteLegale.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(RappresentanteLegale.Text) = False Then
            eventArgs.Handled = True
            CFRappresentanteLegale.Focus()
        End If

    End Sub

    Private Sub CFRappresentanteLegale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CFRappresentanteLegale.Enter
        With CFRappresentanteLegale
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub CFRappresentanteLegale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CFRappresentanteLegale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' After the representative's fiscal code, the chain goes to the share capital.
            CapitaleSociale.Focus()
        End If
    End Sub

    Private Sub CFRappresentanteLegale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CFRappresentanteLegale.Leave
        Dim Valido As Boolean
        If CFRappresentanteLegale.Text = "" Then
            Exit Sub
        End If
        ' The text is upper-cased before CFISC, so lower-case input gets the same check and is
        ' kept in capitals.
        CFRappresentanteLegale.Text = UCase(CFRappresentanteLegale.Text)

        If Not IsNumeric(CFRappresentanteLegale.Text) Then
            Call CFISC(CFRappresentanteLegale.Text, Valido)
        End If

        ' If Valido is still False, focus returns to the box. An empty box leaves earlier, so it
        ' is never held.
        If Valido = False Then
            CFRappresentanteLegale.Focus()
        End If
    End Sub

    Private Sub CapitaleSociale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CapitaleSociale.Enter
        On Error Resume Next
        With CapitaleSociale
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub CapitaleSociale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CapitaleSociale.KeyPress
        ' verifico se il dato è corretto
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Numeric text passes through ControllaVirgola in ImportoConVirgola and is shown with
            ' two decimals. For example, 1000 appears as 1.000,00 under Italian regional settings.
            ' Any other text becomes 0 with two decimals.
            If IsNumeric(CapitaleSociale.Text) And IsNt(CapitaleSociale.Text) = False Then
                ImportoConVirgola = CapitaleSociale.Text
                ControllaVirgola(ImportoConVirgola)
                CapitaleSociale.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                CapitaleSociale.Text = FormatNumber(0, 2)
            End If
            ' After the capital, the chain goes to the liquidation state.
            StatoLiquidazione.Focus()
        End If
    End Sub


    Private Sub StatoLiquidazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StatoLiquidazione.Enter
        With StatoLiquidazione
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub StatoLiquidazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StatoLiquidazione.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(StatoLiquidazione.Text) = False Then
            eventArgs.Handled = True
            SezioneRU.Focus()
        End If

    End Sub

    Private Sub SocioUnico_CheckedChanged(sender As Object, e As EventArgs) Handles SocioUnico.CheckedChanged
        ' Changing the sole-shareholder box sends focus to the register section.
        SezioneRU.Focus()
    End Sub

    Private Sub SezioneRU_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SezioneRU.Enter
        With SezioneRU
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub SezioneRU_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SezioneRU.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(SezioneRU.Text) = False Then
            eventArgs.Handled = True
            NumeroREA.Focus()
        End If

    End Sub
    Private Sub NumeroREA_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroREA.Enter
        With NumeroREA
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub NumeroREA_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroREA.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(NumeroREA.Text) = False Then
            eventArgs.Handled = True
            Codice_FattEl.Focus()
        End If

    End Sub

    Private Sub Codice_FattEl_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_FattEl.Enter
        With Codice_FattEl
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Codice_FattEl_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Codice_FattEl.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(Codice_FattEl.Text) = False Then
            eventArgs.Handled = True
            CodiceINPS.Focus()
        End If

    End Sub
    Private Sub CodiceINPS_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CodiceINPS.Enter
        With CodiceINPS
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub CodiceINPS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CodiceINPS.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(CodiceINPS.Text) = False Then
            eventArgs.Handled = True
            CodiceINAIL.Focus()
        End If

    End Sub
    Private Sub CodiceINAIL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CodiceINAIL.Enter
        With CodiceINAIL
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub CodiceINAIL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CodiceINAIL.KeyPress
        ' se premuto invio cambia focus e ritorna valore 0
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And IsNt(CodiceINAIL.Text) = False Then
            eventArgs.Handled = True
            ' After INAIL, the chain goes to the fiscal regime combo.
            DcFisco.Focus()
        End If

    End Sub
    Private Sub DcFisco_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DcFisco.SelectionChangeCommitted
        If DcFisco.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The Code value member becomes C_RegimeFiscale, and Salvataggio writes it to
        ' RegimeFiscale. RegimeFisco shows the Nome that CaricaLikeValore returns for it.
        C_RegimeFiscale = DcFisco.SelectedValue 'databound to value field
        DcFisco.Text = DcFisco.GetItemText(DcFisco.SelectedItem) 'databound to DisplayMember field
        RegimeFisco.Text = CaricaLikeValore("FE_RegimeFiscale", "Nome", "Code", C_RegimeFiscale)
        Attivita.Focus()
    End Sub
	Private Sub DcFisco_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcFisco.Enter
		DcFisco.Select(0, Len(DcFisco.Text))
	End Sub

	Private Sub DcFisco_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcFisco.KeyPress
		If Asc(e.KeyChar) = 13 Then
            ' Enter moves to Attivita only when IsNt(DcFisco.Text) is False.
            If IsNt(DcFisco.Text) = False Then
                Attivita.Focus()
			End If
		End If
	End Sub

	Private Sub AttivitaIG_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AttivitaIG.Enter
        With AttivitaIG
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub AttivitaIG_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AttivitaIG.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' These boxes advance only on Tab (9) and leave Enter to the box. AttivitaIG leads to
        ' Attivita, Attivita to Sedi, and Sedi to Abi, where the bank chain starts.
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            Attivita.Focus()
        End If

    End Sub
    Private Sub Attivita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Attivita.Enter
        With Attivita
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Attivita_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Attivita.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            Sedi.Focus()
        End If

    End Sub

    Private Sub Sedi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sedi.Enter
        With Sedi
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Sedi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Sedi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            Abi.Focus()
        End If

    End Sub
    Private Sub PEC_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PEC.Enter
        With PEC
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub PEC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PEC.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' PEC also advances only on Tab, and it leads to the web site box.
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            Web.Focus()
        End If

    End Sub

End Class
