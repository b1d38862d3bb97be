' Handles keyboard, focus and selection events on a transfers and compensations entry form, which
' takes a project, a branch office, an administrative office and a bank account. Each handler
' writes the shared variables C_ProgettoRendiconto, C_SedeC, C_SedeAmm, C_SedeAmm1 and
' C_contobanca, then refreshes combo texts from those ids through CaricaValore lookups. Focus
' moves in a fixed order: project, office, administrative office (when UsaSedeAmm or visibility
' allows), then DataCombo1. Whenever C_SedeAmm is empty, it is filled from C_SedeC, and most
' office changes end by calling Visualizza. Project id 10000001 gets its office from
' Sede_Passaggio, while higher ids get it from Sede_progetto.
Partial Friend Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form

	Public WithEvents CambiatiInforEuro As System.Windows.Forms.TextBox
	Public WithEvents DiffCambioCambiati As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm1 As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto1 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	
	
	
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Integer division by &H10000 drops the key code and keeps only the modifier bits, so
		' Shift is 0 only when no Shift, Ctrl or Alt is held. For example, Shift+F8 gives (&H10000
		' + &H77) \ &H10000 = 1, so the branch is skipped.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' F8 reloads both project combos with open projects (chiuso 0 or null) whose short title
		' contains the typed text.
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			
			sql = "Select id,titolobreve from progetti"
			' The base query has no "where", so the jump to then_part is taken and " and " is not
			' appended.
			If InStr(1, sql, "where") <> 0 Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo then_part
			End If
			sql = sql & vbCrLf & " and "
			then_part: 
			' Typing "acq" gives the condition titolobreve like '%acq%', after the text passes
			' through Controlla_Likestringa.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			 ' Both project combos get the same list, with id as the value and TitoloBreve as the
			 ' display text.
			 CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
			 CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			
			' Errors from here on are ignored. The text is reset to the title of the current
			' C_ProgettoRendiconto and fully selected, so the next keystroke replaces it.
			On Error Resume Next
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			DcProgetto.Select(0, Len(DcProgetto.Text))
			
		End If
		
		
		' F9 lists every project, closed ones included, with no text filter.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			sql = "Select id,titolobreve from progetti"
			
			sql = sql & vbCrLf & "    order by titolobreve"
			
             CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
             CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			
			On Error Resume Next
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			DcProgetto.Select(0, Len(DcProgetto.Text))
			
		End If
	End Sub
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		1 :  On Error GoTo no_col
        If Not (IsNothing.IsNt(C_ProgettoRendiconto)) Then
			DiffCambioCambiati.ReadOnly = False ' non capisco = per dire che posso scrivere ??
			DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			CambiatiInforEuro.ReadOnly = False
			CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			' Ids above 10000001 take their office from the project. For 10000001, an existing
			' C_SedeC is kept, or Sede_Passaggio is used if it is empty. Ids below 10000001 leave
			' C_SedeC unchanged.
			If C_ProgettoRendiconto > 10000001 Then
				C_SedeC = Sede_progetto(C_ProgettoRendiconto)
			ElseIf C_ProgettoRendiconto = 10000001 And Not IsNothing.IsNt(C_SedeC) Then 
				'se è generico la sedec è già impostata quella di passaggio.
			ElseIf C_ProgettoRendiconto = 10000001 And IsNothing.IsNt(C_SedeC) Then 
				C_SedeC = Sede_Passaggio
			End If
			' The administrative office is defaulted only when empty, so an earlier choice
			' survives re-entering the project.
			If IsNothing.IsNt(C_SedeAmm) Then
				C_SedeAmm = C_SedeC
			End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			' The transfer account is resolved first because C_idgruppo3 and the Combo4 text both
			' depend on it. Combo4 shows NomeConto and contoreport joined by a space.
			C_ContoTransfers = F_ContoTransfers()
			C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
			Combo4.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoTransfers)
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			
			If Not (IsNothing.IsNt(C_ValutaSC)) Then
				DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
			End If
			
			
			On Error Resume Next
			ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		Visualizza()
        ' With the generic project, the office stays editable (white) and takes focus. Otherwise
        ' the office is tinted and focus skips ahead to the administrative office if visible, or
        ' else to DataCombo1.
        If C_ProgettoRendiconto = 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
			ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			If ComboSedeAmm.Visible = True Then
				ComboSedeAmm.Focus()
			Else
				DataCombo1.Focus()
			End If
        End If
		
		Exit Sub
		no_col: 
		MsgBox(S_WarnAccTransfers)
	End Sub
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        ' in database ho anche togliere il livello sopra, altrimenti mi mette il livello come quello del borsellino quando non lo voglio.
        ' nel database visualizzo nome sottoconto, non le radici
        If DCBanca1.SelectedValue Is Nothing Then Exit Sub
        ' Stores the chosen account id, then derives its linked group into C_idgruppo2.
        C_contobanca = Me.DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        C_idgruppo2 = Conto_Collegato(C_contobanca) 'ho già fatto il controllo che sei autorizzato a vedere quel gruppo e sottoconto.
        Descrizione.Focus()
    End Sub
    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) moves on to Descrizione only after a bank account has been chosen.
		' Otherwise focus stays put.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not (IsNothing.IsNt(C_contobanca)) Then
				
				Descrizione.Focus()
			Else
				
				Exit Sub
			End If
		End If
    End Sub
	
	
	
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' For a specific project (id above 10000001), the office is recomputed from the project on
        ' every entry, and focus may leave at once for the administrative office or DataCombo1.
        ' Without such a project, an empty office falls back to Sede_Passaggio.
        If Not (IsNothing.IsNt(C_ProgettoRendiconto)) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not (IsNothing.IsNt(C_SedeAmm)) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo1.Focus()
                End If
            End If
        ElseIf IsNothing.IsNt(C_SedeC) Then
            C_SedeC = Sede_Passaggio
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
        End If
        ' Both texts are refreshed from the ids on every path, including when neither branch ran.
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		
		
    End Sub
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        ' The selected value becomes the office id. An empty administrative office then inherits
        ' it.
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        If Not (IsNothing.IsNt(C_SedeC)) Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' UsaSedeAmm decides whether focus goes to the administrative office or straight to
            ' DataCombo1.
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        End If

        Visualizza()
    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then ' 9 tab ; 13 invio
            ' Enter or Tab repeats the commit logic, but Visualizza runs only when an office id is
            ' set.
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not (IsNothing.IsNt(C_SedeC)) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo1.Focus()
                End If
                Visualizza()
            End If
        End If
        ' KeyAscii is not changed above, so the key is marked handled only when the typed
        ' character code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        ' eventArgs.Shift is a Boolean, so comparing it with 0 means "Shift not pressed". F4 then
        ' calls VisualizzaFiltra.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then

            VisualizzaFiltra()
        End If
    End Sub
    Private Sub ComboSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Leave
		Visualizza()
	End Sub
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        ' An explicit choice here overrides the value that was defaulted from the office.
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        Visualizza()
        DataCombo1.Focus()
    End Sub
	

	
	
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ' Selecting all the text on entry lets typing replace the current city name.
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub
	
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Enter or Tab restores the displayed city from the stored id, so partially typed text
            ' is discarded before Visualizza runs.
            If Not IsNothing.IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            Visualizza()
            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        ' F3 with no Shift calls VisualizzaFiltraAmm.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            VisualizzaFiltraAmm()
        End If

	End Sub
    Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted
        If ComboSedeAmm1.SelectedValue Is Nothing Then Exit Sub
        ' This second administrative office feeds C_SedeAmm1 and hands focus to DataCombo2.
        C_SedeAmm1 = ComboSedeAmm1.SelectedValue
        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)
        DataCombo2.Focus()
    End Sub
    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
        ComboSedeAmm1.Select(0, Len(ComboSedeAmm1.Text))
    End Sub
    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' When C_SedeAmm1 is empty, it defaults to C_SedeCompetenza_C rather than C_SedeC.
            If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
            DataCombo2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

	
End Class
