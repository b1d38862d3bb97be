' Handles data entry for a new asset record. Each combo box keeps its chosen id in a shared C_
' field. Pressing Enter, or committing a selection that yields an id, moves focus along fixed
' chains: state, supplier, conservation, installation date; and project, office, account, fund
' account, quota account, currency. On load every lookup list is filled and Id_Cespite is set to
' 0. Entering a combo selects its text so typing replaces it, and the account, fund, quota and
' project combos first rebuild that text from the stored id. F8 in the project and supplier combos
' reloads their lists filtered by the typed text, while the three option buttons and leaving the
' project combo reload the account list.
Partial Friend Class CespitiInserimento
	Inherits System.Windows.Forms.Form
	Private Sub CespitiInserimento_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Back_Form runs on every close of the form, whatever caused it.
		Back_Form()
	End Sub
	Private Sub Option10_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option10.CheckedChanged
		' eventSender is late-bound, so Checked is read at run time. Only the button that became
		' checked acts. Clearing the other two raises their CheckedChanged with Checked False,
		' which does nothing, so the three behave as one group and the account list is reloaded
		' once per switch.
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
			CaricaDcBitem()
		End If
	End Sub
	Private Sub Option11_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
			CaricaDcBitem()
		End If
	End Sub
	Private Sub Option12_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
			CaricaDcBitem()
		End If
	End Sub
	Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBItem.SelectionChangeCommitted
		' A committed pick with no value leaves C_Conto as it was.
		If DCBItem.SelectedValue Is Nothing Then Exit Sub
		C_Conto = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
		If Not IsNt(C_Conto) Then
			' The list item text is replaced by the name joined to contoreport, as returned by
			' CaricaValore for C_Conto from the conti table.
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
			If Not IsNt(C_Progetto) Then
				' Example: with C_Progetto = 10000001 the fund account comes from
				' Id_ContoRecupero, the quota account copies the chosen account, and both combos
				' show their names. With C_Progetto = 500 both are left untouched.
				If C_Progetto > 10000000 Then
					C_ContoFondo = Id_ContoRecupero()
					C_ContoQuota = C_Conto
					DcBItemFondo.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
					DcBItemQuota.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
				End If
			End If
			' Focus moves to the fund combo whether or not the fund and quota accounts were filled
			' above.
			DcBItemFondo.Focus()
		End If
	End Sub
	Private Sub DCBitem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
		' A null id becomes 0 so the lookup gets a number. The list is reloaded on each entry so
		' it follows the current option button.
		If IsNt(C_Conto) Then C_Conto = 0
		CaricaDcBitem()
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		With DCBItem
			' Selecting the whole text lets the next keystroke replace it.
			.Select(0, Len(DCBItem.Text))
		End With
	End Sub
	Private Sub DCBitem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		' Enter repeats the selection path's account logic using C_Conto as it stands, since
		' typing in the combo does not change C_Conto here.
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_Conto) Then
				If Not IsNt(C_Progetto) Then
					If C_Progetto > 10000000 Then
						C_ContoFondo = Id_ContoRecupero()
						C_ContoQuota = C_Conto
						DcBItemFondo.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
						DcBItemQuota.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
					End If
				End If
				DcBItemFondo.Focus()
			End If
		End If
	End Sub
	Private Sub DcBItemQuota_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBItemQuota.SelectionChangeCommitted
		' A committed quota account stores its id and passes focus to the currency combo, the last
		' step of the account chain.
		If DcBItemQuota.SelectedValue Is Nothing Then Exit Sub
		C_ContoQuota = DcBItemQuota.SelectedValue
		DcBItemQuota.Text = DcBItemQuota.GetItemText(DcBItemQuota.SelectedItem)
		If Not IsNt(C_ContoQuota) Then
			DCValute.Focus()
		End If
	End Sub
	Private Sub DcBItemQuota_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcBItemQuota.Enter
		' Same entry pattern as the account combo, without reloading the list.
		If IsNt(C_ContoQuota) Then C_ContoQuota = 0
		DcBItemQuota.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
		With DcBItemQuota
			.Select(0, Len(DcBItemQuota.Text))
		End With
	End Sub
	Private Sub DcBItemQuota_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItemQuota.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_ContoQuota) Then
				DCValute.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' The fund account follows the main account; a valid pick passes focus on to the quota combo.
	''' </summary>
	Private Sub DcBItemFondo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBItemFondo.SelectionChangeCommitted
		If DcBItemFondo.SelectedValue Is Nothing Then Exit Sub
		C_ContoFondo = DcBItemFondo.SelectedValue
		DcBItemFondo.Text = DcBItemFondo.GetItemText(DcBItemFondo.SelectedItem)
		If Not IsNt(C_ContoFondo) Then
			DcBItemQuota.Focus()
		End If
	End Sub
	Private Sub DcBItemFondo_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcBItemFondo.Enter
		If IsNt(C_ContoFondo) Then C_ContoFondo = 0
		DcBItemFondo.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
		With DcBItemFondo
			.Select(0, Len(DcBItemFondo.Text))
		End With
	End Sub
	Private Sub DcBItemFondo_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItemFondo.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_ContoFondo) Then
				DcBItemQuota.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' A chosen conservation state stores its id and moves on to the installation date.
	''' </summary>
	Private Sub DcConservazione_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCConservazione.SelectionChangeCommitted
		If DCConservazione.SelectedValue Is Nothing Then Exit Sub
		C_Conservazione = DCConservazione.SelectedValue
		DCConservazione.Text = DCConservazione.GetItemText(DCConservazione.SelectedItem)
		If Not IsNt(C_Conservazione) Then
			DataInstallazione.Focus()
		End If
	End Sub
	Private Sub DcConservazione_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCConservazione.Enter
		' No lookup is done on entry here; the current text is only selected.
		With DCConservazione
			 DCConservazione.Select(0, Len(DCConservazione.Text))
		End With
	End Sub
	Private Sub DcConservazione_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCConservazione.KeyPress
		' On Enter the text is rebuilt from the Descrizione of CespitiConservazione for the stored
		' id before focus moves on.
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_Conservazione) Then
				DCConservazione.Text = CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)
				DataInstallazione.Focus()
			End If
		End If
	End Sub
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
		C_Progetto = DcProgettoL.SelectedValue
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		If Not IsNt(C_Progetto) Then
			DCSede.Focus()
		End If
	End Sub
	''' <summary>
	''' Fills the project combo with projects whose chiuso is 0 or null, sorted by short title, then
	''' shows the stored project's title. A null C_Progetto becomes 0 first.
	''' </summary>
	Private Sub CaricaDcProgettiL()
		If IsNt(C_Progetto) Then C_Progetto = 0
		sql = "Select id,titolobreve from progetti  where chiuso=0 or chiuso is null  order by titolobreve"
        CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
        ' From here on errors are skipped, so a failed title lookup leaves the combo text
        ' unchanged.
        On Error Resume Next
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
    End Sub
	Private Sub DcProgettoL_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgettoL.Enter
		If IsNt(C_Progetto) Then C_Progetto = 0
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		With DcProgettoL
			.Select(0, Len(DcProgettoL.Text))
		End With
	End Sub
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_Progetto) Then
				DCSede.Focus()
			End If
		End If
	End Sub
	Private Sub DcProgettoL_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DcProgettoL.KeyUp
		' Shift is a Boolean compared with 0, so F8 acts only without Shift. The base query has no
		' where, so " where " is appended and GoTo l0 skips " and ". The result is a filter
		' titolobreve like '%text%' and (chiuso=0 or chiuso is null), with the typed text first
		' passed through Controlla_Likestringa.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo l0
			End If
			sql = sql & vbCrLf & " and "
