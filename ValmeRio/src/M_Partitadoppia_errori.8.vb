' Loads one row of the partitadoppia table into this form's edit controls, in two ways. Button5
' takes the grid's selected row and calls VisualizzaDivert, which shows the row with deposit and
' withdrawal amounts swapped and then zeroes N_riga. Visualizza_errore finds a row on its own from
' N_transizione, C_Sede and C_ProgettoRendiconto, shows it unswapped, and leaves N_riga on that
' row's id. Both methods fill form-level fields (C_Conto, C_Contatto, C_SedeAmm, C_Valuta,
' C_Progetto, Id_Badge, N_Badge and others) and turn ids into display text through
' CaricaValoriControlli.CaricaValore. Pressing Delete in the account box clears the chosen
' account.
Partial Friend Class M_Partitadoppia_errori
	Inherits System.Windows.Forms.Form


	Private Sub VisualizzaDivert()
		' An empty first cell ends the method before any control or field has been cleared.
		If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) = True Then
			Exit Sub
		End If
		Dim rrd As New ADODB.Recordset
		' From here on, a failing line (for example a null column assigned to a Text property) is
		' skipped and the next line runs. The row's own fields are cleared first; the fields Aggiorna
		' writes to every row of the transaction (dates, administrative office) keep the value shown.
		On Error Resume Next
		N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
		If IsNothing.IsNt(N_riga) = True Then
			Exit Sub
		End If
		' The row is opened with ADO cursor type 1 and lock type 2 (keyset, pessimistic) and is
		' only read here.
		rrd.Open("Select * from partitadoppia where idtransazione=" & N_riga, cn, 1, 2)
		If IsNothing.IsNt(rrd.Fields("IdGruppo").Value) = False Then
			C_IdGruppo = rrd.Fields("IdGruppo").Value
		End If
		C_Conto = 0
		DcBItem.Text = ""
		C_Conto = rrd.Fields("idconto").Value
		' The account is shown as its name and report code, joined by a space in the SQL
		' expression passed to the lookup.
		DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		DataCombo2.Text = ""
		C_Contatto = 0
		If IsNothing.IsNt(rrd.Fields("idContatto").Value) = False Then
			C_Contatto = rrd.Fields("idContatto").Value
			DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If
		If IsNothing.IsNt(rrd.Fields("idsedeamm").Value) = False Then
			C_SedeAmm = rrd.Fields("idsedeamm").Value
			ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		DCValute.Text = ""
		C_Valuta = 0
		C_Valuta = rrd.Fields("IdValuta").Value
		DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
		DataFattura.Text = rrd.Fields("DataFattura").Value
		Data_report.Text = rrd.Fields("Datareport").Value
		NumeroFattura.Text = rrd.Fields("NumerofatturaAcquisto").Value
		' Divert loads the row to post its reverse (N_riga is cleared below, so the save adds a new
		' row): deposits go to the withdrawal fields and withdrawals to the deposit fields.
		Importoprelievi.Text = FormatNumber(rrd.Fields("importodepositi").Value, 2)
		Importodepositi.Text = FormatNumber(rrd.Fields("importoprelievi").Value, 2)
		Europrelievi.Text = FormatNumber(rrd.Fields("eurodepositi").Value, 2)
		Eurodepositi.Text = FormatNumber(rrd.Fields("europrelievi").Value, 2)
		C_descrizione = ""
		Description.Text = ""
		Ref_Nr.Text = ""
		C_descrizione = rrd.Fields("Description").Value
		Description.Text = rrd.Fields("Description").Value
		Ref_Nr.Text = rrd.Fields("Ref_Nr").Value
		NrPr.Text = ""
		Quantita.Text = ""
		If IsDBNull(rrd.Fields("NrPr").Value) = False Then
			NrPr.Text = rrd.Fields("NrPr").Value
		End If
		If IsDBNull(rrd.Fields("Quantita").Value) = False Then
			Quantita.Text = rrd.Fields("Quantita").Value
		End If
		' C_progettorendiconto_old holds the row's reporting project separately, so
		' C_ProgettoRendiconto is not changed by the load.
		C_Progetto = rrd.Fields("idprogetto").Value
		C_progettorendiconto_old = rrd.Fields("idprogettorendiconto").Value
		' Each check box reflects only whether the column counts as empty for IsNt, not which
		' value it holds.
		If IsNothing.IsNt(rrd.Fields("Spunta").Value) = True Then
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			Check1.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		If IsNothing.IsNt(rrd.Fields("definito").Value) = True Then
			Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			Check3.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		' Project and competence site are displayed from C_ProgettoRendiconto and C_SedeComp,
		' which this method never sets, so they show what the form already held. The
		' administrative site shows C_SedeAmm, which is the previous value when idsedeamm is
		' empty.
		DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "TitoloBreve", "id", C_ProgettoRendiconto)
		ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
		ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		Dim ss As String = ""
		If IsNothing.IsNt(rrd.Fields("idContatto").Value) = False Then
			C_Contatto = rrd.Fields("idContatto").Value
			DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If
		TestoBadge.Text = ""
		If IsNothing.IsNt(rrd.Fields("Badge").Value) = False Then
			ss = rrd.Fields("Badge").Value
			If IsNothing.IsNt(ss) = False Then
				' A badge string is turned into a contact id by F_IdBadge. Both the badge box and
				' the contact box then show the badge label followed by that contact's company
				' name, replacing the name set above.
				Id_Badge = F_IdBadge(ss)
				N_Badge = ss
				TestoBadge.Text = F_Badge(Id_Badge) & " " & CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
				DataCombo2.Text = F_Badge(Id_Badge) & " " & CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
				' Only for accounts where F_UsaBadge is true does the badge's contact replace the
				' row's idContatto in C_Contatto. Otherwise the contact box shows the badge, but
				' the contact field keeps the row's contact.
				If F_UsaBadge(C_Conto) = True Then
					C_Contatto = Id_Badge
				End If
			End If
		End If

		rrd.Close()
		N_riga = 0
	End Sub

	''' <summary>
	''' Looks up the first row of transaction N_transizione at site C_Sede that belongs to a
	''' different project above 10000001, and then loads it into the controls the same way the grid
	''' row is loaded.
	''' </summary>
	Private Sub Visualizza_errore()
		Dim rrd As New ADODB.Recordset
		On Error Resume Next

		Stringa_sql = "SELECT "
		Stringa_sql = Stringa_sql & " partitadoppia.idtransazione, "
		Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem , "
		Stringa_sql = Stringa_sql & " conti.NomeConto, "
		Stringa_sql = Stringa_sql & " partitadoppia.Description, "
		Stringa_sql = Stringa_sql & " partitadoppia.Ref_Nr, "
		Stringa_sql = Stringa_sql & " partitadoppia.importoDepositi,"
		Stringa_sql = Stringa_sql & " partitadoppia.importoPrelievi, "
		Stringa_sql = Stringa_sql & " partitadoppia.euroDepositi,"
		Stringa_sql = Stringa_sql & " partitadoppia.euroPrelievi,"
		Stringa_sql = Stringa_sql & " partitadoppia.DataReport, "
		Stringa_sql = Stringa_sql & " partitadoppia.idsede, "
		Stringa_sql = Stringa_sql & " partitadoppia.idprogetto, "
		Stringa_sql = Stringa_sql & " partitadoppia.spunta,"
		Stringa_sql = Stringa_sql & " partitadoppia.badge"
		Stringa_sql = Stringa_sql & " FROM "
		' Left joins keep a row even when it has no matching account or budget group.
		Stringa_sql = Stringa_sql & " (partitadoppia LEFT JOIN "
		Stringa_sql = Stringa_sql & " Conti ON partitadoppia.IDConto = Conti.IdConto) "
		Stringa_sql = Stringa_sql & " left JOIN gruppicoge ON partitadoppia.idGruppo =  "
		Stringa_sql = Stringa_sql & " gruppicoge.IDGruppo    "
		Stringa_sql = Stringa_sql & " where "
		Stringa_sql = Stringa_sql & " partitadoppia.NumeroTransazione=" & N_transizione & " and "
		Stringa_sql = Stringa_sql & " partitadoppia.idsede=" & C_Sede
		' Rows of the project being reported (C_ProgettoRendiconto) are excluded, so only rows
		' charged to another project are found.
		Stringa_sql = Stringa_sql & " and idprogetto <>  " & C_ProgettoRendiconto & " and idprogetto > 10000001  "

		' rrcd20 is a recordset shared with the rest of the class, so it is closed on both the
		' empty and the found path before the local recordset is opened.
		rrcd20.Open(Stringa_sql, cn, 1, 2)
		If rrcd20.EOF = True Then
			rrcd20.Close()
			Exit Sub
		End If

		On Error Resume Next
		N_riga = 0
		' Only the first returned idtransazione is used, even when several rows qualify.
		If IsNothing.IsNt(rrcd20.Fields(0).Value) = False Then
			N_riga = rrcd20.Fields(0).Value
		End If
		rrcd20.Close()
		If IsNothing.IsNt(N_riga) = True Then
			Exit Sub
		End If
		rrd.Open("Select * from partitadoppia where idtransazione=" & N_riga, cn, 1, 2)

		Dim ss As String = ""
		If IsNothing.IsNt(rrd.Fields("IdGruppo").Value) = False Then
			C_IdGruppo = rrd.Fields("IdGruppo").Value
		End If
		' Unlike VisualizzaDivert, every column here is checked before it is assigned. Controls
		' not cleared beforehand (invoice date and number, amounts, description, reference, NrPr,
		' quantity) keep their earlier text when the column is empty.
		C_Conto = 0
		DcBItem.Text = ""

		If IsNothing.IsNt(rrd.Fields("idconto").Value) = False Then
			C_Conto = rrd.Fields("idconto").Value
			DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		End If
		DataCombo2.Text = ""
		C_Contatto = 0
		If IsNothing.IsNt(rrd.Fields("idContatto").Value) = False Then
			C_Contatto = rrd.Fields("idContatto").Value
			DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If
		If IsNothing.IsNt(rrd.Fields("idsedeamm").Value) = False Then
			C_SedeAmm = rrd.Fields("idsedeamm").Value
			If IsNothing.IsNt(C_SedeAmm) = False Then
				ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
		End If
		DCValute.Text = ""
		C_Valuta = 0
		If IsNothing.IsNt(rrd.Fields("IdValuta").Value) = False Then
			C_Valuta = rrd.Fields("IdValuta").Value
			DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
		End If
		If IsNothing.IsNt(rrd.Fields("DataFattura").Value) = False Then
			DataFattura.Text = rrd.Fields("DataFattura").Value
		End If
		If IsNothing.IsNt(rrd.Fields("NumerofatturaAcquisto").Value) = False Then
			NumeroFattura.Text = rrd.Fields("NumerofatturaAcquisto").Value
		End If
		' IsNumeric skips null amounts, and deposits stay in the deposit fields, which is the
		' opposite of the divert load.
		If IsNumeric(rrd.Fields("importodepositi").Value) = True Then
			Importodepositi.Text = FormatNumber(rrd.Fields("importodepositi").Value, 2)
		End If
		If IsNumeric(rrd.Fields("importoprelievi").Value) = True Then
			Importoprelievi.Text = FormatNumber(rrd.Fields("importoprelievi").Value, 2)
		End If
		If IsNumeric(rrd.Fields("eurodepositi").Value) = True Then
			Eurodepositi.Text = FormatNumber(rrd.Fields("eurodepositi").Value, 2)
		End If
		If IsNumeric(rrd.Fields("europrelievi").Value) = True Then
			Europrelievi.Text = FormatNumber(rrd.Fields("europrelievi").Value, 2)
		End If
		If IsNothing.IsNt(rrd.Fields("Description").Value) = False Then
			C_descrizione = rrd.Fields("Description").Value
			Description.Text = rrd.Fields("Description").Value
		End If
		If IsNothing.IsNt(rrd.Fields("Ref_Nr").Value) = False Then
			Ref_Nr.Text = rrd.Fields("Ref_Nr").Value
		End If
		If IsDBNull(rrd.Fields("NrPr").Value) = False Then
			NrPr.Text = rrd.Fields("NrPr").Value
		End If
		If IsDBNull(rrd.Fields("Quantita").Value) = False Then
			Quantita.Text = rrd.Fields("Quantita").Value
		End If
		If IsNothing.IsNt(rrd.Fields("idprogetto").Value) = False Then
			C_Progetto = rrd.Fields("idprogetto").Value
		End If
		' This assignment is not guarded, so a null idprogettorendiconto raises an error that On
		' Error Resume Next passes over.
		C_progettorendiconto_old = rrd.Fields("idprogettorendiconto").Value
		If IsNothing.IsNt(rrd.Fields("Spunta").Value) = True Then
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			Check1.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		If IsNothing.IsNt(rrd.Fields("definito").Value) = True Then
			Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			Check3.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "TitoloBreve", "id", C_ProgettoRendiconto)
		ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
		ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		TestoBadge.Text = ""
		' Unlike VisualizzaDivert, F_UsaBadge is not consulted here, so C_Contatto keeps the row's
		' contact even when a badge is present.
		If IsNothing.IsNt(rrd.Fields("Badge").Value) = False Then
			ss = rrd.Fields("Badge").Value
			Id_Badge = F_IdBadge(ss)
			N_Badge = ss
			TestoBadge.Text = F_Badge(Id_Badge) & " " & CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
			DataCombo2.Text = F_Badge(Id_Badge) & " " & CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
		End If


		' N_riga is not reset, so it still identifies the loaded row after the method returns.
		rrd.Close()


	End Sub

	Private Sub DCBItem_KeyUp(sender As Object, e As KeyEventArgs) Handles DcBItem.KeyUp
		' KeyValue 46 is the Delete key; it clears both the chosen account id and its displayed
		' text.
		If e.KeyValue = 46 Then
			C_Conto = 0
			DcBItem.Text = ""
		End If
	End Sub

	Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
		If IsNothing.IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
		On Error Resume Next

		' PosDgv1 is set to 0 first. If the current row cannot be read, the failed assignment is
		' skipped and the field keeps 0 instead of an earlier row index.
		PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex : PosDgv1 = 0 : PosDgv1 = DataGrid2.CurrentRow.Index
		Me.Cursor = System.Windows.Forms.Cursors.Default

		' The grid's selected row is loaded reversed, and focus then moves to the account box so
		' the entry can be edited.
		VisualizzaDivert()

		Me.Cursor = System.Windows.Forms.Cursors.Default
		DcBItem.Focus()
	End Sub

End Class
