' Builds a project-level trial balance for a chosen period, narrowed by at most one filter:
' project, branch or country. Command12 saves the period, clears the work tables and aggregates
' partitadoppia lines into TmpBilancio through the view EstrazioneBilancioConti. It then merges in
' the AnnoPrecedente sums and the EstraiAperture rows and passes the dates and filter ids to
' Crea_Excel_Bilancio. The combo handlers keep C_Progetto, C_Sede and C_Stato mutually exclusive,
' and both aggregation methods read them in the order project, branch, country. The period lives
' in the one-row DateBilancio table, written when a date box is left with a usable date and again
' before processing. ProgressBar1 is stepped through the shared Passi and Passo_attuale fields,
' and the remaining buttons pass report names to AccessReport or switch forms.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic

Friend Class PreparabilancioDonor
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Scratch buffer for FormatData. The date handlers copy a text box into it, call FormatData
	''' with it and Risultato_Data, then copy it back into the box.
	''' </summary>
	Dim Valore_Data As String
	Dim Risultato_Data As Boolean
	Dim TblOutput As String
	Dim tblinput1 As String
	''' <summary>
	''' Holds SQL text built piece by piece before EseguiSqlComm runs it. Several methods reuse it,
	''' so its content only means something right after it is built.
	''' </summary>
	Dim TblInput As String
	''' <summary>
	''' Name of the one-row table opened in Carica_Date_Bilancio.
	''' </summary>
	Dim TblInput3 As String
	Dim Risposta As String
	Dim stDocName As String
	Dim ContoMemoria As Integer
	Dim ContattoMemoria As Integer
	Dim ProgressivoEuro As Decimal
	Dim ProgressivoLocal As Decimal
	''' <summary>
	''' Progress step shared by the loops. In Carica_AnnoPrecedente and Calcola_bilancio1 it first
	''' holds the record count and then ProgressBar1.Maximum divided by it: Maximum 100 over 400
	''' rows gives 0.25 per row. In Carica_nomi_contatti it stays the record count.
	''' </summary>
	Dim Passi As Decimal
	''' <summary>
	''' Running value fed to ProgressBar1.Value. Each loop resets it to 0 before starting.
	''' </summary>
	Dim Passo_attuale As Decimal
	Dim DateStart As String
	Dim DateEnd As String
    ''' <summary>
    ''' Filter ids picked in the three combos. The handlers below leave at most one of them
    ''' non-zero, and every SQL builder tests them in a nested If, project first, so at most one
    ''' filter reaches a query.
    ''' </summary>
    Dim C_Progetto As Double
    Dim C_Sede As Double
    Dim C_Stato As Double
	
    Private Sub Ordina_bilancio_Cee()
        Carica_nomi_contatti()
    End Sub
	
	''' <summary>
	''' Entering any of the three filter combos clears all three ids and all three texts, so the
	''' user always starts again from no filter and commits exactly one.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        C_Progetto = 0
        C_Stato = 0
        C_Sede = 0
		DcProgetto.Text = ""
		DcStato.Text = ""
		ComboSede.Text = ""
		With DcProgetto
			.Select(0, VB.Len(.Text))
		End With
	End Sub
	
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		' Enter (13) or Tab (9) moves on. The focus chain is DataInizio1, DataFine, DcProgetto,
		' ComboSede, DcStato, Command12.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then ComboSede.Focus()
	End Sub
	
	''' <summary>
	''' Committing a project sets C_Progetto and clears the country and branch choice, keeping the
	''' filters exclusive, then moves focus to the process button.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
		' A commit with no bound value leaves the filters as they are.
		If DcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		End If
        ' With Option Strict Off the selected value is converted implicitly to Double; a value
        ' that is not numeric raises an error here.
        C_Progetto = DcProgetto.SelectedValue
		' The combo text is reset to the display text of the chosen item, replacing whatever was
		' typed.
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        C_Stato = 0
        C_Sede = 0
		DcStato.Text = ""
		ComboSede.Text = ""
		Command12.Focus()
	End Sub
	
	''' <summary>
	''' Same pattern for the country: C_Stato is set from the selected value, and project and branch
	''' are cleared.
	''' </summary>
	Private Sub DCStato_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcStato.SelectionChangeCommitted
		If DcStato.SelectedValue Is Nothing Then
			Exit Sub
		End If
        C_Stato = DcStato.SelectedValue
		DcStato.Text = DcStato.GetItemText(DcStato.SelectedItem)
        C_Progetto = 0
        C_Sede = 0
		DcProgetto.Text = ""
		ComboSede.Text = ""
		Command12.Focus()
	End Sub
	
	Private Sub DCStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcStato.Enter
        C_Progetto = 0
        C_Stato = 0
        C_Sede = 0
		DcProgetto.Text = ""
		DcStato.Text = ""
		ComboSede.Text = ""
		With DcStato
			.Select(0, VB.Len(.Text))
		End With
	End Sub
	
	Private Sub DCStato_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcStato.KeyPress
		' From the country combo, Enter or Tab goes straight to the process button.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then Command12.Focus()
	End Sub
	
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        C_Progetto = 0
        C_Stato = 0
        C_Sede = 0
		DcProgetto.Text = ""
		DcStato.Text = ""
		ComboSede.Text = ""
		With ComboSede
			.Select(0, VB.Len(.Text))
		End With
	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		' From the branch combo, Enter or Tab goes on to the country combo.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then DcStato.Focus()
	End Sub
	
	''' <summary>
	''' Branch commit: C_Sede takes the selected value, and project and country are cleared.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then
			Exit Sub
		End If
        C_Sede = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        C_Stato = 0
        C_Progetto = 0
		DcProgetto.Text = ""
		DcStato.Text = ""
		Command12.Focus()
	End Sub
	
	''' <summary>
	''' Shows the wait cursor while AccessReport runs the MastriContiSConti report with Percorso_db.
	''' </summary>
	Private Sub Command16_Click()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call AccessReport(Percorso_db, "MastriContiSConti", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
    ''' <summary>
    ''' For every contact, copies the company name, after Controlla_stringa_spazio, into nomeconto
    ''' of cubibitem, BilancioRiassuntoMcs and BilancioRiassuntoMcsDettagliato for rows with that
    ''' idcontatto. That is one UPDATE per table per contact.
    ''' </summary>
    Private Sub Carica_nomi_contatti()
        rrcd0.Open("select idcontatto,NomeSocietà from contatti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' MoveLast makes the keyset cursor report a complete RecordCount. On an empty table the
        ' loop below does not run and Passi keeps its earlier value.
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            Passi = rrcd0.RecordCount
            rrcd0.MoveFirst()
            Passo_attuale = 0
        End If
        Do While rrcd0.EOF = False
            ' The cleaned name is placed between single quotes in each UPDATE text.
            ApriDbSede.Stringa = rrcd0.Fields("nomesocietà").Value
            ApriDbSede.Stringa = Controlla_stringa_spazio(ApriDbSede.Stringa)
            TblInput = "update cubibitem set nomeconto = '" & ApriDbSede.Stringa & "'"
            TblInput = TblInput & " where idcontatto = " & rrcd0.Fields("idContatto").Value

            EseguiSqlComm(TblInput)
            TblInput = "update BilancioRiassuntoMcs set nomeconto = '" & ApriDbSede.Stringa & "'"
            TblInput = TblInput & " where idcontatto = " & rrcd0.Fields("idContatto").Value
            EseguiSqlComm(TblInput)

            TblInput = "update BilancioRiassuntoMcsDettagliato set nomeconto = '" & ApriDbSede.Stringa & "'"
            TblInput = TblInput & " where idcontatto = " & rrcd0.Fields("idContatto").Value
            EseguiSqlComm(TblInput)
            ' Progress is clamped to ProgressBar1.Maximum because assigning a Value above Maximum
            ' raises an error.
            If Not IsNt(Passi) Then
                Passo_attuale += Passi
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum

                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
    End Sub
	
	''' <summary>
	''' Main run: saves the dates, rebuilds TmpBilancio through Calcola_bilancio1, then deletes rows
	''' with null idmacro and exports with the same dates and filter ids.
	''' </summary>
	Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
		' When ElaborazioniBilanci("BilancioMcs") returns True, the user is asked S_Sicuro. Yes
		' calls ElaborazioniBilanciChiudi and carries on; No returns focus to the start date and
		' nothing runs.
		If ElaborazioniBilanci("BilancioMcs") = True Then
			If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				ElaborazioniBilanciChiudi("BilancioMcs")
			Else
				DataInizio1.Focus()
				Exit Sub
			End If
		End If
		' From here errors are passed over, so a failing date save does not stop processing;
		' success is judged only by Errore.
		On Error Resume Next
		' The dates are saved before processing so DateBilancio matches the period the queries
		' use.
		Carica_Date_Bilancio()
		ProgressBar1.Visible = True
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Call Calcola_bilancio1() ' bilancio riassunto estrazione
		Me.Cursor = System.Windows.Forms.Cursors.Default
		ProgressBar1.Visible = False

		' Calcola_bilancio1 sets Errore when the extraction view has no rows. The done message is
		' then skipped, but the cleanup and export below still run.
		If Errore = True Then GoTo Uscita_Vari
		MsgBox(S_Done)
Uscita_Vari: 
		' The BilancioMcs mark is closed on both the success path and the Errore path.
		ElaborazioniBilanciChiudi("BilancioMcs")
		Close_rrcd()
		' Errors in the cleanup or export jump to Fine_Bilancio and end the handler without a
		' message, for example CDate on an invalid date box.
		On Error GoTo EseguiBilancio
        EseguiSqlComm("delete from tmpbilancio where idmacro is null")

        Crea_Excel_Bilancio(CDate(DataInizio1.Text), CDate(DataFine.Text), C_Progetto, C_Sede, C_Stato)

Fine_Bilancio:
		Exit Sub
EseguiBilancio: 
		Resume Fine_Bilancio
	End Sub
	
	' carica la data di inizio bilancio donor data iniziale e finale
    Private Sub Carica_Date_Bilancio()
        ' Checks both visible dates, then writes DataInizio0, DataInizio1 and DataFine into the
        ' single row of DateBilancio, creating the table when it is absent. An invalid date shows
        ' S_WrongDate and returns without saving anything.
        Dim Data_Ins As Date
        If Not IsDate(DataInizio1.Text) Then
            'è sbagliata alert utente
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataInizio1.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            'è sbagliata alert utente
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataFine.Focus()
            Exit Sub
        End If
        ' CREATE TABLE fails once DateBilancio exists. With errors passed over from here, that
        ' failure and any later one are skipped.
        On Error Resume Next
        sql = "create table " & "DateBilancio"
        sql = sql & vbCrLf & " (" 
        sql = sql & vbCrLf & " Id decimal(18, 0) NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " DataInizio smalldatetime NULL,"
        sql = sql & vbCrLf & " DataIntermedia smalldatetime NULL,"
        sql = sql & vbCrLf & " DataFine smalldatetime NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        TblInput3 = "DateBilancio"
        rrcd20.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only one row is kept: an empty table gets a new row, otherwise the first row is
        ' overwritten.
        If rrcd20.EOF = True Then
            rrcd20.AddNew()
        Else
            rrcd20.MoveFirst()
        End If
        ' Each text is converted through a Date variable, using the current culture, before going
        ' into the smalldatetime columns.
        Data_Ins = DataInizio0.Text
        rrcd20.Fields("DataInizio").Value = Data_Ins
        Data_Ins = DataInizio1.Text
        rrcd20.Fields("DataIntermedia").Value = Data_Ins
        Data_Ins = DataFine.Text
        rrcd20.Fields("DataFine").Value = Data_Ins

        ' The period start is forced into the intermediate date's year. DataInizio0 01/01/2022
        ' with DataInizio1 15/03/2023 becomes 01/01/2023, and the box below is updated to match.
        If Year(rrcd20.Fields("DataInizio").Value) <> Year(rrcd20.Fields("DataIntermedia").Value) Then
            rrcd20.Fields("DataInizio").Value = DateSerial(Year(rrcd20.Fields("DataIntermedia").Value), 1, 1)
        End If
        DataInizio0.Text = FormatDateTime(rrcd20.Fields("DataInizio").Value, DateFormat.ShortDate)
        rrcd20.Update()
        Close_rrcd()
    End Sub
	
	''' <summary>
	''' Shows the wait cursor while AccessReport runs the BilancioVerificaDonor report.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call AccessReport(Percorso_db, "BilancioVerificaDonor", 2) '' crea lo stesso
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Same for the Calcolasaldi report.
	''' </summary>
	Private Sub Command44_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command44.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call AccessReport(Percorso_db, "Calcolasaldi", 2) '' crea lo stesso
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Same for the BookingProgetti report.
	''' </summary>
	Private Sub Command45_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command45.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call AccessReport(Percorso_db, "BookingProgetti", 2) '' crea lo stesso
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command5_Click()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call AccessReport(Percorso_db, "BilancioDaPDoppiaCompresso", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Exports again with the current dates and filter ids without rerunning the processing in
	''' Command12_Click.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Crea_Excel_Bilancio(CDate(DataInizio1.Text), CDate(DataFine.Text), C_Progetto, C_Sede, C_Stato)
        Close_rrcd()
    End Sub
	
	''' <summary>
	''' Switches to preparaMastri_Acces through TreatForms and hides this form rather than closing
	''' it, so FormClosed and its Back_Form call do not run.
	''' </summary>
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		TreatForms.LoadForm("preparaMastri_Acces", True)
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Enter or Tab moves to the project combo. The key is written back unchanged, and Handled is
	''' set only for a null character.
	''' </summary>
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			DcProgetto.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DataInizio1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Enter
		With DataInizio1
			.Select(0, VB.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab from the start date moves to the end date.
	''' </summary>
	Private Sub DataInizio1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			DataFine.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Normalises both start boxes with FormatData, sets DataInizio0 to 1 January of DataInizio1's
	''' year (15/03/2023 gives 01/01/2023), then enables DataFine and saves the dates. Errors are
	''' passed over, so with an unparsable DataInizio1 each later statement is still attempted.
	''' </summary>
	Private Sub DataInizio1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Leave
		On Error Resume Next
		Valore_Data = DataInizio0.Text
		FormatData(Valore_Data, Risultato_Data)
		DataInizio0.Text = Valore_Data
		Valore_Data = DataInizio1.Text
		FormatData(Valore_Data, Risultato_Data)
		DataInizio1.Text = Valore_Data
		DataInizio0.Text = DateSerial(Year(DataInizio1.Text), 1, 1)
		If CDate(DataInizio0.Text) > CDate(DataInizio1.Text) Then
			Valore_Data = DataInizio0.Text
			FormatData(Valore_Data, Risultato_Data)
			DataInizio1.Text = Valore_Data
		Else
			' A start left empty, as IsNt sees it, takes the computed period start.
			If IsNt(DataInizio1.Text) Then DataInizio1.Text = DataInizio0.Text
			DataFine.Enabled = True
			Call Carica_Date_Bilancio()
		End If
	End Sub
	
	''' <summary>
	''' Makes the form visible again whenever it gets focus, undoing an earlier Hide.
	''' </summary>
	Private Sub PreparabilancioDonor_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.GotFocus
		Me.Visible = True
	End Sub
	
	''' <summary>
	''' Returns to the previous form through TreatForms; an error there does not stop the close.
	''' </summary>
	Private Sub PreparabilancioDonor_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
        TreatForms.Back_Form()
    End Sub
	
	Private Sub Command11_Click()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call AccessReport(Percorso_db, "Bilancio_4_Allegati", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Selects the whole date on entry so typing replaces it.
	''' </summary>
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		With DataFine
			.Select(0, VB.Len(.Text))
		End With
		DataFine.Focus()
	End Sub
	
	''' <summary>
	''' An empty end date is left alone. A value not recognised as a date goes through FormatData
	''' first. An end before DataInizio1 then shows S_WrongDate and returns focus; otherwise the
	''' dates are saved to DateBilancio.
	''' </summary>
	Private Sub DataFine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Leave

		If Not IsNt(DataFine.Text) Then
            If IsDate(DataFine.Text) = False Then
                Valore_Data = DataFine.Text
                FormatData(Valore_Data, Risultato_Data)
                DataFine.Text = Valore_Data
            End If
			
			If CDate(DataFine.Text) < CDate(DataInizio1.Text) Then
				MsgBox(S_WrongDate)
				DataFine.Focus()
			Else
				Call Carica_Date_Bilancio()
			End If
		End If
	End Sub
	
    ''' <summary>
    ''' Prepares the form: translates captions, zeroes null amounts in partitadoppia, fills the
    ''' three filter combos, derives the default period start from project 10000001 and clears all
    ''' filters.
    ''' </summary>
    Private Sub PreparabilancioDonor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormPreparabilancioDonor()
        ' Null amounts become 0 so the SUMs and Dare/Avere subtractions in Calcola_bilancio1 work
        ' on numbers. The same four updates run again after Close_rrcd.
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")
        Close_rrcd()
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")

        Call CaricaCB(DcProgetto, "SELECT ID, titolobreve From progetti     ORDER BY titolobreve", "titolobreve", "id")
        ' Errors after the project list are passed over, so a failing branch or country list does
        ' not stop the form from loading.
        On Error Resume Next

        Call CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        ' Countries come only from progettitermine joined to stati. GROUP BY keeps one entry per
        ' country.
        sql = "SELECT "
        sql = sql & vbCrLf & " stati.IDstato, "
        sql = sql & vbCrLf & " descstato "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " progettitermine inner join stati on stati.idstato=progettitermine.idstato "
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " stati.IDstato, "
        sql = sql & vbCrLf & " descstato "
        sql = sql & vbCrLf & " ORDER BY descstato"
        Call CaricaCB(DcStato, sql, "DescStato", "idStato")

        Dim Data_inizio As Date
        Dim FirstSQL As String
        ' The default start is the day after the IdDataBilancio date stored on project 10000001.
        FirstSQL = "select IdDataBilancio from progetti where id = 10000001"

        ' Opened for update because a default date may be written back below.
        rrcd20.Open(FirstSQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        rrcd20.MoveFirst()

        If Not IsNt(rrcd20.Fields("idDataBilancio").Value) Then
            ' DateSerial rolls the day over: 31/12/2022 plus one gives 01/01/2023.
            Data_inizio = DateSerial(Year(rrcd20.Fields("idDataBilancio").Value), Month(rrcd20.Fields("idDataBilancio").Value), Day(rrcd20.Fields("idDataBilancio").Value) + 1)
        Else
            ' When the date is null, 31/12/2000 is saved to the project, so the start becomes
            ' 01/01/2001 on this and every later load until the value changes.
            rrcd20.Fields("idDataBilancio").Value = DateSerial(2000, 12, 31)
            Data_inizio = DateSerial(Year(rrcd20.Fields("idDataBilancio").Value), Month(rrcd20.Fields("idDataBilancio").Value), Day(rrcd20.Fields("idDataBilancio").Value) + 1)
            rrcd20.Update()
        End If
        rrcd20.Close()
        ' Both start boxes show the same date until DataInizio1_Leave moves DataInizio0 to 1
        ' January of that year.
        DataInizio0.Text = FormatDateTime(Data_inizio, DateFormat.ShortDate)
        DataInizio1.Text = FormatDateTime(Data_inizio, DateFormat.ShortDate)
        ' The end defaults to today. None of these dates reach DateBilancio until a date box is
        ' left or processing starts.
        DataFine.Text = Today

        On Error Resume Next
        ' All filters start at 0, so a run without a choice applies no filter.
        C_Stato = 0
        C_Progetto = 0
        C_Sede = 0
        DcProgetto.Text = ""
        DcStato.Text = ""
        ComboSede.Text = ""
Continua_45:
        DataInizio1.Enabled = True



        DataInizio1.Enabled = True

        On Error Resume Next
        DataInizio1.Focus()
        Exit Sub
        Resume Continua_45
    End Sub
	
	''' <summary>
	''' Fills AnnoPrecedente in TmpBilancio. It sums ParzialeEuroConto from
	''' BilancioRiassuntoDettagliato per area, account, group, contact, currency, project and
	''' branch, with the same filter choice as Calcola_bilancio1. Each sum is added to the matching
	''' TmpBilancio row, or a row is created. Calcola_bilancio1 calls it only after filling
	''' TmpBilancio, so the lookups can find those rows.
	''' </summary>
	Private Sub Carica_AnnoPrecedente()

        On Error Resume Next
        ' Adds idareabil when absent, skipping the error if it exists, and turns its nulls into 0
        ' so grouped rows can be matched on it.
        EseguiSqlComm(" alter table BilancioRiassuntoDettagliato add idareabil int null ")
        EseguiSqlComm(" update BilancioRiassuntoDettagliato set idareabil=0 where idareabil is null ")

        sql = " SELECT     "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idareabil, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdConto, "
        sql = sql & vbCrLf & " conti.IdMastro,"
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdGruppoCoge, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDContatto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdValuta,"
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idprogettoRendiconto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idSedeCompetenza,"
        sql = sql & vbCrLf & " SUM(BilancioRiassuntoDettagliato.ParzialeEuroConto) AS Dare, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " gruppicoge.Budgetitem, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi,"
        sql = sql & vbCrLf & " GruppiCoge.Sottogruppi , "
        sql = sql & vbCrLf & " GruppiCoge.dettagli, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " GruppiCoge.idgruppi"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato  "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo = BilancioRiassuntoDettagliato.IdGruppoCoge "
        sql = sql & vbCrLf & " INNER JOIN conti  ON BilancioRiassuntoDettagliato.IdConto = conti.IdConto "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = conti.IdMastro "
        ' One filter at most: project, else branch, else country. The country test keeps rows
        ' whose project has that country in progettitermine, or rows of project 10000001 whose
        ' branch is in that country in elencosedi.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where BilancioRiassuntoDettagliato.idprogettoRendiconto= " & C_Progetto
        Else
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " where BilancioRiassuntoDettagliato.idSedeCompetenza= " & C_Sede
            Else
                If Not IsNt(C_Stato) Then
                    sql = sql & vbCrLf & " where exists ( SELECT      ID"
                    sql = sql & vbCrLf & " FROM         "
                    sql = sql & vbCrLf & " progettitermine "
                    sql = sql & vbCrLf & " where progettitermine.id = BilancioRiassuntoDettagliato.idprogettorendiconto "
                    sql = sql & vbCrLf & " and progettitermine.idstato=" & C_Stato
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " or (BilancioRiassuntoDettagliato.idprogettorendiconto =10000001"
                    sql = sql & vbCrLf & " AND EXISTS"
                    sql = sql & vbCrLf & " (SELECT     idsede"
                    sql = sql & vbCrLf & "  From elencosedi"
                    sql = sql & vbCrLf & "  WHERE      elencosedi.idsede = BilancioRiassuntoDettagliato.idSedeCompetenza AND elencosedi.idstato = " & C_Stato & "))"
                End If
            End If
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idareabil, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdConto, "
        sql = sql & vbCrLf & " conti.IdMastro,"
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdGruppoCoge, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDContatto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdValuta,"
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idprogettoRendiconto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idSedeCompetenza, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura,"
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " gruppicoge.Budgetitem, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro,"
        sql = sql & vbCrLf & " GruppiCoge.idgruppi"
        ' A keyset cursor, so RecordCount is exact after MoveLast.
        rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' No rows: jump to the exit label, which resets the bar.
        If rrcd10.EOF = True Then
            Close_rrcd()
            GoTo Uscita_predisponi_Bilancio
        End If
        ' With one row Passi stays 1. Otherwise it becomes Maximum divided by the row count, for
        ' example 100 over 400 rows gives 0.25.
        rrcd10.MoveLast()
        ProgressBar1.Value = ProgressBar1.Maximum / 4
        Passo_attuale = 0
        Passi = rrcd10.RecordCount
        If Passi = 1 Then
            ProgressBar1.Value = ProgressBar1.Maximum / 2
        Else
            ProgressBar1.Value = 0
            Passi = ProgressBar1.Maximum / Passi

        End If
        rrcd10.MoveFirst()
        ProgressBar1.Value = 0
        Passo_attuale = 0
        Do While rrcd10.EOF = False
            ' Rows missing group, branch, account, area or project are skipped, since each serves
            ' as an equality key in the lookup.
            If Not IsNt(rrcd10.Fields("IdGruppoCoge").Value) And Not IsNt(rrcd10.Fields("idsedecompetenza").Value) And Not IsNt(rrcd10.Fields("idconto").Value) And Not IsNt(rrcd10.Fields("idareabil").Value) And Not IsNt(rrcd10.Fields("idprogettorendiconto").Value) Then
                sql = "select * from "
                sql = sql & vbCrLf & " TmpBilancio"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idconto = " & rrcd10.Fields("idconto").Value
                If Not IsNt(rrcd10.Fields("idareabil").Value) Then
                    sql = sql & vbCrLf & " and IdAreabil = " & rrcd10.Fields("idareabil").Value
                End If
                ' The group key also accepts TmpBilancio rows with a null IdGruppoCoge. A null
                ' contact is looked up as 0, the value the inserts store.
                sql = sql & vbCrLf & " and (IdGruppoCoge = " & rrcd10.Fields("IdGruppoCoge").Value & " or IdGruppoCoge is null)"
                sql = sql & vbCrLf & " and idsedecompetenza = " & rrcd10.Fields("idsedecompetenza").Value
                sql = sql & vbCrLf & " and IdValuta = " & rrcd10.Fields("IdValuta").Value
                sql = sql & vbCrLf & " and Idareabil = " & rrcd10.Fields("idareabil").Value
                sql = sql & vbCrLf & " and idprogettorendiconto = " & rrcd10.Fields("idprogettorendiconto").Value
                If Not IsNt(rrcd10.Fields("idContatto").Value) Then
                    sql = sql & vbCrLf & " and  idcontatto = " & rrcd10.Fields("idContatto").Value
                Else
                    sql = sql & vbCrLf & " and  idcontatto = 0"
                End If
                ' Any error while opening, adding or saving shows its description and ends the
                ' method through Uscita_predisponi_Bilancio.
                On Error GoTo errori_asimmetrie
                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' No match: a new row carries the keys, the descriptive columns and the sum as
                ' AnnoPrecedente. Its other amounts stay null until Calcola_bilancio1 zeroes nulls
                ' after this call.
                If rrcd3.EOF = True Then
                    rrcd3.AddNew()
                    rrcd3.Fields("idconto").Value = rrcd10.Fields("idconto").Value
                    ' Idmastro takes the query's IdMacro (OrdineBilancio) and IdMacro takes
                    ' conti.IdMastro, crossed the same way as in Calcola_bilancio1's insert.
                    ' F_ContoBilancio below reads IdMacro and IdCodice.
                    rrcd3.Fields("Idmastro").Value = rrcd10.Fields("IdMacro").Value
                    rrcd3.Fields("IdMacro").Value = rrcd10.Fields("Idmastro").Value
                    rrcd3.Fields("IdGruppoCoge").Value = rrcd10.Fields("IdGruppoCoge").Value
                    rrcd3.Fields("idareabil").Value = rrcd10.Fields("idareabil").Value
                    rrcd3.Fields("idsedecompetenza").Value = rrcd10.Fields("idsedecompetenza").Value
                    rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value
                    rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value
                    If Not IsNt(rrcd10.Fields("idContatto").Value) Then
                        rrcd3.Fields("idContatto").Value = rrcd10.Fields("idContatto").Value
                    Else
                        rrcd3.Fields("idContatto").Value = 0
                    End If
                    rrcd3.Fields("AnnoPrecedente").Value = rrcd10.Fields("dare").Value
                    rrcd3.Fields("ordine").Value = rrcd10.Fields("ordine").Value
                    rrcd3.Fields("Natura").Value = rrcd10.Fields("Natura").Value
                    rrcd3.Fields("gruppi").Value = rrcd10.Fields("gruppi").Value
                    rrcd3.Fields("sottogruppi").Value = rrcd10.Fields("sottogruppi").Value
                    rrcd3.Fields("Dettagli").Value = rrcd10.Fields("Dettagli").Value
                    rrcd3.Fields("BudgetItem").Value = rrcd10.Fields("BudgetItem").Value
                    rrcd3.Fields("IdCodice").Value = rrcd10.Fields("IdGruppi").Value
                    rrcd3.Fields("Conto").Value = F_ContoBilancio(rrcd3.Fields("IdMacro").Value, rrcd3.Fields("IdCodice").Value)
                Else
                    ' Existing row: the sum is added, with a null AnnoPrecedente counted as 0, so
                    ' 120.00 stored plus Dare 30.50 gives 150.50. Only the first matching row
                    ' changes.
                    rrcd3.MoveFirst()
                    If IsNt(rrcd3.Fields("AnnoPrecedente").Value) Then rrcd3.Fields("AnnoPrecedente").Value = 0
                    rrcd3.Fields("AnnoPrecedente").Value = rrcd3.Fields("AnnoPrecedente").Value + rrcd10.Fields("dare").Value
                End If
                ' Cn_rcd1Update saves the row. The lookup recordset is closed each pass because
                ' its SQL differs per row.
                Cn_rcd1Update(rrcd3)
                rrcd3.Close()
            End If
            Passo_attuale = Passo_attuale + Passi
            ' Past Maximum the bar wraps to 0 instead of raising an error.
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = 0
            ProgressBar1.Value = Passo_attuale
            rrcd10.MoveNext()
        Loop
Uscita_predisponi_Bilancio:
        ProgressBar1.Value = 0

        Close_rrcd()
        Exit Sub
errori_asimmetrie:
        MsgBox(Err.Description)
        GoTo Uscita_predisponi_Bilancio
    End Sub
    ''' <summary>
    ''' Rebuilds TmpBilancio for DataInizio1 to DataFine in three stages. First, an aggregated
    ''' extraction saved as the view EstrazioneBilancioConti is copied row by row with signed
    ''' balances. Next, Carica_AnnoPrecedente merges its sums and null amounts are zeroed. Finally,
    ''' the EstraiAperture rows are merged into Apertura and the movement columns. Sets the shared
    ''' Errore flag when the extraction is empty.
    ''' </summary>
    Private Sub Calcola_bilancio1()
        Dim Passo As Decimal

        ' Errore is read by Command12_Click after this returns.
        Errore = False
        ProgressBar1.Visible = True

        Passo = ProgressBar1.Maximum / 4
        ' The work tables are emptied first so nothing from an earlier run is merged into this
        ' one. The bar values in between only show activity.
        TblInput = "Delete  from  TmpBilancio"
        EseguiSqlComm(TblInput)

        ProgressBar1.Value = ProgressBar1.Maximum / 8
        sql = "delete from ErroriBilancio"
        EseguiSqlComm(sql)

        ProgressBar1.Value = ProgressBar1.Maximum / 7

        TblInput = "delete from  TmpToTaliBilancio"
        EseguiSqlComm(TblInput)

        ProgressBar1.Value = ProgressBar1.Maximum / 5

        TblInput = "delete from  TmpBilancio"
        EseguiSqlComm(TblInput)

        TblInput = "delete from  TmpBilancioRiassunto"
        EseguiSqlComm(TblInput)

        TblInput = "delete from  TmpBilancio"
        EseguiSqlComm(TblInput)

        ProgressBar1.Value = ProgressBar1.Maximum / 1

        On Error Resume Next

        ' Columns are added when absent; once they exist the ALTER errors and is skipped.
        TblInput = "alter table TmpBilancioRiassunto add idarea int null"
        EseguiSqlComm(TblInput)

        TblInput = "alter table TmpBilancio add idareabil int null"
        EseguiSqlComm(TblInput)

        ' Local-currency amounts are rounded to two decimals in place in partitadoppia before
        ' being summed.
        EseguiSqlComm("update partitadoppia set importodepositi=round(importodepositi,2)")
        EseguiSqlComm("update partitadoppia set importoprelievi=round(importoprelievi,2)")

        ' The extraction is a UNION of three grouped SELECTs with the same column list. Every part
        ' keeps lines dated from DataInizio1 to DataFine inclusive. It also drops any transaction,
        ' matched on NumeroTransazione and idsede, that has a line on the account from
        ' Id_contoChiusuraP or Id_contoChiusuraE. The first part covers accounts with IdMastro 2
        ' or 3 that appear in AreaBilOng.
        sql = "SELECT      " & vbCrLf
        sql = sql & vbCrLf & " AreaBilOng.IdAreaBil, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Natura, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDConto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDContatto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdValuta, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.IDMacro as idmastro, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.idGruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Gruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.budgetitem, " & vbCrLf
        sql = sql & vbCrLf & " conti.NomeConto AS Dettagli, " & vbCrLf
        ' Sums are cast to decimal(18,2). Dare and Avere total EuroDepositi and EuroPrelievi;
        ' DareValuta and AvereValuta total ImportoDepositi and ImportoPrelievi.
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.EuroDepositi) AS decimal(18, 2)) AS Dare, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.EuroPrelievi) AS decimal(18, 2)) AS Avere, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.ImportoDepositi) AS decimal(18, 2)) AS DareValuta, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.ImportoPrelievi) AS decimal(18, 2)) AS AvereValuta"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " AreaBilOng "
        sql = sql & vbCrLf & " INNER JOIN  conti ON AreaBilOng.IdConto = conti.IdConto  "
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON conti.IdConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON conti.IdMastro = OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " WHERE      "
        sql = sql & vbCrLf & " (partitadoppia.DataTransazione BETWEEN "
        sql = sql & StringaData(CDate(DataInizio1.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        ' The filter block is repeated in each SELECT because each part has its own WHERE. Project
        ' comes first, then branch, then country.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =" & C_Progetto
        Else
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " and partitadoppia.idsedecompetenza =" & C_Sede
            Else
                If Not IsNt(C_Stato) Then
                    sql = sql & vbCrLf & " and (exists ( SELECT      ID"
                    sql = sql & vbCrLf & " FROM         "
                    sql = sql & vbCrLf & " progettitermine "
                    sql = sql & vbCrLf & " where progettitermine.id = partitadoppia.idprogettorendiconto "
                    sql = sql & vbCrLf & " and progettitermine.idstato=" & C_Stato
                    sql = sql & vbCrLf & " )"
                    ' The whole country filter is enclosed in parentheses, so this OR splits only
                    ' the filter, and the account restriction after it applies to both branches.
                    ' The date range and closing-transaction test repeated inside the second
                    ' branch are kept from when the OR split the whole WHERE clause.
                    sql = sql & vbCrLf & " OR     ("
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN "
                    sql = sql & StringaData(CDate(DataInizio1.Text))
                    sql = sql & vbCrLf & " AND "
                    sql = sql & StringaData(CDate(DataFine.Text))
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & " )))  "
                    sql = sql & vbCrLf & " AND (NOT (conti.IdMastro = 1))"
                    sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =10000001"
                    sql = sql & vbCrLf & " AND EXISTS"
                    sql = sql & vbCrLf & " (SELECT     idsede"
                    sql = sql & vbCrLf & "  From elencosedi"
                    sql = sql & vbCrLf & "  WHERE      elencosedi.idsede = partitadoppia.idsedecompetenza AND elencosedi.idstato = " & C_Stato & "))"
                End If
            End If
        End If
        sql = sql & vbCrLf & " AND "
        ' This account restriction follows the filter block, so it applies whichever filter was
        ' chosen.
        sql = sql & vbCrLf & " (conti.IdMastro BETWEEN 2  AND 3)"
        sql = sql & vbCrLf & " GROUP BY "

        sql = sql & vbCrLf & " AreaBilOng.IdAreaBil, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Natura, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDConto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDContatto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdValuta, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.idGruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Gruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.budgetitem, " & vbCrLf
        sql = sql & vbCrLf & " conti.NomeConto"

        ' UNION, not UNION ALL, so identical result rows from the parts collapse into one.
        sql = sql & vbCrLf & " UNION"
        sql = sql & vbCrLf & " SELECT     "

        ' Second part: IdMastro 1 or 4 lines of projects numbered above 10000001, see HAVING, with
        ' the area taken from AreaBilProgetti by project. partitadoppia.IdProgetto fills the
        ' idconto column and the finanziatore name fills Dettagli, so these rows are keyed by that
        ' id rather than by account.
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Natura, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdProgetto AS idconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDContatto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdValuta, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.IDMacro as idmastro, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.idGruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Gruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.budgetitem, " & vbCrLf
        sql = sql & vbCrLf & " finanziatore.finanziatore AS Dettagli, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.EuroDepositi) AS decimal(18, 2)) AS Dare, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.EuroPrelievi) AS decimal(18, 2)) AS Avere, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.ImportoDepositi) AS decimal(18, 2)) AS DareValuta, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.ImportoPrelievi) AS decimal(18, 2)) AS AvereValuta"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " conti "
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON conti.IdConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON conti.IdMastro = OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " INNER JOIN AreaBilProgetti ON partitadoppia.idprogettorendiconto = AreaBilProgetti.Idprogetto "
        sql = sql & vbCrLf & " INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " INNER JOIN finanziatore ON finanziatore.IDfinanziatore = progetti.IDfinanziatore"
        sql = sql & vbCrLf & " WHERE      "
        sql = sql & vbCrLf & " (partitadoppia.DataTransazione BETWEEN "
        sql = sql & StringaData(CDate(DataInizio1.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =" & C_Progetto
        Else
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " and partitadoppia.idsedecompetenza =" & C_Sede
            Else
                If Not IsNt(C_Stato) Then
                    sql = sql & vbCrLf & " and (exists ( SELECT      ID"
                    sql = sql & vbCrLf & " FROM         "
                    sql = sql & vbCrLf & " progettitermine "
                    sql = sql & vbCrLf & " where progettitermine.id = partitadoppia.idprogettorendiconto "
                    sql = sql & vbCrLf & " and progettitermine.idstato=" & C_Stato
                    sql = sql & vbCrLf & " )"
                    ' Same enclosed OR as in the first select, repeated tests included.
                    sql = sql & vbCrLf & " OR     ("
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN "
                    sql = sql & StringaData(CDate(DataInizio1.Text))
                    sql = sql & vbCrLf & " AND "
                    sql = sql & StringaData(CDate(DataFine.Text))
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & " )))  "
                    ' Inside the country filter, the project-10000001 branch excludes IdMastro 1.
                    ' With the outer 1-or-4 restriction, only IdMastro 4 lines of that project's
                    ' branches in the country qualify through it.
                    sql = sql & vbCrLf & " AND (NOT (conti.IdMastro = 1))"
                    sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =10000001"
                    sql = sql & vbCrLf & " AND EXISTS"
                    sql = sql & vbCrLf & " (SELECT     idsede"
                    sql = sql & vbCrLf & "  From elencosedi"
                    sql = sql & vbCrLf & "  WHERE      elencosedi.idsede = partitadoppia.idsedecompetenza AND elencosedi.idstato = " & C_Stato & "))"
                End If
            End If
        End If

        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (conti.IdMastro = 1 OR conti.IdMastro = 4)"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Natura, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDContatto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdValuta, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.idGruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Gruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.budgetitem, " & vbCrLf
        sql = sql & vbCrLf & " finanziatore.finanziatore"
        ' HAVING on a grouped column acts as a row filter. It splits the IdMastro 1 and 4 lines
        ' between this part and the next one.
        sql = sql & vbCrLf & " HAVING      (partitadoppia.idprogettorendiconto > 10000001)"
        sql = sql & vbCrLf & " UNION"

        sql = sql & vbCrLf & " SELECT     "

        ' Third part: the same IdMastro 1 or 4 lines, only for project 10000001, keyed by the real
        ' account and described by the account name.
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Natura, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.Idconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDContatto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdValuta, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.IDMacro as idmastro, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.idGruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Gruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.budgetitem, " & vbCrLf
        sql = sql & vbCrLf & " conti.nomeconto AS Dettagli, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.EuroDepositi) AS decimal(18, 2)) AS Dare, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.EuroPrelievi) AS decimal(18, 2)) AS Avere, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.ImportoDepositi) AS decimal(18, 2)) AS DareValuta, " & vbCrLf
        sql = sql & vbCrLf & " CAST(SUM(partitadoppia.ImportoPrelievi) AS decimal(18, 2)) AS AvereValuta"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " conti "
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON conti.IdConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON conti.IdMastro = OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " INNER JOIN AreaBilProgetti ON partitadoppia.idprogettorendiconto = AreaBilProgetti.Idprogetto "
        sql = sql & vbCrLf & " INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"

        sql = sql & vbCrLf & " WHERE      "
        sql = sql & vbCrLf & " (partitadoppia.DataTransazione BETWEEN "
        sql = sql & StringaData(CDate(DataInizio1.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =" & C_Progetto
        Else
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " and partitadoppia.idsedecompetenza =" & C_Sede
            Else
                If Not IsNt(C_Stato) Then
                    sql = sql & vbCrLf & " and (exists ( SELECT      ID"
                    sql = sql & vbCrLf & " FROM         "
                    sql = sql & vbCrLf & " progettitermine "
                    sql = sql & vbCrLf & " where progettitermine.id = partitadoppia.idprogettorendiconto "
                    sql = sql & vbCrLf & " and progettitermine.idstato=" & C_Stato
                    sql = sql & vbCrLf & " )"
                    ' Same enclosed OR as in the first select, repeated tests included.
                    sql = sql & vbCrLf & " OR     ("
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN "
                    sql = sql & StringaData(CDate(DataInizio1.Text))
                    sql = sql & vbCrLf & " AND "
                    sql = sql & StringaData(CDate(DataFine.Text))
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & " )))  "
                    sql = sql & vbCrLf & " AND (NOT (conti.IdMastro = 1))"
                    sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =10000001"
                    sql = sql & vbCrLf & " AND EXISTS"
                    sql = sql & vbCrLf & " (SELECT     idsede"
                    sql = sql & vbCrLf & "  From elencosedi"
                    sql = sql & vbCrLf & "  WHERE      elencosedi.idsede = partitadoppia.idsedecompetenza AND elencosedi.idstato = " & C_Stato & "))"
                End If
            End If
        End If
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (conti.IdMastro = 1 OR conti.IdMastro = 4)"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " OrdineBilancio.Natura, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.Idconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IDContatto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdValuta, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, " & vbCrLf
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.IDMacro, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.idGruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Gruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, " & vbCrLf
        sql = sql & vbCrLf & " gruppicoge.budgetitem, " & vbCrLf
        sql = sql & vbCrLf & " conti.nomeconto"
        sql = sql & vbCrLf & " HAVING      (partitadoppia.idprogettorendiconto = 10000001)    "
        ' The view is dropped and recreated on each run; the drop error when it does not exist yet
        ' is skipped.
        EseguiSqlComm("drop View EstrazioneBilancioConti")
        ' Wrapping the UNION in a view lets the loop below read it with a plain SELECT *.
        EseguiSqlComm("create View EstrazioneBilancioConti as (" & sql & ")")
        ' From here an error, for example while opening the view, shows S_NoRcd and exits.
        On Error GoTo UscitaBilancio

        rrcd10.Open("select * from EstrazioneBilancioconti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' An empty extraction sets Errore and leaves TmpBilancio empty.
        If rrcd10.EOF = True Then
            Close_rrcd()

            Errore = True
            GoTo Uscita_Bilancio1
        End If

        rrcd10.MoveLast()
        ProgressBar1.Value = ProgressBar1.Maximum / 4
        Passo_attuale = 0
        Passi = rrcd10.RecordCount
        If Passi = 1 Then
            ProgressBar1.Value = ProgressBar1.Maximum / 2
        Else
            ProgressBar1.Value = 0
            Passi = ProgressBar1.Maximum / Passi
        End If
        rrcd10.MoveFirst()
        ProgressBar1.Value = 0

        TblOutput = "ErroriBilancio"
        rrcd13.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ApriDbSede.Stringa = DataInizio1.Text
        sql = "select * from"
        sql = sql & vbCrLf & " TmpBilancio"
        ' TmpBilancio is opened once, and rows are appended with AddNew for the whole loop.
        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd10.EOF = False
            ' Rows without idconto are skipped without moving the bar.
            If IsNt(rrcd10.Fields("idconto").Value) Then GoTo ScriviNext1
            ' An error while writing a row shows its message and ends the method, keeping the rows
            ' already saved.
            On Error GoTo Errori_bilancio
            rrcd3.AddNew()
            rrcd3.Fields("idareabil").Value = rrcd10.Fields("idareabil").Value
            rrcd3.Fields("ordine").Value = rrcd10.Fields("ordine").Value
            ' Idmastro takes the query's IdMacro (OrdineBilancio.IDMacro) and IdMacro takes its
            ' idmastro (gruppicoge.IDMacro). F_ContoBilancio and the area test below read IdMacro.
            If Not IsNt(rrcd10.Fields("IdMacro").Value) Then rrcd3.Fields("Idmastro").Value = rrcd10.Fields("IdMacro").Value
            rrcd3.Fields("IdMacro").Value = rrcd10.Fields("Idmastro").Value
            rrcd3.Fields("Natura").Value = rrcd10.Fields("Natura").Value
            rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value
            rrcd3.Fields("idsedecompetenza").Value = rrcd10.Fields("idsedecompetenza").Value
            rrcd3.Fields("gruppi").Value = rrcd10.Fields("gruppi").Value
            rrcd3.Fields("sottogruppi").Value = rrcd10.Fields("sottogruppi").Value
            ' Dettagli keeps only its first 50 characters.
            rrcd3.Fields("Dettagli").Value = Mid(rrcd10.Fields("Dettagli").Value, 1, 50)
            rrcd3.Fields("IdCodice").Value = rrcd10.Fields("IdGruppi").Value
            rrcd3.Fields("Conto").Value = F_ContoBilancio(rrcd3.Fields("IdMacro").Value, rrcd3.Fields("IdCodice").Value)
            rrcd3.Fields("idconto").Value = rrcd10.Fields("idconto").Value
            ' For area 4 or 5 with IdMacro 4, the group comes from Conto_Collegato on the stored
            ' idconto and BudgetItem from the query. That idconto is a project id for rows from
            ' the second UNION part. Otherwise BudgetItem comes from F_ContoReport.
            If (rrcd10.Fields("idareabil").Value = 4 Or rrcd10.Fields("idareabil").Value = 5) And rrcd3.Fields("IdMacro").Value = 4 Then
                rrcd3.Fields("IdGruppoCoge").Value = Conto_Collegato(rrcd3.Fields("idconto").Value)
                rrcd3.Fields("BudgetItem").Value = rrcd10.Fields("BudgetItem").Value
            Else
                rrcd3.Fields("BudgetItem").Value = F_ContoReport(rrcd10.Fields("idconto").Value)
            End If
            rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value
            If Not IsNt(rrcd10.Fields("idContatto").Value) Then
                rrcd3.Fields("idContatto").Value = rrcd10.Fields("idContatto").Value
            Else
                rrcd3.Fields("idContatto").Value = 0
            End If

            rrcd3.Fields("ParzialeConto").Value = 0
            rrcd3.Fields("Apertura").Value = 0

            rrcd3.Fields("MovDare").Value = 0
            rrcd3.Fields("MovAvere").Value = 0
            rrcd3.Fields("saldo").Value = 0
            rrcd3.Fields("parzialeeuroConto").Value = 0

            ' The sign depends on the query's idmastro: for 3 or 1 the euro partial and saldo are
            ' Avere minus Dare, otherwise Dare minus Avere. Dare 1000 and Avere 250 give 750 for
            ' idmastro 2 and -750 for idmastro 3. ParzialeConto is AvereValuta minus DareValuta in
            ' both branches.
            If rrcd10.Fields("Idmastro").Value = 3 Or rrcd10.Fields("Idmastro").Value = 1 Then
                rrcd3.Fields("ParzialeConto").Value = rrcd10.Fields("AvereValuta").Value - rrcd10.Fields("dareValuta").Value
                rrcd3.Fields("parzialeeuroConto").Value = rrcd10.Fields("avere").Value - rrcd10.Fields("dare").Value
            Else
                rrcd3.Fields("ParzialeConto").Value = rrcd10.Fields("AvereValuta").Value - rrcd10.Fields("dareValuta").Value
                rrcd3.Fields("parzialeeuroConto").Value = rrcd10.Fields("dare").Value - rrcd10.Fields("avere").Value
            End If
            ' MovDare and MovAvere keep the raw euro totals; the opening-balance loop later
            ' subtracts from them.
            rrcd3.Fields("MovDare").Value = rrcd10.Fields("dare").Value
            rrcd3.Fields("MovAvere").Value = rrcd10.Fields("avere").Value
            If rrcd10.Fields("Idmastro").Value = 3 Or rrcd10.Fields("Idmastro").Value = 1 Then
                rrcd3.Fields("saldo").Value = rrcd10.Fields("avere").Value - rrcd10.Fields("dare").Value
            Else
                rrcd3.Fields("saldo").Value = rrcd10.Fields("dare").Value - rrcd10.Fields("avere").Value
            End If
            ' Each row is saved before the next AddNew.
            Cn_rcd1Update(rrcd3)
Prossimo1:
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = 0
            ProgressBar1.Value = Passo_attuale
ScriviNext1:
            rrcd10.MoveNext()
        Loop
        Close_rrcd()
        ' Contacts are set to 0 before and after Carica_AnnoPrecedente, because its lookup matches
        ' a null contact as idcontatto = 0.
        EseguiSqlComm("update tmpbilancio set idcontatto =0 where idcontatto is null")
        Call Carica_AnnoPrecedente()

        EseguiSqlComm("update tmpbilancio set idcontatto =0 where idcontatto is null")

        ' Every amount column is zeroed where null. Rows added by Carica_AnnoPrecedente leave
        ' these columns null, and the additions in the opening-balance loop need numbers.
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ParzialeConto = 0"
        sql = sql & vbCrLf & " where ParzialeConto is null"
        EseguiSqlComm(sql)

        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoConto = 0"
        sql = sql & vbCrLf & " where ProgressivoConto is null"
        EseguiSqlComm(sql)


        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoMastro = 0"
        sql = sql & vbCrLf & " where ProgressivoMastro is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ParzialeEuroConto = 0"
        sql = sql & vbCrLf & " where ParzialeEuroConto is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoEuroConto = 0"
        sql = sql & vbCrLf & " where ProgressivoEuroConto is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoEuroMastro = 0"
        sql = sql & vbCrLf & " where ProgressivoEuroMastro is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " Apertura = 0"
        sql = sql & vbCrLf & " where Apertura is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " MovDare = 0"
        sql = sql & vbCrLf & " where MovDare is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " MovAvere = 0"
        sql = sql & vbCrLf & " where MovAvere is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " Saldo = 0"
        sql = sql & vbCrLf & " where Saldo is null"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " AnnoPrecedente = 0"
        sql = sql & vbCrLf & " where AnnoPrecedente is null"
        EseguiSqlComm(sql)
        ' Areas are recomputed. The AreaBilOng lookup by idconto sets null where no mapping
        ' exists, and those nulls are then filled from AreaBilProgetti by project.
        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilOng A where a.idconto=tmpbilancio.idconto)"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilprogetti A where a.idprogetto=tmpbilancio.idprogettorendiconto ) where  idareabil is null"
        EseguiSqlComm(sql)
        ' EstraiAperture gets the end date first, then the start date. The loop below opens
        ' EstraiAperture by name as its row source.
        Call EstraiAperture(CDate(DataFine.Text), CDate(DataInizio1.Text))
        EseguiSqlComm("update tmpbilancio set idcontatto =0 where idcontatto is null")

        ' A keyset cursor, so RecordCount is known for the step size.
        rrcd10.Open("EstraiAperture", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        Passo_attuale = 0
        Passo = 0
        ProgressBar1.Value = 0
        If rrcd10.EOF = False Then
            rrcd10.MoveLast()
            ProgressBar1.Value = 0
            ' Passo is Maximum over the row count, for example 100 over 50 rows gives 2 per row.
            Passo = ProgressBar1.Maximum / rrcd10.RecordCount
            rrcd10.MoveFirst()
        End If
        ' Each opening row is merged into the TmpBilancio row with the same account, group,
        ' branch, currency, project and contact and with IdAreaBil 0. A null contact is matched as
        ' 0.
        Do While rrcd10.EOF = False
            sql = "select * from "
            sql = sql & vbCrLf & " TmpBilancio"

            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " idconto = " & rrcd10.Fields("idconto").Value
            sql = sql & vbCrLf & " and idgruppocoge = " & rrcd10.Fields("IdGruppo").Value
            sql = sql & vbCrLf & " and idsedecompetenza = " & rrcd10.Fields("idsedecompetenza").Value
            sql = sql & vbCrLf & " and IdValuta = " & rrcd10.Fields("IdValuta").Value
            sql = sql & vbCrLf & " and IdAreaBil =0"
            sql = sql & vbCrLf & " and idprogettorendiconto = " & rrcd10.Fields("idprogettorendiconto").Value
            If Not IsNt(rrcd10.Fields("idContatto").Value) Then
                sql = sql & vbCrLf & " and  idcontatto = " & rrcd10.Fields("idContatto").Value
            Else
                sql = sql & vbCrLf & " and  idcontatto = 0"
            End If
            ' Errors here show the message and resume at the next statement, so one failing row
            ' does not stop the loop.
            On Error GoTo errori_asimmetrie1
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd3.EOF = False Then
                rrcd3.MoveFirst()
                If IsNt(rrcd3.Fields("Apertura").Value) Then rrcd3.Fields("Apertura").Value = 0
                ' The opening amount is added to Apertura and taken out of the movement on its own
                ' side. Euro 200 with MovDare 500 leaves MovDare 300; Euro -80 with MovAvere 300
                ' leaves MovAvere 220.
                rrcd3.Fields("Apertura").Value = rrcd3.Fields("Apertura").Value + rrcd10.Fields("Euro").Value

                If rrcd10.Fields("Euro").Value > 0 Then rrcd3.Fields("MovDare").Value = rrcd3.Fields("MovDare").Value - rrcd10.Fields("Euro").Value
                If rrcd10.Fields("Euro").Value < 0 Then rrcd3.Fields("MovAvere").Value = rrcd3.Fields("MovAvere").Value - (rrcd10.Fields("Euro").Value * -1)
            Else
                ' No match: the new row holds only the keys, area 0, Apertura and zero movements,
                ' with no descriptive columns or balances.
                rrcd3.AddNew()
                rrcd3.Fields("idareabil").Value = 0
                rrcd3.Fields("idconto").Value = rrcd10.Fields("idconto").Value
                rrcd3.Fields("IdGruppoCoge").Value = rrcd10.Fields("IdGruppo").Value
                rrcd3.Fields("idsedecompetenza").Value = rrcd10.Fields("idsedecompetenza").Value
                rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value
                rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value
                If Not IsNt(rrcd10.Fields("idContatto").Value) Then
                    rrcd3.Fields("idContatto").Value = rrcd10.Fields("idContatto").Value
                Else
                    rrcd3.Fields("idContatto").Value = 0
                End If
                rrcd3.Fields("Apertura").Value = rrcd10.Fields("Euro").Value

                rrcd3.Fields("MovDare").Value = 0
                rrcd3.Fields("MovAvere").Value = 0


            End If
            Cn_rcd1Update(rrcd3)

            rrcd3.Close()

            ' When the next step would pass Maximum the bar restarts from 0 instead of raising an
            ' error.
            If ProgressBar1.Value + Passo > ProgressBar1.Maximum Then
                ProgressBar1.Value = 0
                ProgressBar1.Value = 0
                Passo = ProgressBar1.Maximum / rrcd10.RecordCount
            End If
            ProgressBar1.Value = ProgressBar1.Value + Passo

            rrcd10.MoveNext()
        Loop
' Common exit for success, an empty extraction and the error paths: recordsets are closed and the
' bar is reset.
Uscita_Bilancio1:
        Close_rrcd()
        On Error Resume Next
        ProgressBar1.Value = 0

        ProgressBar1.Value = 0

        Close_rrcd()
        Exit Sub
' Reached on errors raised after the view is built and before the row loop sets its own handler.
UscitaBilancio:
        MsgBox(S_NoRcd)


        GoTo Uscita_Bilancio1
errori_asimmetrie1:
        MsgBox(Err.Description)
        Resume Next


Errori_bilancio:
        MsgBox(Err.Description)
        GoTo Uscita_Bilancio1

    End Sub

    ''' <summary>
    ''' Sets captions from Id_LinguaClient. EN, ES, PO and FR have their own texts, and any other
    ''' value falls back to the Italian set. Errors are passed over, so one failing caption does not
    ''' stop the rest.
    ''' </summary>
    Private Sub TraduciFormPreparabilancioDonor()
        On Error Resume Next


        Select Case Id_LinguaClient
            Case "EN"

                Command12.Text = "Process Trial Bal."
                Command4.Text = "Trial Balance"
                Command44.Text = "Balances Closed Projects"
                Command45.Text = "Booking"
                Command8.Text = "Print Bookkeeping"
                Frame13.Text = "Projects"
                Label1.Text = "From"
                Label2.Text = "To"
                Label21.Text = "Trial Balance By Project"
                Label3.Text = "Project"
                Label4.Text = "Branch"
                Label5.Text = "Country"

            Case "ES"

                Command12.Text = "Proceso Balance"
                Command4.Text = "Balance de verificaciòn"
                Command44.Text = "Saldos cerrados pr.serrados"
                Command45.Text = "Booking"
                Command8.Text = "Imprime Cuentas"
                Frame13.Text = "Proyectos"
                Label1.Text = "Del"
                Label2.Text = "A"
                Label21.Text = "Calcular Cuentas Anuales Proyectos"
                Label3.Text = "Proyecto"
                Label4.Text = "Rama"
                Label5.Text = "Pays"
            Case "PO"

                Command12.Text = "Processo de Balanço"
                Command4.Text = "Balanço de Verificação"
                Command44.Text = "Saldos Prog. Fechadas"
                Command45.Text = "Booking"
                Command8.Text = "Imprime Contos"
                Frame13.Text = "Projetos"
                Label1.Text = "De"
                Label2.Text = "A"
                Label21.Text = "Prepare Contas Anuais Projetos"
                Label3.Text = "Projeto"
                Label4.Text = "Filial"
                Label5.Text = "Paìs"
            Case "FR"
                Command12.Text = "Élaborer Balance"

                Command4.Text = "Rapport de vérification"
                Command44.Text = "Soldes Prog. fermé"
                Command45.Text = "Booking"
                Command8.Text = "Imprime Comptes"
                Frame13.Text = "Projets"
                Label1.Text = "De"
                Label2.Text = "Un"
                Label21.Text = "Préparer Comptes Annuels Projets"
                Label3.Text = "Projet"
                Label4.Text = "Branche"
                Label5.Text = "Pays"


            Case Else
                Command12.Text = "Elabora Bilancio"
                Command4.Text = "Bilancio di Verifica"
                Command44.Text = "Saldi Patrimoniali Prog. Chiusi"
                Command45.Text = "Booking"
                Command8.Text = "Stampe Mastri"
                Frame13.Text = "Progetti"
                Label1.Text = "Dal"
                Label2.Text = "Al"
                Label21.Text = "Prepara Bilancio Conti Progetti"
                Label3.Text = "Progetto"
                Label4.Text = "Sede"
                Label5.Text = "Stato"
        End Select

    End Sub

End Class
