' Handles loading and keyboard navigation for this form. On load it fills the lookup combos from
' database queries, sets defaults in shared variables such as C_Valuta and Id_SedeAmm, and then
' calls VisualizzaTesta. VisualizzaTesta turns the current IDs in C_conto_2, C_fornitore_2,
' C_progetto_2 and C_Valuta into display text for the header controls. The Enter key moves focus
' forward: from the currency combo to the amount fields, and from the invoice date to Ref_Nr.
Partial Friend Class S_Partitadoppia_D
Inherits System.Windows.Forms.Form
	Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
		' Only Enter (13) acts; focus moves to the amount fields only when IsNothing.IsNt is false
		' for C_Valuta. Otherwise focus stays on the currency combo.
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_Valuta) Then
				' Empty amount boxes get 0 before they are enabled.
				If IsNothing.IsNt(account.Text) Then account.Text = 0
				If IsNothing.IsNt(accountE.Text) Then accountE.Text = 0
				account.Enabled = True
				accountE.Enabled = True
				account.Focus()
			Else
				DataCombo4.Focus()
			End If
		End If
	End Sub
	Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
		With DataFattura
			' Selects the whole date so typing replaces it.
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim PButton As Boolean
		If KeyAscii = 13 Then
			Dim tmp_data As String
			tmp_data = DataFattura.Text
			' The branches below depend on PButton after Formatta_data has processed tmp_data.
			Formatta_data(tmp_data, PButton)
			' If PButton is False and NumeroFattura is filled, focus stays on the date with its
			' text reselected.
			If Not PButton And Not IsNothing.IsNt(NumeroFattura.Text) Then
				DataFattura.Focus()
				With DataFattura
					.Select(0, Len(.Text))
				End With
			ElseIf Not PButton Then
				Ref_Nr.Focus()
			Else
				' When PButton is set, the processed text replaces the typed date.
				DataFattura.Text = tmp_data
				Ref_Nr.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	Private Sub S_Partitadoppia_D_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' With this, any failing step below is skipped and loading goes on.
		On Error Resume Next
		ComboLingua.Visible = False
		ComboLingua.Text = Id_LinguaClient
		TraduciFormS_partitadoppia_D()
		DataCombo4.Enabled = True
		DataCombo4.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
		If IsNothing.IsNt(C_IdGruppo_1) Then
			' Only reached when C_IdGruppo_1 passes IsNothing.IsNt and a supplier is set.
			If Not IsNothing.IsNt(CType(C_fornitore_2, Object)) Then
				Leggi_partita_spesa()
			End If
		End If
		If IsNothing.IsNt(CType(C_Valuta, Object)) Then
			' Default currency ID when none is set, applied before the currency text is looked up.
			C_Valuta = 1001
		End If
		CaricaCB(DcProgetto, "SELECT ID, titolobreve,Description, Type, Number From progetti " & " where chiuso=0 or chiuso is null " & " ORDER BY Titolobreve", "TitoloBreve", "id")
		sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti "
		If Not IsNothing.IsNt(CType(C_fornitore_2, Object)) Then
			sql = sql & vbCrLf & " where not idcontatto = " & C_fornitore_2
		End If
		sql = sql & vbCrLf & "ORDER BY NomeSocietà  + ' ' + Badge"
		CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti " & "ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(DataCombo4, StringaCaricaValute(1), "descrizione", "id")
		Prepara_inserimento()
		' Runs after CaricaCB has filled DataCombo4, so its Text matches a loaded row.
		DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		On Error Resume Next
		If Not IsNothing.IsNt(P_Badge) Then N_Badge = P_Badge
		' Assigned after P_Badge, so P_BadgeOri wins when both are set.
		If Not IsNothing.IsNt(P_BadgeOri) Then N_Badge = P_BadgeOri
		On Error Resume Next
		If ScadenziarioYN Then Check1.CheckState = System.Windows.Forms.CheckState.Checked Else Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		If UsaSedeAmm Then ComboSedeAmm.Visible = True : Label24.Visible = True Else ComboSedeAmm.Visible = False : Label24.Visible = False
		If IsNothing.IsNt(CType(Id_SedeAmm, Object)) Then
			Id_SedeAmm = CDbl(C_SedeCompetenza)
		End If
		' Example: C_progetto_2 = 10000002 passes the test, so the competence site is taken from
		' that project.
		If CDbl(C_progetto_2) > 10000001 Then
			C_SedeCompetenza = Sede_progetto(C_progetto_2)
		End If
		' Runs after the defaults above have been set, because it reads them.
		VisualizzaTesta()
		DataFattura.Text = Data_report.Text
		Data.Focus()
	End Sub
	Private Sub VisualizzaTesta()
		CaricaDcBitem()
		Dim Idprog_1 As Double
		If IsNothing.IsNt(CType(Id_SedeAmm, Object)) Then
			Id_SedeAmm = CDbl(C_SedeCompetenza)
		End If
		If CDbl(C_progetto_2) > 10000001 Then
			C_SedeCompetenza = Sede_progetto(C_progetto_2)
		End If
		Conto_Addebitato.Text = CaricaValore("conti", "nomeconto", "idconto", C_conto_2)
		If Not IsNothing.IsNt(CType(C_fornitore_2, Object)) Then
			Conto_Addebitato.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", C_fornitore_2)
		End If
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)
		DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DataCombo4.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
		ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
		If Not IsNothing.IsNt(P_BadgeOri) Then
			P_Badge = P_BadgeOri
		End If
		If Not IsNothing.IsNt(P_BadgeOri) Then
			DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
		End If
		' DcProgetto is locked when F_EconomicoCosto is true for the account and the linked
		' project is not 10000001.
		Idprog_1 = Progetto_Collegato(C_conto_2)
		If F_EconomicoCosto(C_conto_2) And Idprog_1 <> 10000001 Then DcProgetto.Enabled = False

		' Same zero default for the amount boxes as in DataCombo4_KeyPress.
		If IsNothing.IsNt(account.Text) Then account.Text = 0

		If IsNothing.IsNt(accountE.Text) Then accountE.Text = 0
	End Sub
End Class
