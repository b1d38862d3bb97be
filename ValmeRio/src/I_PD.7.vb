' Handles the keyboard, focus and selection events of the account combo (DCBItem), the project
' combo (DcProgetto) and the two site combos, moving focus through a set entry order. Choosing a
' project sets PD_ProgR, reloads the currency list and fills the site and currency texts. The
' account lookups read PD_ProgR to limit their query, so a project is expected to be chosen first.
' All handlers share form-level state (PD_ProgR, PD_Conto, PD_SedeCom, PD_SedeAmm, PD_Val,
' PD_Contatto) and the sql string, which each lookup rebuilds before passing it to CaricaCB or
' CaricaCB2.
Option Strict Off
Option Explicit On

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' F8 rebuilds the account list from the typed text, F9 hands off to CaricaDcBitem, and Delete
	''' clears the chosen account; each key is tested in its own If.
	''' </summary>
	Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
		
		If e.KeyValue = System.Windows.Forms.Keys.F8 Then
			' The branches differ only in the project filter and the display order. Option12 and
			' the final Else build the same query, which accepts accounts of project 10000001 or
			' of PD_ProgR. Option10 and Option11 accept a single project: PD_ProgR, or 10000001
			' when IsNt(PD_ProgR) holds. Only Option10 shows ContoReport before NomeConto.
			If Option12.Checked = True Then
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				If Not IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				sql = sql & vbCrLf & " )"
				' Single quotes are doubled so text such as d'acqua stays inside the SQL literal;
				' the text may match anywhere in either column.
				sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DCBItem.Text, "'", "''") & "%')"
				sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DCBItem.Text, "'", "''") & "%'))"
				' These four filters drop report codes ending in a dot followed by one to four
				' zeros: "12.00" is removed by the '%.00' pattern, while "12.10" and "12.01" are
				' kept.
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			ElseIf Option10.Checked = True Then
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				' The project id is appended straight after "idprogetto =" on the same line, while
				' the 10000001 fallback goes on a new line; both give valid SQL.
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DCBItem.Text, "'", "''") & "%')"
				sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DCBItem.Text, "'", "''") & "%'))"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
			ElseIf Option11.Checked = True Then 
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DCBItem.Text, "'", "''") & "%')"
				sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DCBItem.Text, "'", "''") & "%'))"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			Else
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				If Not IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				sql = sql & vbCrLf & " )"
				sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DCBItem.Text, "'", "''") & "%')"
				sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DCBItem.Text, "'", "''") & "%'))"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			End If
			' Every branch aliases the display column as NomeConto, so this one call works for all
			' four queries.
			CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")
		End If
			
		'Premo il tasto F9 x il singolo
		If e.KeyValue = System.Windows.Forms.Keys.F9 Then 
			CaricaDcBitem()
		End If
		
		' Clearing both PD_Conto and the text means a later Enter or Tab sees no account and only
		' moves focus to DcContatti.
		If e.KeyValue = System.Windows.Forms.Keys.Delete Then
			PD_Conto = 0
			DCBItem.Text = ""
		Else
		End If
	End Sub
	
	''' <summary>
	''' Stores the chosen account id, enables currencies, and reloads parameters through
	''' CaricaParametri. Focus then depends on the account: if F_UsaBadge is true, the contacts
	''' combo is shown with the label "Badge"; if F_UsaContatto is false, PD_Contatto is set to 0
	''' and Description is focused; otherwise the contacts combo is focused.
	''' </summary>
	Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
		
		' When nothing is selected the handler leaves the previous PD_Conto in place.
		If DCBItem.SelectedValue Is Nothing Then Exit Sub
		
		PD_Conto = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
		
		If IsNt(PD_Conto) Then Exit Sub
		DcValute.Enabled = True
		
		CaricaParametri()
		
		
		If Not IsNt(PD_Conto) Then
			If F_UsaBadge(PD_Conto) = True Then
				Label15.Text = "Badge"
				DcContatti.Enabled = True
				DcContatti.Visible = True
				DcContatti.Visible = True
				DcContatti.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				DcContatti.Focus()
			Else
				On Error GoTo 0
				
				If F_UsaContatto(PD_Conto) = False Then
					PD_Contatto = 0
					Description.Enabled = True                        '040606
					DcContatti.Text = ""
					Description.Focus() '                       '040606
				Else
					DcContatti.Enabled = True
					DcContatti.Focus()
				End If
			End If
		End If
		Exit Sub
