' Handles the keys and picks of the export form's filter boxes. Each combo keeps its choice in a
' filter variable (C_Sede, C_tipo, C_Fornitore with C_Badge, C_Progetto, C_Conto, C_gruppoMastro).
' A committed pick stores the selected value and usually calls VisualizzaFiltri to redraw the
' texts. Delete clears the variable, F8 reloads the list filtered by the typed text, and F9
' reloads it without the search. Enter confirms a box and moves focus along the form, and the two
' date boxes turn what was typed into a date or clear it.
Partial Friend Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    ' The chart group and badge chosen in DataConti and DataContatti, as on MovimentiFiltri_Pd.
    Dim C_gruppoMastro As Double
    ''' <summary>
    ''' C_Badge holds the chosen contact's badge and is emptied when the contact is cleared; it lets
    ''' DataContatti_Enter show a contact found by badge when C_Fornitore has no value.
    ''' </summary>
    Dim C_Badge As String

	''' <summary>
	''' Any click on Check17 turns Check15 on if it was off; otherwise Check15 is left as it is.
	''' </summary>
	Private Sub Check17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check17.Click
		If Check15.CheckState = 0 Then
			Check15.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub
	''' <summary>
	''' Check3 and Check4 exclude each other: checking one clears the other, while unchecking leaves
	''' both off.
	''' </summary>
	Private Sub Check3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
		If Check3.CheckState = 1 Then
			Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	Private Sub Check4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.Click
		If Check4.CheckState = 1 Then
			Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	''' <summary>
	''' Enter and Tab are swallowed, and focus moves to N_Inizio only once a site is chosen.
	''' </summary>
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNt(C_Sede) Then
				N_Inizio.Focus()
			End If
		End If
		
	End Sub
	''' <summary>
	''' Delete clears the site filter and its text.
	''' </summary>
	Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		If Keycode = System.Windows.Forms.Keys.Delete Then
			C_Sede = 0
			DCSede.Text = ""
		End If
		
	End Sub
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
		' A commit with no selected value changes nothing.
		If DCSede.SelectedValue Is Nothing Then Return
		C_Sede = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		' A new site resets N_Inizio and N_Fine to 0 before focus moves to N_Inizio.
		N_Inizio.Text = CStr(0)
		N_Fine.Text = CStr(0)
		N_Inizio.Focus()
	End Sub
    Private Sub DataBItem_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataBItem.Enter
        ' The account list is rebuilt on each entry so it follows the current project and option
        ' buttons.
        Call CaricaBItem()
        With DataBItem
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataBItem_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataBItem.KeyPress
        ' Enter only redraws the filter texts; the account list stays as loaded.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataBItem_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataBItem.KeyUp
        ' Delete without Shift drops the account filter, and F9 without Shift reloads the list for
        ' the current project.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = 0
            VisualizzaFiltri()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            Call CaricaBItem()
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataBItem.SelectionChangeCommitted
        If DataBItem.SelectedValue Is Nothing Then Return
        C_Conto = CDbl(DataBItem.SelectedValue)
        DataBItem.Text = DataBItem.GetItemText(DataBItem.SelectedItem)
        VisualizzaFiltri()
    End Sub
    Private Sub DataContatti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataContatti.Enter
        ' The contact list is reloaded for the current type, and then the box shows the chosen
        ' contact; when only a badge is known, it shows a contact matching that badge through
        ' CaricaLikeValore.
        CaricaIdFornitori()
        VisualizzaFiltri()
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        With DataContatti
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataContatti_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataContatti.KeyPress
        ' Enter recomputes C_Badge from the chosen contact, leaving it empty when there is none.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            C_Badge = ""
            If Not IsNt(C_Fornitore) Then
                C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
            End If
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataContatti_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataContatti.KeyUp
        On Error Resume Next
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " C.IdContatto, "
            sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            ' The query built above holds no where, so this always adds one and jumps to acapo,
            ' making the search the first condition.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo acapo
            End If
            sql = sql & vbCrLf & " and "
acapo:
            ' The typed text, passed through Controlla_Likestringa, is matched anywhere in the
            ' name, in the badge, or in name and badge joined by a space, so typing N B7 can find
            ' a row with name N and badge B7.
            sql = sql & vbCrLf & " (nomesocietà like '%" & Controlla_Likestringa(DataContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataContatti.Text) & "%' )"
            If Not IsNt(C_tipo) Then
                sql = sql & vbCrLf & " and IdTipoAnagrafica =  " & C_tipo
            End If
            sql = sql & vbCrLf & " ORDER BY NomeSocietà "
            Call CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")
            VisualizzaFiltri()
            With DataContatti
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 rebuilds the list without the typed search.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " C.IdContatto, "
            sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            If Not IsNt(C_tipo) Then
                sql = sql & vbCrLf & " and IdTipoAnagrafica =  " & C_tipo
            End If
            sql = sql & vbCrLf & " ORDER BY NomeSocietà "
            Call CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")
            VisualizzaFiltri()
            With DataContatti
                .Select(0, Len(.Text))
            End With
        End If
        ' Backspace or Delete, with or without Shift, clears both contact and badge at once.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Back Or eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Fornitore = 0
            C_Badge = ""
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataContatti.SelectionChangeCommitted
        If DataContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' A pick stores the contact id and then reads that contact's badge into C_Badge for later
        ' use.
        C_Fornitore = CDbl(DataContatti.SelectedValue)
        DataContatti.Text = DataContatti.GetItemText(DataContatti.SelectedItem)
        On Error Resume Next
        C_Badge = ""
        If Not IsNt(C_Fornitore) Then
            C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
        End If
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        VisualizzaFiltri()
    End Sub
    Private Sub DataConti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataConti.Enter
        VisualizzaFiltri()
        With DataConti
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataConti_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataConti.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            VisualizzaFiltri()
            DataCombo1.Focus()
        End If
    End Sub
    Private Sub DataConti_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataConti.KeyUp
        On Error Resume Next
        ' Delete clears the chart group and rebuilds the account list.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_gruppoMastro = 0
            Call CaricaBItem()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            ' The base query already holds where, so the search is joined with and; the
            ' parenthesis opened there is closed after the budgetitem test.
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo acapo
            End If
            sql = sql & vbCrLf & " and ("

acapo:
            sql = sql & vbCrLf & " Dettagli like '%" & Controlla_Likestringa(DataConti.Text) & "%' "
            sql = sql & vbCrLf & " or  budgetitem like '%" & Controlla_Likestringa(DataConti.Text) & "%' )"
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            Call CaricaCB1(DataConti, sql, "nomeconto", "idgruppo")
            On Error Resume Next
            ' After the search, the text is set back to the stored group's name, replacing what
            ' was typed.
            DataConti.Text = CaricaValore("gruppicoge", "dettagli + ' ' + budgetitem", "idgruppo", C_gruppoMastro)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 reloads every group whose number1 is not 0, with no search.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            Call CaricaCB1(DataConti, sql, "nomeconto", "idgruppo")
            On Error Resume Next
            DataConti.Text = CaricaValore("gruppicoge", "dettagli + ' ' + budgetitem", "idgruppo", C_gruppoMastro)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub DataConti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataConti.SelectionChangeCommitted
        If DataConti.SelectedValue Is Nothing Then Return
        ' A pick stores the group and sends focus to the project box, as Enter does.
        C_gruppoMastro = CDbl(DataConti.SelectedValue)
        DataConti.Text = DataConti.GetItemText(DataConti.SelectedItem)
        VisualizzaFiltri()
        DataCombo1.Focus()
    End Sub
	Private Sub DCTipo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcTipo1.Enter
		With DcTipo1
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DCTipo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcTipo1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter or Tab reloads the contacts for the type chosen so far.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			CaricaIdFornitori()
			VisualizzaFiltri()
		End If
	End Sub
	Private Sub DCTipo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcTipo1.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		' Delete clears the type but leaves the contact list as it is until the next reload.
		If Keycode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_tipo = 0
		End If
	End Sub
	Private Sub DCTipo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcTipo1.SelectionChangeCommitted
		If DcTipo1.SelectedValue Is Nothing Then Return
		' Picking a type reloads the contact list limited to that type.
		C_tipo = DcTipo1.SelectedValue
		DcTipo1.Text = DcTipo1.GetItemText(DcTipo1.SelectedItem)
		CaricaIdFornitori()
		VisualizzaFiltri()
	End Sub
    Private Sub DataCombo1_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Enter moves on from project to account.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            DataBItem.Focus()
        End If
    End Sub
    Private Sub DataCombo1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataCombo1.KeyUp
        On Error Resume Next
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Progetto = 0
            VisualizzaFiltri()
        End If
        ' F8 lists the projects whose short title contains the typed text.
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Id, Titolobreve"
            sql = sql & vbCrLf & " From Progetti "
            sql = sql & vbCrLf & " ORDER BY titolobreve "
            sql = "SELECT  TitoloBreve,ID "
            sql = sql & vbCrLf & " From progetti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (Titolobreve like '%" & Controlla_Likestringa(DataCombo1.Text) & "%' )"
            sql = sql & vbCrLf & " ORDER BY TitoloBreve"
            Call CaricaCB1(DataCombo1, sql, "TitoloBreve", "ID")
            VisualizzaFiltri()
        End If
        ' F9 lists every project by short title.
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Id, Titolobreve"
            sql = sql & vbCrLf & " From Progetti "
            sql = sql & vbCrLf & " ORDER BY titolobreve "
            Call CaricaCB1(DataCombo1, sql, "TitoloBreve", "ID")
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Return
        ' A new project rebuilds the account list, which depends on C_Progetto, and moves focus to
        ' it.
        C_Progetto = CDbl(DataCombo1.SelectedValue)
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        CaricaBItem()
        DataBItem.Focus()
    End Sub
    Private Sub DataFine_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dataInserita As String
        Dim controllo As Boolean
        ' Enter passes the text to Formatta_data and then reads back controllo and dataInserita: a
        ' rejected date empties the box, and an accepted one replaces the text and moves focus to
        ' Command2.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty box is left as it is.
            If IsNt(DataFine.Text) Then Exit Sub
            dataInserita = DataFine.Text
            Call Formatta_data(dataInserita, controllo)
            If Not controllo Then
                DataFine.Text = ""
            Else
                DataFine.Text = dataInserita
                Command2.Focus()
            End If
            On Error Resume Next
        End If
    End Sub
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		
		With DataInizio
			.Select(0, Len(.Text))
		End With
		
	End Sub
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter hands the text to NumToDate through the shared Val_Data; when it is accepted the
		' date is taken from F_NumToDate and focus moves to DataFine, otherwise the box is
		' emptied.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			'Inserimento data inizio Filtro
			
			
			If IsNt(DataInizio.Text) Then
				Exit Sub
			End If
			
			Val_Data = DataInizio.Text
			
			
			If NumToDate(Val_Data) Then
				Val_Data = F_NumToDate
				DataInizio.Text = Val_Data
				DataFine.Focus()
				
			Else
				DataInizio.Text = ""
			End If
			
			
		End If
		
	End Sub
End Class
