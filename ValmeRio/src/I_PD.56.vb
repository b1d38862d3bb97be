' Keeps the contact, account, project, site and currency pickers on many tabs in step with a set
' of shared PD_ ids. Pressing a function key in TRPDcContatto either opens the "anagrafica" form
' or refills that combo from the contatti table. Clicking TabControl2 copies the display text for
' each stored id into every matching picker. Three radio buttons choose how TRPCaricaDcBitemSpese
' lists expense accounts for the project in PD_ProgR. The shared sql variable is rebuilt in full
' before each CaricaCB or CaricaCB2 call that reads it.
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Each key is tested on its own, with no Else, so only F3, F8 or F9 pressed without Shift does
	''' anything.
	''' </summary>
	Private Sub TRPDcContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TRPDcContatto.KeyUp
		' Shift is compared with 0, so Shift+F3 is ignored. The placeholder text "Seleziona"
		' counts as no entry.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
			If IsNt(TRPDcContatto.Text) = False And TRPDcContatto.Text <> "Seleziona" Then
				Cursor = System.Windows.Forms.Cursors.WaitCursor
				' PD_Contatto and Id_Fornitore are zeroed and RipetiTRP is set before "anagrafica"
				' is loaded. This form is then hidden instead of closed, so its controls and state
				' survive.
				PD_Contatto = 0
				Id_Fornitore = 0
				RipetiTRP = True
				TreatForms.LoadForm("anagrafica", True)
                Hide()
                Cursor = System.Windows.Forms.Cursors.Default
			End If
		End If
		' F8 lists only matching contacts. For example, typing "Ros" keeps any row whose company
		' name, badge or "name badge" text contains "Ros", sorted by that combined text.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " FROM contatti "
			sql = sql & vbCrLf & " where "
			' The typed text goes through Controlla_Likestringa before it is placed between the %
			' wildcards.
			sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(TRPDcContatto.Text) & "%' "
			sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(TRPDcContatto.Text) & "%' "
			sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(TRPDcContatto.Text) & "%' "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			
			On Error Resume Next
			' The alias nomesocietà holds the combined "name badge" text, so the combo shows both
			' parts while idcontatto stays the value.
			CaricaCB(TRPDcContatto, sql, "nomesocietà", "idcontatto")
			' Refilling the combo can replace its text, so the name of the contact in PD_Contatto
			' is written back. Under Resume Next, a failed lookup leaves the text as CaricaCB left
			' it.
			If IsNt(PD_Contatto) = False Then TRPDcContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
		End If
		' F9 has no WHERE clause and reloads every contact, whatever text was typed.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " FROM contatti "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			
			On Error Resume Next
			CaricaCB(TRPDcContatto, sql, "nomesocietà", "idcontatto")
			If IsNt(PD_Contatto) = False Then TRPDcContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
		End If
	End Sub
	'È collegato ad evento:
	Private Sub TabControl2_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl2.MouseClick
		' Each following line stands alone, so when one lookup fails, that field keeps its old
		' text and the rest are still filled.
		On Error Resume Next
		RADcRitenuta.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ArrIrpef)
		RALDCBItem2.Text = RADcRitenuta.Text
		
		INC_DCBItem_1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
		AEDCBItem.Text = INC_DCBItem_1.Text
		
		' Only this lookup uses the company name without the badge, and all the contact pickers
		' copied from DcContatti below get that shorter form.
		DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
		
		
		ICPDcContatto.Text = DcContatti.Text
		ScdDcContatto2.Text = DcContatti.Text
		IDPDcContatto.Text = DcContatti.Text
		BPDcContatto.Text = DcContatti.Text
		BPLDcContatti.Text = DcContatti.Text
		
		RADcContatti.Text = DcContatti.Text
		RALDcContatto.Text = DcContatti.Text
		TRDcContatto.Text = DcContatti.Text
		TRPDcContatto.Text = DcContatti.Text
		
		' GCDcContatto4 is filled by id first. Below, a non-empty PD_BadgeC overrides it with a
		' match on badge.
		GCDcContatto4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoC)
		SIDcContatto.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
		
		If IsNt(PD_BadgeC) = False Then
			GCDcContatto4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", PD_BadgeC)
		End If
		If IsNt(PD_BadgeD) = False Then
			GCDcContatto2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", PD_BadgeD)
		End If
		
		' This copy must come after SIDcContatto is filled, or the creditor field would take the
		' text left from an earlier click.
		SADCCreditore.Text = SIDcContatto.Text
		GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
		
		
		' The account pickers show "name code" from the conti table, each picker taking the
		' account for its own PD_ id.
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
		
		ICPDCBItem.Text = DCBItem.Text
		ScdDCBItem.Text = DCBItem.Text
		GCDcCTransitorio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoAppoggio)
		
		INC_DCBItem_0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
		DCBItem2IDP.Text = INC_DCBItem_0.Text
		BPLDcBanca.Text = INC_DCBItem_0.Text
		RALDCBItem1.Text = INC_DCBItem_0.Text
		
		TRDCBanca1.Text = INC_DCBItem_0.Text
		TRPDCBanca1.Text = INC_DCBItem_0.Text
		
		SIDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
		SADCBItem.Text = SIDCBItem.Text
		
		GCDcCredito.Text = SIDCBItem.Text
		BPDCBItem.Text = SIDCBItem.Text
		BPLDCBItem.Text = SIDCBItem.Text
		
		ACVDcBanca2.Text = SIDCBItem.Text
		GCDCDebito.Text = SIDCBItem.Text
		
		AVCDCBanca1.Text = SIDCBItem.Text
		
		' The revenue account and the expense account come from different ids. The expense text is
		' then copied to the RAL, ACV, TR and TRP pickers.
		DcBitem1IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoRicavo)
		RADcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
		
		RALDCBItem.Text = RADcBItem.Text
		ACVDcSpese.Text = RADcBItem.Text
		TRDcSpese.Text = RADcBItem.Text
		TRPDcSpese.Text = RADcBItem.Text
		
		' Project titles are looked up once by PD_ProgR and copied to every tab. GCDcProgetto1
		' alone uses the separate PD_ProgRDiv.
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
		SIDcProgetto.Text = DcProgetto.Text
		SADcProgetto.Text = DcProgetto.Text
		INC_DcProgetto.Text = DcProgetto.Text
		DcProgettoIDP.Text = DcProgetto.Text
		GCDcProgetto.Text = DcProgetto.Text
		BPDcProgetto.Text = DcProgetto.Text
		BPLDCProgetto.Text = DcProgetto.Text
		RADcProgetto.Text = DcProgetto.Text
		AEDcProgettoL.Text = DcProgetto.Text
		ACVDcProgetto.Text = DcProgetto.Text
		TRDcProgetto.Text = DcProgetto.Text
		TRPDcProgetto.Text = DcProgetto.Text
		
		RALDcProgetto.Text = DcProgetto.Text
		
		GCDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)
		
		' Administrative and commercial sites are read from elencosedi by city, each with its own
		' GC copy from a Div id.
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		SIDcSedeAmm.Text = ComboSedeAmm.Text
		SAComboSedeAmm.Text = ComboSedeAmm.Text
		INC_DcSedeAmm.Text = ComboSedeAmm.Text
		ComboSedeAmmIDP.Text = ComboSedeAmm.Text
		GCDcSedeAmm.Text = ComboSedeAmm.Text
		BPComboSedeAmm.Text = ComboSedeAmm.Text
		BPLDCSedeAmm.Text = ComboSedeAmm.Text
		RADcSedeAmm.Text = ComboSedeAmm.Text
		
		RALDcSedeAmm.Text = ComboSedeAmm.Text
		AEDCSedeAmm.Text = ComboSedeAmm.Text
		ACVComboSedeAmm.Text = ComboSedeAmm.Text
		TRDCSedeAmm.Text = ComboSedeAmm.Text
		TRPDCSedeAmm.Text = ComboSedeAmm.Text
		
		GCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)
		
		ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
		
		SIDcSede.Text = ComboSede.Text
		SADcComp.Text = ComboSede.Text
		INC_DcSede.Text = ComboSede.Text
		ComboSedeIDP.Text = ComboSede.Text
		GCDcSede.Text = ComboSede.Text
		BPComboSede.Text = ComboSede.Text
		BPLDCSede.Text = ComboSede.Text
		RADcSede.Text = ComboSede.Text
		
		RALDcSede.Text = ComboSede.Text
		AEDCSede.Text = ComboSede.Text
		ACVComboSede.Text = ComboSede.Text
		TRComboSede.Text = ComboSede.Text
		TRPComboSede.Text = ComboSede.Text
		
		GCDcSede1.Text = CaricaValore("elencosedi", "Città", "idsede", PD_SedeComDiv)
		
		' ACVDcValuta is the only currency picker filled from PD_ValCr instead of PD_Val.
		DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
		ICPDValuta.Text = DcValute.Text
		ScdDcValute.Text = DcValute.Text
		Inc_DCValuta.Text = DcValute.Text
		IDPDcValute.Text = DcValute.Text
		GCDC_Valuta.Text = DcValute.Text
		BPLDcValuta.Text = DcValute.Text
		RADcValute.Text = DcValute.Text
		
		RALDcValuta.Text = DcValute.Text
		AEDataCombo3.Text = DcValute.Text
		TRDCValute.Text = DcValute.Text
		TRPDCValute.Text = DcValute.Text
		ACVDcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_ValCr)
		
		' The BP24 fields reuse text filled above, so they must stay after those lookups. The
		' employee field shows name and badge, unlike DcContatti.
		BP24DcProgetto.Text = DcProgetto.Text
		BP24DcValuta.Text = DcValute.Text
		BP24Field.Text = ComboSedeAmm.Text
		BP24ComboSede.Text = ComboSede.Text
		BP24Dipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
		
	End Sub
	'È collegato ad evento:
	Private Sub RadioButton4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RadioButton4.Click
		' The three buttons are unchecked by hand so that at most one stays on, and the expense
		' list is rebuilt for the new choice.
		If eventSender.Checked Then
			RadioButton5.Checked = False
			RadioButton6.Checked = False
			
			TRPCaricaDcBitemSpese()
		End If
	End Sub
	'È collegato ad evento:
	Private Sub RadioButton5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RadioButton5.Click
		If eventSender.Checked Then
			RadioButton4.Checked = False
			RadioButton6.Checked = False
            TRPCaricaDcBitemSpese()
		End If
	End Sub
	'È collegato ad evento:
	Private Sub RadioButton6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RadioButton6.Click
		If eventSender.Checked Then
			RadioButton4.Checked = False
			RadioButton5.Checked = False
            TRPCaricaDcBitemSpese()
		End If
	End Sub
	''' <summary>
	''' Rebuilds the TRPDcSpese account list in the display order set by the radio buttons, then
	''' restores the text of the account in PD_ContoSpese.
	''' </summary>
	Private Sub TRPCaricaDcBitemSpese()
		' With no project in PD_ProgR, nothing is reloaded and TRPDcSpese keeps its current list
		' and text.
		If IsNt(PD_ProgR) = False Then
			' RadioButton6 and the case with no button checked build the same query. That query
			' lists accounts of project 10000001 together with those of the current project.
			If RadioButton6.Checked Then
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				If IsNt(PD_ProgR) = False Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				sql = sql & vbCrLf & " )"
				' These four filters drop report codes that end in a dot and zeros only. For
				' example, "12.00" is excluded while "12.10" and "12.05" are kept.
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			ElseIf RadioButton4.Checked Then 
				
				' RadioButton4 lists only the current project's accounts, code first and sorted by
				' code.
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) = True Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
				
			ElseIf RadioButton5.Checked Then 
				
				' RadioButton5 also keeps only the current project's accounts, but shows and sorts
				' them name first.
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
				sql = sql & vbCrLf & " FROM conti "
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) = True Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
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
				If IsNt(PD_ProgR) = False Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				sql = sql & vbCrLf & " )"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " and not (contoreport like '%.00')"
				sql = sql & vbCrLf & " and not (contoreport like '%.000')"
				sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			End If
			' NomeConto is the alias for the combined text in every branch, so one CaricaCB2 call
			' serves all four queries.
			CaricaCB2(TRPDcSpese, sql, "NomeConto", "Idconto")
			
			' Errors from the text restore below are skipped. When the restore fails, TRPDcSpese
			' keeps whatever text CaricaCB2 left.
			On Error Resume Next
			' The restored text uses the same column order as the listed entries.
			If RadioButton4.Checked Then
				TRPDcSpese.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", PD_ContoSpese)
			Else
				TRPDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
			End If
		End If
	End Sub
End Class
