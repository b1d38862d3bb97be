' Keyboard-driven data entry for correcting a record: each field's Enter handler selects its text,
' and its KeyPress handler checks the value on Enter (and sometimes Tab) and moves focus to the
' next field. The handlers share form-level state set earlier in the chain: choosing a contact
' sets C_Contatto, C_Conto and c_conto1; the project sets C_ProgettoRendiconto; the site combos
' set C_SedeCompetenza and C_SedeAmm. Later handlers read that state and send focus back when it
' is missing. Dates go through Formatta_data and then date-rule checks; amounts are rewritten with
' two decimals. The grid double-click loads an existing detail row for editing.
Imports ADODB
Partial Class PercipientiCorrezione_14
	Inherits System.Windows.Forms.Form

	'**** inizio parte di Combo Sede sui progetti

	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		' The site cannot be chosen before a project, so focus goes back to the project control.
		If IsNothing.IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus() : Exit Sub
		End If
		' Only project ids above 10000001 take this path: with 10000002 the site comes from the
		' project and the combo is locked, while 10000001 falls through to the contact's site
		' below.
		If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
			' FromOle reads the literal as an OLE BGR colour, so the locked combo is visibly
			' tinted.
			ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF) 'piu chiaro
			C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)

			' Clearing C_SedeAmm first makes the check below succeed, so on this path the
			' administrative site always starts equal to the project's site.
			C_SedeAmm = Nothing

			If Not IsNothing.IsNt(C_SedeCompetenza) Then
				If IsNothing.IsNt(C_SedeAmm) Then
					C_SedeAmm = C_SedeCompetenza
				End If

				' CaricaValore gets the table, the column to show, the key column and the id; both
				' combos show text for the ids just set rather than their own selections.
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

				ComboSede.Enabled = False
				' The administrative-site combo is visited only when UsaSedeAmm() returns True;
				' otherwise entry moves straight on to NrPr.
				If UsaSedeAmm() Then ComboSedeAmm.Focus() Else NrPr.Focus()
			End If
			Exit Sub
		End If
		' When there is no contact, neither site is changed and the combo is left for the user to
		' choose.
		If Not IsNothing.IsNt(C_Contatto) Then
			' rrcd0 is a shared recordset, opened and closed within this block; it must be closed
			' before any other handler opens it again.
			rrcd0.Open("select idsede from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If Not IsNothing.IsNt(rrcd0.Fields("idsede").Value) Then
				C_SedeCompetenza = rrcd0.Fields("idsede").Value
			Else
				' A contact with no site stored falls back to Id_SedeGlobale, so C_SedeCompetenza
				' is set whenever the contact row is read.
				C_SedeCompetenza = Id_SedeGlobale
			End If
			rrcd0.Close()

			If Not IsNothing.IsNt(C_SedeCompetenza) Then
				' Unlike the project path, an administrative site chosen earlier is kept here and
				' only an empty one takes the contact's site.
				If IsNothing.IsNt(C_SedeAmm) Then
					C_SedeAmm = C_SedeCompetenza
				End If
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			End If
		End If
	End Sub

	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then : Exit Sub
		End If
		' The combo's bound value is the site id; the shown text is rewritten from the selected
		' item so text and id match.
		C_SedeCompetenza = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

		' Prepara_inserimento runs after C_SedeCompetenza is updated, so it sees the new site.
		Prepara_inserimento()

		If Not IsNothing.IsNt(C_SedeCompetenza) Then
			If IsNothing.IsNt(C_SedeAmm) Then
				C_SedeAmm = C_SedeCompetenza
			End If
		End If

		' This runs even when C_SedeAmm was already set, so the administrative combo always shows
		' the stored id, not a leftover typed text.
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

		If UsaSedeAmm() Then ComboSedeAmm.Focus() Else NrPr.Focus()
		Exit Sub

	End Sub

	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' 13 is Enter and 9 is Tab; marking the key handled keeps it from reaching the combo.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			Prepara_inserimento()
			If Not IsNothing.IsNt(C_SedeCompetenza) Then
				If IsNothing.IsNt(C_SedeAmm) Then
					C_SedeAmm = C_SedeCompetenza
					' Only an empty administrative site is filled and redisplayed; an existing one
					' is left as it is.
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				End If
				' Focus moves on only when a competence site exists, so Enter on an empty combo
				' keeps the user there.
				If UsaSedeAmm() Then ComboSedeAmm.Focus() Else NrPr.Focus()
			End If
		End If
	End Sub

	'**** fine parte di Combo Sede sui progetti

	'**** inizio parte di Combo Sede Amm sui progetti

	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		If ComboSedeAmm.SelectedValue Is Nothing Then : Exit Sub
		End If
		' An administrative site different from the competence site is stored only through this
		' selection.
		C_SedeAmm = ComboSedeAmm.SelectedValue
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

		If Not IsNothing.IsNt(C_SedeAmm) Then
			' NrPr follows the administrative site in the entry order.
			NrPr.Focus()
		End If

	End Sub


	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		' As with ComboSede, a project must exist before either site combo can be used.
		If IsNothing.IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus() : Exit Sub
		End If

		If Not IsNothing.IsNt(C_SedeCompetenza) Then

			If IsNothing.IsNt(C_SedeAmm) Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
		End If

		' Selecting all text lets the user overwrite the site name by typing.
		ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
	End Sub

	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True

			If Not IsNothing.IsNt(C_SedeAmm) Then
				NrPr.Focus()
			End If
		End If
	End Sub

	'**** fine parte di Combo Sede Amm sui progetti

	'*** Inizio parte data Percipienti

	Private Sub DataPercipienti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPercipienti.Enter
		With DataPercipienti
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DataPercipienti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPercipienti.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
    Dim Data_InputString As String
    Dim data_giusta As Boolean

    If KeyCode = 13 Then
			eventArgs.Handled = True
			' C_Conto is set only when a contact is chosen, so without a contact the date is
			' refused and focus goes back to the contact combo.
			If IsNothing.IsNt(C_Conto) Then
				Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
				DataCombo1.Focus() : Exit Sub
			End If

      Data_InputString = DataPercipienti.Text
      ' Formatta_data gets the text and the local flag; the flag starts False, so the date is
      ' accepted only if Formatta_data sets it to True.
      Call Formatta_data(Data_InputString, data_giusta)
      If data_giusta = False Then
        With DataPercipienti
          .Select(0, Len(.Text))
        End With
        DataPercipienti.Focus() : Exit Sub
      End If

      ' The box gets back the text Formatta_data returned, so CDate below reads that text.
      DataPercipienti.Text = Data_InputString
      ' A date that formats correctly can still be refused by DataDefinitivaLeggi; focus then
      ' stays on this field.
      If Not DataDefinitivaLeggi(CDate(DataPercipienti.Text)) Then
        MsgBox(S_WrongDate)
        DataPercipienti.Focus() : Exit Sub
      End If

			Frame1.Visible = True
			Frame3.Visible = True
      ' Prepara_inserimento runs only after both date checks pass.
      Prepara_inserimento()


      ' The focus calls below raise Leave and Enter events; the last one leaves focus on
      ' DataReport, whose Enter handler copies this date into it when it is empty.
      Me.DataReport.Enabled = True
      Me.DataReport.Focus()
      Combo1.Enabled = True

      DataPercipienti.Enabled = True
      DataPercipienti.Focus()


      Me.DataReport.Focus()

		End If
	End Sub

	Private Sub DataPercipienti_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPercipienti.Leave
		' DataReport is re-enabled whenever this field loses focus, whatever route focus takes.
		Me.DataReport.Enabled = True
	End Sub

	'*** Fine parte data Percipienti

	'*** Inizio parte combo Contatto
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then
			' non sono nell'ultima riga , perche' qui è Nothing ed è False
		Else
			' sono sull'ultima riga
			' mi metto sulla riga vuota e controllo se c'è un testo nella casella di testo
			C_Contatto = DataCombo1.SelectedValue
			DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

			If Not IsNothing.IsNt(C_Contatto) Then
        'irpef
        ArrContoIrpef = FF_Irpef(C_Contatto)
        DcRitenuta.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef)
        'fine irpef

        Variabile_passaggio = C_Contatto
				' C_Conto is the value DataPercipienti_KeyPress checks before accepting a date.
				C_Conto = IdContoRiLeggi(Variabile_passaggio)
				c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        ' From here on, errors in this handler are ignored, so the controls below are enabled even
        ' if a focus call fails.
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

	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		Dim rs4 As Recordset
		rs4 = New ADODB.Recordset
		If KeyAscii = 13 Then

			e.Handled = True
			' Enter with no contact chosen does nothing, so focus stays on the combo.
			If IsNothing.IsNt(C_Contatto) Then
				Exit Sub
			End If

			If Not IsNothing.IsNt(C_Contatto) Then
        ' The text is rebuilt from the contact row, so a partly typed name is replaced by the
        ' stored one.
        DataCombo1.Text = CaricaValore("contatti", "Nomesocietà +' ' +badge", "idcontatto", C_Contatto)

        Variabile_passaggio = C_Contatto
				C_Conto = IdContoRiLeggi(Variabile_passaggio)
				c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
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

	Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyCode
		' KeyEventArgs.Shift is a Boolean, so it converts to -1 when Shift is held and 0 when not;
		' only unshifted arrows and F3 are acted on.
		Dim Shift As Integer = eventArgs.Shift
		If KeyCode = System.Windows.Forms.Keys.Down And Shift = 0 Then
      On Error Resume Next
			' The combo text is assigned to the contact id; when it cannot be converted, On Error
			' Resume Next skips the assignment and the earlier contact remains.
			C_Contatto = DataCombo1.Text

			If Not IsNothing.IsNt(C_Contatto) Then
        DataCombo1.Text = CaricaValore("contatti", "Nomesocietà +' ' +badge", "idcontatto", C_Contatto)
				Variabile_passaggio = C_Contatto
				C_Conto = IdContoRiLeggi(Variabile_passaggio)
				c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
				DataPercipienti.Focus()
			End If
		End If

		If KeyCode = System.Windows.Forms.Keys.Up And Shift = 0 Then
      On Error Resume Next
			' Up arrow works the same way as Down arrow above.
			C_Contatto = DataCombo1.Text

			If Not IsNothing.IsNt(C_Contatto) Then
        DataCombo1.Text = CaricaValore("contatti", "Nomesocietà +' ' +badge", "idcontatto", C_Contatto)

        Variabile_passaggio = C_Contatto
				C_Conto = IdContoRiLeggi(Variabile_passaggio)
				c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
				DataPercipienti.Focus()
			End If
		End If

		If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
			Me.Cursor = Cursors.AppStarting
			' inizio velocizzazione popup anagrafiche
			' passaggio in modalità di chiamata
			' uscita in modalità di chiamata
			Id_Fornitore = 0
			' This form hides after opening the contact form, and its state stays in memory until
			' it is shown again.
			TreatForms.LoadForm("anagrafica", True)
			' fine velocizzazione popup anagrafiche
			Me.Hide()
			Me.Cursor = Cursors.Default
		End If
	End Sub

	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		' Errors are ignored, so entering the combo with no valid contact leaves the text as
		' typed.
		On Error Resume Next
    DataCombo1.Text = CaricaValore("contatti", "Nomesocietà +' ' +badge", "idcontatto", C_Contatto)

    With DataCombo1
			.Select(0, Len(DataCombo1.Text))
		End With
	End Sub
	'******************************* FINE PARTE DI DATA COMBO  *************************

	'******************************* INIZIO PARTE DI DESCRIPTION *************************

	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		With Description
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			e.Handled = True
			' An empty description keeps focus here; the text is stored in Cd_descrizione only
			' when not empty.
			If IsNothing.IsNt(Description.Text) Then
				Exit Sub
			End If
			Cd_descrizione = Description.Text
			Description.Text = Cd_descrizione
			Ref_Nr.Focus()
		End If
	End Sub
	'************ FINE PARTE DI DESCRIPTION ****************
	'************ INIZIO PARTE DI NR PR.   ****************

	Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		If KeyCode = 13 Then
			eventArgs.Handled = True

      ' TotaleImponibile follows NrPr in the entry order.
      TotaleImponibile.Focus()


		End If

	End Sub

	Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles NrPr.Enter
		With NrPr
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
    On Error Resume Next
    ' Len returns the length, and a non-zero length counts as True; a 75-character description
    ' keeps its first 60 characters. Only the variable is cut, while the box still shows the full
    ' text.
    If Len(Cd_descrizione) Then
			Cd_descrizione = Mid(Cd_descrizione, 1, 60)
		End If
	End Sub
	'********** FINE PARTE DI DESCRIPTION, NRPR   *********
	'**********************************************************

	'*** INIZIO PARTE DI DATA GRID1 DOUBLE CLICK

	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

		' A grid with no rows leaves the detail fields unchanged.
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If

    On Error Resume Next
    ' The scroll position and current row index are saved before Visualizza_dettaglio, so they can
    ' be restored later; with no current row the Index access fails and PosDgv1 keeps its old
    ' value.
    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex 'pos start della datagrid
    PosDgv1 = DataGrid1.CurrentRow.Index 'Pos in memoria

    Visualizza_dettaglio()

    DCBItem.Enabled = True
    DCBItem.Focus()
  End Sub


	'********* FINE PARTE DI DATA GRID1 DOUBLE CLICK

	Private Sub PercipientiCorrezione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' The shared values are reset before Back_Form, so the next form opened does not get this
		' form's values.
		N_transizione = 0
		Sede_Passaggio = 0
		Back_Form()
  End Sub

	Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
		With NumeroFattura
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab on the invoice number moves on to the project, which the site combos need.
		If KeyCode = 13 Or KeyCode = 9 Then
			eventArgs.Handled = True
			DcProgetto.Focus()
		End If
	End Sub

	Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
		With DataFattura
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
    Dim KeyCode As Short = Asc(eventArgs.KeyChar)
    Dim Data_InputString As String
    Dim data_giusta As Boolean

    If KeyCode = 13 Then
			eventArgs.Handled = True
      Data_InputString = DataFattura.Text
      ' Formatta_data checks the date as for DataPercipienti, and the formatted text is written
      ' back only when it passes.
      Call Formatta_data(Data_InputString, data_giusta)
      If data_giusta = False Then
        With DataFattura
          .Select(0, Len(.Text))
        End With
        DataFattura.Focus() : Exit Sub
      End If
      DataFattura.Text = Data_InputString

      ' Focus moves on only when the rewritten date is not empty.
      If Not IsNothing.IsNt(DataFattura.Text) Then
				NumeroFattura.Focus()
			End If
		End If
	End Sub


	Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
		If IsNothing.IsNt(DataReport.Text) Then
			' An empty report date starts as the DataPercipienti date, so a common case needs only
			' Enter.
			DataReport.Text = DataPercipienti.Text
		End If
		With DataReport
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		Dim data_giusta As Boolean
		' Tab keeps focus on this field, so the report date is left only through Enter and the
		' checks below.
		If KeyCode = 9 Then
			eventArgs.Handled = True
			DataReport.Focus()
		End If
		If KeyCode = 13 Then
			eventArgs.Handled = True
			Dim strData_InputString As String = DataReport.Text
			Formatta_data(strData_InputString, data_giusta)
			If data_giusta = False Then
				With DataReport
					.Select(0, Len(.Text))
				End With
				DataReport.Focus() : Exit Sub
			End If
			DataReport.Text = strData_InputString

			' CDate on DataPercipienti.Text runs only once that field holds a valid date. A failed
			' check also clears the project text, forcing the project to be chosen again.
			If Not IsDate(DataPercipienti.Text) Then
				DataPercipienti.Focus() : Exit Sub
			End If
			' ControllaDate checks both dates against the current project and Sede_Passaggio; both
			' texts are known to be valid dates at this point.
			If Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DcProgetto.Text = ""
				DataReport.Focus()
				Exit Sub
			End If
			DataFattura.Focus()

		End If
	End Sub


	Private Sub AliquotaIrpef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AliquotaIrpef.Enter
		With AliquotaIrpef
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub AliquotaIrpef_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AliquotaIrpef.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)

		If KeyCode = 13 Or KeyCode = 9 Then
			eventArgs.Handled = True

			' An empty or non-numeric rate keeps focus here; Description is enabled only after a
			' valid rate.
			If AliquotaIrpef.Text = "" Then
				With AliquotaIrpef
					.Select(0, Len(.Text))
				End With
				AliquotaIrpef.Focus()
			Else
				' se non è vuoto , se è numerico
				If Not IsNumeric(AliquotaIrpef.Text) Then
					With AliquotaIrpef
						.Select(0, Len(.Text))
					End With
					AliquotaIrpef.Focus()
				Else
        	ImportoConVirgola = AliquotaIrpef.Text
        	' ControllaVirgola gets the typed value in ImportoConVirgola, and FormatNumber then
        	' shows it with two decimals, e.g. 20 as 20,00 where comma is the decimal separator.
        	Call ControllaVirgola(ImportoConVirgola)
        	AliquotaIrpef.Text = FormatNumber(ImportoConVirgola, 2)
 			  	Description.Enabled = True
			  	Description.Focus()

				End If

			End If
		End If
	End Sub

	Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
		With Eurodepositi
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)

		If KeyCode = 13 Or KeyCode = 9 Then
			eventArgs.Handled = True

			If Eurodepositi.Text = "" Then
				With Eurodepositi
					.Select(0, Len(.Text))
				End With
				Eurodepositi.Focus()
			Else
				' se non è vuoto , se è numerico

        If Not IsNumeric(Eurodepositi.Text) OrElse Eurodepositi.Text = 0 Then
          With Eurodepositi
            .Select(0, Len(.Text))
          End With
          Eurodepositi.Focus()
        Else
          ImportoConVirgola = Eurodepositi.Text
          Call ControllaVirgola(ImportoConVirgola)
          Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)

          ' AliquotaIrpef can be reached only after a non-zero amount is given.
          AliquotaIrpef.Enabled = True
          AliquotaIrpef.Focus()
        End If
			End If
		End If
	End Sub
	'***********
	Private Sub Azzera_dettaglio()
		' Clears every detail field so a new detail starts empty; the rate starts at "0,00" while
		' the amount is blank, so the amount must be typed again.
		Id_Percipienti_dettaglio = 0
		Cd_conto = 0
		C_Donor = 0
		Cd_descrizione = ""
		Eurodepositi.Text = ""
		AliquotaIrpef.Text = "0,00"
		Ref_Nr.Text = ""
		DCBItem.Text = ""
		Description.Text = ""
		Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
	End Sub

End Class
