' Records customer collections against invoice instalments: each row of ClientirateIncassi ties a
' ledger transaction in partitadoppia to an instalment in ClientiIncassi and, through IdDebito, to
' an invoice in ClientiCrediti. Ridimensiona reloads the grid and the two pick lists. Visualizza
' copies a grid row into the edit fields and into the shared keys C_Riga, C_Debito, C_Rata and
' C_transazione, and Salvataggio writes those keys back. Azzera resets the keys, and Calcola_Saldi
' derives every total from whichever keys are currently set. The handlers move focus from DcDebito
' or DcPn to DataPagato and then ImportoPagato, where Enter saves the row, reloads the grid and
' recomputes the totals.
Imports System.Data.SqlClient
Imports DataGridViewAutoFilter
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Friend Class FrmClientiCreditiRate

	''' <summary>
	''' Scratch accumulator for Calcola_Saldi; it is reset or overwritten at the start of each group
	''' of sums, so its value between calls carries no meaning.
	''' </summary>
	Dim C_Saldo As Decimal
	''' <summary>
	''' Replaced on every Ridimensiona by a new command from cs and disposed once the grid table is
	''' loaded.
	''' </summary>
	Dim Command02 As SqlCommand = New SqlCommand
	''' <summary>
	''' Table bound to DataGrid2; each reload builds a new instance rather than refilling the old
	''' one.
	''' </summary>
	Public WithEvents Scadenze As DataTable = New DataTable
	''' <summary>
	''' Current row index and first visible row of DataGrid2, saved before a reload so that
	''' Ridimensiona can scroll back and reselect the same row afterwards.
	''' </summary>
	Dim PosDgv2 As Integer
	Dim PosStart2 As Integer
	''' <summary>
	''' Keeps the text of the last grid query, copied from Command02 in Ridimensiona.
	''' </summary>
	Dim StringaExportDataGrid2 As String

	''' <summary>
	''' Selection keys shared by every handler: C_Riga is a ClientiIncassi Id (the instalment),
	''' C_Debito its invoice IdDebito, C_Rata the ClientirateIncassi Id being edited and
	''' C_transazione a partitadoppia IdTransazione. When C_Rata fails IsNt's test a new collection
	''' row is created instead of an existing one being edited.
	''' </summary>
	Dim C_Riga As Double
	Dim C_Debito As Double
	Dim C_Rata As Double
	Dim C_Pagamento As Double
	Dim C_transazione As Double

	''' <summary>
	''' Progress bar step (P) and running position (PP) used while Command6 rebuilds the schedules.
	''' </summary>
	Dim PP As Double
	Dim P As Double
	''' <summary>
	''' Filled by Formatta_data and read right after it in the date KeyPress handlers to decide
	''' whether focus may move on.
	''' </summary>
	Private valida As Boolean
	''' <summary>
	''' Amount text handed to ControllaVirgola before it is formatted back into ImportoPagato.
	''' </summary>
	Dim ImportoConVirgola As String
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Writes the edit fields into ClientirateIncassi through the ADO recordset rrcd1, then clears
	''' the form. It is called from ImportoPagato's Enter key after the amount has been normalised.
	''' </summary>
	Private Sub Salvataggio()
		' A paid amount with no payment date is refused: focus returns to DataPagato and nothing
		' is written.
		If Not IsNt(ImportoPagato.Text) And IsNt(DataPagato.Text) Then
			DataPagato.Focus()
			Exit Sub
		End If
		' No collection row loaded, so a new row is appended. Its idFornitore column receives the
		' customer id, the same column the queries in this form filter on.
		If IsNt(C_Rata) Then
			sql = " select * from ClientirateIncassi"
			rrcd1.Open(sql, cn, adOpenKeyset, adLockPessimistic)
			rrcd1.AddNew()
			' a chi va
			On Error Resume Next
			rrcd1.Fields("idDebito").Value = C_Debito
			rrcd1.Fields("idFornitore").Value = Id_Cliente
			On Error GoTo 0
		Else
			' An existing collection row is reopened by its id for editing in place.
			sql = " select * from ClientirateIncassi where id = " & C_Rata
			rrcd1.Open(sql, cn, adOpenKeyset, adLockPessimistic)
			rrcd1.MoveFirst()

		End If
		' The transaction link and the amount are written in both cases.
		rrcd1.Fields("idtransazione").Value = C_transazione
		rrcd1.Fields("ImportoPagato").Value = ImportoPagato.Text
		' The amount is tested after it has been assigned to the field. With an amount, the row is
		' tied to instalment C_Riga and invoice C_Debito and gets the date; without one, IdRata
		' and idDebito drop to 0, which moves the row into the second half of the grid query
		' (IdRata not above zero).
		If Not IsNt(rrcd1.Fields("ImportoPagato").Value) Then
			rrcd1.Fields("IdRata").Value = C_Riga
			rrcd1.Fields("idDebito").Value = C_Debito
			rrcd1.Fields("DataPagato").Value = DataPagato.Text
		Else
			rrcd1.Fields("IdRata").Value = 0
			rrcd1.Fields("idDebito").Value = 0
		End If
		rrcd1.Update()
		rrcd1.Close()

		' The recordset path leaves DataPagato untouched when the amount is empty, so a separate
		' update nulls the date of row C_Rata.
		If IsNt(ImportoPagato.Text) Then
			sql = " update ClientirateIncassi set datapagato = null where id = " & C_Rata
			EseguiSqlComm(sql)
		End If
		' Azzera then clears the keys and recomputes the totals on their zeroed values.
		Close_rrcd()
		Azzera()

	End Sub

	''' <summary>
	''' Empties the edit fields, zeroes all four selection keys and recomputes totals, so the
	''' invoice and transaction totals in Calcola_Saldi fall back to zero.
	''' </summary>
	Private Sub Azzera()
		DataEmissione.Text = ""
		DataScadenza.Text = ""
		FatturaNr.Text = ""
		DataPagato.Text = ""
		ImportoPagato.Text = "0,00"
		ImportoRata.Text = FormatNumber(0, 2)
		TotaleFattura.Text = FormatNumber(0, 2)
		SaldoFattura.Text = FormatNumber(0, 2)

		ImpScadenze.Text = "0,00"
		TotaleFattura.Text = "0,00"
		SaldoFattura.Text = "0,00"
		C_transazione = 0
		C_Debito = 0
		C_Rata = 0
		C_Riga = 0
		DcDebito.Text = ""
		DcPn.Text = ""
		Calcola_Saldi()

	End Sub

	''' <summary>
	''' Deletes the loaded collection row after a yes/no prompt; with no C_Rata there is nothing to
	''' delete and the handler leaves at once.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click

		Dim s As String
		If IsNt(C_Rata) Then
			Exit Sub
		End If


		s = S_SicuroCancella()
		If MsgBox(s, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			Exit Sub
		End If

		EseguiSqlComm("delete from ClientirateIncassi where id = " & C_Rata)
		Azzera()
		Ridimensiona()
	End Sub

	''' <summary>
	''' After a confirmation whose default button is No, wipes this contact's rows in
	''' FornitoriRatePagamenti and ClientiRateIncassi, then rebuilds them by calling
	''' AggiornaScadenziari for each qualifying transaction. Id_Fornitore holds the customer id here
	''' because the Load handler copies Id_Cliente into it.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command6.Click
		Dim s As String
		s = S_Sicuro() & vbNewLine & S_Distrugge()
		If MsgBox(s, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
			Exit Sub
		End If
		EseguiSqlComm("delete from FornitoriRatePagamenti where idfornitore = " & Id_Fornitore)
		EseguiSqlComm("delete from ClientiRateIncassi where idfornitore = " & Id_Fornitore)
		' Qualifying transactions belong to this contact, have Europrelievi above zero and a date
		' after F_DataBilancio, and are not listed in ScadenziarioChiuso for the same number, site
		' and contact. The EXISTS clause also requires the contact's type to map to an account
		' whose IdMastro is 3.
		sql = "select P.numerotransazione, P.idsede, P.idcontatto from partitadoppia P"
		sql = sql & vbNewLine & " inner join contatti C on P.idcontatto = C.idcontatto"
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & " p.idcontatto  = " & Id_Fornitore
		sql = sql & vbNewLine & "AND Exists ( SELECT  C2.IdContatto FROM    contatti C2 "
		sql = sql & vbNewLine & "       INNER JOIN tipoanagrafica T ON C2.IdTipoAnagrafica = T.IdTipoAnagrafica "
		sql = sql & vbNewLine & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
		sql = sql & vbNewLine & "       WHERE (CO.IdMastro = 3)"
		sql = sql & vbNewLine & "       AND (C2.IdContatto = P.IdContatto))"
		sql = sql & vbNewLine & " and europrelievi > 0"
        sql = sql & vbNewLine & " and datatransazione > " & StringaData(F_DataBilancio())
		sql = sql & vbNewLine & " and not exists (select numerotransazione from ScadenziarioChiuso"
		sql = sql & vbNewLine & " where numerotransazione = p.numerotransazione and idsede = p.idsede and idcontatto=p.idcontatto)"
		On Error GoTo Errore
		rrcd0.Open(sql, cn, adOpenKeyset, adLockPessimistic)
		With rrcd0
			If Not .EOF Then
				ProgressBar1.Visible = True
				' MoveLast runs before RecordCount is read so the keyset cursor reports the full
				' count; each record then advances the bar by Maximum / count, e.g. 100 / 40 =
				' 2.5.
				.MoveLast()
				P = 0
				PP = 0
				P = ProgressBar1.Maximum / .RecordCount
				.MoveFirst()
			End If
		End With

		Do While Not rrcd0.EOF
			AggiornaScadenziari(rrcd0.Fields("numerotransazione").Value, rrcd0.Fields("idsede").Value, False)
			' If the next step would pass the bar's maximum, PP restarts at 0 so Value stays
			' within range; with 3 records and a maximum of 100 each step is 33.33 and the third
			' lands near 100.
			If P + PP > ProgressBar1.Maximum Then
				PP = 0
			End If
			PP += P
			ProgressBar1.Value = PP
			rrcd0.MoveNext()
		Loop
		ProgressBar1.Visible = False
		Close_rrcd()
		Azzera()

		Ridimensiona()
		Exit Sub
' Any failure while opening the query or walking it ends up here and only shows the error text.
Errore:
		MsgBox(Err.Description)
	End Sub

	''' <summary>
	''' Remembers the scroll position and row, then loads the clicked row into the edit fields.
	''' </summary>
	Private Sub DataGrid2_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid2.DoubleClick
		On Error Resume Next
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = DataGrid2.CurrentRow.Index
		Visualizza()
		DcPn.Focus()
	End Sub

	''' <summary>
	''' Choosing an instalment sets C_Riga to its ClientiIncassi Id, looks up its IdDebito and fills
	''' the invoice number and issue date from ClientiCrediti. If the lookup gives nothing, C_Debito
	''' keeps its earlier value and the invoice fields follow that value.
	''' </summary>
	Private Sub DcDebito_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcDebito.SelectionChangeCommitted
		If DcDebito.SelectedValue Is Nothing Then
		Else
			C_Riga = DcDebito.SelectedValue
			DcDebito.Text = DcDebito.GetItemText(DcDebito.SelectedItem)
			If IsNt(C_Riga) Then
				Exit Sub
			End If
			On Error Resume Next
			If IsNt(CaricaValore("ClientiIncassi", "IdDebito", "Id", C_Riga)) Then
			Else
				C_Debito = CaricaValore("ClientiIncassi", "IdDebito", "Id", C_Riga)
			End If
			FatturaNr.Text = CaricaValore("ClientiCrediti", "NumeroFattura", "IdDebito", C_Debito)
			DataEmissione.Text = CaricaValore("ClientiCrediti", "DataEmissione", "IdDebito", C_Debito)
			DcPn.Focus()
		End If
	End Sub

	Private Sub DcDebito_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcDebito.Enter
		With DcDebito
			Call .Select(0, Len(DcDebito.Text))
		End With
	End Sub

	''' <summary>
	''' Enter (13) or Tab (9) repeats the lookup of the SelectionChangeCommitted handler for the
	''' current C_Riga; typed text alone never changes C_Riga.
	''' </summary>
	Private Sub DcDebito_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DcDebito.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(C_Riga) Then
				Exit Sub
			End If
			On Error Resume Next
			If IsNt(CaricaValore("ClientiIncassi", "IdDebito", "Id", C_Riga)) Then
			Else
				C_Debito = CaricaValore("ClientiIncassi", "IdDebito", "Id", C_Riga)
			End If
			FatturaNr.Text = CaricaValore("ClientiCrediti", "NumeroFattura", "IdDebito", C_Debito)
			DataEmissione.Text = CaricaValore("ClientiCrediti", "DataEmissione", "IdDebito", C_Debito)
			DcPn.Focus()
		End If
	End Sub

	Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Clears the fields and reloads the grid and the lists.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command5.Click
		Azzera()
		Ridimensiona()
	End Sub

	Private Sub DataScadenza_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataScadenza.Enter
		With DataScadenza
			Call .Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab sends the text through Formatta_data; an invalid date is selected again for
	''' retyping, a valid one is written back in its formatted form and focus moves to DataPagato.
	''' </summary>
	Private Sub DataScadenza_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataScadenza.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Val_Data = DataScadenza.Text
			Formatta_data(Val_Data, valida)
			If valida = False Then
				DataScadenza.SelectionStart = 0
				DataScadenza.SelectionLength = Len(DataScadenza.Text)
				DataScadenza.Focus()
			Else
				DataScadenza.Text = Val_Data
				DataPagato.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataPagato_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataPagato.Enter
		With DataPagato
			Call .Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Same as DataScadenza except that an empty field is accepted, so the payment date can be
	''' blanked; Salvataggio then nulls it when the amount is empty too.
	''' </summary>
	Private Sub DataPagato_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataPagato.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Val_Data = DataPagato.Text
			Formatta_data(Val_Data, valida)
			If valida = False And Not IsNt(DataPagato.Text) Then
				DataPagato.SelectionStart = 0
				DataPagato.SelectionLength = Len(DataPagato.Text)
				DataPagato.Focus()
			Else
				DataPagato.Text = Val_Data
				ImportoPagato.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DcPn_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcPn.Enter
		With DcPn
			Call .Select(0, Len(DcPn.Text))
		End With
	End Sub

	''' <summary>
	''' Choosing a ledger entry stores its IdTransazione as C_transazione and moves to the payment
	''' date.
	''' </summary>
	Private Sub DcPn_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcPn.SelectionChangeCommitted
		If DcPn.SelectedValue Is Nothing Then
			Return
		End If
		C_transazione = DcPn.SelectedValue
		DcPn.Text = DcPn.GetItemText(DcPn.SelectedItem)
		DataPagato.Focus()

	End Sub

	''' <summary>
	''' Enter only advances when a transaction has been chosen.
	''' </summary>
	Private Sub DcPn_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DcPn.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If IsNt(C_transazione) = False Then DataPagato.Focus()
		End If
	End Sub

	''' <summary>
	''' Translates the captions, shows the single contact in DataCombo1, zeroes the keys, loads the
	''' grid and the totals, and opens the Partitario form that FormClosed later closes.
	''' </summary>
	Private Sub FrmClientiCreditiRate_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

		TraduciFormFrmClientiCreditiRate()

		CaricaCB(DataCombo1, "SELECT  IdContatto, NomeSocietà, idpagamento From contatti where idcontatto = " & Id_Cliente, "nomesocietà", "idcontatto")
		DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "Idcontatto", Id_Cliente)
		C_Debito = 0
		C_Rata = 0
		C_transazione = 0
		Ridimensiona()

		Calcola_Saldi()
		' Command6 deletes and rebuilds by Id_Fornitore, so it must hold this customer's id.
		Id_Fornitore = Id_Cliente
		Ridimensiona()

		LoadForm("Partitario", False)

	End Sub

	''' <summary>
	''' Reloads the grid from a two-part UNION, restyles it, refills the DcDebito and DcPn lists and
	''' restores the saved row selection.
	''' </summary>
	Private Sub Ridimensiona()

		On Error Resume Next
		' First part: the customer's instalments with their invoice and collections. The inner
		' join on partitadoppia needs ClientirateIncassi.IdTransazione, so an instalment without a
		' collection row does not appear here.
		sql = "SELECT "
		sql = sql & vbNewLine & " ClientiIncassi.NrRate, "
		sql = sql & vbNewLine & " ClientiIncassi.RataNr, "
		sql = sql & vbNewLine & " ClientiIncassi.IdData, "
		sql = sql & vbNewLine & " ClientiCrediti.DataEmissione,"
		sql = sql & vbNewLine & " ClientiCrediti.NumeroFattura as NumeroFattura,"
		sql = sql & vbNewLine & " ClientiCrediti.Descrizione,"
		sql = sql & vbNewLine & " ClientiIncassi.DataPagamento,"
		sql = sql & vbNewLine & " ClientiIncassi.ImportoPagamento ,"
		sql = sql & vbNewLine & " ClientirateIncassi.DataPagato as DataPagato,"
		sql = sql & vbNewLine & " ClientirateIncassi.ImportoPagato,"
		sql = sql & vbNewLine & " partitadoppia.Europrelievi, "
		sql = sql & vbNewLine & " partitadoppia.numerotransazione, "
		sql = sql & vbNewLine & " e.città as Sede, "
		sql = sql & vbNewLine & " partitadoppia.description, "
		sql = sql & vbNewLine & " ClientiIncassi.ID, "
		sql = sql & vbNewLine & " ClientirateIncassi.IdTransazione,"
		sql = sql & vbNewLine & " ClientirateIncassi.Id as iDPagato,"
		sql = sql & vbNewLine & " ClientirateIncassi.Idrata as iDRataDebito"
		sql = sql & vbNewLine & " FROM  "
		sql = sql & vbNewLine & " ClientiIncassi "
		sql = sql & vbNewLine & " inner join ClientiCrediti "
		sql = sql & vbNewLine & " ON ClientiCrediti.IdDebito = ClientiIncassi.IdDebito"
		sql = sql & vbNewLine & " left join ClientirateIncassi "
		sql = sql & vbNewLine & " ON ClientirateIncassi.Idrata = ClientiIncassi.Id"
		sql = sql & vbNewLine & " inner join partitadoppia "
		sql = sql & vbNewLine & " ON ClientirateIncassi.IdTransazione = partitadoppia.IdTransazione"
		sql = sql & vbNewLine & " inner join elencosedi E "
		sql = sql & vbNewLine & " ON partitadoppia.Idsede = E.Idsede"
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & " ClientiIncassi.IdFornitore = " & Id_Cliente
		' Second part: collection rows not tied to any instalment (IdRata not above zero; a NULL
		' IdRata fails the test and is left out). Literal placeholders keep the column count and
		' order equal to the first part, as UNION requires, and the column names come from the
		' first part; UNION also drops duplicate rows.
		sql = sql & vbNewLine & " UNION SELECT "
		sql = sql & vbNewLine & " 0, "
		sql = sql & vbNewLine & " 0, "
		sql = sql & vbNewLine & " '', "
		sql = sql & vbNewLine & " '',"
		sql = sql & vbNewLine & " '',"
		sql = sql & vbNewLine & " partitadoppia.Description,"
		sql = sql & vbNewLine & " '',"
		sql = sql & vbNewLine & " 0 ,"
		sql = sql & vbNewLine & " ClientirateIncassi.DataPagato,"
		sql = sql & vbNewLine & " ClientirateIncassi.ImportoPagato,"
		sql = sql & vbNewLine & " partitadoppia.Europrelievi, "
		sql = sql & vbNewLine & " partitadoppia.numerotransazione, "
		sql = sql & vbNewLine & " e.città as Sede, "
		sql = sql & vbNewLine & " partitadoppia.Description,"
		sql = sql & vbNewLine & " 0 ,"
		sql = sql & vbNewLine & " ClientirateIncassi.IdTransazione,"
		sql = sql & vbNewLine & " ClientirateIncassi.Id ,"
		sql = sql & vbNewLine & " ClientirateIncassi.Idrata"
		sql = sql & vbNewLine & " FROM  "
		sql = sql & vbNewLine & " ClientirateIncassi "
		sql = sql & vbNewLine & " left join ClientiCrediti "
		sql = sql & vbNewLine & " ON ClientiCrediti.IdDebito = ClientirateIncassi.IdDebito"
		sql = sql & vbNewLine & " inner join partitadoppia "
		sql = sql & vbNewLine & " ON ClientirateIncassi.IdTransazione = partitadoppia.IdTransazione"
		sql = sql & vbNewLine & " inner join elencosedi E "
		sql = sql & vbNewLine & " ON partitadoppia.Idsede = E.Idsede"
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & " ClientirateIncassi.IdFornitore = " & Id_Cliente
		sql = sql & vbNewLine & " and not idrata > 0"
		' The sort keys are the aliases and column names of the first part, which is how a UNION
		' is ordered.
		sql = sql & vbNewLine & " ORDER BY "
		sql = sql & vbNewLine & " DataEmissione,"
		sql = sql & vbNewLine & " NumeroFattura,"
		sql = sql & vbNewLine & " IdData,"
		sql = sql & vbNewLine & " DataPagamento,"
		sql = sql & vbNewLine & " DataPagato, NumeroTransazione"
		Apri_Cs()
		Scadenze = New DataTable
		Command02 = cs.CreateCommand()
		Command02.CommandText = sql
		StringaExportDataGrid2 = Command02.CommandText
		Scadenze.Clear()
		Scadenze.Load(Command02.ExecuteReader)
		Command02.Dispose()
		DataGrid2.InitializeLifetimeService()
		' The grid is bound through a BindingSource because the auto-filter header cells work
		' through it.
		Dim bs2 As New BindingSource(Scadenze, Nothing) '=== DataSource for Filter initialization
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = bs2

		If Not DataGrid2.DataSource Is Nothing Then
			For Each c As DataGridViewColumn In DataGrid2.Columns
				' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell so every
				' column gets a filter drop-down.
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid2.RowTemplate.Height = 19

		Cs_close(cs, Command02)

		DataGrid2.ReadOnly = True
		On Error Resume Next
		' Column indexes follow the SELECT order: 0 NrRate through 13 description. Index 5
		' (Descrizione) keeps its own header, and ID, IdTransazione, iDPagato and iDRataDebito
		' from 14 on are hidden below but still read by name in Visualizza.
		With DataGrid2
			.Columns(0).HeaderText = "Rate"
			.Columns(1).HeaderText = "Rata"
			.Columns(2).HeaderText = "Data Pn"
			.Columns(3).HeaderText = "Emiss."
			.Columns(4).HeaderText = "Nr.Fatt."
			.Columns(6).HeaderText = "Scad."
			.Columns(7).HeaderText = "Importo Sc."
			.Columns(8).HeaderText = "Pag.to"
			.Columns(9).HeaderText = "Importo Pag."
			.Columns(10).HeaderText = "Importo PN"
			.Columns(11).HeaderText = "Nr. Pn."
			.Columns(12).HeaderText = "Sede"

			.Columns(0).Width = 50
			.Columns(1).Width = 50
			.Columns(2).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			.Columns(2).Width = 100

			.Columns(3).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			.Columns(3).Width = 100
			.Columns(4).Width = 150
			.Columns(5).Width = 250

			.Columns(6).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			.Columns(6).Width = 100
			.Columns(7).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
			.Columns(7).Width = 120
			.Columns(8).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			.Columns(8).Width = 100
			.Columns(9).Width = 120
			.Columns(9).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
			.Columns(10).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
			.Columns(10).Width = 120
			.Columns(11).Width = 120
			.Columns(13).Width = 250


		End With
		For i = 14 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).Visible = False
		Next

		' The three amount columns show four decimals, unlike the two-decimal edit fields.
		DataGrid2.Columns(7).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid2.Columns(10).DefaultCellStyle.Format = "#,##0.0000"


		' Instalment list for DcDebito: the label joins transaction number, city, ' Scad.' with
		' day/month/year left unpadded (day 5 of month 3 gives 5/3/…), ' Imp.' with the amount and
		' the description, ordered by due date and then amount.
		sql = "SELECT "
		sql = sql & vbNewLine & " TOP (100) PERCENT "
		sql = sql & vbNewLine & " ClientiIncassi.ID, "
		sql = sql & vbNewLine & " CAST(partitadoppia.NumeroTransazione AS nvarchar)"
		sql = sql & vbNewLine & " + ' ' + elencosedi.Città "
		sql = sql & vbNewLine & " + ' Scad.' + CAST(DAY(ClientiIncassi.DataPagamento) AS NVARchar(2))"
		sql = sql & vbNewLine & " + '/' + CAST(MONTH(ClientiIncassi.DataPagamento) AS NVARchar(2)) "
		sql = sql & vbNewLine & " + '/' + CAST(YEAR(ClientiIncassi.DataPagamento)AS NVARChar(4)) "
		sql = sql & vbNewLine & " + '  Imp.' + CAST(ClientiIncassi.ImportoPagamento AS nvarchar(18)) "
		sql = sql & vbNewLine & " + ' ' + Description "
		sql = sql & vbNewLine & " AS RATA, "
		sql = sql & vbNewLine & " ClientiIncassi.ImportoPagamento,"
		sql = sql & vbNewLine & " ClientiIncassi.DataPagamento"
		sql = sql & vbNewLine & " FROM         "
		sql = sql & vbNewLine & " ClientiIncassi "
		sql = sql & vbNewLine & " INNER JOIN partitadoppia ON ClientiIncassi.idTransazione = partitadoppia.IDTransazione "
		sql = sql & vbNewLine & " INNER JOIN elencosedi ON partitadoppia.IdSede = elencosedi.IdSede"
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & " idfornitore = " & Id_Cliente
		sql = sql & vbNewLine & " ORDER BY "
		sql = sql & vbNewLine & " ClientiIncassi.DataPagamento, "
		sql = sql & vbNewLine & " ClientiIncassi.ImportoPagamento  "
		CaricaCB(DcDebito, sql, "Rata", "Id")

		On Error Resume Next
		' Ledger list for DcPn: every transaction of this contact with Europrelievi above zero,
		' labelled with number, city, date and description.
		sql = "SELECT  "
		sql = sql & vbNewLine & " Idtransazione,"
		sql = sql & vbNewLine & " (CAST(partitadoppia.NumeroTransazione AS nvarchar)"
		sql = sql & vbNewLine & " + ' ' + elencosedi.Città + ' ' "
		sql = sql & vbNewLine & " + CAST(DAY(DataTransazione) AS NVARchar(2))"
		sql = sql & vbNewLine & " + '/' + CAST(MONTH(DataTransazione) AS NVARchar(2)) "
		sql = sql & vbNewLine & " + '/' + CAST(YEAR(DataTransazione)AS NVARChar(4)) "
		sql = sql & vbNewLine & " + ' ' + Description) "
		sql = sql & vbNewLine & " as description, DataTransazione"
		sql = sql & vbNewLine & " FROM  "
		sql = sql & vbNewLine & " partitadoppia "
		sql = sql & vbNewLine & " INNER JOIN elencosedi ON partitadoppia.IdSede = elencosedi.IdSede"
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & " idcontatto = " & Id_Cliente
		sql = sql & vbNewLine & " and "
		sql = sql & vbNewLine & " Europrelievi > 0"
		sql = sql & vbNewLine & " order by  "
		sql = sql & vbNewLine & " DataTransazione"
		CaricaCB(DcPn, sql, "Description", "IdTransazione")

		On Error Resume Next
		Calcola_Saldi()

		On Error Resume Next
		' After the rebind the grid scrolls back to PosStart2, clears the selection on the first
		' visible row and on row 0, and selects PosDgv2.
		If Not IsNt(PosDgv2) Then
			DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
			DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid2.Rows(0).Selected = False
			DataGrid2.Rows(PosDgv2).Selected = True
		End If

	End Sub

	''' <summary>
	''' Loads the current grid row into the form. Azzera runs first, so a row that cannot be loaded
	''' leaves an empty form and zeroed keys.
	''' </summary>
	Private Sub Visualizza()

		On Error Resume Next
		Azzera()
		On Error Resume Next
		If IsNt(DataGrid2.Rows.Count) Then
			Exit Sub
		End If

		If Not IsNt(DataGrid2.Rows.Count) Then
			On Error Resume Next
			PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
			PosDgv2 = DataGrid2.CurrentRow.Index
		End If


		' Only rows that carry a ClientirateIncassi id (iDPagato) can be edited; an instalment
		' without a collection stops here.
		If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iDPagato").Value) Then
			Exit Sub
		End If


		' The hidden columns give the three keys; C_Riga comes from ClientiIncassi.ID, which is
		' the placeholder 0 in the second UNION part.
		C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
		C_Rata = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iDPagato").Value
		C_transazione = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
		' Without an instalment there is no invoice to look up, so C_Debito and the invoice fields
		' stay empty.
		If Not IsNt(C_Riga) Then

			If IsNt(CaricaValore("ClientiIncassi", "IdDebito", "Id", C_Riga)) Then
			Else
				C_Debito = CaricaValore("ClientiIncassi", "IdDebito", "Id", C_Riga)
			End If

			FatturaNr.Text = CaricaValore("ClientiCrediti", "NumeroFattura", "IdDebito", C_Debito)
			DataEmissione.Text = CaricaValore("ClientiCrediti", "DataEmissione", "IdDebito", C_Debito)

		End If

		On Error Resume Next
		' When the row has an IdData, it replaces the issue date just loaded from the invoice.
		If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iddata").Value) Then DataEmissione.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iddata").Value, DateFormat.ShortDate)
		If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value) Then DataScadenza.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value, DateFormat.ShortDate)

		If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagato").Value) Then DataPagato.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagato").Value, DateFormat.ShortDate)

		If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagamento").Value) Then ImportoRata.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagamento").Value, 2)
		' An empty collected amount is shown as 0 rather than left blank.
		If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value) Then
			ImportoPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value, 2)
		Else
			ImportoPagato.Text = FormatNumber(0, 2)
		End If

		' Rebuilds the same label as the DcDebito list for this single Id, so the combo text
		' matches a list entry.
		If Not IsNt(C_Riga) Then
			sql = "SELECT "
			sql = sql & vbNewLine & " TOP (100) PERCENT "
			sql = sql & vbNewLine & " ClientiIncassi.ID, "
			sql = sql & vbNewLine & " CAST(partitadoppia.NumeroTransazione AS nvarchar)"
			sql = sql & vbNewLine & " + ' ' + elencosedi.Città "
			sql = sql & vbNewLine & " + ' Scad.' + CAST(DAY(ClientiIncassi.DataPagamento) AS NVARchar(2))"
			sql = sql & vbNewLine & " + '/' + CAST(MONTH(ClientiIncassi.DataPagamento) AS NVARchar(2)) "
			sql = sql & vbNewLine & " + '/' + CAST(YEAR(ClientiIncassi.DataPagamento)AS NVARChar(4)) "
			sql = sql & vbNewLine & " + '  Imp.' + CAST(ClientiIncassi.ImportoPagamento AS nvarchar(18)) "
			sql = sql & vbNewLine & " + ' ' + Description "
			sql = sql & vbNewLine & " AS RATA, "
			sql = sql & vbNewLine & " ClientiIncassi.ImportoPagamento,"
			sql = sql & vbNewLine & " ClientiIncassi.DataPagamento"
			sql = sql & vbNewLine & " FROM         "
			sql = sql & vbNewLine & " ClientiIncassi "
			sql = sql & vbNewLine & " INNER JOIN partitadoppia ON ClientiIncassi.idTransazione = partitadoppia.IDTransazione "
			sql = sql & vbNewLine & " INNER JOIN elencosedi ON partitadoppia.IdSede = elencosedi.IdSede"
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " idfornitore = " & Id_Cliente
			sql = sql & vbNewLine & " and Id=" & C_Riga
			With rrcd30
				.Open(sql, cn, adOpenKeyset, adLockPessimistic)
				If Not .EOF Then
					DcDebito.Text = .Fields("Rata").Value
				End If
				.Close()
			End With
		End If
		' Same approach for DcPn: the entry's label is rebuilt for C_transazione alone.
		If Not IsNt(C_transazione) Then
			sql = "SELECT  "
			sql = sql & vbNewLine & " Idtransazione,"
			sql = sql & vbNewLine & " (CAST(partitadoppia.NumeroTransazione AS nvarchar)"
			sql = sql & vbNewLine & " + ' ' + elencosedi.Città + ' ' "
			sql = sql & vbNewLine & " + CAST(DAY(DataTransazione) AS NVARchar(2))"
			sql = sql & vbNewLine & " + '/' + CAST(MONTH(DataTransazione) AS NVARchar(2)) "
			sql = sql & vbNewLine & " + '/' + CAST(YEAR(DataTransazione)AS NVARChar(4)) "
			sql = sql & vbNewLine & " + ' ' + Description) "
			sql = sql & vbNewLine & " as description, DataTransazione"
			sql = sql & vbNewLine & " FROM  "
			sql = sql & vbNewLine & " partitadoppia "
			sql = sql & vbNewLine & " INNER JOIN elencosedi ON partitadoppia.IdSede = elencosedi.IdSede"
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " IdTransazione=" & C_transazione
			With rrcd30
				.Open(sql, cn, adOpenKeyset, adLockPessimistic)
				If Not .EOF Then
					DcPn.Text = .Fields("Description").Value
				End If
				.Close()
			End With
		End If
		' Reloading also restores the PosDgv2 selection saved above; the totals are then
		' recomputed with the new keys, since Azzera computed them on zeroed ones.
		Ridimensiona()
		Calcola_Saldi()
		DataPagato.Focus()
	End Sub

	''' <summary>
	''' Recomputes every total shown on the form from the database in four groups: customer, ledger,
	''' invoice (C_Debito) and transaction (C_transazione). A group whose key fails IsNt's test
	''' keeps the zeros set at the top.
	''' </summary>
	Private Sub Calcola_Saldi()

		Close_rrcd()
		Saldo.Text = FormatNumber(0, 2)
		SaldoScadenziario.Text = FormatNumber(0, 2)
		Differenza.Text = FormatNumber(0, 2)

		ImpScadenze.Text = "0,00"
		TotaleFattura.Text = "0,00"
		DifFatt.Text = "0,00"
		SaldoFattura.Text = "0,00"
		TotFatture.Text = FormatNumber(0, 2)
		TotScadenze.Text = FormatNumber(0, 2)
		TotErr.Text = FormatNumber(0, 2)
		TotPagamento.Text = FormatNumber(0, 2)
		TotDaReg.Text = FormatNumber(0, 2)

		' Saldo is the negated result of Speso_budget for the customer. SaldoScadenziario is the
		' instalment total minus the collected total, e.g. 1000 − 400 = 600.
		If Not IsNt(Id_Cliente) Then
			Saldo.Text = FormatNumber(Speso_budget(Id_Cliente, 0, 0, 0, 0) * -1, 2)

			Sql2 = "SELECT SUM(Importopagamento) AS sommafatture FROM ClientiIncassi where idfornitore =" & Id_Cliente
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			C_Saldo = 0
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo = rrcd0.Fields("sommafatture").Value

					SaldoScadenziario.Text = FormatNumber(C_Saldo, 2)


				End If
			End If
			rrcd0.Close()
			Sql2 = "SELECT SUM(importopagato) AS sommafatture FROM ClientirateIncassi where idfornitore =" & Id_Cliente
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo -= rrcd0.Fields("sommafatture").Value
					SaldoScadenziario.Text = FormatNumber(C_Saldo, 2)


				End If
			End If
			rrcd0.Close()

		End If
		' The difference is computed by reading the formatted texts back with CDbl, so the display
		' format and the parsing culture must agree.
		Differenza.Text = FormatNumber(((CDbl(Saldo.Text) + 0) - (CDbl(SaldoScadenziario.Text) + 0)), 2)

		' TotFatture sums Europrelievi for the contact, TotScadenze the collected amounts, and
		' TotErr is their difference, e.g. 900 − 850 = 50.
		If Not IsNt(Id_Cliente) Then
			Sql2 = "SELECT SUM(Europrelievi) AS sommafatture FROM partitadoppia where idcontatto =" & Id_Cliente
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			C_Saldo = 0
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo = rrcd0.Fields("sommafatture").Value
					TotFatture.Text = FormatNumber(C_Saldo, 2)
				End If
			End If
			rrcd0.Close()


			Sql2 = "SELECT SUM(importopagato) AS sommafatture FROM ClientirateIncassi where idfornitore =" & Id_Cliente
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo = rrcd0.Fields("sommafatture").Value
					TotScadenze.Text = FormatNumber(C_Saldo, 2)
				End If
			End If
			rrcd0.Close()
		End If
		TotErr.Text = FormatNumber(((CDbl(TotFatture.Text) + 0) - (CDbl(TotScadenze.Text) + 0)), 2)
		' For the selected invoice, SaldoFattura is its instalments minus its collections and
		' TotPagamento its collections alone.
		If Not IsNt(C_Debito) Then

			C_Saldo = 0
			Sql2 = "SELECT  SUM(Importopagamento) AS sommafatture FROM ClientiIncassi where iddebito =" & C_Debito
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo = rrcd0.Fields("sommafatture").Value
				End If
			End If
			rrcd0.Close()

			Sql2 = "SELECT  SUM(importopagato) AS sommafatture FROM ClientirateIncassi where iddebito =" & C_Debito
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo -= rrcd0.Fields("sommafatture").Value
					TotPagamento.Text = FormatNumber(rrcd0.Fields("sommafatture").Value, 2)


				End If
			End If
			rrcd0.Close()
			SaldoFattura.Text = FormatNumber(C_Saldo, 2)

			' TotaleFattura is the invoice amount and ImpScadenze the sum of its instalments, so
			' DifFatt shows what is not yet scheduled, e.g. 1200 − 1000 = 200.
			Sql2 = "SELECT sum( ImportoDebito) AS sommafatture FROM ClientiCrediti  where iddebito =" & C_Debito
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					TotaleFattura.Text = FormatNumber(rrcd0.Fields("sommafatture").Value, 2)
				End If
			End If
			rrcd0.Close()

			Sql2 = "SELECT sum( Importopagamento) AS sommafatture FROM ClientiIncassi  where iddebito =" & C_Debito
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					ImpScadenze.Text = FormatNumber(rrcd0.Fields("sommafatture").Value, 2)
				End If
			End If
			rrcd0.Close()

		End If
		DifFatt.Text = FormatNumber(((CDbl(TotaleFattura.Text) + 0) - (CDbl(ImpScadenze.Text) + 0)), 2)

		' TotDaReg starts as the amount already allocated to the transaction and is then replaced
		' by Europrelievi minus that amount, e.g. 500 − 300 = 200 still to allocate; if
		' Europrelievi is empty the allocated amount stays.
		If Not IsNt(C_transazione) Then

			C_Saldo = 0
			Sql2 = "SELECT  SUM(importopagato) AS sommafatture FROM ClientirateIncassi where idtransazione =" & C_transazione
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo = rrcd0.Fields("sommafatture").Value
				End If
			End If
			rrcd0.Close()

			TotDaReg.Text = FormatNumber(C_Saldo, 2)


			Sql2 = "SELECT Europrelievi AS sommafatture FROM partitadoppia   where idtransazione =" & C_transazione
			rrcd0.Open(Sql2, cn, adOpenKeyset, adLockPessimistic)
			If rrcd0.EOF = False Then
				If Not IsNt(rrcd0.Fields("sommafatture").Value) Then
					C_Saldo = rrcd0.Fields("sommafatture").Value - C_Saldo
				End If
			End If
			rrcd0.Close()


			TotDaReg.Text = FormatNumber(C_Saldo, 2)

		End If
		Close_rrcd()
		Exit Sub
		MsgBox(Err.Description)
		Resume Next
	End Sub

	''' <summary>
	''' Keeps the grid filling the form below its top edge and stretches Label21 across the top.
	''' </summary>
	Private Sub FrmClientiCreditiRate_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next
		DataGrid2.Width = Me.Width - 29
		DataGrid2.Height = Me.Height - DataGrid2.Top - 68

		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

	End Sub

	''' <summary>
	''' Closes the Partitario form opened at Load before Back_Form runs.
	''' </summary>
	Private Sub FrmClientiCreditiRate_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

		On Error Resume Next
		Partitario.Close()
		Back_Form()

	End Sub

	Private Sub ImportoPagato_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImportoPagato.Enter
		With ImportoPagato
			Call .Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Enter or Tab with numeric text normalises the decimal separator through ControllaVirgola,
	''' formats the amount to two decimals, saves it and reloads. Non-numeric text skips all of
	''' this, so nothing is saved.
	''' </summary>
	Private Sub ImportoPagato_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles ImportoPagato.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNumeric(ImportoPagato.Text) Then GoTo EventExitSub
			ImportoConVirgola = ImportoPagato.Text
			ControllaVirgola(ImportoConVirgola)
			ImportoPagato.Text = FormatNumber(ImportoConVirgola, 2)
			Call Salvataggio()
			Ridimensiona()
			Call Calcola_Saldi()
			On Error Resume Next
		End If
EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp

		On Error Resume Next
		If DataGrid2 Is Nothing Then Exit Sub
		If eventArgs.KeyCode = Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next
		End If
	End Sub
	''' <summary>
	''' Sets the captions for the language in Id_LinguaClient: EN, ES, PO and FR have their own
	''' texts and any other value gets the Italian ones. The grid headers set in Ridimensiona are
	''' not translated.
	''' </summary>
	Private Sub TraduciFormFrmClientiCreditiRate()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Label21.Text = "Schedule Cash Credit"
				Frame2.Text = "Balances"
				Label12.Text = "Invoice Nr."
				Label11.Text = "Residual to be entered"
				Label20.Text = "Cashed EXP."
				Label6.Text = "Amounts Cashed"
				Label23.Text = "Cashed PN"
				Label7.Text = "Entered Cash"
				Label22.Text = "Difference"
				Label8.Text = "Invoice Amount"
				Label18.Text = "Difference"
				Label17.Text = "Amount by date"
				Frame3.Text = "Balances"
				Label19.Text = "Timetable Deb/Credits"
				Label16.Text = "Difference"
				Label9.Text = "Book K."
				Label13.Text = "Amount received"
				Label3.Text = "Rata amount"
				Label4.Text = "Debtor"
				Label5.Text = "Due Date"
				Label14.Text = "Inst. EXP."
				Label2.Text = "Date of Issue"
				Label1.Text = "B.Keeping"
				Label15.Text = "Date Paid"
			Case "ES"
				Label21.Text = "Planificar Efectivo Crédito"
				Frame2.Text = "Saldos"
				Label12.Text = "Factura Nr."
				Label11.Text = "Residuo para entrar"
				Label20.Text = "Cobrado exp."
				Label6.Text = "Monto cobradas"
				Label23.Text = "Cobrado PN"
				Label7.Text = "Cobrado- reg."
				Label22.Text = "Diferencia"
				Label8.Text = "Importe de la factura"
				Label18.Text = "Diferencia"
				Label17.Text = "Monto por fecha"
				Frame3.Text = "Saldos"
				Label19.Text = "Programación"
				Label16.Text = "Diferencia"
				Label9.Text = "Contabilidad"
				Label13.Text = "Importe recibida"
				Label3.Text = "Importe Rata"
				Label4.Text = "Deudor"
				Label5.Text = "Fecha De Vencimiento"
				Label14.Text = "Entrega V."
				Label2.Text = "Fecha de Emisión"
				Label1.Text = "P.Nota"
				Label15.Text = "Fecha de pago"
			Case "PO"
				Label21.Text = "Cash Préstamo Programação"
				Frame2.Text = "Saldos"
				Label12.Text = "Fatura Nr."
				Label11.Text = "Resíduo da ficha"
				Label20.Text = "Sacado EXP."
				Label6.Text = "Valores cobradas"
				Label23.Text = "Sacado PN"
				Label7.Text = "Reg sacado"
				Label22.Text = "Diferença"
				Label8.Text = "Valor da fatura"
				Label18.Text = "Diferença"
				Label17.Text = "Imp. Prazos"
				Frame3.Text = "Saldos"
				Label19.Text = "Períodos de pagamento"
				Label16.Text = "Diferença"
				Label9.Text = "Contab."
				Label13.Text = "Montante Afundado"
				Label3.Text = "Montante Rata"
				Label4.Text = "Devedor"
				Label5.Text = "Data De Validade"
				Label14.Text = "Parcela Exp."
				Label2.Text = "Data de emissão"
				Label1.Text = "P.Nota"
				Label15.Text = "Data pago"
			Case "FR"
				Label21.Text = "Annexe  Cash Crédit"
				Frame2.Text = "Soldes"
				Label12.Text = "Facture Nr."
				Label11.Text = "Résidus  de fiche"
				Label20.Text = "Collection de    tr. EXP."
				Label6.Text = "Montants Encaissé"
				Label23.Text = "Encaissè PN"
				Label7.Text = "Reg Collection de tr."
				Label22.Text = "Différence"
				Label8.Text = "Montant de la    facture"
				Label18.Text = "Différence"
				Label17.Text = "Imp. Délais"
				Frame3.Text = "Soldes"
				Label19.Text = "Calendrier"
				Label16.Text = "Différence"
				Label9.Text = "Comptab."
				Label13.Text = "Imp. Coulé"
				Label3.Text = "Montant rata"
				Label4.Text = "Débiteur"
				Label5.Text = "Date D'Expiration"
				Label14.Text = "Tranche EXP"
				Label2.Text = "Date de publication"
				Label1.Text = "Contab."
				Label15.Text = "Payée Date"
			Case Else
				Label21.Text = "Incassi Crediti Scadenziario"
				Frame2.Text = "Saldi"
				Label12.Text = "Fattura Nr."
				Label11.Text = "Residuo da registrare"
				Label20.Text = "Incassi Scad."
				Label6.Text = "Importi Incassati"
				Label23.Text = "Incassi PN"
				Label7.Text = "Incasso da reg."
				Label22.Text = "Differenza"
				Label8.Text = "Importo fattura"
				Label18.Text = "Differenza"
				Label17.Text = "Imp. Scadenze"
				Frame3.Text = "Saldi"
				Label19.Text = "Scadenziario"
				Label16.Text = "Differenza"
				Label9.Text = "Contabile"
				Label13.Text = "Imp. Incassato"
				Label3.Text = "Importo Rata"
				Label4.Text = "Debitore"
				Label5.Text = "Data Scadenza"
				Label14.Text = "Rata Scad."
				Label2.Text = "Data emissione"
				Label1.Text = "P.Nota"
				Label15.Text = "Data Pagato"
		End Select



	End Sub
End Class
