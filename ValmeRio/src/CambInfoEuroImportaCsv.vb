' Imports monthly exchange rates from a spreadsheet into the cambiinfoeuro table. On load the form
' proposes a start date: the first day of the month after the latest stored start. When the form
' is shown, it passes the chosen .xlsx file to ImportaTabelleCambi.ImportaInforEuroCsv, and
' Ridimensiona displays the InforEuro table in DataGrid1. The user enters start and end dates and
' the grid column numbers of the currency code and the rate, which the KeyPress handlers turn into
' column names. Command1 then deletes the rows already stored for that start date and writes one
' record per grid row through the shared cn, rrcd1 and TblInput.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient
Imports System.IO

Friend Class CambInfoEuroImportaCsv
	Inherits System.Windows.Forms.Form
	Dim C_Valuta As String
	Dim Command03 As SqlCommand = New SqlCommand
	Dim PosDgv3 As Integer
	Dim PosStart3 As Integer
	Dim StringaExportDataGrid3 As String
	Dim Command01 As SqlCommand = New SqlCommand
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	Dim StringaExportDataGrid1 As String
	Dim Command02 As SqlCommand = New SqlCommand
	Dim PosDgv2 As Integer
	Dim PosStart2 As Integer
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' C_cambio is the idautonumber that Salvataggio edits; Salvataggio and Azzera both set it back
	''' to 0.
	''' </summary>
	Dim C_cambio As Double
	Dim C_Progetto As Double
	Dim ImportoConVirgola As String
	Dim valida As Boolean
	''' <summary>
	''' Val_Data and valida are scratch values shared by the Inizio and Fine Leave handlers for the
	''' Formatta_data call.
	''' </summary>
	Dim Val_Data As String
	Dim Salvataggio_dati As Boolean
	Dim Errore As Boolean
	Dim lineoftext As String
	Dim i9 As Integer
	Dim i7 As Integer
	Dim i5 As Integer
	Dim i3 As Integer
	Dim i1 As Integer
	Dim i2 As Integer
	Dim i4 As Integer
	Dim i6 As Integer
	Dim i8 As Integer
	Dim i10 As Integer
	Dim NomeFile As String
	Dim PosizioneData As Integer
	Dim PosizioneDescrizione As Integer
	Dim F3 As Integer
	Dim F1 As Integer
	Dim F2 As Integer
	Dim F4 As Integer
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

	Private Sub ImportaLista()
		' Passi starts at 150 and is then turned into a step size: with a ProgressBar1.Maximum of
		' 300 the step is 2.
		Passi = 150
		Passo_attuale = 0
		Passi = ProgressBar1.Maximum / Passi
		objStreamReader = New StreamReader(NomeFile)
		Dim lineoftext As String = objStreamReader.ReadLine
		While lineoftext IsNot Nothing
			Dim start_pos, end_pos, end_pos2 As Integer
			' Lines whose first eight characters IsNt flags are skipped. The rate is read between
			' start_pos and end_pos, and the three-character currency code just after end_pos.
			If IsNt(Mid(lineoftext, 1, 8)) Then
			ElseIf Not IsNt(end_pos - start_pos - 1) Then
				Dim MyDateTime As Date
				MyDateTime = FormatDateTime(CDate(Inizio.Text), DateFormat.ShortDate)
				TblInput = "select * from cambiinfoeuro"
				TblInput = TblInput & " where"
				TblInput = TblInput & " IsoValuta ='" & Replace(Mid(lineoftext, end_pos + 1, 3), "'", "''") & "'"
				TblInput = TblInput & " and"
				TblInput = TblInput & " inizio =" & StringaData(MyDateTime)

				' Looks up the record for this code and start date. If there is none, a record is
				' added; otherwise the first match is overwritten, so a rerun updates instead of
				' duplicating.
				With rrcd1
					.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

					If rrcd1.EOF Then
						.AddNew()
					Else
						.MoveFirst()
					End If
					.Fields("IsoValuta").Value = Mid(lineoftext, end_pos + 1, 3)
					.Fields("Inizio").Value = FormatDateTime(CDate(Inizio.Text), DateFormat.ShortDate)
					.Fields("Fine").Value = FormatDateTime(CDate(Fine.Text), DateFormat.ShortDate)
					.Fields("Tasso").Value = FormatNumber(Mid(lineoftext, start_pos + 1, end_pos - start_pos - 1), 6)
				End With

				rrcd1.Update()
				rrcd1.Close()

			End If
			lineoftext = objStreamReader.ReadLine
		End While

		'Finita la lettura chiudiamo file

		objStreamReader.Close()
		' The bar advances by one step only after the whole file is read, and returns to zero when
		' another step would reach Maximum.
		If Passo_attuale + Passi < ProgressBar1.Maximum Then
			Passo_attuale = Passo_attuale + Passi
		Else
			Passo_attuale = 0
		End If
		ProgressBar1.Value = Passo_attuale
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If IsNt(Inizio.Text) Then Exit Sub
		If IsNt(Fine.Text) Then Exit Sub
		If IsNt(CTasso.Text) Then Exit Sub
		If IsNt(CValuta.Text) Then Exit Sub
		' Both names must be existing grid columns. The KeyPress handlers turn a typed number into
		' such a name, so a plain number never confirmed with Enter fails here.
		If Not DataGrid1.Columns.Contains(CValuta.Text) Or Not DataGrid1.Columns.Contains(CTasso.Text) Then
			MsgBox(S_WrongSelectio)
			Exit Sub
		End If

		CmdPlay_Click(Me)

		' Every record with this start date is removed first, so codes missing from the new grid
		' do not survive an earlier import. The lookup below can then find a record only if this
		' loop has already written that code.
		EseguiSqlComm("delete from cambiinfoeuro where inizio =" & StringaData(CDate(Inizio.Text)))
		Dim MyDateTime As Date
		MyDateTime = FormatDateTime(CDate(Inizio.Text), DateFormat.ShortDate)
		C_rig = 0
		Do Until C_rig = DataGrid1.Rows.Count
			' Rows with an empty code, or whose code starts with eur in any letter case, are
			' skipped.
			If IsNt(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value) = False And LCase(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value & "") Like "eur*" = False Then
				TblInput = "select * from cambiinfoeuro"
				TblInput += " where"
				TblInput += " IsoValuta ='" & Replace(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value & "", "'", "''") & "'"
				TblInput += " and"
				TblInput += " inizio =" & StringaData(MyDateTime)

				' The stored code is the first three characters, trimmed, while the lookup above
				' compares the whole cell text.
				Stringa = Trim(Mid(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value, 1, 3))

				With rrcd1
					.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

					If rrcd1.EOF Then
						.AddNew()
					Else
						.MoveFirst()
					End If
					.Fields("IsoValuta").Value = Stringa
					.Fields("Inizio").Value = FormatDateTime(CDate(Inizio.Text), DateFormat.ShortDate)
					.Fields("Fine").Value = FormatDateTime(CDate(Fine.Text), DateFormat.ShortDate)

					' FormatNumber rounds to six decimals, so 1.23456789 is stored as 1.234568; a
					' non-numeric rate cell stores 1 instead.
					If IsNumeric(DataGrid1.Rows(C_rig).Cells(CTasso.Text).Value) Then
						.Fields("Tasso").Value = FormatNumber(DataGrid1.Rows(C_rig).Cells(CTasso.Text).Value, 6)
					Else
						.Fields("Tasso").Value = 1
					End If

				End With

				rrcd1.Update()
				rrcd1.Close()
			End If
			C_rig = C_rig + 1
		Loop

		' The form closes once every row is written, which runs the FormClosed cleanup.
		CmdStop_Click(Me)
		Me.Close()
	End Sub

	Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

		Me.Close()
	End Sub

	Private Sub CTasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CTasso.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' On Enter, a typed column number N becomes the name ColN. The value in that column's
		' third row (index 2) is shown in Tasso as a preview, and CTasso keeps the name that
		' Command1 checks. A number with no matching column, or a grid with fewer than three rows,
		' jumps to Errore.
		If KeyAscii = 13 Then
			eventArgs.Handled = True

			If IsNumeric(CTasso.Text) = True Then
				On Error GoTo Errore
				Dim Nome1 As String
				Nome1 = "Col" & CTasso.Text
				Tasso.Text = DataGrid1.Rows(2).Cells(Nome1).Value
				CTasso.Text = Nome1
				Command1.Focus()
			End If
			Exit Sub
