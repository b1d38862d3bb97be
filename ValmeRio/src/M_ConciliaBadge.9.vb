' Handles entry and saving of one amount on a reconciliation form, plus a routine that copies a
' transaction's balance-sheet entries into a work table, a grid row-height reset and caption
' translation. When Importo gains focus, Importo_Enter proposes an adjusted amount from Importo,
' Dare and TotaleOriginale and remembers it in ImportoProposto. Importo_KeyPress then saves on
' Enter or Tab through Salvataggio, and stops if that sets Errore. Otherwise it clears
' ImportoProposto and refreshes the balance, the proportion and the input fields.
' Ripartisci_Patrimoniali reads its transaction number and site from Controlla_correzione_Buste
' and refills a per-computer table.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class M_ConciliaBadge
	Inherits System.Windows.Forms.Form
	
	' Last amount proposed in Importo_Enter, so a later entry does not adjust it again.
	Private ImportoProposto As String = ""
	
	
	''' <summary>
	''' Runs each time Importo gains focus, and only after both date fields hold valid dates.
	''' </summary>
	Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
		
		' A bad date sends focus back to that date field and returns before any amount is
		' proposed, so Importo is not adjusted or selected.
		If Not IsDate(Data.Text) Then
			Data.Focus()
			Exit Sub
		End If
		If Not IsDate(Data_report.Text) Then
			Data_report.Focus()
			Exit Sub
		End If
		'allora controllo l'importo se ho messo qualcosa
		If IsNt(Me.Importo.Text) Then
			
		Else
			' The check against ImportoProposto stops the adjustment from being applied twice.
			' Leaving the field and coming back without typing leaves the proposed value as it is.
			If Me.Importo.Text <> ImportoProposto Then
				' The result is Importo - Dare + TotaleOriginale, rounded to 2 decimals. For
				' example, Importo 100, Dare 150 and TotaleOriginale 120 give 100 - (150 - 120) =
				' 70.00. Any of the three fields that is not numeric makes CDbl throw.
				Importo.Text = FormatNumber(CDbl(Me.Importo.Text) + 0 - (CDbl(Me.Dare.Text) + 0 - (CDbl(Me.TotaleOriginale.Text) + 0)), 2)
				ImportoProposto = Importo.Text
			End If
		End If
		' Selecting the whole text lets the next keystroke replace the amount instead of appending
		' to it.
		With Importo
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	
	''' <summary>
	''' Enter (13) and Tab (9) confirm the amount. Every other key passes through unchanged.
	''' </summary>
	Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			' Both tests must pass to save. Otherwise the field is reset to 0 formatted with 2
			' decimals, nothing is saved, and the key is passed on.
			If IsNumeric(Me.Importo.Text) And Not IsNt(Me.Importo.Text) Then
				
				' The typed text goes through ImportoConVirgola and ControllaVirgola before
				' formatting, and the formatted result is written back to the field before the
				' save.
				ImportoConVirgola = Importo.Text
				ControllaVirgola(ImportoConVirgola)
				Importo.Text = FormatNumber(ImportoConVirgola, 2)
				
				' Errore is cleared first, so only a failure raised during Salvataggio stops the
				' steps below. After a failure the entered data stays on screen.
				Errore = False
				Salvataggio()
				If Errore = True Then
					Exit Sub
				End If
				' Clearing the remembered proposal lets the next focus on Importo propose a new
				' adjusted amount for the next entry.
				ImportoProposto = ""
				Calcola_balance()
				VisualizzaProporzione()
				
				Azzera()
				Prepara_inserimento()
				' From here on, an error raised in Ridimensiona is ignored.
				On Error Resume Next
				
				Ridimensiona()
				Exit Sub
			Else
				' Non-numeric or empty input becomes a formatted zero rather than an error.
				Importo.Text = FormatNumber(0, 2)
			End If
			
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	
	'- si lancia subito prima di rripartisci
	
	Private Sub Ripartisci_Patrimoniali()
		' Needs Controlla_correzione_Buste to hold a transaction number and a site before it is
		' called. If either is missing, the routine does nothing.
		Dim rwcomodo As ADODB.Recordset
		Dim TabellaRipartizioneTemp As String
		
		
		If IsNt(Controlla_correzione_Buste.N_transizioneRipartita) Then Exit Sub
		If IsNt(Controlla_correzione_Buste.Sede_PassaggioRipartita) Then Exit Sub
		
		'solo nella connessione corrente
		TabellaRipartizioneTemp = "RipartizioneTemp" & ApriDbSede.NomePc
		'purtroppo gli id pc non si possono usare funziona solo per mysql che li usa al posto di nomepc
		sql = "if not exists (select * from sysobjects where name like '" & TabellaRipartizioneTemp & "')  "
		sql = sql & vbCrLf & " create table " & TabellaRipartizioneTemp & " ("
		sql = sql & vbCrLf & "  IDTransazione int IDENTITY (1, 1) NOT NULL ,"
		sql = sql & vbCrLf & "  NumeroTransazioneTemp nvarchar (50)  NULL ,"
		sql = sql & vbCrLf & "  NumeroTransazione int NULL ,"
		sql = sql & vbCrLf & "  DataTransazione datetime NULL ,"
		sql = sql & vbCrLf & "  IDConto int NULL ,"
		sql = sql & vbCrLf & "  IDContatto int NULL ,"
		sql = sql & vbCrLf & "  IdValuta int NULL ,"
		sql = sql & vbCrLf & "  ImportoDepositi Decimal (18,2) NULL  ,"
		sql = sql & vbCrLf & "  ImportoPrelievi Decimal (18,2) NULL  ,"
		sql = sql & vbCrLf & "  Description nvarchar (60)  NULL ,"
		sql = sql & vbCrLf & "  Ref_Nr nvarchar (50)  NULL ,"
		sql = sql & vbCrLf & "  EuroDepositi Decimal (18,2) NULL  ,"
		sql = sql & vbCrLf & "  EuroPrelievi Decimal (18,2) NULL  ,"
		sql = sql & vbCrLf & "  IdProgetto int NULL ,"
		sql = sql & vbCrLf & "  DataReport datetime NULL ,"
		sql = sql & vbCrLf & "  Spunta smallint NULL ,"
		sql = sql & vbCrLf & "  Correzione smallint NULL ,"
		sql = sql & vbCrLf & "  Definito smallint NULL ,"
		sql = sql & vbCrLf & "  IdSede int NULL ,"
		sql = sql & vbCrLf & "  IdProgettoAdmin int NULL ,"
		sql = sql & vbCrLf & "  idprogettorendiconto int NULL ,"
		sql = sql & vbCrLf & "  idgruppo int NULL ,"
		sql = sql & vbCrLf & "  tassocambio decimal(18,6) NULL ,"
		sql = sql & vbCrLf & "  IDContoCp int NULL ,"
		sql = sql & vbCrLf & "  IDContattoCp int NULL ,"
		sql = sql & vbCrLf & "  NumeroFattura int NULL ,"
		sql = sql & vbCrLf & "  NumeroFatturaAcquisto nvarchar (15)  NULL ,"
		sql = sql & vbCrLf & "  DataFattura datetime NULL ,"
		sql = sql & vbCrLf & "  Comodoautonumbersede int NULL ,"
		sql = sql & vbCrLf & "  ComodoautonumbersedeCp int NULL ,"
		sql = sql & vbCrLf & "  IdSedeCompetenza int NULL,"
		sql = sql & vbCrLf & "  IdSedeAmm int NULL,"
		sql = sql & vbCrLf & "  Proporzione decimal(18,6) NULL"
		sql = sql & vbCrLf & ") "
		
		' The delete right after the create means every run starts from an empty table, whether
		' the table is new or left over from an earlier run.
		EseguiSqlComm(sql)
		'mi svuoto la tabella
		EseguiSqlComm("delete from " & TabellaRipartizioneTemp)
		'apro un record set che contiene le partite patrimoniali della transazione
		'in oggetto nella sede indicata
		sql = "select * from partitadoppia "
		' Only entries of the given transaction and site are read, and only those whose account
		' has idmastro 2 or 3; the between is inclusive at both ends.
		sql = sql & vbCrLf & "  where"
		sql = sql & vbCrLf & " numerotransazione = " & Controlla_correzione_Buste.N_transizioneRipartita
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & " idsede = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
		sql = sql & vbCrLf & "  and exists"
		sql = sql & vbCrLf & "  (select idconto from conti where conti.idconto = partitadoppia.idconto and conti.idmastro between 2 and 3 )"
		' The keyset cursor with pessimistic locking reads the source rows. The work table is then
		' opened by name as a second, updatable recordset.
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		'mi apro un record set sulla mia tabella temporanea di ripartizione
		rwcomodo = New ADODB.Recordset
		rwcomodo.Open(TabellaRipartizioneTemp, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' From here on, a field that fails to copy is skipped and the row is still saved, so a
		' copy can be partial without any message.
		On Error Resume Next
		'qui copio tutto nella mia tabella temporanea
		Do While rrcd0.EOF = False
			'scansiono le partite della transazione interessata con dati originali
			'e mi copio il tutto nella tabella ripartizione
			rwcomodo.AddNew()
			rwcomodo.Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value
			rwcomodo.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
			rwcomodo.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
			rwcomodo.Fields("dataFattura").Value = rwcomodo.Fields("dataFattura").Value
			rwcomodo.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			rwcomodo.Fields("Description").Value = rrcd0.Fields("Description").Value
			rwcomodo.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
			rwcomodo.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
			rwcomodo.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
			rwcomodo.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
			rwcomodo.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
			rwcomodo.Fields("idconto").Value = rrcd0.Fields("idconto").Value
			rwcomodo.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
			rwcomodo.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
			rwcomodo.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
			rwcomodo.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
			rwcomodo.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
			rwcomodo.Fields("Spunta").Value = rrcd0.Fields("Spunta").Value
			rwcomodo.Fields("Correzione").Value = rrcd0.Fields("Correzione").Value
			rwcomodo.Fields("definito").Value = rrcd0.Fields("definito").Value
			rwcomodo.Fields("idsede").Value = rrcd0.Fields("idsede").Value
			rwcomodo.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
			rwcomodo.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
			rwcomodo.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			rwcomodo.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
			rwcomodo.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
			rwcomodo.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value
			rwcomodo.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
			rwcomodo.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
			'14/12/2017
			rwcomodo.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
			rwcomodo.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
			' Every copied row starts with Proporzione 0. IDTransazione is not assigned here
			' because the table fills it as an identity.
			rwcomodo.Fields("Proporzione").Value = 0
			'le aggiorno e vado al prossimo
			rwcomodo.Update()
			rrcd0.MoveNext()
		Loop 'do while in cui scansiono le partite
		' Both recordsets are closed at the end, so rrcd0 can be opened again by other code.
		rwcomodo.Close()
		rwcomodo = Nothing
		rrcd0.Close()
	End Sub
	
	
	''' <summary>
	''' Enter is consumed so it is not typed into the reference field, and focus moves on to
	''' DcProgetto. Other keys reach the field as usual.
	''' </summary>
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			DcProgetto.Focus()
		End If
	End Sub
	
	
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		' Errors are ignored for the whole handler, so a failure while resizing rows leaves the
		' remaining rows unchanged without any message.
		On Error Resume Next
		'solo se il datagrid esiste
		If DataGrid1 Is Nothing Then Exit Sub
		
		' F12 is the only key handled here. Every other key up is ignored.
		Select Case eventArgs.KeyCode
			Case System.Windows.Forms.Keys.F12
				' F12 puts the height of the rows shown, and of rows created later, back to 19.
				DataGrid1.RowTemplate.Height = 19
				For Each r As DataGridViewRow In DataGrid1.Rows
					r.Height = 19
				Next
		End Select
	End Sub
	''' <summary>
	''' Sets the captions from the language code in Id_LinguaClient, with Italian for any other
	''' value, including an empty one.
	''' </summary>
	Private Sub TraduciFormM_ConciliaBadge()
		' A control that cannot be set is skipped, and the other captions are still applied.
		On Error Resume Next
		' Each branch sets the same 26 frame and label captions, so switching language never
		' leaves a caption from an earlier language.
		Select Case Id_LinguaClient
			Case "EN"
				Frame2.Text = "To Be Distributed among projects"
				Frame3.Text = "Total"
				frame5.Text = "Amount for the project"
				Label1.Text = "Date"
				Label10.Text = "Budget Item"
				Label11.Text = "Previous Rec."
				Label12.Text = "Date"
				Label13.Text = "Amount"
				Label14.Text = "To"
				Label15.Text = "Project"
				Label16.Text = "Balance"
				Label17.Text = "Total BADGE"
				Label18.Text = "Reveneues"
				Label2.Text = "Report Date"
				Label21.Text = "Reconciles BADGE Values"
				Label22.Text = "Branch"
				Label24.Text = "Field"
				Label26.Text = "Total Origin"
				Label27.Text = "Proportion"
				Label28.Text = "BADGE"
				
				Label3.Text = "From"
				Label4.Text = "Amount Allocated"
				Label5.Text = "Description"
				Label6.Text = "Ref. Nr"
				Label7.Text = "Report Date"
				Label9.Text = "Budget"
			Case "ES"
				Frame2.Text = "Para ser distribuidos entre los proyectos"
				Frame3.Text = "Totales"
				frame5.Text = "Monto del proyecto"
				Label1.Text = "Fecha"
				Label10.Text = "Artículos presupuestarios"
				Label11.Text = "Rec.Anterior."
				Label12.Text = "Fecha"
				Label13.Text = "Importe"
				Label14.Text = "A"
				Label15.Text = "Proyecto"
				Label16.Text = "Balanza"
				Label17.Text = "Totales BADGE"
				Label18.Text = "Reveneues"
				Label2.Text = "Informe Fecha"
				
				Label21.Text = "Reconcilia cuesta BADGE"
				Label22.Text = "Rama Principal"
				Label24.Text = "Rama Adm."
				Label26.Text = "Total Fuente"
				Label27.Text = "Proporción"
				Label28.Text = "BADGE"
				Label3.Text = "Del"
				Label4.Text = "Importe asignada"
				Label5.Text = "Descripción"
				Label6.Text = "Ref. Nº"
				Label7.Text = "Informe Fecha"
				Label9.Text = "Presupuesto"
			Case "PO"
				Frame2.Text = "Para ser distribuído entre projetos"
				Frame3.Text = "Totais"
				frame5.Text = "Valor de o projeto"
				Label1.Text = "Data"
				Label10.Text = "Itens de orçamento"
				Label11.Text = "Reg. Anterior"
				Label12.Text = "Data"
				Label13.Text = "Valor"
				Label14.Text = "A"
				Label15.Text = "Projeto"
				Label16.Text = "Saldo Da Conta"
				Label17.Text = "Total de BADGEs"
				Label18.Text = "Ocorrência"
				Label2.Text = "Data do relatório"
				
				Label21.Text = "Reconcilia custa BADGEs"
				Label22.Text = "Filial Comp."
				Label24.Text = "Filial debitado"
				Label26.Text = "Total Fonte"
				Label27.Text = "Proporção"
				Label28.Text = "BADGE"
				Label3.Text = "De"
				Label4.Text = "Montante atribuído"
				Label5.Text = "Descrição"
				Label6.Text = "Ref. Nº"
				Label7.Text = "Data do relatório"
				Label9.Text = "Orçamento"
			Case "FR"
				Frame2.Text = "À répartir entre les projets"
				Frame3.Text = "Totaux"
				frame5.Text = "Montant pour le projet"
				Label1.Text = "Date"
				Label10.Text = "Postes budgétaires"
				Label11.Text = "Reg. Précédent"
				Label12.Text = "Date"
				Label13.Text = "Montant"
				Label14.Text = "Un"
				Label15.Text = "Projet"
				Label16.Text = "Solde du compte"
				Label17.Text = "Total BADGE"
				Label18.Text = "Occurrence"
				Label2.Text = "Date du rapport"
				
				Label21.Text = "Réconcilie coûte BADGE"
				Label22.Text = "Branche Compétence"
				Label24.Text = "Branche Adm"
				Label26.Text = "Total Source"
				Label27.Text = "Proportion"
				Label28.Text = "BADGE"
				Label3.Text = "De"
				Label4.Text = "Montant alloué"
				Label5.Text = "Description"
				Label6.Text = "Réf. N°"
				Label7.Text = "Date du rapport"
				Label9.Text = "Budget"
			' The fallback sets the Italian captions. These match the form's default Italian
			' wording, such as Concilia Costi BADGE.
			Case Else
				Frame2.Text = "Da ripartire tra i progetti"
				Frame3.Text = "Totali"
				frame5.Text = "Importo sul progetto"
				Label1.Text = "Data"
				Label10.Text = "Budget Item"
				Label11.Text = "Reg. Precedenti"
				Label12.Text = "Data"
				Label13.Text = "Importo"
				Label14.Text = "Al"
				Label15.Text = "Progetto"
				Label16.Text = "Saldo Conto"
				Label17.Text = "Totale BADGE"
				Label18.Text = "Sopravvenienza"
				Label2.Text = "Data report"
				Label21.Text = "Concilia Costi BADGE"
				Label22.Text = "Sede Competenza"
				Label24.Text = "Sede Amministrativa"
				Label26.Text = "Totale Origine"
				Label27.Text = "Proporzione"
				Label28.Text = "BADGE"
				Label3.Text = "Dal"
				Label4.Text = "Importo Ripartito"
				Label5.Text = "Descrizione"
				Label6.Text = "Ref. Nr"
				Label7.Text = "Data report"
				Label9.Text = "Budget"
		End Select
	End Sub
End Class