' Shows the error text, then carries on with the statement after the one that failed.
ERR_Renamed: 
		MsgBox(Err.Description)
		Resume Next
	End Sub
	
	''' <summary>
	''' The account field can be used only once Data and then Data_report hold dates; until then
	''' focus is sent back to the first one missing. Otherwise the text is refreshed from conti as
	''' name plus report code and fully selected, so typing replaces it. Lookup errors are skipped
	''' because of On Error Resume Next.
	''' </summary>
	Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		
		On Error Resume Next
		
		If Not IsDate(Data.Text) Then
			Data.Focus()
		ElseIf Not IsDate(Data_report.Text) Then 
			Data_report.Focus()
		Else
			If Not IsNt(PD_Conto) Then
				DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
			Else
				DCBItem.Text = ""
			End If
			DCBItem.Select(0, Len(DCBItem.Text))
		End If
		
	End Sub
	
	
	Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		' Enter (13) and Tab (9) are consumed so the combo does not act on them. For an account
		' already set, the badge and contact routing runs again, with Label5 receiving "Badge";
		' with no account, focus goes straight to DcContatti.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
            If Not IsNt(PD_Conto) Then
                CaricaParametri()
                If Not IsNt(PD_Conto) Then
                    If F_UsaBadge(PD_Conto) = True Then
                        Label5.Text = "Badge"
                        DcContatti.Enabled = True
                        DcContatti.Visible = True
                        DcContatti.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        DcContatti.Focus()
                    ElseIf F_UsaContatto(PD_Conto) = False Then
                        PD_Contatto = 0
                        Description.Enabled = True '050606
                        DcContatti.Text = ""
                        Description.Focus() '                       '050606
                    Else
                        DcContatti.Enabled = True
                        DcContatti.Focus()
                    End If
                End If
            Else
                DcContatti.Focus()
            End If
        End If
    End Sub
	
	''' <summary>
	''' Shows the tab page through ViewTabPage4 before selecting the whole text for overtyping.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.Enter
		'rendo visibile la pagina necessaria al check (update)
		ViewTabPage4()
		With DcProgetto
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Project ids above 10000001 take their commercial site from Sede_progetto; for 10000001
	''' itself, PD_SedeCom keeps its current value. The administrative site and the currency default
	''' to Id_SedeGlobale and F_IdValutaSede(Id_SedeGlobale) when IsNt is true for them. The
	''' currency list must be loaded before DcValute.Text is set. Focus then moves on to ComboSede.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		
		PD_ProgR = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		If Not IsNt(PD_ProgR) Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
			If PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)
			
			'carico le valute
			sql = StringaDcValute()
			CaricaCB(DcValute, sql, "descrizione", "id")
			
			If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            If IsNt(PD_Val) Then PD_Val = F_IdValutaSede(Id_SedeGlobale)
            DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
            'carico il progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
		ComboSede.Focus()
	End Sub
	
	''' <summary>
	''' Enter or Tab repeats the selection steps with the current PD_ProgR, so confirming from the
	''' keyboard gives the same site, currency and project texts as a list pick.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNt(PD_ProgR) Then
				Me.Cursor = System.Windows.Forms.Cursors.Default
				If PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)
				
				'carico le valute
				sql = StringaDcValute()
				CaricaCB(DcValute, sql, "descrizione", "id")
				
				If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                If IsNt(PD_Val) Then PD_Val = F_IdValutaSede(Id_SedeGlobale)
                DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
                'carico il progetto
                DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
			ComboSede.Focus()
		End If
		
	End Sub
	
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		
		'Premo il tasto F8 per i progetti non chiusi
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then 
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			' From here on, errors in the handler are skipped, including those in the F9 branch;
			' the text is then reset to the title of the current PD_ProgR.
			On Error Resume Next
			
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		
		'Premo il tasto F9 per tutti i progetti
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then 
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		
		
	End Sub
	
	''' <summary>
	''' Leaving the project combo reloads the account list, so the choices follow the project just
	''' set.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		Call CaricaDcBitem()
		
	End Sub
	
	''' <summary>
	''' Stores the commercial site and defaults the administrative one. It then enables Frame2 and
	''' shows DataGrid2 before moving focus to ComboSedeAmm when UsaSedeAmm is true, or to DCBItem
	''' otherwise.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		
		
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		
		PD_SedeCom = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		Frame2.Enabled = True
		DataGrid2.Visible = True
		If UsaSedeAmm() Then ComboSedeAmm.Focus() Else Call DCBItem.Focus()
		
		
	End Sub
	
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		
		' For project ids above 10000001 the site comes from the project, so this combo is skipped
		' and focus jumps to ComboSedeAmm or to Data. Note that this goes to Data, not DCBItem.
		If PD_ProgR > 10000001 Then
			Frame2.Enabled = True
			PD_SedeCom = Sede_progetto(PD_ProgR)
			DataGrid2.Visible = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
			If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			
			If UsaSedeAmm() Then ComboSedeAmm.Focus() Else Call Data.Focus()
		Else
			With ComboSede
				.Select(0, Len(.Text))
			End With
		End If
		
	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			' Enter or Tab moves on only once PD_SedeCom is set; otherwise the key is consumed and
			' focus stays here.
			If Not IsNt(PD_SedeCom) Then
				If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
				If Not IsNt(PD_SedeAmm) Then
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
					If UsaSedeAmm() Then ComboSedeAmm.Focus() Else Call Data.Focus()
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Stores the administrative site and, once it is set, moves on to the date field.
	''' </summary>
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		
		
		If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
		
		PD_SedeAmm = ComboSedeAmm.SelectedValue
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
		If Not IsNt(PD_SedeAmm) Then Data.Focus()
		
	End Sub
	
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		
		' Until a project is chosen, focus is sent back to DcProgetto, so the administrative site
		' cannot be set first.
		If IsNt(PD_ProgR) Then
			DcProgetto.Focus()
		Else
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
		End If
		
	End Sub
	
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		' Enter or Tab moves to Data only when PD_SedeAmm is set; otherwise the key is consumed
		' and focus stays here.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNt(PD_SedeAmm) Then Data.Focus()
		End If
	End Sub
End Class
