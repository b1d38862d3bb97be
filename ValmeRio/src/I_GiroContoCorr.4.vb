' Handles the debit side of this form: choosing a project, its competence and administrative sites
' and the debit account, plus the administrative site on the credit side. The handlers share
' form-level state (C_progetto_Debito, C_SedeCompetenzaDebito, C_SedeAmmDebito, C_ContoDebito and
' their credit counterparts), setting it from combo selections and showing it back as text through
' CaricaValore lookups. Focus is moved explicitly to set the order: a valid Iddate, then the
' project, then ComboSede, then ComboSedeAmm when UsaSedeAmm allows it, then DCDebito, and then
' Descrizione or DataCombo2 depending on the account. Site ids are shown as the "città" column of
' "elencosedi".
Partial Friend Class I_GiroContoCorr
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' The project cannot be entered until Iddate holds a date that ControllaDate accepts, with the
    ''' same date passed as both bounds; otherwise focus is sent back to Iddate.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		If IsDate(Iddate.Text) = False Then
			Iddate.Focus()
			Exit Sub
		Else
			If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Sede_Passaggio) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
				Exit Sub
			End If
		End If
		' Selecting the whole text lets typing replace the current project rather than append to
		' it.
		DcProgetto.Select(0, Len(DcProgetto.Text))
	End Sub
	
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		' Only Return acts here, and only once a project is stored in C_progetto_Debito.
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
			If IsNt(C_progetto_Debito) Then
				Exit Sub
			End If
			' With On Error Resume Next, an error raised inside Carica_ContiDebito is skipped and
			' focus still moves on to ComboSede.
			On Error Resume Next
			Carica_ContiDebito()
			ComboSede.Focus()
		End If
	End Sub
	
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		' F8 without Shift filters the project list by the typed text and keeps only rows whose
		' chiuso is 0 or null; F9 below reloads every project, closed ones included.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") <> 0 Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			' The text from Controlla_Likestringa is wrapped in % on both sides, so typing "Rio"
			' matches any title containing it, not only titles starting with it.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			' Both project combos get the same list, so the credit-side combo stays in step with
			' this one.
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
			On Error Resume Next
			On Error Resume Next
			' After the reload, the text is reset to the title of the stored C_progetto_Debito
			' instead of the typed filter.
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
			On Error Resume Next
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	
    ''' <summary>
    ''' Once a project is stored, missing sites are filled in. For example, a project above 10000001
    ''' takes its competence site from Sede_progetto. A project equal to 10000001 keeps any existing
    ''' competence site, or else gets Id_SedeGlobale. An unset administrative site falls back to
    ''' Id_SedeGlobale first and then to the competence site.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		If IsNt(C_progetto_Debito) = False Then
			If IsNt(C_SedeAmmDebito) Then
				C_SedeAmmDebito = Id_SedeGlobale
			End If
			If C_progetto_Debito > 10000001 Then
                C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            ElseIf C_progetto_Debito = 10000001 And IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
            End If
            If IsNt(C_SedeAmmDebito) Then C_SedeAmmDebito = C_SedeCompetenzaDebito
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNt(C_Valuta) = False Then
				DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
			End If
			' From here errors are skipped, so the cursor set to AppStarting above is still
			' restored to Default.
			On Error Resume Next
			ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		' For project 10000001 the competence combo stays white and takes focus so the site can be
		' chosen. Any other project tints it and skips to ComboSedeAmm if visible, or else to
		' DCDebito.
		If (C_progetto_Debito = 10000001) Then
			ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			ComboSede.Focus()
		Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible Then
				ComboSedeAmm.Focus()
			Else
				DCDebito.Focus()
			End If
		End If
	End Sub
	
    Private Sub DcDebito_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCDebito.Enter
		With DCDebito
			DCDebito.Select(0, Len(DCDebito.Text))
		End With
	End Sub
	
    ''' <summary>
    ''' A committed pick stores the account id in C_ContoDebito. A pick with no SelectedValue
    ''' changes nothing.
    ''' </summary>
    Private Sub DcDebito_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCDebito.SelectionChangeCommitted
        If DCDebito.SelectedValue Is Nothing Then Exit Sub
        C_ContoDebito = DCDebito.SelectedValue
        DCDebito.Text = DCDebito.GetItemText(DCDebito.SelectedItem)
        Descrizione.Focus()
    End Sub

    Private Sub DcDebito_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCDebito.KeyPress
		' Return or Tab moves on only once an account is stored in C_ContoDebito.
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
			If IsNt(C_ContoDebito) Then
                Exit Sub
            End If
			Descrizione.Focus()
		End If
	End Sub
	
    ''' <summary>
    ''' Leaving with no account sends focus to DataCombo2. Otherwise the account and its
    ''' Conto_Collegato go into the Variabile_passaggio fields. Then F_UsaBadge enables DataCombo2
    ''' and moves there, while a false IdContoLeggi clears C_ContattoDebito to 0 and the DataCombo2
    ''' text and moves to Descrizione.
    ''' </summary>
    Private Sub DCDebito_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCDebito.Leave
		If IsNt(C_ContoDebito) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNt(C_ContoDebito) = False Then
			Variabile_passaggio = C_ContoDebito
			Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
            If F_UsaBadge(C_ContoDebito) Then
                DataCombo2.Enabled = True
                DataCombo2.Focus()
                Exit Sub
            End If
            If IdContoLeggi(C_ContoDebito, Conto_Collegato(C_ContoDebito)) = False Then
                C_ContattoDebito = 0
                Descrizione.Enabled = True
                DataCombo2.Text = ""
                Descrizione.Focus()
                Exit Sub
            Else
                DataCombo2.Enabled = True
                DataCombo2.Focus()
            End If
		End If
        If IsNt(C_ContoDebito) = False Then
            If F_UsaBadge(C_ContoDebito) Then DataCombo2.Focus()
        End If
    End Sub
	
    ''' <summary>
    ''' For a project above 10000001 the competence site is recomputed from Sede_progetto each time
    ''' this combo gets focus, and focus then moves on. Otherwise the site is defaulted only when
    ''' unset.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		If IsNt(C_progetto_Debito) = False And C_progetto_Debito > 10000001 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            If IsNt(C_SedeAmmDebito) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
			End If
		Else
			If IsNt(C_SedeCompetenzaDebito) Then
				C_SedeCompetenzaDebito = Id_SedeGlobale
                ' Here the administrative site is overwritten by the new competence site, not only
                ' filled when empty.
                If IsNt(C_SedeCompetenzaDebito) = False Then C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
		End If
	End Sub
	
    ''' <summary>
    ''' A committed site pick sets the competence site. It copies that site to the administrative
    ''' one only if no administrative site is stored yet.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenzaDebito = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If
        If IsNt(C_SedeCompetenzaDebito) = False Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The keyboard path repeats the committed-selection routing: the administrative site defaults
    ''' from competence, then UsaSedeAmm picks the next field.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            If IsNt(C_SedeCompetenzaDebito) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If
        End If
	End Sub
	
    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then
        End If
	End Sub
    ''' <summary>
    ''' Stores the chosen administrative site and goes straight to the debit account.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmmDebito = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        DCDebito.Focus()
    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    ''' <summary>
    ''' Return or Tab rewrites the text from the stored id, so typed text that was never committed
    ''' gives way to the last committed site.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(C_SedeAmmDebito) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            End If
            DCDebito.Focus()
        End If
    End Sub

    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
        End If
    End Sub
    ''' <summary>
    ''' Credit-side counterpart: stores C_SedeAmmCredito and moves to DcCredito.
    ''' </summary>
    Private Sub ComboSedeAmm1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted
        If ComboSedeAmm1.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmmCredito = ComboSedeAmm1.SelectedValue
        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)
        DcCredito.Focus()
    End Sub
    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
		ComboSedeAmm1.Select(0, Len(ComboSedeAmm1.Text))
	End Sub
	
    ''' <summary>
    ''' An unset C_SedeAmmCredito is defaulted from C_SedeCompetenzaCredito and its city shown
    ''' before focus moves to DcCredito.
    ''' </summary>
    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
			If IsNt(C_SedeAmmCredito) = True And IsNt(C_SedeCompetenzaCredito) = False Then
				C_SedeAmmCredito = C_SedeCompetenzaCredito
				ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
			End If
			DcCredito.Focus()
		End If
	End Sub
	
End Class
