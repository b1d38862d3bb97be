' Loads the selected account's ledger rows into DataGrid1 for import into a project report, and
' wires the filter controls so that each change re-runs the load. Ridimensiona builds one SQL
' string from the form's filter fields and shared state (Id_conto, Id_Progetto, C_Valuta, the
' closing-account ids). CaricaTabellaMovimenti executes it into a DataTable bound through a
' BindingSource, and the grid is then laid out by column position. Enter in Text1 or Perc,
' clicking Check1, and the Option10/Option11 toggles all lead back to the same reload or to
' CaricaDcBitem. TraduciFormMovimenti_contoImport relabels the form from Id_LinguaClient.
Partial Friend Class Movimenti_contoImport
	Inherits System.Windows.Forms.Form

	Private Sub Ridimensiona()
		Ripeti = False
		'annulla la valorizzazione
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If

		sql = " SELECT P.IDTransazione, "
		sql = sql & vbCrLf & " P.DataTransazione, "
		sql = sql & vbCrLf & " P.DataFattura, "
		sql = sql & vbCrLf & " P.seleziona, "
		sql = sql & vbCrLf & " P.NumeroTransazione,"
		sql = sql & vbCrLf & " P.Description,"
		sql = sql & vbCrLf & " P.Ref_Nr, "
		sql = sql & vbCrLf & " P.IdValuta, "
		sql = sql & vbCrLf & " V.Descrizione, "
		sql = sql & vbCrLf & " P.ImportoDepositi, "
		sql = sql & vbCrLf & " P.ImportoPrelievi,"
		sql = sql & vbCrLf & "  P.EuroDepositi,"
		sql = sql & vbCrLf & "  P.EuroPrelievi, "
		' Tasso is the currency-to-euro ratio of the row, e.g. ImportoDepositi 110 over
		' EuroDepositi 100 gives 1.1. A row with no euro amount gets 1 instead of dividing by
		' zero.
		sql = sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
		' Reported is the net euro amount (deposits minus withdrawals) already recorded for this
		' row in partitadoppiaextra for Id_Progetto, limited to report dates in the
		' DataInizio..DataFine range. It is NULL when nothing matches.
		sql = sql & vbCrLf & " (select sum (Eurodepositi-europrelievi) as Rend from partitadoppiaextra PE "
		sql = sql & vbCrLf & "  Where "
		sql = sql & vbCrLf & "  pe.idprogettorendiconto = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " pe.DataReport between " & StringaData(DataInizio.Text)
		sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
		sql = sql & vbCrLf & "  and (PE.IdOrigine = p.IDTransazione) ) As Reported, "
		sql = sql & vbCrLf & " P.idprogettorendiconto,"
		sql = sql & vbCrLf & "  Progetti.TitoloBreve as Progetto, "
		sql = sql & vbCrLf & " P.IdSede, "
		sql = sql & vbCrLf & " E.Città,"
		sql = sql & vbCrLf & " P.seziva "
		sql = sql & vbCrLf & ", P.NumeroFatturaAcquisto "
		sql = sql & vbCrLf & ", P.DataFattura "
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & " partitadoppia AS P "
		sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
		sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
		sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " P.idconto = " & Id_conto
		' Drops every transaction that has a line (same number and site) on the opening, closing
		' or surplus accounts read from Funzioni_leggi_conto_fornitori.
		sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
		sql = sql & vbCrLf & " where b.numerotransazione = P.numerotransazione "
		sql = sql & vbCrLf & " and b.idsede = P.idsede "
		sql = sql & vbCrLf & " and ("
		sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
		sql = sql & vbCrLf & " or b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
		sql = sql & vbCrLf & " or b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
		sql = sql & vbCrLf & " or b.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoAvanzoEsercizioE
		sql = sql & vbCrLf & " or b.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoAvanzoEsercizioP
		sql = sql & vbCrLf & "))"

		' Check3 keeps only transactions that also have a line on an account whose mastro is 1,
		' and Check4 keeps only those without one. The other box is unchecked so the form matches
		' the query.
		If Check3.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
			sql = sql & vbCrLf & " and exists (select numerotransazione from partitadoppia d inner join conti K on k.idconto=d.idconto"
			sql = sql & vbCrLf & " where d.numerotransazione = P.numerotransazione "
			sql = sql & vbCrLf & " and d.idsede = P.idsede "
			sql = sql & vbCrLf & " and K.idmastro = 1 "
			sql = sql & vbCrLf & ")"
			Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		ElseIf Check4.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
			sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia d inner join conti K on k.idconto=d.idconto"
			sql = sql & vbCrLf & " where d.numerotransazione = P.numerotransazione "
			sql = sql & vbCrLf & " and d.idsede = P.idsede "
			sql = sql & vbCrLf & " and K.idmastro = 1 "
			sql = sql & vbCrLf & ")"
			Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		' Keeps rows that are not yet in partitadoppiaExtra for this project, plus rows already
		' there whose stored euro deposit differs from the source row.
		sql = sql & vbCrLf & " and (not exists (select idorigine from partitadoppiaExtra E"
		sql = sql & vbCrLf & " where E.idorigine = P.idtransazione"
		sql = sql & vbCrLf & " and E.idprogettorendiconto =" & Id_Progetto
		sql = sql & vbCrLf & ")"
		sql = sql & vbCrLf & " OR exists (select idorigine from partitadoppiaExtra E"
		sql = sql & vbCrLf & " where E.idorigine = P.idtransazione"
		sql = sql & vbCrLf & " and E.idprogettorendiconto =" & Id_Progetto
		sql = sql & vbCrLf & " and not  E.eurodepositi = P.eurodepositi "
		sql = sql & vbCrLf & "))"

		' With both dates the range is inclusive. With only an end date, MinoreStringaData gives
		' the bound for a strict less-than test. With only a start date, the test is "after the
		' day before". DateSerial rolls day 0 back, so a start of 1 March compares against the
		' last day of February.
		If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
			sql = sql & vbCrLf & " and (P.datatransazione between " & StringaData(DataInizio.Text)
			sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ")"
		ElseIf Not IsNt(DataFine.Text) Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " P.datatransazione < " & MinoreStringaData(DataFine.Text)
		ElseIf Not IsNt(DataInizio.Text) Then
			InizioPeriodo = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
			periodo = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
			sql = sql & vbCrLf & " and P.datatransazione > " & StringaData(periodo)
		End If

		If Not IsNt(C_Valuta) Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " p.idValuta = " & C_Valuta
		End If

		' The typed amount is scaled by 100 and matched against any of the four amount columns
		' scaled the same way, e.g. 12.5 becomes 1250, so deposits and withdrawals in euro or in
		' currency all match.
		If Not IsNt(Europrelievi.Text) And IsNumeric(Europrelievi.Text) Then
			SVal = (CDbl(Europrelievi.Text) + 0) * 100
			sql = sql & vbCrLf & " and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal
			sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
		End If

		If Not IsNt(Text1.Text) Then
			' Single quotes are doubled so the search text stays inside its SQL literal. The text
			' is matched as a substring of description, Ref_Nr or badge.
			Dim cercaSql As String = Replace(Text1.Text, "'", "''")
			sql = sql & vbCrLf & "  and (P.description like '%" & cercaSql & "%' or P.Ref_Nr like '%" & cercaSql & "%' or P.badge like '%" & cercaSql & "%')"
		End If

		sql = sql & vbCrLf & " ORDER BY "
		sql = sql & vbCrLf & " P.DataFattura, NumeroTransazione"
		' Apri_Cs opens cs. The command is built on it and its text is kept in
		' StringaExportDataGrid1 before execution.
		Call Apri_Cs()
		Dim dt As New DataTable
		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		StringaExportDataGrid1 = Command01.CommandText
		dt.Clear()
		' If the load fails, CaricaTabellaMovimenti closes the connection itself and rethrows, so
		' the lines below run only after a successful load.
		Call CaricaTabellaMovimenti(dt)
		Command01.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim bs As New BindingSource(dt, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bs

		If Not DataGrid1.DataSource Is Nothing Then
			Dim c As DataGridViewColumn
			' Each header becomes an auto-filter header cell wrapping the original one. The filter
			' dropdowns rebuild on every reload because the columns are regenerated from the new
			' DataTable.
			For Each c In DataGrid1.Columns
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
			Next
		End If

		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command01)
		DataGrid1.ReadOnly = True

		' From here on errors are ignored, so a column index that does not exist in the result is
		' skipped instead of stopping the layout.
		On Error Resume Next
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
		Next i
		' Column indexes follow the SELECT order: 0 IDTransazione, 1 DataTransazione, 2
		' DataFattura, 3 seleziona, and so on. Only seleziona is left editable at column level,
		' which makes it the selection checkbox column.
		DataGrid1.Columns(3).ReadOnly = False
		DataGrid1.Columns(1).Visible = False
		DataGrid1.Columns(2).Width = 100
		DataGrid1.Columns(0).Visible = False
		DataGrid1.Columns(4).Width = 70
		DataGrid1.Columns(5).Width = 450
		DataGrid1.Columns(6).Width = 130
		DataGrid1.Columns(7).Visible = False
		DataGrid1.Columns(8).Width = 70
		DataGrid1.Columns(9).Width = 120
		DataGrid1.Columns(10).Width = 120
		DataGrid1.Columns(11).Width = 120
		DataGrid1.Columns(12).Width = 120
		DataGrid1.Columns(9).HeaderText = "Dare in Valuta"
		DataGrid1.Columns(10).HeaderText = "Avere in Valuta"
		DataGrid1.Columns(11).HeaderText = "Dare in €"
		DataGrid1.Columns(12).HeaderText = "Avere in €"
		' Column 15 is idprogettorendiconto, hidden because column 16 shows the project title
		' joined from Progetti.
		DataGrid1.Columns(15).Visible = False
		DataGrid1.Columns(16).Width = 220
		DataGrid1.Columns(16).HeaderText = "Progetto Competenza"
		DataGrid1.Columns(3).Width = 70
		DataGrid1.Columns(18).Width = 100
		DataGrid1.Columns(18).HeaderText = "Sede Reg."
		' IdSede is hidden, while leaving the column in the grid.
		DataGrid1.Columns(17).Visible = False
		' Columns 9 to 12 are the four amounts, 13 is Tasso with six decimals, and 14 is Reported.
		For i = 9 To 12
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).Width = 120
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		For i = 13 To 13
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.000000"
			DataGrid1.Columns(i).Width = 120
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		For i = 14 To 14
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).Width = 120
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		TraduciPFormsCondDG_14.TraduciFormDataGrid_movimenti_contoImport()

		' Totals are recomputed after every reload, so they follow the rows that the current
		' filters let through.
		Call Calcola_totali()

		On Error Resume Next
		' The account and currency combos are refilled from C_Conto and C_Valuta. A failed lookup
		' is ignored and leaves the grid loaded.
		Me.DataCombo2.Text = CaricaValore("Conti", "nomeconto", "idconto", C_Conto)
		Me.DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

		On Error Resume Next
		DataGrid1.Rows(0).Selected = False

		' When a previous position is stored, the grid scrolls back to PosStart1 and reselects row
		' PosDgv1. The default selection on the first row is cleared first, so the user finds the
		' same row after a reload.
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If

	End Sub

	''' <summary>
	''' Fills dt from Command01, which must already have its connection and CommandText set.
	''' </summary>
	Private Sub CaricaTabellaMovimenti(ByVal dt As DataTable)
		Try
			dt.Load(Command01.ExecuteReader)
		Catch
			Cs_close(cs, Command01)
			Throw
		End Try
	End Sub

	''' <summary>
	''' Back_Form runs on close, and any error it raises is ignored so closing cannot fail.
	''' </summary>
	Private Sub Movimenti_contoImport_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Call Back_Form()
	End Sub

	''' <summary>
	''' Option10 and Option11 behave as an exclusive pair. Checking one clears the other and reloads
	''' CaricaDcBitem. The uncheck event that follows does nothing because its Checked is False.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		' eventSender is Object, so Checked is resolved late-bound at run time.
		Dim cbChecked As Boolean = eventSender.Checked
		If cbChecked Then
			Option11.Checked = False
			Call CaricaDcBitem()
		End If
	End Sub

	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		Dim cbChecked As Boolean = eventSender.Checked
		If cbChecked Then
			Option10.Checked = False
			Call CaricaDcBitem()
		End If
	End Sub

	Private Sub Perc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Perc.Enter
		With Perc
			.Select(0, Len(Perc.Text))
		End With
	End Sub

	Private Sub Perc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Perc.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		' On Enter the percentage is normalised by ControllaVirgola and shown with two decimals.
		' Text that is not numeric becomes 100.
		If KeyCode = 13 Then
			If IsNumeric(Perc.Text) Then
				Dim appoggio As String = Perc.Text
				Call ControllaVirgola(appoggio)
				Perc.Text = FormatNumber(appoggio, 2)
			Else
				Perc.Text = FormatNumber(100, 2)
			End If
			If IsNt(Perc) Then
				Quota = 100
			Else
				Quota = CDbl(Perc.Text)
			End If

			' Quota is capped at 100, e.g. typing 120 sets both Quota and the box to 100.
			' Calcola_Totale then runs before the grid reloads.
			If Quota > 100 Then
				Quota = 100
				Perc.Text = FormatNumber(100, 2)
			End If
			Call Calcola_Totale()
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyCode)
		' The key is passed through unchanged. Only a null character would be marked handled.
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		With Text1
			.Select(0, Len(Text1.Text))
		End With
	End Sub

	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		' Enter in the search box re-runs the whole query with the new text.
		If KeyCode = 13 Then
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyCode)
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		' Choosing a language hides the combo and relabels the form.
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			Call TraduciFormMovimenti_contoImport()
		End If
	End Sub

	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		With ComboLingua
			' The list is rebuilt on each focus with EN, ES and IT, and preset from F_Lingua("").
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With
		ComboLingua.Text = F_Lingua("")
		With ComboLingua
			.Select(0, Len(ComboLingua.Text))
		End With
	End Sub

	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab confirms the typed language like a selection does.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				Call TraduciFormMovimenti_contoImport()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Clicking Check1 only reloads the grid. Ridimensiona does not read Check1 in its own query
	''' building.
	''' </summary>
	Private Sub Check1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.Click
		Call Ridimensiona()
	End Sub

	''' <summary>
	''' The labels follow Id_LinguaClient, not the combo text. EN, ES, PO and FR have their own
	''' texts, and any other value gets the Italian ones. Errors are ignored, so a label that does
	''' not exist on the form is skipped.
	''' </summary>
	Private Sub TraduciFormMovimenti_contoImport()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Label1.Text = "Find Amount"
				Label10.Text = "Import in CPP"
				Label11.Text = "Find String"
				Label12.Text = "Except Valued"
				Label13.Text = "Add to"
				Label14.Text = "Report "
				Label2.Text = "Name"
				Label21.Text = "Import records by account"
				Label24.Text = "Only B.Items Project A---->Z"
				Label25.Text = "View: Digit B.Items"
				Label3.Text = "Only Valued"
				Label4.Text = "Account"
				Label5.Text = "Balances"
				Label6.Text = "Date"
				Label7.Text = "Currency"
				Label8.Text = "Budget"
				Label9.Text = "Exclude Closures"
			Case "ES"
				Label1.Text = "Buscar Monto"
				Label10.Text = "Importar en CPP"
				Label11.Text = "Búsqueda un valor"
				Label12.Text = "Exc Valorado"
				Label13.Text = "Carga"
				Label14.Text = "Informe"
				Label2.Text = "Nombre"
				Label21.Text = "Importar transacciones de cuentas"
				Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
				Label25.Text = "Ver: Dígito B.Artículos"
				Label3.Text = "Sólo Valorado"
				Label4.Text = "Cuenta"
				Label5.Text = "Saldos"
				Label6.Text = "Fecha"
				Label7.Text = "Moneda"
				Label8.Text = "Presupuesto"
				Label9.Text = "Excluir Cierres"
			Case "PO"
				Label1.Text = "Pesquisa Montante"
				Label10.Text = "Importar em CPP"
				Label11.Text = "Pesquisar"
				Label12.Text = "Exc Valorizado"
				Label13.Text = "Entrar na"
				Label14.Text = "Relatório "
				Label2.Text = "Nome"
				Label21.Text = "Importação de transações de conta"
				Label24.Text = "Somente B.Items Projeto A---->Z"
				Label25.Text = "Visualizar: Dígito B.Itens"
				Label3.Text = "Apenas Valorizado"
				Label4.Text = "Conta"
				Label5.Text = "Saldos"
				Label6.Text = "Data"
				Label7.Text = "Moeda"
				Label8.Text = "Orçamento"
				Label9.Text = "Excluir Escrituras fechamento"
			Case "FR"
				Label1.Text = "Recherche Montant"
				Label10.Text = "Importer dans le RPC"
				Label11.Text = "Recherche Chaîne"
				Label12.Text = "Exclure valorisé"
				Label13.Text = "Charge"
				Label14.Text = "Rapport"
				Label2.Text = "Nom"
				Label21.Text = "Importer transactions de compte"
				Label24.Text = "Uniquement le projet B.Items A---->Z"
				' Non-breaking spaces keep the French colon attached to the words on either side.
				Label25.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
				Label3.Text = "Seulement Valued"
				Label4.Text = "Compte"
				Label5.Text = "Soldes"
				Label6.Text = "Date"
				Label7.Text = "Devise"
				Label8.Text = "Budget"
				Label9.Text = "Exclure fermeture Écritures"

			Case Else
				Label1.Text = "Cerca Importo"
				Label10.Text = "Importa in %"
				Label11.Text = "Cerca Stringa"
				Label12.Text = "Escludi valorizzati"
				Label13.Text = "Carica in"
				Label14.Text = "Rendiconto"
				Label2.Text = "Nome"
				Label21.Text = "Importazione Movimenti del conto"
				Label24.Text = "Solo B.Items Progetto A---->Z"
				Label25.Text = "Visualizza: Digit B.Items"
				Label3.Text = "Solo valorizzati"
				Label4.Text = "Conto"
				Label5.Text = "Saldi"
				Label6.Text = "Data"
				Label7.Text = "Valuta"
				Label8.Text = "Budget"
				Label9.Text = "Escludi Scritture di chiusura"
		End Select
	End Sub
End Class
