' Merges several selected contact rows of `contatti` into one target contact and keeps the mapping
' tables `ContattiRaggruppa` (by id) and `ContattiRaggruppaBadge` (by badge) up to date. The grid
' shows contacts filtered by type, text, VAT/tax code, state and an optional duplicate-name check.
' Ticking a Sel cell or using the Ctrl shortcuts writes `Sel` straight to the database, so the
' database, not the grid, holds the selection. Command1 reads every `Sel = 1` id into `ArrC`,
' records each mapping to the target `C_fornitore` chosen in `DCContatti`, deletes merged rows
' that `Partitadoppia` does not reference, and marks mapped rows as closed. Load cleans and
' deduplicates `ContattiRaggruppa` before any merge. `Ridimensiona` rebuilds the grid after every
' change and restores the scroll position saved in `PosStart1` and `PosDgv1`.
Imports ADODB
Imports System.Math

Friend Class Anagrafica_unisci_14
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Table last loaded by `Ridimensiona` and bound to the grid through a `BindingSource`.
	''' </summary>
	Public WithEvents Elenco As New DataTable
	Public WithEvents DataGridViewCellStyle1 As New System.Windows.Forms.DataGridViewCellStyle
	Public WithEvents DataGridViewCellStyle2 As New System.Windows.Forms.DataGridViewCellStyle
	''' <summary>
	''' Row index that Load scrolls to and selects, when `IsNt` does not flag it.
	''' </summary>
	Private Posizione As Double
	''' <summary>
	''' Replaced by `cs.CreateCommand` on each grid reload and disposed right after the reader is
	''' loaded.
	''' </summary>
	Private Command As New SqlClient.SqlCommand
	''' <summary>
	''' Keeps the text of the last grid query.
	''' </summary>
	Private StringaExportDataGrid1 As String
	''' <summary>
	''' Account of the target contact, looked up once per merge run and passed unchanged for every
	''' merged contact.
	''' </summary>
	Private C_Conto As Double
	''' <summary>
	''' Id of the target contact picked in `DCContatti`; every selected contact is merged into this
	''' one.
	''' </summary>
	Private C_fornitore As Double
	''' <summary>
	''' State filter for the grid and for the Ctrl+Z bulk selection.
	''' </summary>
	Private C_Stato As Double
	''' <summary>
	''' Group linked to `C_Conto`, read together with it at the start of a merge.
	''' </summary>
	Private C_Gruppo As Double
	''' <summary>
	''' Contact-type filter for the grid and for the Ctrl+Z bulk selection.
	''' </summary>
	Private C_Tipoanagrafica As Double
	''' <summary>
	''' 1-based list of selected contact ids; element 0 stays unused, so 3 selected rows give `F =
	''' 3` and `ArrC(1..3)`.
	''' </summary>
	Private ArrC() As Double
	''' <summary>
	''' Count of ids held in `ArrC`; also the divisor for the progress step.
	''' </summary>
	Private F As Double
	''' <summary>
	''' First displayed row and current row, saved before a reload so `Ridimensiona` can scroll back
	''' and reselect.
	''' </summary>
	Private PosStart1 As Double
	Private PosDgv1 As Double
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Runs the merge in two passes over the same id list: first it records the mappings and
	''' repoints chains, then it deletes the merged rows that nothing else references.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click


		If IsNt(C_fornitore) = True Then Exit Sub
		' `DefaultButton2` makes No the default answer, so pressing Enter cancels the merge.
		If MsgBox(S_Sicuro, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, MsgBoxStyle)) = MsgBoxResult.No Then Exit Sub 'se si pulisce acol.
		' On any failing statement the handler at `Errori` shows the message, saves the SQL text
		' and resumes at the next statement, so one failing merge does not stop the rest.
		On Error GoTo Errori
		F = 0
		ReDim ArrC(0)

		With rrcd1
			' The selection is read from the database, not from the grid, so rows ticked but
			' filtered out of view are merged too.
			.Open("select idcontatto from contatti where sel = 1", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			While .EOF = False
				F = F + 1
				ReDim Preserve ArrC(F)
				ArrC(F) = .Fields("idContatto").Value
				.MoveNext()
			End While
			.Close()
		End With

		Cursor = System.Windows.Forms.Cursors.AppStarting


		' Account and group are read for the target only; `RaggruppaNomiContatti` below receives
		' the same pair for every merged contact.
		C_Conto = IdContoRiLeggi(C_fornitore)
		C_Gruppo = Conto_Collegato(C_Conto)

		Cursor = System.Windows.Forms.Cursors.Default
		Dim PBarra As Double
		Dim avanzamento As Double

		PBarra = 0
		avanzamento = 0

		' Progress step per contact: with `Maximum` 100 and `F` 4, the bar advances by 25 for each
		' contact.
		avanzamento = ProgressBar1.Maximum / F
		ProgressBar1.Visible = True

		On Error GoTo Errori


        Dim Dt As String = ""
        Dim Dt1 As String = ""

		Dim I As Integer
		Dim PartitaDldCbval As Double

		For I = 1 To CInt(F)
			PBarra = PBarra + avanzamento
			' Clamped because repeated floating-point additions can sum slightly above `Maximum`.
			If PBarra > ProgressBar1.Maximum Then PBarra = ProgressBar1.Maximum
			ProgressBar1.Value = CInt(PBarra)
			If IsNt(C_fornitore) = True Then GoTo NEXTI
			' The target may itself be ticked; merging it into itself is skipped here and again in
			' the deletion pass.
			If ArrC(i) = C_fornitore Then GoTo NEXTI
			'****************************************************
			PartitaDldCbval = ArrC(i)
			If IsNt(PartitaDldCbval) = True Then GoTo NEXTI
			If IsNt(C_Conto) = True Then GoTo NEXTI
			If IsNt(C_Gruppo) = True Then GoTo NEXTI
			Dt = F_Badge(C_fornitore)
			Dt1 = F_Badge(ArrC(i))

			' Called with the merged id, the target id, both badges, and the target's account and
			' group, before the mapping rows are written.
			RaggruppaNomiContatti(C_fornitore, ArrC(i), Dt, Dt1, C_Conto, C_Gruppo)
			' Records that contact `ArrC(i)` now maps to the target.
			sql = "INSERT INTO ContattiRaggruppa ("
			sql = sql & vbCrLf & " idCancella,"
			sql = sql & vbCrLf & " IdNuovo "
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & "VALUES("
			sql = sql & vbCrLf & ArrC(i) & ","
			sql = sql & vbCrLf & C_fornitore
			sql = sql & vbCrLf & ")"
			cn.Execute(sql)
			' Repoints earlier mappings that pointed at the contact just merged: if 3→5 exists and
			' 5 is merged into 9, the row becomes 3→9, so chains never end at a closed contact.
			sql = "UPDATE ContattiRaggruppa SET IdNuovo = " & C_fornitore
			sql = sql & vbCrLf & "WHERE IdNuovo =" & ArrC(i)
			cn.Execute(sql)

			' The badge mapping is inserted only when no row exists yet for this badge;
			' apostrophes are doubled to keep the SQL literal intact.
			sql = "IF NOT EXISTS (SELECT BadgeCancella FROM ContattiRaggruppaBadge WHERE BadgeCancella ='" & Replace(Dt1, "'", "''") & "')"
			sql = sql & vbCrLf & "INSERT INTO ContattiRaggruppaBadge ("
			sql = sql & vbCrLf & " BadgeCancella,"
			sql = sql & vbCrLf & " BadgeNuovo "
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & "VALUES("
			sql = sql & vbCrLf & "'" & Replace(Dt1, "'", "''") & "',"
			sql = sql & vbCrLf & "'" & Replace(Dt, "'", "''") & "'"
			sql = sql & vbCrLf & ")"
			cn.Execute(sql)
			' Same chain repointing as for ids, applied to badges.
			sql = "UPDATE ContattiRaggruppaBadge SET BadgeNuovo = '" & Replace(Dt, "'", "''") & "'"
			sql = sql & vbCrLf & "WHERE BadgeNuovo ='" & Replace(Dt1, "'", "''") & "'"
			cn.Execute(sql)
			' Covers the case where the insert was skipped: an existing row for this badge is
			' repointed to the target badge.
			sql = "UPDATE ContattiRaggruppaBadge SET BadgeNuovo = '" & Replace(Dt, "'", "''") & "'"
			sql = sql & vbCrLf & "WHERE BadgeCancella ='" & Replace(Dt1, "'", "''") & "'"
			cn.Execute(sql)
NEXTI:
		Next

		Cursor = System.Windows.Forms.Cursors.Default
		' Removes interest rows left with `idDonatore = 0`.
		sql = "delete from DonatoriDettagliInteresse where idDonatore=0"
		EseguiSqlComm(sql)

		PBarra = 0
		avanzamento = 0
		ProgressBar1.Visible = False


		'*************
		'18.0.0.48
		On Error GoTo errori
		PBarra = 0
		avanzamento = 0

		' Progress values are reset and the step recomputed before the deletion pass.
		If IsNt(F) = False Then avanzamento = ProgressBar1.Maximum / F

		ProgressBar1.Visible = True

		PBarra = 0
		avanzamento = 0
		ProgressBar1.Visible = False

		PBarra = 0
		avanzamento = 0

		If IsNt(F) = False Then avanzamento = ProgressBar1.Maximum / F

		ProgressBar1.Visible = True

		If IsNt(F) = False Then
			Cursor = System.Windows.Forms.Cursors.AppStarting

			' Second pass over the same ids.
			For I = 1 To CInt(F)
				PBarra = PBarra + avanzamento
				If PBarra > ProgressBar1.Maximum Then PBarra = ProgressBar1.Maximum
				ProgressBar1.Value = CInt(PBarra)
				' The target contact is never deleted.
				If ArrC(i) = C_fornitore Then GoTo NextCI


				'***
				'14.4.5.44 18/06/2022




				sql = "delete from contatti where idcontatto = " & ArrC(i)
				' An entry is deleted only if its mapping to the target was recorded and Partitadoppia
				' references it neither by badge nor by id. Referenced entries survive here and are
				' closed at the end instead.
				sql = sql & vbCrLf & "AND EXISTS (SELECT IdCancella " & " From ContattiRaggruppa Where IdCancella=Contatti.IdContatto AND IdNuovo=" & C_fornitore & ")"
				sql = sql & vbCrLf & "AND NOT EXISTS (SELECT Badge " & " From Partitadoppia Where Badge=Contatti.Badge)"
				sql = sql & vbCrLf & "AND NOT EXISTS (SELECT IdContatto " & " From Partitadoppia Where IdContatto=Contatti.IdContatto)"
				EseguiSqlComm(sql)
NextCI:
			Next
			Cursor = System.Windows.Forms.Cursors.Default
		End If
		'*************
		PBarra = 0
		avanzamento = 0
		ProgressBar1.Visible = False
		'*******

		PBarra = 0
		avanzamento = 0
		If IsNt(F) = False Then avanzamento = ProgressBar1.Maximum / F

		ProgressBar1.Visible = True


		ProgressBar1.Visible = False
		' Clears the in-memory list and the filter fields after the merge; `Sel` is reset for
		' every contact so no selection survives.
		F = 0
		ReDim ArrC(0)
		Cursor = System.Windows.Forms.Cursors.AppStarting
		DataCombo1.Text = ""
		DataCombo2.Text = ""
		PIva.Text = ""
		C_Stato = 0
		Nome.Text = ""
		sql = "UPDATE Contatti  SET Sel =0"
		cn.Execute(sql)

		' Closes every contact that appears as a source in either mapping table, which includes
		' contacts kept above because `Partitadoppia` references them, and any mapped by earlier
		' runs.
		sql = "UPDATE Contatti  SET CHIUSO = 1"
		sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdCancella " & " From ContattiRaggruppa Where IdCancella=Contatti.IdContatto)"
		cn.Execute(sql)
		sql = "UPDATE Contatti  SET CHIUSO = 1"
		sql = sql & vbCrLf & "WHERE EXISTS (SELECT BadgeCancella " & " From ContattiRaggruppaBadge Where BadgeCancella=Contatti.Badge)"
		cn.Execute(sql)

		' Reloads the grid so deleted and closed rows are reflected.
		Ridimensiona()

		Cursor = System.Windows.Forms.Cursors.Default
       Nome.Focus()

        Exit Sub

' Shows the error, saves the failing SQL through `SalvaInTxtComando`, then resumes after the
' failing statement.
Errori:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next

	End Sub
	''' <summary>
	''' Clears the current supplier and client ids, then opens the "anagrafica" form and hides this
	''' one.
	''' </summary>
	Private Sub Command2_Click()
		Id_Fornitore = 0
		Id_Cliente = 0
		LoadForm("anagrafica", True)
		Me.Hide()
	End Sub

	''' <summary>
	''' Resets every filter, including the contact type, then reloads the grid.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Cursor = System.Windows.Forms.Cursors.AppStarting
		DataCombo1.Text = ""
		DataCombo2.Text = ""
		PIva.Text = ""
		C_Stato = 0
		C_Tipoanagrafica = 0
		Nome.Text = ""
		Ridimensiona()
		Cursor = System.Windows.Forms.Cursors.Default
		Nome.Focus()

	End Sub
	''' <summary>
	''' Purges mappings with a zero id or mapped to themselves, runs `PuliziaContatti`, then closes;
	''' errors are ignored.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		On Error Resume Next
		cn.Execute("delete from ContattiRaggruppa where idcancella =0")
		cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
		cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")

		PuliziaContatti()
		Me.Close()
	End Sub
	''' <summary>
	''' Opens "Anagrafica_Nato" only when `IsNt` does not flag `Id_Fornitore`.
	''' </summary>
	Private Sub Command5_Click()
		If IsNt(Id_Fornitore) = True Then Exit Sub
		Cursor = System.Windows.Forms.Cursors.AppStarting
		LoadForm("Anagrafica_Nato", True)
		Me.Hide()
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Stores the chosen type as a filter and reloads the grid.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
		C_Tipoanagrafica = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		Cursor = System.Windows.Forms.Cursors.AppStarting
        Ridimensiona()
        Nome.Focus()
        Cursor = System.Windows.Forms.Cursors.Default

	End Sub
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		' Selects the whole text on entry so typing replaces it.
		DataCombo1.Select(0, CInt(Len(DataCombo1.Text)))

	End Sub
	''' <summary>
	''' Keyboard shortcuts on the grid: F12 (123) resets row heights, Ctrl+X clears all selections,
	''' Ctrl+Z selects every contact matching the current filters.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		Dim key As Short = eventArgs.KeyCode

		On Error Resume Next

		If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
		' Saves the scroll position and current row so the reload triggered by a shortcut can
		' restore them.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If key = 123 Then
			' The row template is made writable only while the heights are changed, then set
			' read-only again.
			DataGrid1.RowTemplate.ReadOnly = False
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			DataGrid1.RowTemplate.ReadOnly = True
			Exit Sub
		End If
		On Error Resume Next
		' `And` binds tighter than `Or`, so this reads as (Ctrl and key 219) or F3 (114), with or
		' without Ctrl.
		If eventArgs.Control And key = 219 Or eventArgs.KeyCode = 114 Then
			MsgBox(S_InfoCtrlD_Del)
		End If
		' A No answer exits the handler, so the Ctrl+X block below runs only after the user
		' confirms.
		If eventArgs.KeyCode = 88 And eventArgs.Control Then
			If MsgBox(S_Ask_UnFlagtAll, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle)) = MsgBoxResult.No Then Exit Sub 'si azzera tutto
			F = 0
			ReDim ArrC(0)
			sql = "Update contatti Set sel =0 "
			cn.Execute(sql)
			Ridimensiona()
		End If
		If eventArgs.Control And eventArgs.KeyCode = 88 Then 'Cancella tutte le selezionate
			sql = "UPDATE Contatti Set Sel = 0"
			EseguiSqlComm(sql)
			Ridimensiona()
		End If

		' Builds the same filter conditions as `Ridimensiona`, without the clause that keeps
		' selected rows, so it ticks exactly the contacts that match the filters.
		If eventArgs.Control And eventArgs.KeyCode = 90 Then 'Selezionto tutte le selezionate
			sql = "UPDATE Contatti Set Sel = 1"
			If IsNt(C_Tipoanagrafica) = False Then
				' `InStr` returns 0 (False) until a WHERE exists; the first condition opens WHERE
				' and later ones join with AND.
				If InStr(1, sql, "where") Then
					sql = sql & vbCrLf & " And "
				Else
					sql = sql & vbCrLf & " where "
				End If
				sql = sql & vbCrLf & "  contatti.IdTipoAnagrafica=" & C_Tipoanagrafica
			End If

			If IsNt(Nome.Text) = False Then
				If InStr(1, sql, "where") Then
					sql = sql & vbCrLf & " And ("
				Else
					sql = sql & vbCrLf & " where ("
				End If

				On Error Resume Next
				' The processed text is written back to the textbox before it is placed inside the
				' LIKE patterns.
				Nome.Text = Apostrofo(Nome.Text)
				sql = sql & vbCrLf & "  NomeSocietà Like '%" & Controlla_Likestringa(Nome.Text) & "%'"
				sql = sql & vbCrLf & "  or badge like '%" & Controlla_Likestringa(Nome.Text) & "%'"
				sql = sql & vbCrLf & "  or contatti.IndirizzoPostaElettronica like '%" & Controlla_Likestringa(Nome.Text) & "%'"
				sql = sql & vbCrLf & ")"
			End If
			If IsNt(PIva.Text) = False Then
				If InStr(1, sql, "where") Then
					sql = sql & vbCrLf & " and ("
				Else
					sql = sql & vbCrLf & " where ("
				End If

				sql = sql & vbCrLf & "  (PartitaIva like '%" & Replace(Controlla_Likestringa(PIva.Text), "'", "''") & "%' or Codicefiscale like '%" & Replace(Controlla_Likestringa(PIva.Text), "'", "''") & "%')"
			End If

			If IsNt(C_Stato) = False Then
				If InStr(1, sql, "where") Then
					sql = sql & vbCrLf & " and "
				Else
					sql = sql & vbCrLf & " where "
				End If

				sql = sql & vbCrLf & "  contatti.idstato =" & C_Stato
			End If

			If CheckDoubled.CheckState = 1 Then
				If InStr(1, sql, "where") Then
					sql = sql & vbCrLf & " and "
				Else
					sql = sql & vbCrLf & " where "
				End If
				' Keeps only contacts whose `NomeSocietà` occurs on more than one row.
				sql = sql & vbCrLf & " (SELECT Count(nomesocietà) from Contatti C where nomesocietà=Contatti.nomesocietà) > 1"
			End If
			cn.Execute(sql)

			Ridimensiona()
		End If

	End Sub
	''' <summary>
	''' Sets the merge target; focus moves to the merge button only when a nonzero id was chosen.
	''' </summary>
	Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCContatti.SelectionChangeCommitted
		If DCContatti.SelectedValue Is Nothing Then Exit Sub
		C_fornitore = DCContatti.SelectedValue
		DCContatti.Text = DCContatti.GetItemText(DCContatti.SelectedItem)
		If C_fornitore = 0 Then Exit Sub
		Command1.Focus()
	End Sub
	''' <summary>
	''' Reloads the target list on every entry, showing name plus badge for contacts not closed, so
	''' a contact closed by a previous merge cannot be chosen as target.
	''' </summary>
	Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatti.Enter
		On Error Resume Next

		sql = "Select "
		sql = sql & vbCrLf & " C.IdContatto, "
		sql = sql & vbCrLf & " NomeSocietà +' '+Badge as nomesocietà"
		sql = sql & vbCrLf & " From "
		sql = sql & vbCrLf & " contatti C"
		sql = sql & vbCrLf & " WHERE NOT Chiuso = 1"
		sql = sql & vbCrLf & " order by NomeSocietà +' '+Badge"
		CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")
		' Restores the displayed text for the current `C_fornitore` after the list was reloaded.
		DCContatti.Text = CaricaValore("Contatti", "NomeSocietà +' '+Badge", "IdContatto", C_fornitore)
		DCContatti.Select(0, CInt(Len(DCContatti.Text)))

	End Sub
	Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCContatti.KeyPress
		' Enter (13) jumps to the merge button once a target is set.
		If Asc(eventArgs.KeyChar) = 13 Then
			If IsNt(C_fornitore) = True Then Exit Sub
			Command1.Focus()
		End If
	End Sub
	''' <summary>
	''' Stores the chosen state as a filter and reloads the grid.
	''' </summary>
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		C_Stato = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		Ridimensiona()
	End Sub
	''' <summary>
	''' Translates the labels, loads the grid and combos, then normalizes `ContattiRaggruppa` so the
	''' merge and its chain repointing start from consistent mappings.
	''' </summary>
	Private Sub Anagrafica_unisci_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormAnagrafica_unisci()
        On Error Resume Next

		Close_rrcd()

		Ridimensiona()

		CaricaCB(DataCombo1, "Select TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe", "TipoAnagrafe", "idTipoAnagrafica")
		CaricaCB(DataCombo2, "Select * FROM stati order by descstato", "descstato", "idstato")
		On Error Resume Next

		' Removes mappings with a zero id or mapped to themselves.
		cn.Execute("delete from ContattiRaggruppa where idcancella =0")
		cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
		cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")
		'***
		sql = " DELETE "
		sql = sql & vbCrLf & " from contattiRaggruppa"
		sql = sql & vbCrLf & " where not IdNuovo> 0 OR IdNuovo is NULL"
		cn.Execute(sql)

		'***
		sql = " DELETE "
		sql = sql & vbCrLf & " from contattiRaggruppa"
		sql = sql & vbCrLf & " where not idCancella> 0 OR idCancella is NULL"
		cn.Execute(sql)


		'***
		sql = " DELETE "
		sql = sql & vbCrLf & " from contattiRaggruppa"
		sql = sql & vbCrLf & " where not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"
		cn.Execute(sql)

		'***
		sql = " DELETE "
		sql = sql & vbCrLf & " from contattiRaggruppa"
		sql = sql & vbCrLf & " where  EXISTS(Select IdNuovo from contattiRaggruppa V where IdNuovo = contattiRaggruppa.idCancella)"
		cn.Execute(sql)

		' The temp table is dropped and recreated on each load; if it is missing, the drop error
		' is ignored by `On Error Resume Next`.
		sql = "DROP TABLE  ContattiRaggruppaTMP "
		cn.Execute(sql)

		sql = "CREATE TABLE  ContattiRaggruppaTMP ("
		sql = sql & vbCrLf & " ID   int  IDENTITY(1,1) NOT NULL,"
		sql = sql & vbCrLf & " idCancella  Int Not Null,"
		sql = sql & vbCrLf & " IdNuovo  Int Not Null "
		sql = sql & vbCrLf & ")"
		cn.Execute(sql)


		' Copies one row per distinct pair for every `idCancella` that occurs more than once: rows
		' 4→9, 4→9, 4→12 give 4→9 and 4→12.
		sql = "INSERT INTO  ContattiRaggruppaTMP ("
		sql = sql & vbCrLf & " idCancella  "
		sql = sql & vbCrLf & " ,IdNuovo  "
		sql = sql & vbCrLf & ")"
		sql = sql & vbCrLf & " SELECT"
		sql = sql & vbCrLf & " idCancella  "
		sql = sql & vbCrLf & " ,IdNuovo  "
		sql = sql & vbCrLf & " FROM ContattiRaggruppa "
		sql = sql & vbCrLf & " WHERE (SELECT COUNT(idCancella) AS Expr1 FROM  ContattiRaggruppa AS C  WHERE (idCancella = ContattiRaggruppa.idCancella)) > 1 "
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " idCancella  "
		sql = sql & vbCrLf & " ,IdNuovo  "
		cn.Execute(sql)

		' Deletes all rows of those repeated ids; the reinsert below puts back one row per
		' distinct pair, so exact duplicates collapse while differing targets remain.
		sql = "DELETE FROM ContattiRaggruppa "
		sql = sql & vbCrLf & " WHERE (SELECT COUNT(idCancella) AS Expr1 FROM  ContattiRaggruppa AS C  WHERE (idCancella = ContattiRaggruppa.idCancella)) > 1 "
		cn.Execute(sql)

		sql = "INSERT INTO  ContattiRaggruppa ("
		sql = sql & vbCrLf & " idCancella  "
		sql = sql & vbCrLf & " ,IdNuovo  "
		sql = sql & vbCrLf & ")"
		sql = sql & vbCrLf & " SELECT"
		sql = sql & vbCrLf & " idCancella  "
		sql = sql & vbCrLf & " ,IdNuovo  "
		sql = sql & vbCrLf & " FROM ContattiRaggruppaTMP "
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " idCancella  "
		sql = sql & vbCrLf & " ,IdNuovo  "
		cn.Execute(sql)
		
		Ridimensiona()
		' Restores the scroll position and selection from `Posizione`.
		If IsNt(Posizione) = False Then
			On Error Resume Next
			DataGrid1.FirstDisplayedScrollingRowIndex = CInt(Posizione)
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(CInt(Posizione)).Selected = True
		End If


		' Same target list as in `DcContatti_Enter`, so the combo is filled before it first gets
		' focus.
		sql = "Select "
		sql = sql & vbCrLf & " C.IdContatto, "
		sql = sql & vbCrLf & " NomeSocietà +' '+Badge as nomesocietà"
		sql = sql & vbCrLf & " From "
		sql = sql & vbCrLf & " contatti C"
		sql = sql & vbCrLf & " WHERE NOT Chiuso = 1"
		sql = sql & vbCrLf & " order by NomeSocietà +' '+Badge"
		CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")

		On Error Resume Next
		DCContatti.Refresh()
		F = 0
		ReDim ArrC(0)

	End Sub

	''' <summary>
	''' Keeps the grid at the window width minus 29 and stretched to the bottom minus 43, with
	''' `Label21` spanning the top.
	''' </summary>
	Private Sub Anagrafica_unisci_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		DataGrid1.Width = Me.Width - 29
		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
		DataGrid1.Height = Me.Height - DataGrid1.Top - 43
	End Sub

	''' <summary>
	''' Toggling the duplicate filter reloads the grid at once.
	''' </summary>
	Private Sub CheckDoubled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckDoubled.CheckedChanged
		Cursor = System.Windows.Forms.Cursors.AppStarting
		Ridimensiona()
		Cursor = System.Windows.Forms.Cursors.Default
		Nome.Focus()
	End Sub

	''' <summary>
	''' Opens the workbook from the temp folder, fills lookup lists on sheet "Filtri", writes the
	''' selected contacts to sheet "ExpForm", saves it as "ElencoContatti", then clears every
	''' selection.
	''' </summary>
	Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
		On Error Resume Next
		
        GetExcel(NomeFolderTemp & "\ExpContatti.xlsx")

		MyXl.Application.Visible = True
		FocusSheet("Filtri")

		' riempimento dati tipo residenza	sede
		sql = "SELECT "
		sql = sql & vbCrLf & " stati.DescStato"
		sql = sql & vbCrLf & " , stati.IdNazionaleStato"
		sql = sql & vbCrLf & " , E.Città"
		sql = sql & vbCrLf & " FROM         stati "
		sql = sql & vbCrLf & " LEFT JOIN    elencosedi E ON  stati.IdStato = E.IdStato "
		sql = sql & vbCrLf & " ORDER BY "
		sql = sql & vbCrLf & " stati.DescStato"
		sql = sql & vbCrLf & " , stati.IdNazionaleStato"
		sql = sql & vbCrLf & " , E.Città"
		' States with their seat cities start at A2; contact types follow at D2.
		ExportRsetInXls("A2", sql)

		sql = "SELECT "
		sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe"
		sql = sql & vbCrLf & "FROM   tipoanagrafica"
		sql = sql & vbCrLf & " ORDER BY "
		sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe"
		ExportRsetInXls("D2", sql)

		FocusSheet("ExpForm")
		MyXl.Application.Cells(1, 1).Font.Bold = True

		' riempimento dati form

		sql = " SELECT"
		sql = sql & vbCrLf & "      stati.DescStato"
		sql = sql & vbCrLf & "      , stati.IdNazionaleStato"
		' The empty string leaves the third sheet column blank.
		sql = sql & vbCrLf & "      , ''"
		sql = sql & vbCrLf & "      , tipoanagrafica.TipoAnagrafe"
		sql = sql & vbCrLf & "      , E.Città"
		' A closed contact is exported as 'Y'; an open one as an empty cell.
		sql = sql & vbCrLf & "      , CASE WHEN C.Chiuso = 1 THEN 'Y' ELSE '' END AS Chiuso "
		sql = sql & vbCrLf & "      , C.Badge"
		sql = sql & vbCrLf & "      , C.NomeSocietà"
		sql = sql & vbCrLf & "      , C.Indirizzo"
		sql = sql & vbCrLf & "      , C.CAP"
		sql = sql & vbCrLf & "      , C.Città"
		sql = sql & vbCrLf & "      , C.StatoOProvincia"
		sql = sql & vbCrLf & "      , C.TelefonoUfficio"
		sql = sql & vbCrLf & "      , C.IndirizzoPostaElettronica"
		sql = sql & vbCrLf & "      , C.Codicefiscale"
		sql = sql & vbCrLf & "      , C.ID_Card"
		sql = sql & vbCrLf & "      , C.Sesso"
		sql = sql & vbCrLf & "      , C.Natoa"
		sql = sql & vbCrLf & "      , C.ProvinciaNascita"
		sql = sql & vbCrLf & "      , C.Il"
		sql = sql & vbCrLf & "      , C.Banca"
		sql = sql & vbCrLf & "      , C.Intestatario"
		sql = sql & vbCrLf & "      , C.CCORRENTE"
		sql = sql & vbCrLf & "      , C.Iban"
		sql = sql & vbCrLf & "      , C.Bic"
		sql = sql & vbCrLf & " FROM         contatti C "
		sql = sql & vbCrLf & "              INNER JOIN         stati ON C.IdStato = stati.IdStato "
		sql = sql & vbCrLf & "              INNER JOIN         tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
		' The inner joins mean a selected contact without a matching state, type or seat is not
		' exported.
		sql = sql & vbCrLf & "              INNER JOIN         Elencosedi E ON C.Idsede = E.IdSede"
		sql = sql & vbCrLf & " WHERE    Sel=1"
		sql = sql & vbCrLf & " ORDER BY "
		sql = sql & vbCrLf & "  C.NomeSocietà"
		sql = sql & vbCrLf & " , C.Badge"
		sql = sql & vbCrLf & " , stati.DescStato"
		sql = sql & vbCrLf & " , stati.IdNazionaleStato"
		sql = sql & vbCrLf & " , C.Città"

		ExportRsetInXls("A2", sql)
		' `+` binds tighter than `&`, so 10 exported rows give "A2:P14".
		Stringa = "A2:P" & N_RigheRset + 4
		xlSheet.Cells.Select()
		' Column width and row height are set to fixed values first, then autofitted to the
		' content.
		xlSheet.Cells.ColumnWidth = 100.4
		xlSheet.Cells.RowHeight = 14.4
		xlSheet.Cells.EntireColumn.AutoFit()
		xlSheet.Cells.EntireRow.AutoFit()

		xlSheet.Columns("A:A").Select()

		SalvaXls("ElencoContatti")

		' Clears `Sel` for all contacts, so an export also ends the current selection.
		sql = "UPDATE Contatti  SET Sel =0"
		cn.Execute(sql)

	End Sub
	''' <summary>
	''' On close, runs `SostituisciPL` and returns to the previous form.
	''' </summary>
	Private Sub Anagrafica_unisci_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		SostituisciPL()
		Back_Form()
	End Sub
	''' <summary>
	''' Only clicks in the Sel column act: the new value from `ControllaCheckCell` is written to the
	''' contact row, then the grid is reloaded from the database.
	''' </summary>
	Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
		On Error Resume Next
		If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
		If e.RowIndex < 0 Then Exit Sub
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) = True Then Exit Sub

		Select Case DataGrid1.Columns(e.ColumnIndex).Name
			Case "Sel"
				Dim x As Integer = ControllaCheckCell(DataGrid1, (e.ColumnIndex))
				PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
				PosDgv1 = DataGrid1.CurrentRow.Index
				sql = "update contatti Set Sel= " & x
				sql = sql & vbCrLf & " where  idcontatto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
				EseguiSqlComm(sql)
				On Error Resume Next
				Ridimensiona()
				On Error Resume Next
		End Select
	End Sub
	''' <summary>
	''' Rebuilds the grid query from the filter fields, loads it into a new `DataTable`, binds it,
	''' formats columns by position and restores the saved scroll position.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next
		sql = ""
		sql = "Select "
		sql = sql & vbCrLf & " IdContatto, "
		' Casting `Sel` to bit makes the grid show it as a checkbox.
		sql = sql & vbCrLf & " cast(Sel As Bit) As Sel, "
		sql = sql & vbCrLf & " Badge, "
		sql = sql & vbCrLf & " NomeSocietà, "
		sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,tipoanagrafica.TipoAnagrafe,"
		sql = sql & vbCrLf & " Codicefiscale,"
		sql = sql & vbCrLf & " PartitaIva,"
		sql = sql & vbCrLf & " contatti.idstato,"
		sql = sql & vbCrLf & " descstato, "
		sql = sql & vbCrLf & " elencosedi.città, "
		sql = sql & vbCrLf & " Natoa,Provincianascita,il"
		sql = sql & vbCrLf & " from contatti "
		sql = sql & vbCrLf & " left join stati On contatti.idstato = stati.idstato "
		sql = sql & vbCrLf & " left join elencosedi On contatti.idsede = elencosedi.idsede "
		' Inner join on `tipoanagrafica`: contacts without a matching type never appear, whatever
		' the filters are.
		sql = sql & vbCrLf & " inner join tipoanagrafica On contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"

		If IsNt(C_Tipoanagrafica) = False Then
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " And "
			Else
				sql = sql & vbCrLf & " where "
			End If
			sql = sql & vbCrLf & "  contatti.IdTipoAnagrafica=" & C_Tipoanagrafica
		End If

		If IsNt(Nome.Text) = False Then
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " And ("
			Else
				sql = sql & vbCrLf & " where ("
			End If

			On Error Resume Next
			Nome.Text = Apostrofo(Nome.Text)
			sql = sql & vbCrLf & "  NomeSocietà Like '%" & Controlla_Likestringa(Nome.Text) & "%'"
			sql = sql & vbCrLf & "  or badge like '%" & Controlla_Likestringa(Nome.Text) & "%'"
			sql = sql & vbCrLf & "  or contatti.IndirizzoPostaElettronica like '%" & Controlla_Likestringa(Nome.Text) & "%'"
			sql = sql & vbCrLf & ")"
		End If
		If IsNt(PIva.Text) = False Then
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and ("
			Else
				sql = sql & vbCrLf & " where ("
			End If

			sql = sql & vbCrLf & "  (PartitaIva like '%" & Replace(Controlla_Likestringa(PIva.Text), "'", "''") & "%' or Codicefiscale like '%" & Replace(Controlla_Likestringa(PIva.Text), "'", "''") & "%')"
		End If

		If IsNt(C_Stato) = False Then
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If

			sql = sql & vbCrLf & "  contatti.idstato =" & C_Stato
		End If


		' Once any filter exists, selected rows stay visible through OR. Since SQL AND binds
		' tighter than OR, the clause reads as (filters) OR `Sel` in (1, -1), and a duplicate
		' condition added after it pairs only with the `Sel` term. With no filter, there is no
		' WHERE and every contact is listed.
		Select Case InStr(1, sql, "where")
			Case 0
			Case Else
				sql = sql & vbCrLf & "Or ( Sel=1 OR Sel = -1)"
		End Select

		If CheckDoubled.CheckState = 1 Then
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			sql = sql & vbCrLf & " (SELECT Count(nomesocietà) from Contatti C where nomesocietà=Contatti.nomesocietà) > 1"
		End If

		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & " nomesocietà"

		Dim ds As DataTable
		ds = New System.Data.DataTable

		' `Apri_Cs` opens the connection `cs`; `Cs_close` below releases it together with the
		' command.
		Apri_Cs()

		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		ds.Clear()
		ds.Load(Command.ExecuteReader)
		Command.Dispose()
        DataGrid1.InitializeLifetimeService()

		Elenco = ds
		Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

		If DataGrid1.DataSource IsNot Nothing Then
			For Each column As System.Windows.Forms.DataGridViewColumn In DataGrid1.Columns
				' Replaces each header with an auto-filter header cell and sets a pixel-sized
				' font.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, CType(System.Drawing.GraphicsUnit.Pixel, System.Drawing.GraphicsUnit))
			Next
		End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        InitializeDataGridView(DataGrid1)
        DataGrid1.Refresh()
        ' The grid is read-only, so `Sel` changes go through the `CellMouseClick` handler.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            i = i + 1
        Next

        ' Indexes follow the SELECT list: 0 IdContatto, 1 Sel, 2 Badge, 3 NomeSocietà, 4
        ' IdTipoAnagrafica, 5 TipoAnagrafe, 6 Codicefiscale, 7 PartitaIva, 8 idstato, 9 descstato,
        ' 10 città, 11 Natoa, 12 Provincianascita, 13 il. Changing the query order shifts them.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).ReadOnly = True
        DataGrid1.Columns(3).Width = 200


        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 200
        DataGrid1.Columns(6).Width = 150

        DataGrid1.Columns(7).Width = 150
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Width = 200

        DataGrid1.Columns(11).Width = 200
        DataGrid1.Columns(12).Width = 70
        DataGrid1.Columns(13).Width = 70

        DataGrid1.Columns(3).HeaderText = "Nome società"
        DataGrid1.Columns(6).HeaderText = "Cod. fisc."
        DataGrid1.Columns(7).HeaderText = "P. Iva"
        DataGrid1.Columns(9).HeaderText = "Stato Residenza"
        DataGrid1.Columns(10).HeaderText = "Sede Competenza"
        DataGrid1.Columns(11).HeaderText = "Nato a"
        DataGrid1.Columns(12).HeaderText = "Prov"
        DataGrid1.Columns(13).HeaderText = "IL"


        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Scrolls back to the saved first row and reselects the saved current row, when `IsNt`
        ' does not flag it.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True
        End If


        Exit Sub


	End Sub
	''' <summary>
	''' Enter (13) applies the text filter by reloading the grid; the key is passed on unchanged.
	''' </summary>
	Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Enter (13) applies the VAT/tax-code filter by reloading the grid.
	''' </summary>
	Private Sub PIva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PIva.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Sets label and button texts from `Id_LinguaClient`; Italian is the default for any other
	''' code.
	''' </summary>
	Private Sub TraduciFormAnagrafica_unisci()
        On Error Resume Next
		Select Case Id_LinguaClient
            Case "EN"
                Button5.Text = "Export Sel."
                Label5.Text = "Doubled"

            Case "ES"
                Button5.Text = "Exportación sel.da"
                Label5.Text = "Duplicada"
            Case "PO"
                Button5.Text = "Exportar selecionado"
                Label5.Text = "Duplicado"
            Case "FR"
                Button5.Text = "Exporter la sélection"
                Label5.Text = "Doblé"
            Case Else
                Button5.Text = "Esporta Sel."
                Label5.Text = "Duplicati"

        End Select

        ' `Label5` is set again only for EN and the default, so ES, PO and FR keep the text from
        ' the first Select.
        Select Case Id_LinguaClient


            Case "EN"
                Command3.Text = "Reset filter"
                Label5.Text = "Doubled"
                Label1.Text = "Find String"
                Label2.Text = "Contract Kind"
                Label21.Text = "Group Deb/Creditor"
                Label3.Text = "VAT/TIN Number"
                Label4.Text = "Move to"
                Label6.Text = "Country"

            Case "ES"
                Command3.Text = "Reajusta filtro"
                Label1.Text = "Búsqueda un valor"
                Label2.Text = "Tipo contrato"
                Label21.Text = "Grupo Deb/Acreedores"
                Label3.Text = "Núm. IVA/Número Estaño"
                Label4.Text = "Convidar a"
                Label6.Text = "Pays"
            Case "PO"
                Command3.Text = "Filtro de reset"
                Label1.Text = "Pesquisar"
                Label2.Text = "Tipo contrato"
                Label21.Text = "Grupo Cre/Devedores"
                Label3.Text = "Vat/C.Fisc."
                Label4.Text = "Mover para"
                Label6.Text = "Paìs"

			Case "FR"
				Command3.Text = "Initialiser filtre"
				Label1.Text = "Recherche Chaîne"
                Label2.Text = "Type de contrat"
				Label21.Text = "Regroupés Déb/Créancier"
				Label3.Text = "Vat/C.Fisc."
				Label4.Text = "Passer à"
				Label6.Text = "Pays"

			Case Else
				Command3.Text = "Azzera filtro"
				Label5.Text = "Duplicati"
				Label1.Text = "Cerca Stringa"
				Label2.Text = "Tipo contratto"
				Label21.Text = "Raggruppa Anagrafica"
				Label3.Text = "P. Iva / C.Fisc."
				Label4.Text = "Sposta in"
				Label6.Text = "Stato"

		End Select

	End Sub

End Class
