' Form handlers that check a start and end date typed by the user, then either prepare balance
' data and open a named report through AccessReport or hand over to another form. Each report
' handler follows the same order: check that both date texts pass IsNt and IsDate, call one or
' more Stampa or CaricaValori routines to fill the data, then pass Percorso_db and a report name
' to AccessReport. Which routine and report are used depends on which shared filter values are
' set: C_Progetto, C_Sede, Id_Area, C_Coord, C_Stato and C_Donor. None of these values is declared
' in this class, so changes made here, such as the assignment to C_Sede, last after the click
' ends.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

	Private Sub Command52_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command52.Click
		' A missing date shows S_NonCompleto and puts focus on DataInizio. Format is checked only
		' after presence, and CDate below is reached only after both IsDate tests pass, so the
		' date conversions cannot throw.
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		' A date in the wrong format exits with focus on that field and shows no message, unlike a
		' missing date.
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		Me.Cursor = Cursors.WaitCursor
		' A set C_Progetto takes priority: the project report runs whatever C_Sede or Id_Area
		' hold, and no other branch is tried.
		If Not IsNt(C_Progetto) Then
			StampaBilancioCeeProgValute(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", False, True)
			StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
			AccessReport(Percorso_db, "BilancioPr2018", 2)
			Me.Cursor = Cursors.Default
		Else
			' C_Sede is given 0 when IsNt holds for it, and the next test reads that value. Which
			' branch follows depends on how IsNt treats 0, and the new value stays after this
			' click.
			If IsNt(C_Sede) Then C_Sede = 0
			If Not IsNt(C_Sede) Then
				StampaBilancioMSC(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", True)
				StampaMovimentiSede(DataInizio.Text, DataFine.Text, "Euro")
				AccessReport(Percorso_db, "Bilancio2018MscHq", 2)
			Else
				If Not IsNt(Id_Area) Then
					StampaBilancioMSC(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", True)
					StampaMovimentiSede(DataInizio.Text, DataFine.Text, "Euro")
					AccessReport(Percorso_db, "Bilancio2018MscIA", 2)
				Else
					CreaTabellaBilanci()
					' When CheckCD is unchecked, the NoArea loader runs, RefreshLinks is called
					' and Bilancio2018Msc opens. When it is checked, the CD loader runs without
					' RefreshLinks and Bilancio2018MscCD opens.
					If Not (CheckCD.CheckState = CheckState.Checked) Then
						CaricaValoriBilanciNoArea("Euro", DataInizio.Text, DataFine.Text, False, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, False)
						RefreshLinksTable("EstrazioneBilancioProgetto")
						RefreshLinks()
						AccessReport(Percorso_db, "Bilancio2018Msc", 2)
					Else
						CaricaValoriBilanciNoAreaCD("Euro", DataInizio.Text, DataFine.Text, False, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, False)
						RefreshLinksTable("EstrazioneBilancioProgetto")
						AccessReport(Percorso_db, "Bilancio2018MscCD", 2)
					End If
				End If
			End If
			Me.Cursor = Cursors.Default
		End If
		' Resets the wait cursor on every path that reaches the end of the handler.
		Me.Cursor = Cursors.Default
	End Sub
	
	Private Sub Command56_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command56.Click
		' This report needs C_Progetto as well as both dates.
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Or IsNt(C_Progetto) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Or IsNt(C_Progetto) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		' When an area is selected, the project's IdAreaBil from AreaBilProgetti must equal
		' Id_Area. Otherwise the handler leaves without a message and no report runs.
		If Not IsNt(Id_Area) Then
			If Id_Area <> CaricaValore("AreaBilProgetti", "IdAreaBil", "idprogetto", C_Progetto) Then Exit Sub
		End If
		StampaBilancioProgetto(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro")
		StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
		If Not IsNt(Id_Area) Then
			AccessReport(Percorso_db, "BilancioProgettoValuta", 2)
		Else
			AccessReport(Percorso_db, "BilancioProgettoValuta", 2)
		End If
		Me.Cursor = Cursors.Default
	End Sub
	
	Private Sub Command62_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command62.Click
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		Me.Cursor = Cursors.WaitCursor
		If Not IsNt(C_Progetto) Then
			If Not IsNt(Id_Area) Then
				' The cursor is reset before this early exit because the wait cursor was already
				' set above.
				If Id_Area <> CaricaValore("AreaBilProgetti", "IdAreaBil", "idprogetto", C_Progetto) Then
					Me.Cursor = Cursors.Default
					Exit Sub
				End If
			End If
			StampaBilancioProgettoValuta(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", True, True)
			StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
			' Report choice when a project is set: BilancioPr if Id_Area is set, otherwise
			' BilancioPrHq if C_Sede is set, otherwise BilancioPr.
			If Not IsNt(Id_Area) Then
				AccessReport(Percorso_db, "BilancioPr", 2)
			Else
				If Not IsNt(C_Sede) Then
					AccessReport(Percorso_db, "BilancioPrHq", 2)
				Else
					AccessReport(Percorso_db, "BilancioPr", 2)
				End If
			End If
		Else
			' With no project, an area or a site both use StampaBilancioBisValuta with C_Sede and
			' the BilancioHqVal report. Only when neither is set is the balance table rebuilt and
			' filled from every filter.
			If Not IsNt(Id_Area) Then
				StampaBilancioBisValuta(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", True, True)
				StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
				AccessReport(Percorso_db, "BilancioHqVal", 2)
			Else
				If Not IsNt(C_Sede) Then
					StampaBilancioBisValuta(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", True, True)
					StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
					AccessReport(Percorso_db, "BilancioHqVal", 2)
				Else
					CreaTabellaBilanci()
					CaricaValoriBilanci("Euro", DataInizio.Text, DataFine.Text, True, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, True)
					RefreshLinks()
					AccessReport(Percorso_db, "BilancioVal", 2)
				End If
			End If
		End If
		Me.Cursor = Cursors.Default
	End Sub
	
	Private Sub Command63_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command63.Click
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		' Does not build a report. It opens MovimentiFiltri_Pd and hides this form instead of
		' closing it, so the form's controls keep their values.
		Call LoadForm("MovimentiFiltri_Pd", True)
		Me.Hide()
	End Sub
	
	Private Sub Command66_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command66.Click
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		' The data is always built the same way. Only the report name depends on the filters,
		' checked in this order: C_Sede, C_Stato, C_Donor, Id_Area, then the default. For example,
		' with both C_Sede and C_Stato set, BilancioVerificaBisHq opens.
		StampaBilVer(CDate(DataInizio.Text), CDate(DataFine.Text), False, "Euro")
		If Not IsNt(C_Sede) Then
			AccessReport(Percorso_db, "BilancioVerificaBisHq", 2)
		Else
			If Not IsNt(C_Stato) Then
				AccessReport(Percorso_db, "BilancioVerificaBisSt", 2)
			Else
				If Not IsNt(C_Donor) Then
					AccessReport(Percorso_db, "BilancioVerificaBisDo", 2)
				Else
					If Not IsNt(Id_Area) Then
						AccessReport(Percorso_db, "BilancioValutaBisIA", 2)
					Else
						AccessReport(Percorso_db, "BilancioValutaBis", 2)
					End If
				End If
			End If
		End If
		Me.Cursor = Cursors.Default
	End Sub
	
	
	Private Sub Command69_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command69.Click
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		Me.Cursor = Cursors.WaitCursor
		If Not IsNt(C_Progetto) Then
			' Unlike the similar call in Command52, this passes True as the fifth argument, skips
			' StampaMovimentiSede and opens the Curr report.
			StampaBilancioCeeProgValute(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", True, True)
			AccessReport(Percorso_db, "BilancioPr2018Curr", 2)
			Me.Cursor = Cursors.Default
			Me.Cursor = Cursors.Default
		Else
			If Not IsNt(C_Sede) Then
				StampaBilancioSede(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro")
				StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
				AccessReport(Percorso_db, "Bilancio2018ValutaHq", 2)
			Else
				' A coordination filter with no site uses the same routine and report as the site
				' branch, still passing C_Sede.
				If Not IsNt(C_Coord) Then
					StampaBilancioSede(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro")
					StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
					AccessReport(Percorso_db, "Bilancio2018ValutaHq", 2)
				Else
					If Not IsNt(Id_Area) Then
						StampaBilancioSede(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro")
						StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
						AccessReport(Percorso_db, "Bilancio2018ValutaIA", 2)
					Else
						CreaTabellaBilanci()
						CaricaValoriBilanciNoArea("Euro", DataInizio.Text, DataFine.Text, True, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, False)
						RefreshLinks()
						AccessReport(Percorso_db, "Bilancio2018Valuta", 2)
					End If
				End If
			End If
			Me.Cursor = Cursors.Default
		End If
		Me.Cursor = Cursors.Default
	End Sub
	
	Private Sub Command70_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command70.Click
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(Id_Valuta) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		' Because the tests are joined with And, the handler stops only when IsNt holds for both
		' C_Stato and C_Progetto; either one being set is enough to continue. Id_Valuta must also
		' be set.
		If IsNt(C_Stato) And IsNt(C_Progetto) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(Id_Valuta) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataInizio.Text) Then
			DataInizio.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			DataFine.Focus()
			Exit Sub
		End If
		' Fills the movement data first, then opens movimenti_bilancioDettagliati and hides this
		' form, in that order.
		StampaMovimentiLoco(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
		Call LoadForm("movimenti_bilancioDettagliati", True)
		Me.Hide()
	End Sub
End Class
