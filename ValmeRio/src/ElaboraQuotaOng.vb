' Loads net euro spending per project and per year from the double-entry ledger joined to the
' projects table, shows it in a read-only filterable grid, and exports it to an Excel sheet where
' formulas work out the NGO share and the third-party share. Ridimensiona builds and runs the
' query into the shared Elenco table and the cs connection, and it runs on load and again on each
' Check1 click. Check1 picks the date column that groups and filters the rows. Crea_Excel_QuoteOng
' then reads rows back from DataGrid1 by column name, so the grid must be loaded before an export.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Friend Class ElaboraQuotaOng
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed to FormatData together with Risultato_Data; on success the callers write Valore_Data
    ''' back into the date box.
    ''' </summary>
    Private Valore_Data As String
    ''' <summary>
    ''' Replaced by cs.CreateCommand in Ridimensiona and disposed once the rows are loaded.
    ''' </summary>
    Dim Command As New SqlCommand
    Private Risultato_Data As Boolean
    Dim TblOutput As String
    Dim tblinput1 As String
    Dim TblInput As String
    Dim TblInput3 As String
    Private Risposta As String
    Dim stDocName As String
    Dim ContoMemoria As Integer
    Dim ContattoMemoria As Integer
    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGrid2 As String
    Dim ProgressivoEuro As Decimal
    Dim ProgressivoLocal As Decimal
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    Dim DateStart As Date
    Dim DateEnd As Date
    Dim DataComodo As Date
    Dim NomeFile As String
    Dim CalcoloForfait As Decimal
    Dim Absolute_Positione As Decimal
    Dim Absolute_Positione2 As Decimal
    Dim Passi2 As Decimal
    Dim ImportoSpeso As Decimal
    Dim ImportoForfaitRegistrato As Decimal
    Dim Id_Riga As Integer
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Called before every reload; it only resets the shared Id_Progetto to 0.
    ''' </summary>
    Private Sub Azzera()
        Id_Progetto = 0
    End Sub

    ''' <summary>
    ''' Builds the SELECT, loads every row into a new Elenco table, binds it to DataGrid1 and sets
    ''' the column layout; On Error Resume Next lets a failed step be skipped without stopping the
    ''' rest.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        Dim Elenco1 As BindingSource
        Dim ii

        ' The two branches differ only in the date column: Checked groups and filters by
        ' datatransazione, unchecked by DataReport. Any change to the query must be made in both.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = "Select "
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " YEAR(partitadoppia.datatransazione) AS Anno,"
            ' Net amount per project and year, e.g. lines of 100 deposit / 0 withdrawal and 0 / 30
            ' give SpeseEuro 70.
            sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS SpeseEuro,"
            sql = sql & vbCrLf & " partitadoppia.IdProgetto,"
            sql = sql & vbCrLf & " progetti.quotaong"
            sql = sql & vbCrLf & ", progetti.quotaterzi"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia INNER JOIN"
            sql = sql & vbCrLf & "  progetti ON partitadoppia.IdProgetto = progetti.ID"
            sql = sql & vbCrLf & " where "
            ' The range filter is added only when both boxes hold text; its trailing "and" joins
            ' it to the NOT EXISTS clause, which otherwise follows WHERE directly. On first load
            ' only DataFine is filled, so no range filter applies.
            If IsNothing.IsNt(DataInizio.Text) = False And IsNothing.IsNt(DataFine.Text) = False Then
                sql = sql & vbCrLf & " partitadoppia.datatransazione between"
                sql = sql & ModuliUniversali.StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & " and "
            End If
            ' Drops every line whose transaction (same NumeroTransazione and idsede) has any line
            ' on the opening or either closing account, so those whole transactions add nothing to
            ' the totals.
            sql = sql & vbCrLf & " (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & " GROUP BY"
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " YEAR(partitadoppia.datatransazione),"
            sql = sql & vbCrLf & " partitadoppia.IdProgetto,"
            sql = sql & vbCrLf & " progetti.quotaong"
            sql = sql & vbCrLf & ", progetti.quotaterzi"
            sql = sql & vbCrLf & " Having"
            ' Works as a group filter because idprogetto is a GROUP BY column: id 10000001 is
            ' excluded, 10000002 is kept.
            sql = sql & vbCrLf & " (partitadoppia.idprogetto > 10000001)"
            sql = sql & vbCrLf & " ORDER BY"
            ' Ordering by title then year keeps each project's years on adjacent rows, which the
            ' export's title grouping relies on.
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " YEAR(partitadoppia.datatransazione)"

        Else
            sql = "Select "
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " YEAR(partitadoppia.DataReport) AS Anno,"
            sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS SpeseEuro,"
            sql = sql & vbCrLf & " partitadoppia.IdProgetto,"
            sql = sql & vbCrLf & " progetti.quotaong"
            sql = sql & vbCrLf & ", progetti.quotaterzi"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia INNER JOIN"
            sql = sql & vbCrLf & "  progetti ON partitadoppia.IdProgetto = progetti.ID"
            sql = sql & vbCrLf & " where "
            If IsNothing.IsNt(DataInizio.Text) = False And IsNothing.IsNt(DataFine.Text) = False Then
                sql = sql & vbCrLf & "  partitadoppia.DataReport between"
                sql = sql & ModuliUniversali.StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & " and "
            End If
            ' Same exclusion of opening and closing transactions as in the other branch.
            sql = sql & vbCrLf & " (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & " GROUP BY"
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " YEAR(partitadoppia.DataReport),"
            sql = sql & vbCrLf & " partitadoppia.IdProgetto,"
            sql = sql & vbCrLf & " progetti.quotaong"
            sql = sql & vbCrLf & ", progetti.quotaterzi"
            sql = sql & vbCrLf & " Having"
            sql = sql & vbCrLf & " (partitadoppia.idprogetto > 10000001)"
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " YEAR(partitadoppia.DataReport)"
        End If
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        ' Keeps the exact query text that filled the grid.
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        ' Elenco is a new table on each call, so the grid never mixes rows from an earlier date
        ' column or range.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Elenco1 = New BindingSource(Elenco, vbNullString)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Elenco1
        ' Each header becomes an auto-filter header cell, so the user can filter the grid column
        ' by column.
        If Not DataGrid1.DataSource Is Nothing Then
            For Each dgc As DataGridViewColumn In DataGrid1.Columns
                dgc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgc.HeaderCell)
                dgc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If

        DataGrid1.RowTemplate.Height = 19
        ' The rows are already in Elenco, so the connection can close while the grid stays bound.
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Indexes follow the SELECT order: 0 title, 1 year, 2 SpeseEuro, 3 IdProgetto (hidden), 4
        ' quotaong, 5 quotaterzi. Reordering the SELECT means changing these.
        DataGrid1.Columns(0).Width = 300
        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(0).HeaderText = "Progetto "
        DataGrid1.Columns(2).HeaderText = "     Spese " & vbCrLf & " Registrate"
        DataGrid1.Columns(4).HeaderText = "Quota " & vbCrLf & "Ong"
        For i = 2 To 2
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Amounts show two decimals with group separators, e.g. 12345.5 as 12,345.50 under an
            ' English culture.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
        Next
        ' The two percentage columns get the same number format and a narrower width.
        For i = 4 To 5
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 70
        Next i

        TraduciFormDataGrid_ElaboraQuotaOng()
    End Sub

    ''' <summary>
    ''' Reloads the grid with the other date column, then enables the export button and focuses it.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Azzera()
        Ridimensiona()
        Command24.Enabled = True
        Command24.Focus()
    End Sub

    ''' <summary>
    ''' Crea_Excel_QuoteOng sets the wait cursor and does not reset it, so it is restored here.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        Crea_Excel_QuoteOng()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' On Enter (13) or Tab (9), text that is not already a date goes to FormatData. A valid result
    ''' is written back, and if DataInizio holds a date, ControllaDate checks the pair and an error
    ''' is shown when it fails.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsDate(DataFine.Text) Then
                If IsNothing.IsNt(DataFine.Text) Then GoTo EventExitSub
                Valore_Data = DataFine.Text
                FormatData(Valore_Data, Risultato_Data)
                If Risultato_Data = False Then GoTo EventExitSub
                DataFine.Text = Valore_Data
                If Not IsDate(DataInizio.Text) Then GoTo EventExitSub
                Dim sDate1 As Date = CDate(DataInizio.Text)

                Dim sDate2 As Date = CDate(DataFine.Text)
                Dim iyears As Double = 0.0
                Dim imonths As Double = 0.0

                If ControllaDate(sDate1, sDate2, iyears, imonths) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Else
                End If

            Else
            End If
        End If
