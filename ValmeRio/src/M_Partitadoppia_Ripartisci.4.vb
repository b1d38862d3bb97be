' Splits one double-entry transaction across projects. When the form is shown, it reads every
' PartitaDoppia row of Id_Transazione and totals their debits and credits in local and euro
' amounts. It puts the net amount on the debit or credit origin field and fills the site and
' project combos. Calcola_balance then compares that amount with the total held in this computer's
' templgg table. Module-level state such as C_Sede, C_Valuta and ImportoDaRipartire carries values
' between these routines, and Azzera clears the entry fields and selected ids.
Imports ADODB

Partial Class M_Partitadoppia_Ripartisci
	Inherits System.Windows.Forms.Form
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		' Delete, with Shift not held, clears the selected project id and leaves the combo text as
		' typed.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_Progetto = 0
		End If
		
		' F8 narrows the list to open projects whose short title contains the typed text. It then
		' shows the title of C_Progetto again and selects it, so the next keystroke replaces it.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") <> 0 Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			CaricaCB(DcProgetto, sql, "titolobreve", "id")
			
			' From here a failing lookup or assignment is skipped, so the handler still reaches
			' the text selection.
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		
		' F9 lists every project, closed ones included, ordered by short title.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			
			sql = sql & vbCrLf & "    order by titolobreve"
			
			CaricaCB(DcProgetto, sql, "titolobreve", "id")

			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub

	Private Sub M_Partitadoppia_Ripartisci_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
	End Sub
	
	Private Sub M_Partitadoppia_Ripartisci_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		On Error Resume Next
		' The grid keeps a 29-unit margin to the form's right edge.
		DataGrid1.Width = Me.Width - 29
		Label21.Width = Me.Width
		' Only X is changed. The label was just made as wide as the form, so an 800-wide form
		' gives 400 - 400 = 0.
		Label21.SetBounds((Me.Width / 2) - (Label21.Width / 2), Label21.Top, 0, 0, Windows.Forms.BoundsSpecified.X)
	End Sub
	
	Private Sub M_Partitadoppia_Ripartisci_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
		TraduciFormM_partitadoppia_Ripartisci()
		
		' Clears this computer's temp table, named with NomePc, before anything is loaded.
		EseguiSqlComm("delete  from templgg" & NomePc)
		
		Close_rrcd()
		Errore = False
		Non_Possibile = False
		
		' Without a transaction id there is nothing to split, so Errore is set and the form
		' closes.
		If IsNt(Id_Transazione) Then
			Errore = True
			Close()
			Exit Sub
		End If
		
		' Shows the stored number and site first; the loop below overwrites them from the rows.
		Nrmov.Text = N_transizioneRipartita
		C_Sede = Sede_PassaggioRipartita
		On Error Resume Next
		If UsaSedeAmm() = True Then
			ComboSedeAmm.Visible = True
			Label24.Visible = True
		Else
			ComboSedeAmm.Visible = False
			Label24.Visible = False
		End If
		
		EseguiSqlComm("delete from templgg" & NomePc)
		Cursor = System.Windows.Forms.Cursors.Default
		C_Donor = 0
		tblinput1 = "SELECT * FROM PartitaDoppia WHERE  "
		tblinput1 = tblinput1 & " idtransazione = "
		tblinput1 = tblinput1 & Id_Transazione
		' Opens a static cursor with optimistic locking (ADO values 3, 3) over every row of the
		' transaction.
		rrcd4.Open(tblinput1, cn, 3, 3)
		LocaleDare = 0
		LocaleAvere = 0
		SedeDare = 0
		SedeAvere = 0
		On Error Resume Next
		
		' Each row adds to the four running totals. The origin fields are overwritten on each row,
		' so the last row's project, dates, currency and sites remain. Any row that carries a
		' contact marks the transaction as one that cannot be split.
		While Not rrcd4.EOF
			If Not IsNt(rrcd4.Fields("idContatto").Value) Then
				Non_Possibile = True
			End If
			C_progettoOrigine = rrcd4.Fields("idprogetto").Value
			C_progettorendicontoOrigine = rrcd4.Fields("idprogettorendiconto").Value
			C_SedeCompetenzaOrigine = rrcd4.Fields("idsedecompetenza").Value
			DataOrigine.Text = rrcd4.Fields("dataTransazione").Value
			DatareportOrigine.Text = rrcd4.Fields("DataReport").Value
			C_ValutaOrigine = rrcd4.Fields("IdValuta").Value
			C_sedeAmmOrigine = rrcd4.Fields("idsedeamm").Value
			If Not IsNt(C_sedeAmmOrigine) Then
				C_SedeAmm = C_sedeAmmOrigine
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
				sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
			End If
			LocaleDare = LocaleDare + rrcd4.Fields("importodepositi").Value
			LocaleAvere = LocaleAvere + rrcd4.Fields("importoprelievi").Value
			SedeDare = SedeDare + rrcd4.Fields("eurodepositi").Value
			SedeAvere = SedeAvere + rrcd4.Fields("europrelievi").Value
			On Error Resume Next
			
			If Not IsNt(rrcd4.Fields("Badge").Value) Then
				N_Badge = rrcd4.Fields("Badge").Value
			End If
			Nrmov.Text = rrcd4.Fields("numerotransazione").Value
			N_transizioneRipartita = rrcd4.Fields("numerotransazione").Value
			Sede_PassaggioRipartita = rrcd4.Fields("idsede").Value
			Nrmov.Text = N_transizioneRipartita
			C_Sede = Sede_PassaggioRipartita
			rrcd4.MoveNext()
		End While
		C_Valuta = C_ValutaOrigine
		ImportoDaRipartire = 0
		' The local-currency net is used, and the euro net serves only as a fallback when that
		' check fails. For example, deposits of 200 and withdrawals of 50 give 150.
		If Not IsNt(LocaleDare - LocaleAvere) Then
			ImportoDaRipartire = LocaleDare - LocaleAvere
		Else
			ImportoDaRipartire = SedeDare - SedeAvere
		End If
		rrcd4.Close()
		
		If Not IsNt(ImportoDaRipartire) Then
			TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
			PropOrigine.Text = FormatNumber(100, 2)
		Else
			TotaleOriginale.Text = FormatNumber(0, 2)
			PropOrigine.Text = FormatNumber(0, 2)
		End If
		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		
		On Error Resume Next
		If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
			C_SedeAmm = C_sedeAmmOrigine
		End If
		
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		SedeCompetenzaOrigine.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)
		
		Variabile_passaggio = C_Sede
		
		' Currency 1001 selects the euro columns for the title and the query, and any other id
		' selects the local-currency columns. Both queries keep DataReport at column 7.
		If C_ValutaOrigine = 1001 Then
			Label21.Text = "Ripartizione importo ai progetti" & " - " & "Euro"
			Stringa_sql = "SELECT partitadoppia.IDTransazione,  gruppicoge.BudgetItem  , conti.NomeConto , partitadoppia.Description, partitadoppia.Ref_Nr, partitadoppia.euroDepositi, partitadoppia.euroPrelievi, partitadoppia.DataReport"
			Stringa_sql = Stringa_sql & " FROM (partitadoppia LEFT JOIN Conti ON partitadoppia.IDConto = Conti.IdConto) left JOIN gruppicoge ON partitadoppia.idGruppo = gruppicoge.IDGruppo "
		Else
			Label21.Text = "Ripartizione importo ai progetti" & " - " & "Importi in Valuta"
			Stringa_sql = "SELECT "
			Stringa_sql = Stringa_sql & " partitadoppia.IDTransazione,  "
			Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem, "
			Stringa_sql = Stringa_sql & " conti.NomeConto , "
			Stringa_sql = Stringa_sql & " partitadoppia.Description, "
			Stringa_sql = Stringa_sql & " partitadoppia.Ref_Nr, "
			Stringa_sql = Stringa_sql & " partitadoppia.importoDepositi, "
			Stringa_sql = Stringa_sql & " partitadoppia.importoPrelievi, "
			Stringa_sql = Stringa_sql & " partitadoppia.DataReport"
			Stringa_sql = Stringa_sql & " FROM (partitadoppia LEFT JOIN Conti ON "
			Stringa_sql = Stringa_sql & " partitadoppia.IDConto = Conti.IdConto) "
			Stringa_sql = Stringa_sql & " left JOIN gruppicoge ON "
			Stringa_sql = Stringa_sql & " partitadoppia.idGruppo = gruppicoge.IDGruppo "
		End If
		Stringa_sql = Stringa_sql & "  where partitadoppia.idtransazione=" & Id_Transazione
		
		Dim rs As Recordset
		' Reuses the shared rrcd30 object; setting rs to Nothing drops only the local reference.
		rs = rrcd30
		rs.Open(Stringa_sql, cn, 3, 3)
		If Not rs.EOF Then
			Data_report.Text = rs.Fields(7).Value
			N_riga = rs.Fields("IDTransazione").Value
		End If
		rs.Close()
		rs = Nothing
		
		CaricaCB(DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "titolobreve", "id")
		
		On Error Resume Next
		ProgettoOrigine.Text = CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)

		VisualizzaOrigine()
		Riga.Text = Id_Transazione
		N_riga = 0
		Me.Visible = True
		
		DareOrigine.Text = "0,00"
		AvereOrigine.Text = "0,00"
		
		' The sign picks the side. A net of 150 becomes credit 150, a net of -150 becomes debit
		' 150, and zero goes to the debit side as 0.
		If ImportoDaRipartire > 0 Then
			AvereOrigine.Text = ImportoDaRipartire
		Else
			DareOrigine.Text = ImportoDaRipartire * -1
		End If
		
		' Runs before the Non_Possibile check, so the balance fields are filled even when the form
		' then closes.
		Calcola_balance()
		If IsNt(DareOrigine.Text) Then
			DareOrigine.Enabled = False
		End If
		If IsNt(AvereOrigine.Text) Then
			AvereOrigine.Enabled = False
		End If
		
		' When any row had a contact, S_InfoSoloRipSpese is shown, Errore is set and the form
		' closes.
		If Non_Possibile = True Then
			MsgBox(S_InfoSoloRipSpese)
			
			Errore = True
			Close()
			Exit Sub
		End If
		' Runs only after the origin setup and contact check; Stringa then holds this computer's
		' temp table name.
		CaricaTempRipartizioniBis()
		Stringa = "TempLgg" & NomePc
		C_Valuta = C_ValutaOrigine
		
		DataOrigine.Focus()
		Dim data As Date
		data = DataOrigine.Text
		Dim datareport As Date
		datareport = DatareportOrigine.Text
		' When ControllaDate rejects the dates, DataInizioElaborazione runs and both dates move to
		' the day after DataDef. DateSerial rolls a day past month end into the next month.
		If ControllaDate(data, datareport, C_progettoOrigine, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			DataInizioElaborazione()
			DataOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
			DatareportOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
		End If
	End Sub
	
	''' <summary>
	''' Resets the row entry fields and ids. C_SedeAmm becomes 0 before the admin site combo text is
	''' looked up for it.
	''' </summary>
	Private Sub Azzera()
		DcBItem.Text = ""
		Description.Text = ""
		C_Conto = 0
		C_Contatto = 0
		C_IdGruppo = 0
		C_SedeAmm = 0
		C_Donor = 0
		Text1.Text = ""
		DataCombo2.Text = ""
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
	End Sub
	
	''' <summary>
	''' Recomputes the balance between the origin amount and the total in the temp table. SedeDare
	''' and SedeAvere are reused here for the entered origin fields, which replaces the euro totals
	''' set in Shown.
	''' </summary>
	Private Sub Calcola_balance()
		avere.Text = FormatNumber(0, 2)
		Dare.Text = FormatNumber(0, 2)
		SedeDare = CDec(DareOrigine.Text) + 0
		SedeAvere = CDec(AvereOrigine.Text) + 0
		' Compares against the amount as positive and then restores its sign, so later calls check
		' the debit again; an entered debit above it is reset to the full amount.
		If ImportoDaRipartire < 0 Then
			ImportoDaRipartire = ImportoDaRipartire * -1
			If SedeDare > ImportoDaRipartire Then
				MsgBox(S_WrongAmount)
				DareOrigine.Text = FormatNumber(ImportoDaRipartire, 2)
				DareOrigine.Enabled = True
				DareOrigine.Focus()
			End If
			ImportoDaRipartire = ImportoDaRipartire * -1
		Else
			If SedeAvere > ImportoDaRipartire Then
				MsgBox(S_WrongAmount)
				AvereOrigine.Text = FormatNumber(ImportoDaRipartire, 2)
				AvereOrigine.Enabled = True
				AvereOrigine.Focus()
			End If
		End If
		' Keeps only one origin side non-zero. If the debit field passes the check the credit is
		' zeroed, and the debit is zeroed if the credit passes.
		If Not IsNt(DareOrigine.Text) Then
			AvereOrigine.Text = FormatNumber(0, 2)
		End If
		If Not IsNt(AvereOrigine.Text) Then
			DareOrigine.Text = FormatNumber(0, 2)
		End If
		
		Dim rs As New Recordset
		Dim sede_d, sede_a As Double
		Dim rs2 As Recordset
		
		' If both fields still pass, focus returns to the debit field and no totals are computed.
		If Not IsNt(DareOrigine.Text) And Not IsNt(AvereOrigine.Text) Then
			DareOrigine.Focus()
			Exit Sub
		Else
			' Whichever origin side is set is shown in avere.
			If Not IsNt(DareOrigine.Text) Then
				avere.Text = FormatNumber(DareOrigine.Text, 2)
			End If
			If Not IsNt(AvereOrigine.Text) Then
				avere.Text = FormatNumber(AvereOrigine.Text, 2)
			End If
			If C_Valuta = 1001 Then
				rs.Open("SELECT Sum(euroDepositi-euroPrelievi) AS Euro FROM templgg" & NomePc, cn, 3, 3)
			Else
				rs.Open("SELECT Sum(importoDepositi-importoPrelievi) AS valuta FROM templgg" & NomePc, cn, 3, 3)
			End If
			If Not IsNt(rs.Fields(0).Value) Then
				Dare.Text = FormatNumber(rs.Fields(0).Value, 2)
			Else
				Dare.Text = "0,00"
			End If
			rs.Close()
			' For example, a temp total of 100 against an origin amount of 150 gives a balance of
			' -50.
			sede_d = CDec(Dare.Text) + 0
			sede_a = CDec(avere.Text) + 0
			Totale = sede_d - sede_a
			saldoeuro.Text = FormatNumber(Totale, 2)
			
			sql = "SELECT     "
			sql = sql & vbCrLf & " SUM(ImportoPrelievi - ImportoDepositi) AS Valuta,"
			sql = sql & vbCrLf & " SUM(EuroPrelievi - EuroDepositi) AS Euro"
			
			sql = sql & vbCrLf & " FROM         "
			
			' Text2 gets the reversed net (withdrawals minus deposits) of the TempLggBis rows that
			' point at their own transaction and site, limited to the origin account
			' C_ContoOrigine.
			sql = sql & vbCrLf & "TempLggBis" & NomePc
			sql = sql & vbCrLf & " where   NumeroTransazioneStorno=NumeroTransazione and IdSedeStorno=IdSede"
			
			sql = sql & vbCrLf & " and idconto = " & C_ContoOrigine
			
			rs2 = New ADODB.Recordset
			' Errors in this query resume at the next statement, so Text2 keeps 0,00 if the read
			' fails.
			On Error GoTo errore2
			Text2.Text = "0,00"
			With rs2
				.Open(sql, cn, 3, 3)
				If Not .EOF Then
					If C_Valuta = 1001 Then
						Text2.Text = FormatNumber(.Fields("Euro").Value, 2)
					Else
						Text2.Text = FormatNumber(.Fields("Valuta").Value, 2)
					End If
				End If
				.Close()
			End With
			' Leaves before the handler label, so normal flow never enters it.
			Exit Sub
			
errore2:
			Resume Next
		End If
	End Sub
End Class
