' Handles the project, site and administrative-site combos and the amount field on a
' purchase-entry form, along with the form's load and close events. On load it prepares a work
' table named after the machine: it creates the table if absent, then tries to add the later
' columns. It then fills the contact, currency, site, project and account lists and resets the
' form through Azzera. Choices flow through shared form-level ids. A committed project sets
' Cd_Progetto and opens the site combo, and the site sets C_SedeCompetenza. Unless UsaSedeAmm is
' true, C_SedeAmm is then copied from it and focus moves to DataAcquisti. Each Enter handler
' rebuilds the combo text from the stored id, so the stored id, not typed text, is what the form
' uses.
Partial Class GestioneAcquisti_14
	Inherits System.Windows.Forms.Form
	Public WithEvents DCSedeAmm As System.Windows.Forms.ComboBox
	''' <summary>
	''' SelectionChangeCommitted fires on a user pick, not when the code sets Text, so Cd_Progetto
	''' changes only through a real choice; a Nothing value leaves the state as it was.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCProgetto.SelectionChangeCommitted
		If Information.IsNothing(DCProgetto.SelectedValue) Then
			Exit Sub
		End If
		Cd_Progetto = DCProgetto.SelectedValue
		DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)
		If Not IsNt(Cd_Progetto) Then
			' CaricaDCBItemBLine is reloaded for the new project before the site combo is unlocked
			' and focused.
			CaricaDCBItemBLine()
			DCSede.Enabled = True
			DCSede.Focus()
		End If
	End Sub
	Private Sub CaricaDcProgetti()

		' Errors are ignored here, so a failed list load or lookup still lets each later line run
		' and show the current ids.
		On Error Resume Next
		sql = "Select id,titolobreve from progetti order by titolobreve"

		CaricaCB(DCProgetto, sql, "TitoloBreve", "id")
		On Error Resume Next
		' After the list reload, the three combos show the titles of the ids already held in the
		' shared fields.
		DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)

		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

	End Sub
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetto.Enter
		' An unset project id becomes 0 before the lookup, so CaricaValore always receives a
		' number.
		If IsNt(Cd_Progetto) Then
			Cd_Progetto = 0
		End If
		DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)

		With DCProgetto
			' Selecting all the text lets new typing replace it, which is what the F8 filter then
			' reads.
			.Select(0, Len(DCProgetto.Text))
		End With
	End Sub
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter (13) acts like a committed choice, but it uses the Cd_Progetto already stored;
		' text that was typed and never picked does not change it.
		If KeyAscii = 13 Then
			If Not IsNt(Cd_Progetto) Then
				CaricaDCBItemBLine()
				DCSede.Enabled = True
				DCSede.Focus()
			End If
		End If
	End Sub
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetto.KeyUp
		' F8 without Shift narrows the project list to the titles that contain the typed text.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

			sql = "Select id,titolobreve from progetti"

			' The connector is chosen so the filter can be added to the base query whether or not
			' it already has a where clause.
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			' With a % on each side, a title matches when it holds the text anywhere; typing "acq"
			' matches "Nuovo acquisto".
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DCProgetto.Text) & "%' "
			sql = sql & vbCrLf & "  order by titolobreve"

			CaricaCB(DCProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			' After the reload, the text is reset from Cd_Progetto, so the filter text gives way
			' to the stored project's title.
			DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
			With DCProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
		If Information.IsNothing(DCSede.SelectedValue) Then
			Exit Sub
		End If
		C_SedeCompetenza = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		If Not IsNt(C_SedeCompetenza) Then
			' When UsaSedeAmm is false, the administrative site is not asked for and follows the
			' competence site.
			If UsaSedeAmm() = True Then
				DCSedeAmm.Enabled = True
				DCSedeAmm.Focus()
			Else
				'se devo cambiare anche sede_amm in dipendenza della sede primaria
				C_SedeAmm = C_SedeCompetenza
				DataAcquisti.Focus()
			End If
		End If
	End Sub
	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
		If IsNt(C_SedeCompetenza) Then
			C_SedeCompetenza = 0
		End If
		If Not IsNt(Cd_Progetto) Then
			' A project id above 10000001 gets its site from Sede_progetto, and the combo is
			' locked and skipped. For example, 10000002 locks the combo, while 10000001 leaves it
			' editable.
			If Cd_Progetto > 10000001 Then
				C_SedeCompetenza = Sede_progetto(Cd_Progetto)

				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
				DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				DCSede.Enabled = False
				If UsaSedeAmm() = True Then
					DCSedeAmm.Focus()
				Else
					'se devo cambiare anche sede_amm in dipendenza della sede primaria
					C_SedeAmm = C_SedeCompetenza
					DataAcquisti.Focus()
				End If
				' The exit skips the final reload and selection, since the combo is now disabled
				' and focus has moved on.
				Exit Sub

			Else
				' Falls back to Id_SedeGlobale when IsNt still reports the site as unset.
				If IsNt(C_SedeCompetenza) Then
					C_SedeCompetenza = Id_SedeGlobale
				End If
				' Restores the colour and enabled state, undoing the lock left by an earlier
				' fixed-site project.
				DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
				DCSede.Enabled = True
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			End If
		End If
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

		With DCSede
			.Select(0, Len(DCSede.Text))
		End With
	End Sub
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNt(C_SedeCompetenza) Then

				' Enter resets the text from the stored id, dropping any typed text that was never
				' committed.
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

				If UsaSedeAmm() = True Then
					DCSedeAmm.Focus()
				Else
					'se devo cambiare anche sede_amm in dipendenza della sede primaria
					C_SedeAmm = C_SedeCompetenza
					DataAcquisti.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub DCSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSedeAmm.SelectionChangeCommitted
		If Information.IsNothing(DCSedeAmm.SelectedValue) Then
			Exit Sub
		End If
		C_SedeAmm = DCSedeAmm.SelectedValue
		DCSedeAmm.Text = DCSedeAmm.GetItemText(DCSedeAmm.SelectedItem)
		If Not IsNt(C_SedeAmm) Then
			DataAcquisti.Focus()
		End If
	End Sub
	Private Sub DCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeAmm.Enter
		' An unset administrative site defaults to Id_SedeGlobale, the same default Load gives the
		' competence site.
		If IsNt(C_SedeAmm) Then
			C_SedeAmm = Id_SedeGlobale
		End If
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
		With DCSedeAmm
			.Select(0, Len(DCSedeAmm.Text))
		End With
	End Sub
	Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then

			If Not IsNt(C_SedeAmm) Then
				DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
				DataAcquisti.Focus()
			End If
		End If
	End Sub
	Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
		With Eurodepositi
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) checks the amount; text that is not numeric, or is empty, keeps
		' focus with the whole text selected for retyping.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNumeric(Eurodepositi.Text) Or IsNt(Eurodepositi.Text) Then
				With Eurodepositi
					.Select(0, Len(.Text))
				End With
				Eurodepositi.Focus()
			Else
				' The amount passes through ControllaVirgola, then the field is shown with two
				' decimals, and EmolumentoNetto receives the same value; the "+ 0" makes VB
				' convert the text to a number.
				ImportoConVirgola = Eurodepositi.Text
				ControllaVirgola(ImportoConVirgola)
				Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
				EmolumentoNetto.Text = FormatNumber(Eurodepositi.Text + 0, 2)

				DCBItemTax.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub GestioneAcquisti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' Errore_Dati is cleared both at the start and at the end of loading.
		Errore_Dati = False

		Me.Text = F_Versione()
		percentualeprogetto = 100

		' From here on, a failed translation, table creation or column addition does not stop the
		' load.
		On Error Resume Next
		ComboLingua.Visible = False
		ComboLingua.Text = Id_LinguaClient
		Call TraduciFormGestioneAcquisti()

		' Each computer gets its own work table, with Controlla_stringa applied to NomePc before
		' it is used in the name.
		NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
		If VerificaEsisteTabella(NomeTabella) = False Then
			sql = "CREATE TABLE [" & NomeTabella & "] ("
			sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
			sql = sql & vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
			sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
			sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
			sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
			sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
			sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
			sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
			sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
			sql = sql & vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
			sql = sql & vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
			sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
			sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
			sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
			sql = sql & vbCrLf & "  [DataReport] [datetime] NULL ,"
			sql = sql & vbCrLf & "  [Spunta] [smallint] NULL ,"
			sql = sql & vbCrLf & "  [Correzione] [smallint] NULL ,"
			sql = sql & vbCrLf & "  [Definito] [smallint] NULL ,"
			sql = sql & vbCrLf & "  [IdSede] [int] NULL ,"
			sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
			sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
			sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
			sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
			sql = sql & vbCrLf & "  [IDContattoCp] [int] NULL ,"
			sql = sql & vbCrLf & "  [NumeroFattura] [int] NULL ,"
			sql = sql & vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
			sql = sql & vbCrLf & "  [DataFattura] [datetime] NULL ,"
			sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
			sql = sql & vbCrLf & "  [idsedelocale] [int] NULL"
			' The default is the Id_SedeGlobale value that holds when the table is created,
			' written as a literal into the SQL.
			sql = sql & vbCrLf & ",  [IdSedeAmm] [int] not NULL default " & Id_SedeGlobale
			sql = sql & vbCrLf & ", [Badge] nvarchar(20) NULL"
			sql = sql & vbCrLf & ") "
			EseguiSqlComm(sql)
			Me.Cursor = System.Windows.Forms.Cursors.Default

		End If

		' Each ALTER adds a column that older tables may lack; when the column already exists, any
		' error raised is skipped and the next statement runs.
		On Error Resume Next
		sql = "alter TABLE [" & NomeTabella & "] add "
		sql = sql & vbCrLf & "   [idsedelocale] [int] NULL"
		EseguiSqlComm(sql)

		sql = "alter TABLE [" & NomeTabella & "] add "
		sql = sql & vbCrLf & "   [IdSedeAmm] [int] NULL"
		EseguiSqlComm(sql)

		sql = "alter TABLE [" & NomeTabella & "] add "
		sql = sql & vbCrLf & "   [Badge] nvarchar(20) NULL"
		EseguiSqlComm(sql)

		' Azzera runs once here before the lists are filled and again at the end, so the form
		' starts cleared after all loads.
		Call Azzera()

		sql = "SELECT  IdContatto, NomeSocietà, IdTipoAnagrafica From contatti "
		sql = sql & vbCrLf & " Where IdTipoAnagrafica= 2 "
		sql = sql & vbCrLf & " or IdTipoAnagrafica= 3 "
		sql = sql & vbCrLf & " or IdTipoAnagrafica= 4 "
		sql = sql & vbCrLf & " or IdTipoAnagrafica= 5 "
		sql = sql & vbCrLf & " or IdTipoAnagrafica= 19 "
		sql = sql & vbCrLf & " ORDER BY NomeSocietà"
		' The contact list keeps only the five IdTipoAnagrafica values in the where clause, sorted
		' by name.
		CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")

		On Error Resume Next
		On Error Resume Next
		C_SedeCompetenza = Id_SedeGlobale
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

		' The currency list is loaded for the starting site, Id_SedeGlobale, set just above.
		CaricaCB(DataCombo4, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
		On Error Resume Next
		Call CaricaDcSedi()
		Call CaricaDcProgetti()
		Call CaricaConti()

		Frame1.Visible = True
		Frame3.Visible = True
		Frame1.Enabled = True
		Frame3.Enabled = True

		Call Azzera()
		Errore_Dati = False

	End Sub
	Private Sub GestioneAcquisti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' The transaction counter is reset before Back_Form runs on close.
		N_transizione = 0
		Back_Form()
	End Sub
	''' <summary>
	''' Recomputes the net amount as Eurodepositi − Acconti1 + Acconti2. Acconti is formatted but
	''' not added. For example, 100 − 20 + 5 gives 85.
	''' </summary>
	Private Sub Totale_Acquisti()
		If IsNumeric(EmolumentoNetto.Text) = False Then
			' Non-numeric net text is replaced with "0,00", written with a comma decimal.
			EmolumentoNetto.Text = "0,00"
		End If
		If IsNumeric(EmolumentoNetto.Text) Then
			EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
		End If
		If IsNumeric(Acconti.Text) Then
			Acconti.Text = FormatNumber(Acconti.Text, 2)
		End If
		If IsNumeric(Acconti1.Text) Then
			Acconti1.Text = FormatNumber(Acconti1.Text, 2)
		End If
		If IsNt(EmolumentoNetto.Text) Then
			EmolumentoNetto.Text = 0
		End If
		If IsNt(Acconti.Text) Then
			Acconti.Text = 0
		End If
		If IsNt(Acconti1.Text) Then
			Acconti1.Text = 0
		End If
		If IsNumeric(Acconti2.Text) Then
			Acconti2.Text = FormatNumber(Acconti2.Text, 2)
		Else
			Acconti2.Text = 0
		End If
		' The "+ 0" converts each text to a number, and the -1 digit count makes FormatNumber use
		' the regional default number of decimals.
		EmolumentoNetto.Text = FormatNumber((Eurodepositi.Text + 0) - (Acconti1.Text + 0) + (Acconti2.Text + 0), -1)
	End Sub
End Class