Errore:
			MsgBox(S_WrongSelectio)
		End If
	End Sub

	Private Sub CValuta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CValuta.Click

	End Sub

	Private Sub CValuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CValuta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNumeric(CValuta.Text) = True Then
				' As in CTasso, a failed lookup shows a message and CValuta keeps the typed
				' number.
				On Error GoTo Errore
				Dim Nome1 As String
				' Same conversion for the currency column: typing 3 looks up Col3 and moves focus
				' on to CTasso.
				Nome1 = "Col" & CValuta.Text
				Valuta.Text = DataGrid1.Rows(2).Cells(Nome1).Value
				CValuta.Text = Nome1
				CTasso.Focus()
			End If
			Exit Sub
Errore:
			MsgBox(S_WrongSelectio)
		End If
	End Sub

	Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
		' The end date needs a start date, so focus returns to Inizio while it is empty. Otherwise
		' the grid is reloaded and an empty Fine gets the last day of Inizio's month. This is day
		' 0 of the next month, so an Inizio in month 2 of a leap year gives day 29 of month 2.
		If IsNt(Inizio.Text) Then
			Inizio.Focus()
		Else
			On Error Resume Next
			Ridimensiona()
			If IsNt(Fine.Text) Then
				Fine.Text = DateSerial(Year(CDate(Inizio.Text)), Month(CDate(Inizio.Text)) + 1, 0)
			End If
			With Fine
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
		End If
	End Sub

	Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab is consumed and moves focus on to CValuta.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			CValuta.Focus()
		End If
	End Sub

	Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave
		Val_Data = Fine.Text
		' Val_Data and valida are read back after Formatta_data. An invalid non-empty entry is
		' selected and refocused. A valid one replaces the text, and an end before Inizio is
		' cleared with a message. An empty Fine is left as it is.
		Formatta_data(Val_Data, valida)
		If valida = False And IsNt(Val_Data) = False Then
			Fine.SelectionStart = 0
			Fine.SelectionLength = Len(Fine.Text)
			Fine.Focus()
		ElseIf valida = True Then
			Fine.Text = Val_Data
			If CDate(Fine.Text) < CDate(Inizio.Text) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Fine.Text = ""
				Fine.Focus()
			End If
		End If
	End Sub

	Private Sub DiffCambiInfoEuroImportaCsv_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormCambInfoEuroImportaCsv()
		' Codes in stati holding a single space are turned into nulls before the form is used.
		EseguiSqlComm("update stati set isoValuta = null where isoValuta = ' '")
		On Error Resume Next
		Dim MyDateTime As Date
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		TblInput = "SELECT  "
		TblInput += " max(CambiInfoEuro.inizio) as inizio"
		TblInput += " FROM "
		TblInput += " CambiInfoEuro"

		With rrcd1
			.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

			' The suggested start is day 1 of the month after the latest stored start, and
			' DateSerial carries month 13 into January of the next year. With an empty table, max
			' returns null and Inizio is left unchanged.
			If rrcd1.EOF = False And IsNt(rrcd1.Fields("Inizio").Value) = False Then
				MyDateTime = rrcd1.Fields("Inizio").Value
				MyDateTime = DateSerial(Year(MyDateTime), Month(MyDateTime) + 1, 1)
				Inizio.Text = MyDateTime
			End If
		End With
		rrcd1.Close()

		Cancella_Temp()

	End Sub

	Private Sub Ridimensiona()
		On Error Resume Next
		' Reloads DataGrid1 from InforEuro through cs_Temp, keeping only rows with a value in
		' col2. The query text and the position values are kept in the form's fields.
		TblInput = "SELECT  * from InforEuro where not col2 is null "
		Apri_Cs()

		Dim Dt1 As New DataTable
		DataGrid1.InitializeLifetimeService()

		Command01 = cs_Temp.CreateCommand

		Command01.CommandText = TblInput
		StringaExportDataGrid1 = Command01.CommandText
		PosDgv1 = 0
		PosStart1 = 4
		Dt1.Clear()
		Dt1.Load(Command01.ExecuteReader)
		Command01.Dispose()
		Dim BS1 As BindingSource = New BindingSource(Dt1, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = BS1
		If Not DataGrid1.DataSource Is Nothing Then

			For Each dc As DataGridViewColumn In DataGrid1.Columns

				' Each header is wrapped in an auto-filter header cell so columns can be filtered
				' from their headers.
				dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
				dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid1.AutoResizeColumns()
		DataGrid1.AutoResizeRows()
		Cs_close(cs_Temp, Command01)
		DataGrid1.ReadOnly = True
		On Error Resume Next
		On Error Resume Next
		' Under Resume Next, formatting of a column that does not exist is skipped silently. The
		' first column is hidden, and columns 2 to 4 are right-aligned with two decimals.
		DataGrid1.Columns(0).Visible = False
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
		Next i
		For i = 2 To 4
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"

		Next
	End Sub

	Private Sub Azzera()
		C_cambio = 0
		C_Valuta = 0

		Inizio.Text = ""
		Fine.Text = ""
	End Sub

	Private Sub Salvataggio()
		' When either date is not a valid date, Errore is set and nothing is saved.
		If IsDate(Inizio.Text) = False Then
			Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Errore = True
		ElseIf IsDate(Fine.Text) = False Then
			Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Errore = True
		Else
			' With no C_cambio a new record is added; otherwise the record with that idautonumber
			' is edited, or added if it is not found. After saving, the grid is reloaded.
			If IsNt(C_cambio) Then
				TblInput = "select * from cambiInfoeuro  "
				rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				rrcd1.AddNew()
			Else
				TblInput = "select * from cambiInfoeuro  where idautonumber=" & C_cambio
				rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If rrcd1.EOF Then rrcd1.AddNew()
			End If
			On Error Resume Next
			rrcd1.Fields("IsoValuta").Value = C_Valuta
			rrcd1.Fields("Inizio").Value = Inizio.Text
			rrcd1.Fields("Fine").Value = Fine.Text

			rrcd1.Update()
			Close_rrcd()
			C_cambio = 0
			On Error Resume Next

			Ridimensiona()
		End If
	End Sub

	Private Sub DiffCambiInfoEuroImportaCsv_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Errors are ignored so that each cleanup step still runs when an earlier one fails.
		N_transizione = 0
		On Error Resume Next
		cn_temp.Close()
		Close_rrcd()
		Back_Form()
	End Sub

	Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
		With Inizio
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab is consumed and moves focus on to Fine.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Fine.Focus()
		End If
	End Sub

	Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
		Val_Data = Inizio.Text
		' Same validation as Fine_Leave, without comparing against the other date.
		Formatta_data(Val_Data, valida)
		If valida = False And IsNt(Val_Data) = False Then
			Inizio.SelectionStart = 0
			Inizio.SelectionLength = Len(Inizio.Text)
			Inizio.Focus()
		ElseIf valida = True Then
			Inizio.Text = Val_Data
		End If
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		Select Case eventArgs.KeyCode
			Case System.Windows.Forms.Keys.F12
				' F12 puts the height of the rows shown, and of rows created later, back to 19.
				DataGrid1.RowTemplate.Height = 19
				For Each r As DataGridViewRow In DataGrid1.Rows
					r.Height = 19
				Next
			Case Else
		End Select
	End Sub

	Private Sub CambInfoEuroImportaCsv_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		' The chosen .xlsx file is imported before the grid is filled. With no file chosen, no
		' import runs and the grid shows what InforEuro already holds.
		CommonDialog1Open.Filter = "Excel files | *.xlsx"
		CommonDialog1Open.ShowDialog()
		If Not IsNt(CommonDialog1Open.FileName) Then
			ImportaTabelleCambi.ImportaInforEuroCsv(CommonDialog1Open.FileName)
		Else
		End If
		Ridimensiona()
		Inizio.Focus()
	End Sub

	Private Sub TraduciFormCambInfoEuroImportaCsv()
		On Error Resume Next

		' Label texts follow Id_LinguaClient; any value other than EN, ES, PO and FR gets the
		' Italian texts.
		Select Case Id_LinguaClient
			Case "EN"
				label1.text = "Column Number for Iso"
				label2.text = "Column Number for Rate"
				label25.text = "Monthly InforEuro"
				label3.text = "From"
				label4.text = "To"
			Case "ES"
				label1.text = "Nr de columnas para Iso"
				label2.text = "Número de columnas para Tarifa"
				label25.text = "Tabla InforEuro Mensual"
				label3.text = "Del"
				label4.text = "A"
			Case "PO"
				label1.text = "Número Coluna Iso"
				label2.text = "Nr. Coluna taxa"
				label25.text = "Tabela InforEuro Mensal"
				label3.text = "De"
				label4.text = "A"
			Case "FR"
				label1.text = "Nombre colonne Taux Iso"
				label2.text = "Nombre col. Taux de Change"
				label25.text = "Tableau InforEuro mensuel"
				label3.text = "De"
				label4.text = "Un"
			Case Else
				label1.text = "Numero Colonna Iso Valuta"
				label2.text = "Numero Colonna Tasso Cambio"
				label25.text = "Tabella InforEuro Mensile"
				label3.text = "Dal"
				label4.text = "Al"
		End Select
	End Sub
End Class
