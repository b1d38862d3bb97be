' Handles the events of a form where the user enters movements with a pair of dates, filters a
' project combo and prints a summary of split transactions. Most date boxes follow one pattern: on
' Enter they select their text, and on the Enter key (and often Tab) they pass the text through
' Formatta_data, write back a valid result and move focus along a fixed chain. Row edits go to a
' per-machine table named TempLgg plus NomePc. After each edit the balance and proportion are
' recomputed and the entry fields are reset. Form-wide values such as Id_Progetto, C_Conto and
' C_descrizione are read and written across these handlers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Friend Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds RiepilogoRipartizioni in the temporary database. It fills the table with one row
    ''' per grouped movement whose split origin matches the transaction number and seat stored in
    ''' Controlla_correzione_Buste, then opens the Access report on that table.
    ''' </summary>
    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' With no origin transaction chosen, the routine returns before touching the temporary
        ' database.
        If IsNt(Controlla_correzione_Buste.N_transizioneRipartita) Then Exit Sub
        ' From here on errors are skipped, so dropping a missing table or adding a column that
        ' already exists does not stop the routine.
        On Error Resume Next
        Call Apri_SCTemp()
        ' Dropping the table first means each run starts empty, so summary rows from an earlier
        ' run never mix with the new ones.
        sql = " drop TABLE RiepilogoRipartizioni"
        Call EseguiSqlCommTmp(sql)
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

        Call EseguiSqlCommTmp(sql)

        ' Right after a successful CREATE these ALTERs fail on duplicate columns and the error is
        ' skipped. They only add columns when the table survived the drop without them.
        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " add idtransazione int NULL"

        Call EseguiSqlCommTmp(sql)

        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " add Descrizione nvarchar(100) NULL"

        Call EseguiSqlCommTmp(sql)

        ' Sums deposits minus withdrawals for each description, split transaction, seat, origin,
        ' date and account. For example, rows with deposits 100, withdrawals 30 and deposits 0,
        ' withdrawals 20 give an Importo of 50. HAVING keeps only the chosen origin transaction
        ' and seat, and accounts under mastro 1 or 4.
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
        sql = sql & vbCrLf & " PartitaDoppia.idtransazione, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine, "
        sql = sql & vbCrLf & " partitadoppia.DataTransazione, "
        sql = sql & vbCrLf & " conti.IdConto,"
        sql = sql & vbCrLf & " conti.IdMastro"
        sql = sql & vbCrLf & " HAVING "
        sql = sql & vbCrLf & " NumeroTransazioneOrigine = " & Controlla_correzione_Buste.N_transizioneRipartita
        sql = sql & vbCrLf & " and IdSedeOrigine = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
        sql = sql & vbCrLf & " AND (conti.IdMastro = 1 OR conti.IdMastro = 4)"

        ' rrcd1 is opened on the whole temporary table with a keyset, pessimistic cursor, so the
        ' AddNew and Update calls below can append rows through it.
        rrcd1.Open("RiepilogoRipartizioni", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim M_avanzamento As Double
        Dim Presente As Double
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The progress step spreads ProgressBar1.Maximum over the row count. For example, a
            ' Maximum of 100 with 8 rows gives 12.5 per row. The move to the last row gets the
            ' count, and the move back to the first row restarts reading.
            If Not .EOF Then
                ProgressBar1.Visible = True
                .MoveLast()
                M_avanzamento = ProgressBar1.Maximum / .RecordCount
                Presente = 0
                .MoveFirst()
            End If
            While Not .EOF

                ' Each grouped source row becomes one new summary row. Fields are matched by name,
                ' and Description is stored as Descrizione.
                rrcd1.AddNew()
                rrcd1.Fields("idtransazione").Value = .Fields("idtransazione").Value
                rrcd1.Fields("idsede").Value = .Fields("idsede").Value
                rrcd1.Fields("Descrizione").Value = .Fields("Description").Value
                rrcd1.Fields("numerotransazione").Value = .Fields("numerotransazione").Value
                rrcd1.Fields("Numerotransazioneorigine").Value = .Fields("Numerotransazioneorigine").Value
                rrcd1.Fields("idsedeorigine").Value = .Fields("idsedeorigine").Value
                rrcd1.Fields("idconto").Value = .Fields("idconto").Value
                rrcd1.Fields("Importo").Value = .Fields("Importo").Value
                rrcd1.Fields("dataTransazione").Value = .Fields("dataTransazione").Value
                rrcd1.Fields("dataFattura").Value = .Fields("dataFattura").Value
                rrcd1.Update()
                ' Wraps the bar to zero instead of passing Maximum. With a step of 12.5 and a
                ' Maximum of 100, the eighth row reaches exactly 100, and a ninth row would
                ' restart at 12.5.
                If Presente + M_avanzamento > ProgressBar1.Maximum Then
                    Presente = 0
                End If
                Presente = Presente + M_avanzamento
                ProgressBar1.Value = CInt(Presente)

                .MoveNext()
            End While
            .Close()
        End With
        rrcd1.Close()
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The report opens on the Access database at Percorso_db using the table just filled. The
        ' cursor returns to default only after the call.
        AccessReport(Percorso_db, "RiepilogoRipartizioni", 2)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Confirms the entry only when the Dare total matches TotaleOriginale. Otherwise it warns with
    ''' S_WrongBalance and sends the user back to Data for another line.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim Bilancio As Double

        ' Bilancio is Dare minus the original total. For example, 150 against 150 gives 0, and the
        ' routine goes on only when IsNt reports Bilancio as empty.
        Bilancio = CDbl(Dare.Text) + 0 - ((CDbl(TotaleOriginale.Text)) + 0)
        ' Loads the global seat id before the later steps that use it.
        If IsNt(Id_SedeGlobale) Then Call IdSedeGlobal()
        If IsNt(Dare.Text) Then Exit Sub
        If IsNt(Bilancio) Then
        Else
            MsgBox(S_WrongBalance)
            Data.Focus()
            Call Prepara_inserimento()
            Exit Sub
        End If

        ' Recordsets are closed before resizing and before Aggiorna runs. The wait cursor is shown
        ' around Aggiorna.
        Call Close_rrcd()

        On Error Resume Next
        Call Ridimensiona()
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Call Aggiorna()
        Cursor = System.Windows.Forms.Cursors.Default

        ' Clearing the shared project and seat ids means the next entry starts with neither
        ' chosen, before focus returns to M_ConciliaBadgeDebiti.
        Id_Progetto = 0
        Id_SedeCompetenza = 0
        M_ConciliaBadgeDebiti.Activate()
    End Sub

    ''' <summary>
    ''' Checks the movement date. First DataDefinitivaLeggi must accept it; then, if a report date
    ''' is filled in, ControllaDate must accept the pair for Id_Progetto. Either failure shows
    ''' S_WrongDate and refocuses Data. An empty Data skips all checks.
    ''' </summary>
    Private Sub Controlla_data()
        Dim M_Data As Object
        If IsNt(Data.Text) Then Exit Sub
        M_Data = CDate(Data.Text)
		If Not DataDefinitivaLeggi(M_Data) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        If IsNt(Data_report.Text) Then Exit Sub

        If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), Id_Progetto) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Empties this machine's temporary table, then reloads values and recomputes the balance and
    ''' proportion. Only after that are the entry fields cleared and prepared for new input.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        EseguiSqlComm("delete from templgg" & NomePc)
        Call CaricaValori()
        Call Calcola_balance()
        Call VisualizzaProporzione()

        Call Azzera()
        Call Prepara_inserimento()

        On Error Resume Next
        On Error Resume Next
        Call Ridimensiona()
    End Sub
    ''' <summary>
    ''' Deletes the row whose IDTransazione equals N_riga, after a Yes/No prompt that defaults to
    ''' No. It then refreshes the totals and fields in the same order as Command3.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        If IsNt(N_riga) Then Exit Sub
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Exit Sub
        EseguiSqlComm("delete from TempLgg" & NomePc & " where IDTransazione = " & N_riga)

        Call Calcola_balance()
        Call VisualizzaProporzione()

        Call Azzera()
        Call Prepara_inserimento()

        On Error Resume Next
        Call Ridimensiona()
    End Sub
	''' <summary>
	''' An empty movement date is prefilled from DataOrigine. The whole text is selected so that
	''' typing replaces it.
	''' </summary>
	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		If IsNt(Data.Text) Then Data.Text = DataOrigine.Text
		With Data
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' On Enter (13) or Tab (9), the text goes through Formatta_data using the shared Val_Data and
	''' valida. Invalid text stays selected. A valid date is written back and checked by
	''' ControllaDate before focus moves to Data_report.
	''' </summary>
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Val_Data = Data.Text
			Call Formatta_data(Val_Data, valida)
			If valida = False Then
				With Data
					.Select(0, Len(.Text))
				End With
				Data.Focus()
			Else
				Data.Text = Val_Data
				Dim M_test As Date
				M_test = CDate(Data.Text)
				' ControllaDate receives Data's date as both the movement date and the report
				' date.
				If Not ControllaDate(M_test, CDate(Data.Text), Id_Progetto) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Data.Focus()
				Else
					Data_report.Focus()
				End If
			End If
		End If
		' The key passes on unchanged; it would be swallowed only if KeyAscii were 0, and no
		' branch here sets it to 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Blocks entry to the report date until Data holds a date. An empty report date is copied from
	''' Data.
	''' </summary>
	Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
		On Error Resume Next
		If Not IsDate(Data.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data.Focus()
			Exit Sub
		End If
		If IsNt(Data_report.Text) And Not IsNt(Data.Text) Then
			Data_report.Text = Data.Text
		End If

		With Data_report
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' After formatting, the report date must pass ControllaDate against Data and then
	''' DataValiditaProgetto for Id_Progetto. A DataValiditaProgetto failure shows S_NonElDate
	''' instead of S_WrongDate. Only a date that passes every check moves focus to Importo.
	''' </summary>
	Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim M_risultato As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim M_testo As String = Data_report.Text
			Call Formatta_data(M_testo, M_risultato)
			If M_risultato = False Then
				With Data_report
					.Select(0, Len(.Text))
				End With
				Data_report.Focus()
			Else
				Data_report.Text = M_testo

				If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), Id_Progetto) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Data_report.Focus()
				Else
					If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), Id_Progetto) Then
						MsgBox(S_WrongDate, MsgBoxStyle.Critical)
						Data_report.Focus()
					Else
						If Not DataValiditaProgetto(CDate(Data_report.Text), Id_Progetto) Then
							MsgBox(S_NonElDate, MsgBoxStyle.Critical)
							Data_report.Focus()
						Else
							Importo.Focus()
						End If
					End If
				End If

			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
    ''' <summary>
    ''' With no selected value nothing changes. Otherwise the value and its display text are
    ''' applied, then both are cleared, so the handler ends with C_Contatto at 0 and the combo
    ''' empty.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
        Else
            C_Contatto = CDbl(DataCombo2.SelectedValue)
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
            On Error Resume Next
            C_Contatto = 0

            DataCombo2.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' When C_Conto already holds an account, focus skips this combo and goes to DescrMovimento.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If IsNt(C_Conto) Then Exit Sub
        If Not IsNt(C_Conto) Then
            DescrMovimento.Focus()
        Else
        End If

    End Sub
	''' <summary>
	''' Enter moves on to DescrMovimento only once C_Conto holds an account.
	''' </summary>
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		If Asc(e.KeyChar) = 13 Then
			On Error Resume Next
			If Not IsNt(C_Conto) Then DescrMovimento.Focus()
		End If
	End Sub
	''' <summary>
	''' Stores the first visible row and the current row index in shared fields, then loads the
	''' clicked row through Visualizza and moves to the project combo.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

		' PosDgv1 is reset first. If CurrentRow is Nothing and the next line fails under Resume
		' Next, it stays 0 instead of keeping the previous index.
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		Cursor = System.Windows.Forms.Cursors.AppStarting
		Call Visualizza()
		Cursor = System.Windows.Forms.Cursors.Default
		DcProgetto.Focus()

	End Sub
	''' <summary>
	''' Selecting all the text on entry lets a newly typed date overwrite the old one.
	''' </summary>
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		With DataFine
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Reacts only to Enter, not Tab. An empty end date skips formatting, but CaricaValori reloads
	''' after every Enter press.
	''' </summary>
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNt(DataFine.Text) Then
				Val_Data = DataFine.Text
				Call Formatta_data(Val_Data, valida)
				If valida = False Then
					With DataFine
						.Select(0, Len(.Text))
					End With
					DataFine.Focus()
				Else
					DataFine.Text = Val_Data
					DataFine.Text = Val_Data
				End If
			End If
			Call CaricaValori()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		With DataInizio
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Works like the end date but without reloading. A valid start date moves focus to DataFine,
	''' where pressing Enter triggers CaricaValori.
	''' </summary>
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNt(DataInizio.Text) Then
				Val_Data = DataInizio.Text
				Call Formatta_data(Val_Data, valida)
				If valida = False Then
					With DataInizio
						.Select(0, Len(.Text))
					End With
					DataInizio.Focus()
				Else
					DataInizio.Text = Val_Data
					DataInizio.Text = Val_Data
					DataFine.Focus()
				End If
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataOrigine.Enter
		With DataOrigine
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Formats the origin date and moves to DatareportOrigine without any project check. Those
	''' checks run when DatareportOrigine gets focus.
	''' </summary>
	Private Sub DataOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataOrigine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim M_risultato As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim M_testo As String = DataOrigine.Text
			Call Formatta_data(M_testo, M_risultato)
			If M_risultato = False Then
				With DataOrigine
					.Select(0, Len(.Text))
				End With
				DataOrigine.Focus()
			Else
				DataOrigine.Text = M_testo
				DatareportOrigine.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Requires a valid origin date. An empty report date, or one equal to today, is replaced by
	''' DataOrigine; for example, an origin of 10 March turns a report date showing today into 10
	''' March. The pair is then validated against id_progettoOrigine.
	''' </summary>
	Private Sub DatareportOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatareportOrigine.Enter
		If Not IsDate(DataOrigine.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			DataOrigine.Focus()
			Exit Sub
		End If
		If IsNt(DatareportOrigine.Text) OrElse CDate(DatareportOrigine.Text) = Today Then
			DatareportOrigine.Text = DataOrigine.Text
		End If
		' A failed pair check sends focus back to DataOrigine.
		If Not ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), id_progettoOrigine) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)

			DataOrigine.Focus()
		Else
			If Not ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), id_progettoOrigine) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DatareportOrigine.Focus()
			Else

				' A DataValiditaProgetto failure only warns, and focus stays on this box.
				If Not DataValiditaProgetto(CDate(DatareportOrigine.Text), id_progettoOrigine) Then

					MsgBox(S_NonElDate, MsgBoxStyle.Critical)
				End If
				With DatareportOrigine
					.Select(0, Len(.Text))
				End With

			End If
		End If

	End Sub
	''' <summary>
	''' Formats the origin report date and moves on to Ref_Nr, because its project checks already
	''' ran on entry.
	''' </summary>
	Private Sub DatareportOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DatareportOrigine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim M_risultato As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim M_testo As String = DatareportOrigine.Text
			Call Formatta_data(M_testo, M_risultato)
			If M_risultato = False Then
				With DatareportOrigine
					.Select(0, Len(.Text))
				End With
				DatareportOrigine.Focus()
			Else
				DatareportOrigine.Text = M_testo
				Ref_Nr.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Works only without Shift. Delete clears the chosen project id. F8 reloads the combo with
	''' open projects (chiuso 0 or null) whose short title contains the typed text. F9 reloads the
	''' combo with every project.
	''' </summary>
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			Id_Progetto = 0
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			' The fixed query above has no WHERE, so this branch always starts the filter with
			' WHERE.
			If InStr(1, sql, "where") = 0 Then
				sql = sql & vbCrLf & " where "
			Else
				sql = sql & vbCrLf & " and "
			End If
			' The typed text passes through Controlla_Likestringa and is wrapped in % on both
			' sides, so typing ros matches any title containing ros.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

			Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

			On Error Resume Next
			' The combo text is set from the stored Id_Progetto rather than left as typed, then
			' fully selected.
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

			sql = "Select id,titolobreve from progetti"

			sql = sql & vbCrLf & "    order by titolobreve"

			Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub

	''' <summary>
	''' An empty description is prefilled with the last confirmed one, C_descrizione.
	''' </summary>
	Private Sub DescrMovimento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrMovimento.Enter
		If IsNt(DescrMovimento.Text) Then DescrMovimento.Text = C_descrizione
		With DescrMovimento
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab saves the description in C_descrizione, which later entries reuse, and moves
	''' focus to Data.
	''' </summary>
	Private Sub DescrMovimento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrMovimento.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			C_descrizione = DescrMovimento.Text
			Data.Focus()

		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

End Class