l0:
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgettoL.Text) & "%' "
			sql = sql & vbCrLf & "  and (chiuso=0 or chiuso is null )  order by titolobreve"
            CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After the reload the stored project's title is shown and selected again. C_Progetto
            ' is not changed by the filter.
            DcProgettoL.Text = (CaricaValore("progetti", "titolobreve", "id", C_Progetto))
            With DcProgettoL
                .Select(0, Len(.Text))
            End With
        End If
		' F9 drops every condition, including chiuso, and lists all projects by short title.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgettoL.Text = (CaricaValore("progetti", "titolobreve", "id", C_Progetto))
            With DcProgettoL
                .Select(0, Len(.Text))
            End With
        End If
	End Sub
	''' <summary>
	''' Loads all offices ordered by città, with idsede as the value, then shows the stored office's
	''' city. A null C_SedeAmm becomes 0 first.
	''' </summary>
	Private Sub CaricaDcSedi()
		If IsNt(C_SedeAmm) Then C_SedeAmm = 0
		sql = "SELECT  "
		sql = sql & vbCrLf & " Idsede, "
		sql = sql & vbCrLf & " città "
		sql = sql & vbCrLf & " From elencosedi "
		sql = sql & vbCrLf & " ORDER BY città"
		CaricaCB(DCSede, sql, "Città", "idsede")
		On Error Resume Next
		DCSede.Text = (CaricaValore("elencosedi", "città", "idsede", C_SedeAmm))
	End Sub
	Private Sub DcProgettoL_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgettoL.Leave
		' Leaving the project combo with a stored id reloads the account list through
		' CaricaDcBitem.
		If Not IsNt(C_Progetto) Then
			CaricaDcBitem()
			On Error Resume Next
		End If
	End Sub
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted
		If DCSede.SelectedValue Is Nothing Then Exit Sub
		' An office pick stores idsede and moves on to the account combo.
		C_SedeAmm = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		If Not IsNt(C_SedeAmm) Then
			DCBItem.Focus()
		End If
	End Sub
	Private Sub DCSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCSede.Enter
		With DCSede
			DCSede.Select(0, Len(DCSede.Text))
		End With
	End Sub
	Private Sub DCSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_SedeAmm) Then
				' On Enter the city text is re-read for the stored id before focus moves on.
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				DCBItem.Focus()
			End If
		End If
	End Sub
	Private Sub CespitiInserimento_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		' Errors in any loader are skipped, so the remaining loaders still run and the form still
		' opens.
		On Error Resume Next
		On Error Resume Next
		ComboLingua.Visible = False
		' The hidden combo receives the client language id before TraduciFormCespitiInserimento
		' runs.
		ComboLingua.Text = Id_LinguaClient
		TraduciFormCespitiInserimento()
		CaricaDcStati()
		CaricaDcFornitori()
		CaricaDcProgettiL()
		CaricaDcSedi()
		CaricaDcConservazione()
		CaricaDcValute()
		CaricaDcProcAcq()
		' Id_Cespite is reset to 0 on each load, after all lists are filled.
		Id_Cespite = 0
	End Sub
	Private Sub DataAcquisto_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataAcquisto.Enter
		With DataAcquisto
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DataAcquisto_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataAcquisto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Errore_Data As Boolean
		' Enter (13) or Tab (9) sends a copy of the text to Formatta_data, which can rewrite xText
		' and sets Errore_Data.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim xText As String = DataAcquisto.Text
			Formatta_data(xText, Errore_Data)
			' With no error and non-empty text the field keeps focus with its text selected. When
			' Errore_Data is set, the returned text is written back and focus jumps to
			' DataTransazione. No error with empty text does nothing.
			If Errore_Data = False And Not IsNt(xText) Then
				With DataAcquisto
					.Select(0, Len(.Text))
				End With
				DataAcquisto.Focus()
			Else
				If Errore_Data Then
					DataAcquisto.Text = xText
					DataTransazione.Focus()
				End If
			End If
		End If
		' The keystroke is passed on unchanged; only a zero character is marked handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataInProcedura_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataInProcedura.Enter
		With DataInProcedura
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DataInProcedura_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInProcedura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Errore_Data As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim xText As String = DataInProcedura.Text
			' Same pattern as the purchase date; on the error branch focus goes to DataAcquisto.
			Formatta_data(xText, Errore_Data)
			If Errore_Data = False And Not IsNt(xText) Then
				With DataInProcedura
					.Select(0, Len(.Text))
				End With
				DataInProcedura.Focus()
			Else
				If Errore_Data Then
					DataInProcedura.Text = xText
					DataAcquisto.Focus()
				End If
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataInstallazione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInstallazione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Errore_Data As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim xText As String = DataInstallazione.Text
			' Same pattern again; on the error branch focus goes to NumeroFattura.
			Formatta_data(xText, Errore_Data)
			If Errore_Data = False And Not IsNt(xText) Then
				With DataInstallazione
					.Select(0, Len(.Text))
				End With
				DataInstallazione.Focus()
			Else
				If Errore_Data Then
					DataInstallazione.Text = xText
					NumeroFattura.Focus()
				End If
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataInstallazione_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataInstallazione.Enter
		With DataInstallazione
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Descrizione_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Descrizione.Enter
		With Descrizione
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Descrizione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Tab is examined. IsNt receives the Descrizione control itself, and when it returns
		' false focus moves to Titolo.
		If KeyAscii = System.Windows.Forms.Keys.Tab Then
			If Not IsNt(Descrizione) Then
				Titolo.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCContatti.SelectionChangeCommitted
		If DCContatti.SelectedValue Is Nothing Then Exit Sub
		C_Contatto = DCContatti.SelectedValue
		DCContatti.Text = DCContatti.GetItemText(DCContatti.SelectedItem)
		If Not IsNt(C_Contatto) Then
			DCConservazione.Focus()
		End If
	End Sub
	''' <summary>
	''' Lists contacts with idtipoanagrafica 2 or 10, showing company name and badge joined by a
	''' space under the alias nomesocietà. The final lookup reads the nomesocietà column alone, so
	''' the shown text can lack the badge.
	''' </summary>
	Private Sub CaricaDcFornitori()
		sql = "SELECT  "
		sql = sql & vbCrLf & " IdContatto, "
		sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
		sql = sql & vbCrLf & " From contatti C "
		sql = sql & vbCrLf & " where c.idtipoanagrafica = 2 or  c.idtipoanagrafica = 10"
		sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
		CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")
		On Error Resume Next
		DCContatti.Text = (CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto))
	End Sub
	Private Sub DcContatti_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCContatti.Enter
		With DCContatti
			DCContatti.Select(0, Len(DCContatti.Text))
		End With
	End Sub
	Private Sub DcContatti_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCContatti.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If Not IsNt(C_Contatto) Then
				' On Enter the text includes the badge, and the contact's account id is re-read
				' into C_ContoContatto. The committed-selection handler does not set
				' C_ContoContatto.
				DCContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
				C_ContoContatto = IdContoRiLeggi(C_Contatto)
				DCConservazione.Focus()
			End If
		End If
	End Sub
	Private Sub DCContatti_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DCContatti.KeyUp

		' The base query already holds a where, so InStr returns non-zero and " and " is appended.
		' The typed text is matched against the company name, the badge, or both joined. The
		' parentheses keep the OR terms inside the type filter.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " From contatti C "
			sql = sql & vbCrLf & " where (c.idtipoanagrafica = 2 or  c.idtipoanagrafica = 10)"
			If InStr(1, sql, "where") Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo l0
			End If
			sql = sql & vbCrLf & " and "
l0:
			sql = sql & vbCrLf & " (nomesocietà like '%" & Controlla_Likestringa(DCContatti.Text) & "%' "
			sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DCContatti.Text) & "%' "
			sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DCContatti.Text) & "%') "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DCContatti.Text = (CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto))
            With DCContatti
                .Select(0, Len(.Text))
            End With
        End If
	End Sub
	Private Sub DCStato_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCStato.SelectionChangeCommitted
		If DCStato.SelectedValue Is Nothing Then Exit Sub
		' A state pick stores its id and moves to the supplier combo, which starts the supplier,
		' conservation and installation chain.
		C_Stato = DCStato.SelectedValue
		DCStato.Text = DCStato.GetItemText(DCStato.SelectedItem)
		If Not IsNt(C_Stato) Then
			DCContatti.Focus()
		End If
	End Sub

End Class