' Reached through GoTo for empty text, a failed format or a start date that is not valid. KeyAscii
' is never changed, so the key always passes on as typed.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry means typing replaces the old date.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        Dim tbBox As System.Windows.Forms.TextBox = DataFine
        DataFine.Focus()
        With tbBox
            .Select(0, Len(.Text))
        End With
        tbBox = Nothing
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        Dim tbBox As System.Windows.Forms.TextBox = DataInizio
        With tbBox
            .Select(0, Len(.Text))
        End With
        tbBox = Nothing
    End Sub

    ''' <summary>
    ''' Unlike DataFine, any non-empty text is sent to FormatData, even if it is already a date. On
    ''' success DataFine is enabled and gets focus, so the dates are entered start first.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNothing.IsNt(DataInizio.Text) Then
                Valore_Data = DataInizio.Text
                FormatData(Valore_Data, Risultato_Data)
                If Risultato_Data = True Then
                    DataInizio.Text = Valore_Data
                    DataFine.Enabled = True
                    DataFine.Focus()

                End If

            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Translates the labels, reads the earliest transaction date into DataComodo, sets DataFine to
    ''' today and loads the grid.
    ''' </summary>
    Private Sub ElaboraQuotaOng_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormElaboraQuotaOng()
        TblInput3 = "select min(datatransazione) as iddate from partitadoppia"
        rrcd20.Open(TblInput3, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' MIN without GROUP BY returns one row even from an empty table, with a null iddate, which
        ' the IsNt check below catches.
        If rrcd20.EOF Then
            MsgBox(S_NoRcd())
        Else
            If IsNothing.IsNt(rrcd20("iddate").Value) = False Then
                ' DateSerial rebuilds the date from year, month and day, dropping any time part.
                DataComodo = DateSerial(Year(rrcd20("iddate").Value), Month(rrcd20("iddate").Value), DateAndTime.Day(rrcd20("iddate").Value))
            End If
            DataFine.Text = Today
        End If
        rrcd20.Close()
L0:
        ' Errors from here on are ignored so that the form still opens if the grid load fails.
        On Error Resume Next
        Azzera()
        Ridimensiona()
        Command24.Focus()
        Exit Sub
        Resume L0
    End Sub


    Private Sub ElaboraQuotaOng_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Hands control back through TreatForms.Back_Form; errors there do not stop the close.
        TreatForms.Back_Form()
    End Sub


    ''' <summary>
    ''' Opens the QuoteOng workbook from the temp folder, sets the sheet font, writes the company
    ''' header in rows 1-5, column titles in row 7 and one row per grid row from row 8, then saves
    ''' it under a name that holds the end date.
    ''' </summary>
    Public Sub Crea_Excel_QuoteOng()
        On Error Resume Next
        Dim i As Integer
        Dim row As Integer
        Dim col As Integer
        Dim Dato As String
        Dim Dato2 As String
        Dim StringaWorkBook As String
        Dim TipoFile As String
        Dim Data1 As String
        Dim Percorso_Logo As String
        Dim Nome_logo As String
        Dim riga As Integer
        Dim ctr As Integer

        If IsNothing.IsNt(DataGrid1.Rows.Count) = True Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Data1 = ""
        Percorso_Logo = ""
        Nome_logo = ""

        NomeFile = NomeFolderTemp & "\" & "QuoteOng" & ".xlsx"

        GetExcel(NomeFile)

        MyXl.Application.Visible = False

        FocusSheet("Foglio1")

        ' Selecting every cell first lets the Font settings below apply to the whole sheet. The
        ' second block repeats the first and adds size 8.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        MyXl.Application.Visible = True
        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Only the first datiazienda record is used. The tax code and VAT lines are written only
        ' when the value is not empty.
        If rrcd0.EOF Then
        Else
            MyXl.Application.Cells(1, 1).Value = rrcd0("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0("cap").Value & " " & rrcd0("città").Value
            If IsNothing.IsNt(rrcd0("Codicefiscale").Value) = False Then MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0("Codicefiscale").Value
            If IsNothing.IsNt(rrcd0("PartitaIva").Value) = False Then MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0("PartitaIva").Value
        End If
        rrcd0.Close()
        row = 7
        ' Grid headers go into row 7 (six columns, hidden id included). Columns 4-6 are then
        ' overwritten and column 7 added, so cells 1-3 keep the project, year and spending
        ' headers.
        For col = 0 To DataGrid1.Columns.Count - 1
            MyXl.Application.Cells(row, col + 1).Value = DataGrid1.Columns(col).HeaderText
        Next
        MyXl.Application.Cells(row, 4).Value = "Quota Ong %"
        MyXl.Application.Cells(row, 5).Value = "Quota Ong"
        MyXl.Application.Cells(row, 6).Value = "Quota Terzi %"
        MyXl.Application.Cells(row, 7).Value = "Quota Terzi"
        row = row + 1
        ctr = 0
        On Error Resume Next
        c_rig = 0
        ' One sheet row per grid row, in grid order. The row counter c_rig is not declared here
        ' and is reset to 0 first.
        Do Until c_rig = DataGrid1.Rows.Count
            ' The title is written only when the project id changes from the row above. Rows (A,
            ' 2020), (A, 2021), (B, 2020) put A in row 8 only, leave row 9 blank and put B in row
            ' 10. ctr starts at 0.
            If Not ctr = DataGrid1.Rows(c_rig).Cells("idprogetto").Value Or IsNothing.IsNt(ctr) Then
                MyXl.Application.Cells(row, 1).Value = DataGrid1.Rows(c_rig).Cells("titolobreve").Value
                ctr = DataGrid1.Rows(c_rig).Cells("idprogetto").Value
            End If
            For col = 2 To 2
                MyXl.Application.Cells(row, col).Value = DataGrid1.Rows(c_rig).Cells("Anno").Value
            Next
            For col = 3 To 3
                MyXl.Application.Cells(row, col).Value = DataGrid1.Rows(c_rig).Cells("speseeuro").Value
            Next
            For col = 4 To 4
                MyXl.Application.Cells(row, col).Value = DataGrid1.Rows(c_rig).Cells("QuotaOng").Value
            Next
            ' Quota Ong is the amount two columns left times the percentage one column left, over
            ' 100; spending 5000 at 20 gives 1000.
            MyXl.Application.Cells(row, 5).Value = "=RC[-2]*RC[-1]/100"
            For col = 6 To 6
                MyXl.Application.Cells(row, col).Value = DataGrid1.Rows(c_rig).Cells("QuotaTerzi").Value
            Next
            ' Quota Terzi reaches back four columns to the same spending: 5000 at 80 gives 4000.
            MyXl.Application.Cells(row, 7).Value = "=RC[-4]*RC[-1]/100"
            c_rig = c_rig + 1
            row = row + 1
        Loop

        ' Excel stays visible while the rows are written and is hidden again before SalvaXls saves
        ' the workbook.
        MyXl.Application.Visible = False

        ' Day and month are zero-padded, so each end date gives its own file name.
        Dato2 = StringaWorkBook & "QuoteOng" & Format(CDate(DataFine.Text), "ddMMyyyy") & ".xlsx"
        SalvaXls(Dato2)

        Exit Sub
        Resume Next

    End Sub

    ''' <summary>
    ''' Handles only F12; every other key is ignored here.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        End If


    End Sub


    ''' <summary>
    ''' Sets the button and label texts for Id_LinguaClient. Any code other than EN, ES, PO or FR,
    ''' including Italian, gets the Italian texts from Case Else.
    ''' </summary>
    Private Sub TraduciFormElaboraQuotaOng()

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Command24.Text = "Export Summary"
                Label1.Text = "Start Date"
                Label18.Text = "Use Summary Date"
                Label2.Text = "End Date"
                Label21.Text = "Process NGOs Quote"
            Case "ES"
                Command24.Text = "Exportar valores Resumen"
                Label1.Text = "Fecha De Inicio"
                Label18.Text = "Uso Fecha Balance"
                Label2.Text = "Fecha Final"
                Label21.Text = "Proceso Parte de Ong"
            Case "PO"
                Command24.Text = "Exportação Os valores Summary"
                Label1.Text = "Data Inicial"
                Label18.Text = "Use Data Balanço"
                Label2.Text = "Data Final"
                Label21.Text = "Processo Parte Ong"
            Case "FR"
                Command24.Text = "Exporter des valeurs Résumé"
                Label1.Text = "Date De Début"
                Label18.Text = "Utiliser la date Bilan"
                Label2.Text = "Date de fin"
                Label21.Text = "Élaborer Part Ong"
            Case Else
                Command24.Text = "Esporta Valori Riepilogativi"
                Label1.Text = "Data Inizio"
                Label18.Text = "Usa Data Bilancio"
                Label2.Text = "Data Fine"
                Label21.Text = "Elabora Quote Ong"
        End Select

    End Sub

End Class
