' Imports monthly InforEuro exchange rates. On load the form asks for an .xlsx file and hands it
' to ImportaInforEuroCsv, and Ridimensiona shows the resulting InforEuro rows in DataGrid1. The
' user then enters a period (Inizio, Fine) and two grid column numbers, one for the ISO currency
' and one for the rate; pressing Enter turns each number into a "ColN" name. Command1 deletes the
' stored rates with that Inizio and writes one cambiinfoeuro row per grid row. Each step opens and
' closes the shared ADODB recordset rrcd1 in turn.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System
Imports System.Data
Imports System.Data.SqlClient
imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing
Imports System.Data.SqlTypes
Partial Friend Class DiffCambiInfoEuroImportaCsv
	Inherits System.Windows.Forms.Form
	Dim C_Valuta As String
	Dim Command03 As New SqlCommand
	Dim PosDgv3, PosStart3 As Integer
	Dim StringaExportDataGrid3 As String
	Dim Command01 As New SqlCommand
	Dim PosDgv1, PosStart1 As Integer
	Dim StringaExportDataGrid1 As String
	Dim Command02 As New SqlCommand
	Dim PosDgv2, PosStart2 As Integer
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' C_cambio is used by Salvataggio as the idautonumber of the cambiInfoeuro row to edit, and is
	''' set back to 0 after each save.
	''' </summary>
	Dim C_cambio As Double
	Dim C_Progetto As Double
	Dim ImportoConVirgola As String
	Dim valida As Boolean
	''' <summary>
	''' Val_Data and valida carry a date between the Leave handlers and Formatta_data: the text goes
	''' in, and valida tells whether the returned value may replace it.
	''' </summary>
	Dim Val_Data As String
	Dim Salvataggio_dati As Boolean
	Dim Errore As Boolean
	Dim lineoftext As String
	Dim i9, i7, i5, i3, i1, i2, i4, i6, i8, i10 As Integer
	Dim NomeFile As String
    Dim PosizioneData, PosizioneDescrizione As Integer
    Dim F3, F1, F2, F4 As Integer
	''' <summary>
	''' Reads NomeFile line by line and writes one cambiinfoeuro row per line for the Inizio date,
	''' taking the ISO code from the first three characters. Tasso and cedo are offsets into the
	''' line and are both reset to 0 for each line.
	''' </summary>
	Private Sub ImportaLista()

        Passi = 150

        Passo_attuale = 0
        ' Passi becomes the progress increment: with a ProgressBar1.Maximum of 300, 300 / 150
        ' gives a step of 2.
        Passi = ProgressBar1.Maximum / Passi
        'apre la connessione sull'Objstreamwriter-


        objStreamReader = New StreamReader(NomeFile)

        Dim line = objStreamReader.ReadLine()

        While IsNt(line) = False

            Dim Tasso As Integer
            Dim Euro As Integer = 0
            Dim data As Date
            Dim cedo As Integer

            Tasso = 0
            cedo = 0

            ' Lines whose first eight characters make IsNt return True are skipped by jumping
            ' straight to the read of the next line.
            If IsNt(Mid(line, 1, 8)) = True Then
                GoTo prosegui
            End If


            If IsNt(cedo - Tasso - 1) = False Then

                data = FormatDateTime(Inizio.Text, DateFormat.ShortDate)

                TblInput = "select * from cambiinfoeuro"
                TblInput = TblInput + " where"
                ' Single quotes are doubled so the ISO code can sit inside the SQL string literal.
                TblInput = TblInput + " IsoValuta ='" + Replace(Mid(line, cedo + 1, 3), "'", "''") + "'"
                TblInput = TblInput + " and"
                TblInput = TblInput + " inizio ="

                TblInput = TblInput + StringaData(data)
                ' The keyset cursor with pessimistic locking makes the recordset editable. With no
                ' row for this currency and start date a new one is added; otherwise the first
                ' match is overwritten, so reimporting a period updates rows instead of adding
                ' more.
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                Else
                    rrcd1.MoveFirst()

                End If

                rrcd1.Fields("IsoValuta").Value = Mid(line, cedo + 1, 3)
                rrcd1.Fields("Inizio").Value = FormatDateTime(Inizio.Text, DateFormat.ShortDate)
                rrcd1.Fields("Fine").Value = FormatDateTime(Fine.Text, DateFormat.ShortDate)

                ' The rate is the text between offsets Tasso and cedo, formatted with six
                ' decimals.
                rrcd1.Fields("Tasso").Value = VB.FormatNumber(Mid(line, Tasso + 1, cedo - Tasso - 1), 6)
                rrcd1.Update()
                rrcd1.Close()


            End If


prosegui:
            line = objStreamReader.ReadLine()
        End While
        ' quando l'objstreamwriter è aperto devo sempre chiuderlo per aprire una connessione ad un nuovo file
        ' quando arriva alla fine il processo lo segnala
        On Error Resume Next

        objStreamReader.Close()
        ' The bar advances one step per import and wraps to 0 instead of reaching Maximum: with
        ' Maximum 300 and step 2, at 298 the sum 300 is not below 300, so it resets.
        If Passo_attuale + Passi < ProgressBar1.Maximum Then
            Passo_attuale = Passo_attuale + Passi
        Else
            Passo_attuale = 0
        End If


        ProgressBar1.Value = Passo_attuale

    End Sub
    ''' <summary>
    ''' All four inputs must be filled, and both column names must exist in DataGrid1. That holds
    ''' only after Enter in CValuta and CTasso has turned the typed numbers into ColN names.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim ValoreControllo As Object

        Dim inizio2 As Date

        If IsNt(Inizio.Text) = True Then
            Exit Sub
        End If

        If IsNt(Fine.Text) = True Then
            Exit Sub
        End If

        If IsNt(CTasso.Text) = True Then
            Exit Sub
        End If


        If IsNt(CValuta.Text) = True Then
            Exit Sub
        End If
        If Not DataGrid1.Columns.Contains(CValuta.Text) Or Not DataGrid1.Columns.Contains(CTasso.Text) Then
            MsgBox(S_WrongSelectio)
            Exit Sub
        End If
        ' CmdPlay_Click and CmdStop_Click bracket the work. The delete first clears every rate
        ' stored for this Inizio, so the loop rebuilds the period from the grid alone.
        CmdPlay_Click(Me)
        EseguiSqlComm("delete from cambiinfoeuro where inizio =" + StringaData(CDate(Inizio.Text)))
        inizio2 = FormatDateTime(Inizio.Text, DateFormat.ShortDate)


        C_rig = 0
        While C_rig <> DataGrid1.Rows.Count
            ' Rows with an empty currency cell are skipped, and so is any value starting with eur
            ' after lower-casing, e.g. EUR or Euro.
            ValoreControllo = IsNt(DataGrid1.Item(CValuta.Text, C_rig).Value) = False
            Dim verifica_validita As Object
            verifica_validita = LCase(DataGrid1.Item(CValuta.Text, C_rig).Value & "")
            If ValoreControllo And Not verifica_validita Like "eur*" Then

                TblInput = "select * from cambiinfoeuro"
                TblInput = TblInput + " where"
                TblInput = TblInput + " IsoValuta ='" & Replace(DataGrid1.Item(CValuta.Text, C_rig).Value & "", "'", "''") & "'"
                TblInput = TblInput + " and"
                TblInput = TblInput + " inizio ="
                TblInput = TblInput + StringaData(inizio2)

                ' Only the first three characters, trimmed, are stored as IsoValuta, while the
                ' lookup above matches on the whole cell text.
                Stringa = Trim(Mid(DataGrid1.Item(CValuta.Text, C_rig).Value, 1, 3))
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                If rrcd1.EOF = True Then
                        rrcd1.AddNew()
                    Else
                        rrcd1.MoveFirst()
                    End If

                rrcd1.Fields("IsoValuta").Value = Stringa
                rrcd1.Fields("Inizio").Value = FormatDateTime(Inizio.Text, DateFormat.ShortDate)
                rrcd1.Fields("Fine").Value = FormatDateTime(Fine.Text, DateFormat.ShortDate)

                Dim lcl As String = CTasso.Text
                ' A rate cell that is not numeric is stored as 1; a numeric one gets six decimals,
                ' e.g. 1.5 becomes 1.500000 with the current culture's separator.
                If VB.IsNumeric(DataGrid1.Item(lcl, C_rig).Value) Then
                    rrcd1.Fields("Tasso").Value = VB.FormatNumber(DataGrid1.Item(lcl, C_rig).Value, 6)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
                rrcd1.Update()
                rrcd1.Close()


            End If


            C_rig = C_rig + 1
        End While
        CmdStop_Click(Me)
        Me.Close()
    End Sub
	
	
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

		Me.Close()

	End Sub
	
	''' <summary>
	''' On Enter, a numeric entry N becomes the column name ColN, and Tasso shows that column's
	''' value from the third grid row (index 2) as a preview. An unknown column or fewer than three
	''' rows jump to Errato, which shows S_WrongSelectio.
	''' </summary>
	Private Sub CTasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CTasso.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If VB.IsNumeric(CTasso.Text) Then

				On Error GoTo Errato
				Dim Cvalore As String
				Cvalore = "Col" & CTasso.Text

				Tasso.Text = DataGrid1.Rows(2).Cells(Cvalore).Value.ToString
				CTasso.Text = Cvalore
				Command1.Focus()
			End If
			Exit Sub
Errato: 
			MsgBox(S_WrongSelectio)
		End If
	End Sub
	
	''' <summary>
	''' Same conversion for the currency column, but errors are skipped. An unknown column still
	''' renames CValuta to ColN and moves focus on, and the Contains check in Command1_Click catches
	''' it later.
	''' </summary>
	Private Sub CValuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CValuta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If VB.IsNumeric(CValuta.Text) Then
				On Error Resume Next

                Dim Cvalore As String = "Col" & CValuta.Text
                Valuta.Text = DataGrid1.Rows(2).Cells(Cvalore).Value.ToString
                CValuta.Text = Cvalore
                CTasso.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Fine can only be entered once Inizio is filled; otherwise focus goes back. An empty Fine
	''' defaults to the last day of Inizio's month, because day 0 of the next month is the day
	''' before its first, e.g. a February start gives 28 or 29.
	''' </summary>
	Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
		
		If IsNt(Inizio.Text) Then
			Inizio.Focus
			Exit Sub
		End If
		On Error Resume Next
		Ridimensiona

		If IsNt(Fine.Text) Then
			Fine.Text = DateSerial(Year(Inizio.Text), Month(Inizio.Text) + 1, 0)
		End If

		With Fine
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab moves on to the currency column box.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            CValuta.Focus()
        End If

	End Sub
	
	''' <summary>
	''' If valida comes back False for a non-empty date, the text is reselected and focus kept. An
	''' empty field may be left, and a valid date is written back in the form Formatta_data
	''' returned.
	''' </summary>
	Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave
		Val_Data = Fine.Text
		Formatta_data(Val_Data, valida)
		If Not valida And Not IsNt(Val_Data) Then
			Fine.SelectionStart = 0
			Fine.SelectionLength = Len(Fine.Text)
			Fine.Focus()
            Exit Sub
        ElseIf valida Then
            Fine.Text = Val_Data
		End If
	End Sub

    ''' <summary>
    ''' On load, blank ISO codes in stati are set to null, an Inizio is proposed, temp data is
    ''' cleared and a file is requested. Cancelling the dialog exits before the grid is loaded or
    ''' focus placed.
    ''' </summary>
    Private Sub DiffCambiInfoEuroImportaCsv_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormDiffCambiInfoEuroImportaCsv()
        EseguiSqlComm("update stati set isoValuta = null where isoValuta = ' '")
        On Error Resume Next

        TblInput = "SELECT  "
        TblInput = TblInput & " max(cambiInfoEuro.inizio) as inizio"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " cambiInfoEuro"

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If rrcd1.EOF = False Then
            If IsNt(rrcd1.Fields("Inizio").Value) = False Then
                ' The proposed start is 31/12 of the year of the latest stored Inizio, written day
                ' first.
                Inizio.Text = "31/12/" & VB.Year(rrcd1.Fields("Inizio").Value)
            End If

        End If
        rrcd1.Close()
        Cancella_Temp()


        ' Only .xlsx files are offered. The chosen path goes to ImportaInforEuroCsv, and
        ' Ridimensiona then reads the InforEuro table.
        CommonDialog1Open.Filter = "Excel files | *.xlsx"
        CommonDialog1Open.ShowDialog()

        If IsNt(CommonDialog1Open.FileName) = False Then
            ImportaInforEuroCsv(CommonDialog1Open.FileName)
        Else
            Exit Sub
        End If
        Ridimensiona()
        Inizio.Focus()
    End Sub
    ''' <summary>
    ''' Reloads DataGrid1 with the InforEuro rows that have a non-null col2, read over the temporary
    ''' connection. Each column header is wrapped in an auto-filter cell, and errors are skipped
    ''' throughout, so a failing step does not stop the form.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        TblInput = "SELECT  * from InforEuro where not col2 is null "

        Apri_Cs()
        Dim dt3 As New DataTable
        Command01 = cs_Temp.CreateCommand
        Command01.CommandText = TblInput
        StringaExportDataGrid1 = Command01.CommandText

        dt3.Clear()
        dt3.Load(Command01.ExecuteReader)
        Command01.Dispose()


        DataGrid1.InitializeLifetimeService()
        Dim bind As New BindingSource(dt3, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bind
        If Not (DataGrid1.DataSource Is Nothing) Then

            Dim column As DataGridViewColumn
            For Each column In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next column

        End If
        DataGrid1.RowTemplate.Height = 19

        ' The connections are closed once the rows sit in the DataTable, which the grid keeps
        ' through the BindingSource.
        Cs_close(cs, Command01)
        Cs_close(cs_Temp, Command01)
        cs_Temp.Close()

        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next

        ' Column 0 is hidden, and columns 2 to 4 show two decimals, right-aligned. If there are
        ' fewer columns, the failing indexes are passed over by On Error Resume Next.
        DataGrid1.Columns(0).Visible = False
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        For i = 2 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"

        Next i

    End Sub



    ''' <summary>
    ''' Clears the edit state; assigning 0 to the string C_Valuta leaves it holding "0".
    ''' </summary>
    Private Sub Azzera()
        C_cambio = 0
        C_Valuta = 0
        Inizio.Text = ""
        Fine.Text = ""
    End Sub
	
	''' <summary>
	''' Both dates must parse; otherwise Errore is set and nothing is written. When IsNt returns
	''' True for C_cambio a new row is added; otherwise the row with that idautonumber is edited, or
	''' added if it is gone. C_cambio is then reset and the grid reloaded.
	''' </summary>
	Private Sub Salvataggio()
		
		
        If Not IsDate(Inizio.Text) Then
			Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Errore = True
			Exit Sub
		End If

		If Not IsDate(Fine.Text) Then
			Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Errore = True
			Exit Sub
		End If
		
		
		If IsNt(C_cambio) Then
			TblInput = "select * from cambiInfoeuro  "
			
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
			
			rrcd1.AddNew()
			
		Else
			TblInput = "select * from cambiInfoeuro  " & " where idautonumber=" & C_cambio
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
			If rrcd1.EOF Then
				rrcd1.AddNew()
			End If 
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
    End Sub
	
	''' <summary>
	''' N_transizione is reset, the temporary connection and shared recordset are closed, and
	''' Back_Form is called. Errors are skipped so that every step runs.
	''' </summary>
	Private Sub DiffCambiInfoEuroImportaCsv_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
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
	
	''' <summary>
	''' Enter or Tab moves from Inizio to Fine.
	''' </summary>
	Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Fine.Focus()
		End If
		
	End Sub
	
	''' <summary>
	''' Same check as Fine_Leave: invalid non-empty input keeps focus, and a valid date is replaced
	''' by the normalized Val_Data.
	''' </summary>
	Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
		Val_Data = Inizio.Text
		Formatta_data(Val_Data, valida)
		If Not valida And Not IsNt(Val_Data) Then
			Inizio.SelectionStart = 0
			Inizio.SelectionLength = Len(Inizio.Text)
			Inizio.Focus()
            Exit Sub
        ElseIf valida Then
            Inizio.Text = Val_Data
		End If
		
	End Sub

    Private Sub DataGrid1_KeyUp(sender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If

    End Sub

    ''' <summary>
    ''' Sets the label texts for Id_LinguaClient EN, ES, PO or FR; any other code gets Italian.
    ''' </summary>
    Private Sub TraduciFormDiffCambiInfoEuroImportaCsv()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN" 'Inglese
                Label1.Text = "Column Number for Iso"
                Label2.Text = "Column Number for Rate"
                Label25.Text = "Monthly InforEuro"
                Label3.Text = "From"
                Label4.Text = "To"

            Case "ES" 'Spagnolo
                Label1.Text = "Nr de columnas para Iso"
                Label2.Text = "Número de columnas para Tarifa"
                Label25.Text = "Tabla InforEuro Mensual"
                Label3.Text = "Del"
                Label4.Text = "A"

            Case "PO" 'Portuguesee
                Label1.Text = "Número Coluna Iso"
                Label2.Text = "Nr. Coluna taxa"
                Label25.Text = "Tabela InforEuro Mensal"
                Label3.Text = "De"
                Label4.Text = "A"

            Case "FR" 'Francese
                Label1.Text = "Nombre colonne Taux Iso"
                Label2.Text = "Nombre col. Taux de Change"
                Label25.Text = "Tableau InforEuro mensuel"
                Label3.Text = "De"
                Label4.Text = "Un"

            Case Else 'Lingua italiano
                Label1.Text = "Numero Colonna Iso Valuta"
                Label2.Text = "Numero Colonna Tasso Cambio"
                Label25.Text = "Tabella InforEuro Mensile"
                Label3.Text = "Dal"
                Label4.Text = "Al"

        End Select

    End Sub

End Class
