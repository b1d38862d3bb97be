' Form that builds a summary of the rows that were split off from one origin transaction, deletes
' a set of ledger transactions, and checks the dates typed for a new entry and for its origin.
' Command13 drops and rebuilds the temporary table RiepilogoRipartizioni. It fills that table from
' PartitaDoppiaRipartizioni joined with partitadoppia and conti, then hands it to AccessReport.
' Command2 deletes from partitadoppia every transaction listed in DataGrid1, refreshes through
' Aggiorna and closes the form. The date and combo handlers move focus in a fixed chain, for
' example DataOrigine, then DatareportOrigine, then DescrizioneOrigine, which ends in
' SalvataggioStorno. Those handlers share module-level state such as C_Conto, C_Contatto, N_Badge
' and the project and site variables passed to ControllaDate.
Partial Friend Class M_RipartisciCor
	Inherits System.Windows.Forms.Form
	Public WithEvents Data_report As System.Windows.Forms.TextBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	''' <summary>
	''' DataOrigine and DatareportOrigine hold the date and the report date of the origin
	''' transaction, in the same way that Data and Data_report hold them for the current one.
	''' </summary>
	Public WithEvents DataOrigine As System.Windows.Forms.TextBox
	Public WithEvents DatareportOrigine As System.Windows.Forms.TextBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView

	''' <summary>
	''' Does nothing when IsNothing.IsNt treats N_transizione as empty, so an origin transaction
	''' must be chosen before the summary can be built.
	''' </summary>
	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		If IsNothing.IsNt(N_transizione) Then Exit Sub
		Cursor = System.Windows.Forms.Cursors.AppStarting
		' From here on any failing statement is skipped rather than raised. The first drop relies
		' on this when the temporary table does not exist yet.
		On Error Resume Next
		ApriDbSede.Apri_SCTemp()
		
		
		' Dropping and recreating the table gives each run an empty RiepilogoRipartizioni, so rows
		' from an earlier origin transaction never mix into the report.
		sql = " drop TABLE RiepilogoRipartizioni"
		EseguiSqlCommTmp(sql)
		sql = " CREATE TABLE RiepilogoRipartizioni"
		sql = sql & vbCrLf & " ("
		sql = sql & vbCrLf & " IDAutonumber int not NULL identity(1,1),"
		sql = sql & vbCrLf & " idtransazione int NULL,"
		sql = sql & vbCrLf & " NumeroTransazione int NULL,"
		sql = sql & vbCrLf & " IdSede int NULL,"
		sql = sql & vbCrLf & " NumeroTransazioneOrigine int NULL,"
		sql = sql & vbCrLf & " IdSedeOrigine int NULL,"
		sql = sql & vbCrLf & " IdConto int NULL,"
		sql = sql & vbCrLf & " Importo Decimal (18,2) NULL ,"
            sql = sql & vbCrLf & " DataTransazione smalldatetime NULL,"
            sql = sql & vbCrLf & " Descrizione nvarchar(100) NULL"
            sql = sql & vbCrLf & " )"
		EseguiSqlCommTmp(sql)
		
            ' Adds idtransazione and Descrizione for a table that lacks them. When CREATE already
            ' made the columns, the ALTER errors and On Error Resume Next carries on to the next
            ' statement.
            sql = " alter TABLE RiepilogoRipartizioni"
            sql = sql & vbCrLf & " add idtransazione int NULL"
		EseguiSqlCommTmp(sql)

            sql = " alter TABLE RiepilogoRipartizioni"
            sql = sql & vbCrLf & " add Descrizione nvarchar(100) NULL"
		EseguiSqlCommTmp(sql)
		
		
		' Adds up deposits minus withdrawals for each group of description, split transaction,
		' site, origin, date and account. For example, deposits of 100 and withdrawals of 30 give
		' Importo 70. HAVING keeps only groups whose origin matches N_transizione and
		' Sede_Passaggio and whose account has IdMastro 1 or 4. Both values are written straight
		' into the SQL text.
		sql = "SELECT "
            sql = sql & vbCrLf & " partitadoppia.Description,"
		sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Importo,"
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazione, "
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede, "
            sql = sql & vbCrLf & " PartitaDoppia.idtransazione, "
            sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine ,"
            sql = sql & vbCrLf & " partitadoppia.dataTransazione, "
		sql = sql & vbCrLf & " conti.idconto, "
		sql = sql & vbCrLf & " conti.IdMastro"
		sql = sql & vbCrLf & " FROM         PartitaDoppiaRipartizioni "
		sql = sql & vbCrLf & " INNER JOIN partitadoppia "
		sql = sql & vbCrLf & " ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione "
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede = partitadoppia.IdSede "
		sql = sql & vbCrLf & " INNER JOIN conti "
            sql = sql & vbCrLf & " ON partitadoppia.IDConto = conti.IdConto"
            sql = sql & vbCrLf & " GROUP BY partitadoppia.Description, "
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazione, "
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
		sql = sql & vbCrLf & " PartitaDoppia.Description, "
            sql = sql & vbCrLf & " PartitaDoppia.idtransazione, "
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine, "
		sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine, "
            sql = sql & vbCrLf & " partitadoppia.DataTransazione, "
		sql = sql & vbCrLf & " conti.IdConto,"
		sql = sql & vbCrLf & " conti.IdMastro"
		sql = sql & vbCrLf & " HAVING "
		sql = sql & vbCrLf & " NumeroTransazioneOrigine = " & N_transizione
		sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_Passaggio
		sql = sql & vbCrLf & " AND (conti.IdMastro = 1 OR conti.IdMastro = 4)"
		
		' The target table is opened on the temporary connection cn_temp with a keyset cursor and
		' pessimistic locking, so AddNew and Update can append rows. The source query runs on the
		' main connection cn.
		rrcd1.Open("RiepilogoRipartizioni", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		Dim rrds As ADODB.Recordset
		rrds = rrcd0
      rrds.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Dim incremento3 As Double
		Dim contatore3 As Double
      ' MoveLast is called before RecordCount so that the keyset count is complete. The step per
      ' row is Maximum divided by that count; with Maximum 100 and 8 rows each row adds 12.5.
      ' MoveFirst then rewinds for the copy loop.
      If rrds.EOF = False Then
           ProgressBar1.Visible = True
            rrds.MoveLast()
            incremento3 = ProgressBar1.Maximum / rrds.RecordCount
            contatore3 = 0
            rrds.MoveFirst()
        End If
		Do While rrds.EOF = False
			rrcd1.AddNew()
			
                rrcd1.Fields("idtransazione").Value = rrds.Fields("idtransazione").Value
			rrcd1.Fields("idsede").Value = rrds.Fields("idsede").Value
			rrcd1.Fields("numerotransazione").Value = rrds.Fields("numerotransazione").Value
			rrcd1.Fields("Numerotransazioneorigine").Value = rrds.Fields("Numerotransazioneorigine").Value
                ' Only the first 60 characters of the ledger description are copied into
                ' Descrizione.
                rrcd1.Fields("descrizione").Value = Mid(rrds.Fields("Description").Value, 1, 60)
			rrcd1.Fields("idsedeorigine").Value = rrds.Fields("idsedeorigine").Value
			rrcd1.Fields("idconto").Value = rrds.Fields("idconto").Value
			rrcd1.Fields("Importo").Value = rrds.Fields("Importo").Value
                rrcd1.Fields("dataTransazione").Value = rrds.Fields("dataTransazione").Value
			rrcd1.Update()
            	
			' Restarts the counter at 0 when the next step would pass Maximum, so
			' ProgressBar1.Value never goes out of range. With 8 steps of 12.5 the last row lands
			' exactly on 100.
			If contatore3 + incremento3 > ProgressBar1.Maximum Then
				contatore3 = 0
				
			End If
			contatore3 = contatore3 + incremento3
			
			' CInt rounds the fractional counter. For example, 37.5 becomes 38 (banker's rounding
			' to even).
			ProgressBar1.Value = CInt(contatore3)
			
			rrds.MoveNext()
			
		Loop 
		
			rrds.Close()
                rrds = Nothing
		rrcd1.Close()
			
			
			
		On Error Resume Next
		Cursor = System.Windows.Forms.Cursors.AppStarting
		
		' The report is run on the database at Percorso_db using the freshly filled table as its
		' source. The cursor is reset only after that call returns.
		AccessReport(Percorso_db, "RiepilogoRipartizioni", 2)
		Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Deletes the transactions shown in the grid, but only after the amount and balance checks
	''' below pass.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		' Exits only when both Dare and avere are empty. One filled side is enough to go on.
		If IsNothing.IsNt(Dare.Text) And IsNothing.IsNt(avere.Text) Then Exit Sub
		' A PropStorno value above 100 is refused. Exactly 100 is accepted.
		If CDec(PropStorno.Text) > 100 Then
            MsgBox(S_WarnNonConsentito)
			Exit Sub
		End If
		
		' A non-zero saldoeuro blocks the deletion. The user is sent back to Data, and
		' Prepara_inserimento resets the entry.
		If CDbl(saldoeuro.Text) <> 0 Then
        MsgBox(S_WrongBalance)
		Data.Focus()
		Prepara_inserimento()
		Exit Sub
		End If
		
		On Error Resume Next
		
            Ridimensiona()
            If DataGrid1 Is Nothing Then Exit Sub
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
		
            C_rig = 0
		' Runs one DELETE per grid row, matched on numerotransazione and idsede, until C_rig
		' reaches the row count. A grid with 3 rows issues 3 deletes, for C_rig 0, 1 and 2.
		Do Until C_rig = DataGrid1.Rows.Count
			sql = "delete from partitadoppia"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
			
			EseguiSqlComm(sql)
			
			C_rig = C_rig + 1
		Loop 
            Ridimensiona()
            C_rig = 0
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Aggiorna runs after all deletes so the refreshed data no longer contains them. The
            ' form then closes.
            Aggiorna()
            Cursor = System.Windows.Forms.Cursors.Default
            Close()
	End Sub
	''' <summary>
	''' Runs two checks on Data. DataDefinitivaLeggi must accept the date, and ControllaDate must
	''' accept it together with Data_report for C_ProgettoRendiconto and Sede_PassaggioRipartita.
	''' Either failure shows S_WrongDate and returns focus to Data. An empty Data or Data_report
	''' ends the check silently.
	''' </summary>
	Private Sub Controlla_data()
	
		Dim Risultato As Boolean
	
		
		If IsNothing.IsNt(Data.Text) Then Exit Sub
	
		'Controllo se la data è corretta
		
		Risultato = DataDefinitivaLeggi(CDate(Data.Text))
		Select Case Risultato
			Case False
			GoTo Errore_Controllo1
			Case Else
		End Select
		
		'Se la data è corretta controllo se la data è minore
		' della data del primo o ultimo mese di esercizio
		If IsNothing.IsNt(Data_report.Text) Then Exit Sub
		Risultato = ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Sede_PassaggioRipartita)
		
		Select Case Risultato
			Case False
			GoTo Errore_Controllo
			Case Else
		End Select
		
		
		Exit Sub
	Errore_Controllo1: 
		MsgBox(S_WrongDate, MsgBoxStyle.Critical)
		Data.Focus()
		Exit Sub
		
	Errore_Controllo: 
		MsgBox(S_WrongDate, MsgBoxStyle.Critical)
		Data.Focus()
		Exit Sub
		
	End Sub
	
	
	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		
		' An empty date is prefilled from DataOrigine. The whole text is then selected so typing
		' replaces it.
		If IsNothing.IsNt(Data.Text) Then Data.Text = DataOrigine.Text
		With Data
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Ritorno As Boolean
		Dim mydata As String
		' Only Enter (13) or Tab (9) trigger validation. Handled = True stops the key from
		' reaching the box. Formatta_data rewrites mydata in place and reports through Ritorno
		' whether it could be read as a date.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			mydata = Data.Text
			Formatta_data(mydata, Ritorno)
			If Ritorno Then
				Data.Text = mydata
				Dim Risultato As Boolean
				
				' Data is passed as both dates, so this checks the entry date alone against the
				' project and site.
				Risultato = Funzioni_datadefinitiva.ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoRendiconto, Sede_PassaggioRipartita)
				If Risultato = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Data.Focus()
				Else
					Data_report.Focus()
				End If
			Else
				With Data
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
				Data.Focus()
			End If
		End If
	End Sub
	
	Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
	
		On Error Resume Next
		' The report date may only be edited once Data holds a valid date. Otherwise focus goes
		' back to Data.
		If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data.Focus()
			Exit Sub
		End If
		
		'Riporto nella data di stampa la data di transizione la prima volta che entro qui
		If IsNothing.IsNt(Data_report.Text) And Not IsNothing.IsNt(Data.Text) Then
			Data_report.Text = Data.Text
		End If
		
		With Data_report
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
		Dim Risultato As Boolean
		
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim mydata As String
		' On Enter or Tab the report date is formatted first. It is then checked with
		' ControllaDate against Data, and with DataValiditaProgetto against C_ProgettoRendiconto.
		' Only when every check passes does focus move on to Text1.
		If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            mydata = Data_report.Text
			Formatta_data(mydata, Risultato)
			If Risultato = False Then
				With Data_report
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
				Data_report.Focus()
                Exit Sub
            Else
                Data_report.Text = mydata
            End If
            'Controllo se la data di transizione e maggiore della data di esercizio
            
            Risultato = ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Sede_PassaggioRipartita)
            If Risultato = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data_report.Focus()
                Exit Sub
            End If
            
            
            'Controllo se la data di transizione e minore della data di transizione
            
            Risultato = ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Sede_PassaggioRipartita)
            If Risultato = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data_report.Focus()
                Exit Sub
            End If
            'Controllo se la data è minore alla data di validita del progetto
            
            
            Risultato = Funzioni_datadefinitiva.DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoRendiconto)
            If Risultato = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                Data_report.Focus()
                Exit Sub
            End If
            Text1.Focus()
        End If
	End Sub
	
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		
		
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		
		' The selected contact is stored in C_Contatto. The combo text is set to the shown item
		' text so that both stay in step.
		C_Contatto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		On Error Resume Next
		
		' When the account C_Conto uses badges, the contact's badge is read into N_Badge.
		' Otherwise the contact, the combo text and the badge are all cleared.
		If F_UsaBadge(C_Conto) Then
			N_Badge = F_Badge(C_Contatto)
		End If
		
		If F_UsaBadge(C_Conto) = False Then
			C_Contatto = 0
			DataCombo2.Text = ""
			N_Badge = ""
		End If
		
		' The next control depends on Controlla_BustaPaga: DataCombo3 when it is true, Data when
		' it is false.
		If Controlla_BustaPaga = False Then
			Data.Focus()
		Else
			DataCombo3.Focus()
		End If
		
	End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
	
		' Entering the combo for an account that does not use badges skips it at once. Focus jumps
		' to DataCombo3 or Data, following the same Controlla_BustaPaga rule.
		If IsNothing.IsNt(C_Conto) Then Exit Sub
		
		If Not IsNothing.IsNt(C_Conto) Then
			If F_UsaBadge(C_Conto) = False Then
				If Controlla_BustaPaga = False Then
					Data.Focus()
				Else
					DataCombo3.Focus()
				End If
				Exit Sub
			End If
		End If
		
		
		
		With DataCombo2
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            e.Handled = True
            On Error Resume Next
            If Not IsNothing.IsNt(C_Conto) Then
                ' With badges in use and a contact chosen, the badge is refreshed from that
                ' contact. In every other case with an account set, the contact is looked up in
                ' Contatti from N_Badge through CaricaLikeValore, and focus goes straight to
                ' DataCombo3.
                If F_UsaBadge(C_Conto) And Not IsNothing.IsNt(C_Contatto) Then
				N_Badge = F_Badge(C_Contatto)
			Else
				C_Contatto = CaricaLikeValore("Contatti", "idcontatto", "badge", N_Badge)
				DataCombo3.Focus()
				Exit Sub
			End If
		End If
		
		If Controlla_BustaPaga = False Then
			Data.Focus()
		Else
			DataCombo3.Focus()
		End If
		End If
	End Sub
	
	Private Sub DescrizioneOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneOrigine.Enter
		
		On Error Resume Next
		With DescrizioneOrigine
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub DescrizioneOrigine_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneOrigine.KeyPress
		
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' An empty description does nothing. A longer one is cut to 60 characters before
        ' SalvataggioStorno saves the entry.
        If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
            If IsNothing.IsNt(DescrizioneOrigine.Text) Then Exit Sub
            
            If Len(DescrizioneOrigine.Text) > 60 Then
                DescrizioneOrigine.Text = Mid(DescrizioneOrigine.Text, 1, 60)
            End If
            SalvataggioStorno()
            
            
            
        End If
	End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        
        Dim Risposta As Boolean
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Ripeti = False
        On Error Resume Next

        ' The first visible row and the current row index are kept in PosStart1 and PosDgv1 before
        ' the row is loaded.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        'Non visualizzo mai transizioni minori o uguali all'ultimo
        'anno contabile depositato
        If CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) < F_DataEsercizio() Then
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' F_RegDef is asked about the row's transaction number and site. A true answer refuses the
        ' row with the same date message.
        Risposta = F_RegDef(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value)
        
        If Risposta Then
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)

            Exit Sub
        Else
			' Visualizza loads the chosen transaction and VisualizzaOrigine loads its origin, in
			' that order.
			Visualizza()
			VisualizzaOrigine()
			Cursor = System.Windows.Forms.Cursors.Default
		End If
		Ripeti = False
	End Sub
	
	Private Sub DataOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataOrigine.Enter
		With DataOrigine
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub DataOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataOrigine.KeyPress
		Dim Ritorno As Boolean
        Dim mydata As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab formats the origin date. A good date moves focus to DatareportOrigine; a
        ' bad one stays selected for retyping.
        If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			mydata = DataOrigine.Text
			Formatta_data(mydata, Ritorno)
			If Ritorno = False Then
				With DataOrigine
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
				DataOrigine.Focus()
			Else
				DataOrigine.Text = mydata
				DatareportOrigine.Focus()
			End If
		End If
	End Sub
	
	Private Sub DatareportOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatareportOrigine.Enter
		If Not IsDate(DataOrigine.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			DataOrigine.Focus()
			Exit Sub
		End If
		' An empty report date, or one equal to today, is replaced by DataOrigine.
		If IsNothing.IsNt(DatareportOrigine.Text) OrElse CDate(DatareportOrigine.Text) = Today Then DatareportOrigine.Text = DataOrigine.Text
		
		'Leggo la data di passaggio  del progetto ripartito da Sede Passaggio della transazione Origine
		
		If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettorendicontoOrigine, Sede_PassaggioRipartita) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
    DataOrigine.Focus()
			Exit Sub
		Else
            If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettorendicontoOrigine, Sede_PassaggioRipartita) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DatareportOrigine.Focus()
				Exit Sub
			End If
			
			
			
			' A report date outside the project's validity only shows S_NonElDate. The handler
			' does not exit, so the text is still selected and the user may go on.
			If Funzioni_datadefinitiva.DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettorendicontoOrigine) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
				
            End If
			With DatareportOrigine
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
		End If
	End Sub
	
	Private Sub DatareportOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DatareportOrigine.KeyPress
		Dim Ritorno As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim mydata As String
		' Enter or Tab formats the origin report date. A good date moves focus to
		' DescrizioneOrigine, the last step before saving.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            mydata = DatareportOrigine.Text
			Formatta_data(mydata, Ritorno)
			If Ritorno = False Then
				With DatareportOrigine
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
				DatareportOrigine.Focus()
			Else
				DatareportOrigine.Text = mydata
				DescrizioneOrigine.Focus()
			End If
		End If
	End Sub
	
	
End Class
