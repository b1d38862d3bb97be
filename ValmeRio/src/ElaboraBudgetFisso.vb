' Works out, for each project account with a fixed budget quota, how much is still to be charged
' at the chosen end date, and turns those amounts into debit notes. Load drops and recreates two
' work tables, CalcoloForfait and NoteDiDebito, on the temp connection, then fills the project
' combo. Command24 rebuilds CalcoloForfait in five passes: account rows, ledger spending, pending
' notes, the prorated budget through CalcolaQuotaFissa, and the remaining amount. Command1 and
' Command2 turn those rows into notes through Memorizza_notaDebito. State passes through the
' module-level C_Progetto and the shared recordsets rrcd0, rrcd1, rrcd10 and rrcd20, so each
' recordset must be closed before it is reopened elsewhere.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.Office.Interop

Friend Class ElaboraBudgetFisso
    ''' <summary>
    ''' Holds the CalcoloForfait rows shown in DataGrid1; Ridimensiona replaces it with a new table
    ''' on every refresh.
    ''' </summary>
    Public WithEvents Elenco As New DataTable
    ''' <summary>
    ''' Holds the zero-quota, not yet registered debit notes shown in DataGrid2, rebuilt by
    ''' Ridimensiona and filtered by C_Progetto when a project is chosen.
    ''' </summary>
    Public WithEvents NoteDebito As New DataTable

    Dim Valore_Data As String
    Dim Command As New SqlCommand
    ''' <summary>
    ''' Created from cs_Temp when the form is built; Ridimensiona creates a new command from cs_Temp
    ''' and assigns it here each time it runs.
    ''' </summary>
    Dim CommandDG As SqlCommand = cs_Temp.CreateCommand
    Dim Risultato_Data As Boolean

    ''' <summary>
    ''' Keeps the SQL text of the DataGrid1 query; Crea_Excel_DC exits when IsNt flags it, so export
    ''' only works after Ridimensiona has run at least once.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim TblOutput As String
    Dim tblinput1 As String
    Dim TblInput As String
    Dim TblInput3 As String
    Dim Risposta As String
    Dim stDocName As String
    Dim StringaExportDataGrid2 As String

    Dim ContoMemoria As Integer
    Dim ContattoMemoria As Integer
    ''' <summary>
    ''' Passi and Passo_attuale below are shadowed by locals of the same names inside Crea_Excel_DC.
    ''' </summary>
    Dim ProgressivoEuro As Decimal
    Dim ProgressivoLocal As Decimal
    ''' <summary>
    ''' Passi is the progress step for one record, computed as ProgressBar1.Maximum / RecordCount
    ''' before each loop in Command24.
    ''' </summary>
    Dim Passi, Passo_attuale As Decimal
    Dim DateStart, DateEnd As Date
    ''' <summary>
    ''' Load sets this to the earliest ledger transaction date, and Command24 then overwrites it
    ''' with the date part of DataFine. CalcolaQuotaFissa uses it as the upper bound when it looks
    ''' up report dates, so it must be set by Command24 before that method runs.
    ''' </summary>
    Dim DataComodo As Date

    Dim NomeFile As String

    ''' <summary>
    ''' Current project id. It is set by the combo, by a double-click on DataGrid1, or row by row
    ''' inside the processing loops. Ridimensiona adds a project filter to the DataGrid2 query
    ''' unless IsNt flags this value.
    ''' </summary>
    Dim C_Progetto As Double
    Dim CalcoloForfait As Decimal
    ''' <summary>
    ''' Running progress bar positions and the step used with ProgressBar2; each loop adds a step
    ''' only while the total stays below the bar's Maximum.
    ''' </summary>
    Dim Absolute_Positione, Absolute_Positione2, Passi2 As Decimal
    Dim ImportoSpeso As Decimal
    Dim ImportoForfaitRegistrato As Decimal
    ''' <summary>
    ''' idAutoNumber of the debit note picked by double-clicking DataGrid2; Command8 deletes that
    ''' note and then clears this field.
    ''' </summary>
    Dim Id_Riga As Integer
    Dim WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Exports DataGrid1 to Excel through the clipboard. It writes a company header on the ExpForm
    ''' template sheet, pastes the grid at A7, removes the two leftmost columns, adds a totals row
    ''' and saves the workbook under a name built from the end date.
    ''' </summary>
    Sub Crea_Excel_DC()
        Dim COM As Decimal
        Dim RIG As Decimal
        Dim NumeroRec As Decimal
        Dim Max As Integer

        Dim Passi, Passo_attuale As Decimal
        Dim NumeroCampi As String
        Dim I As Integer
        Dim NumeroRighePiu14 As Decimal
        Dim NumeroRighe As Integer

        If DataGrid1 Is Nothing Then
            MsgBox("Error - Datagrid is Nothing")
            Exit Sub
        End If

        If IsNt(StringaExportDataGrid1) Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        ' Keeps the export below the row limit of the old Excel sheet format, with some margin for
        ' the header and totals rows.
        If DataGrid1.RowCount > 65000 Then
            MsgBox("Rows exceed max allowed by excel, please apply some filters")
            Exit Sub
        End If
        ' From here on, any failure in Excel automation or clipboard work is skipped silently and
        ' the next statement runs.
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        NumeroCampi = ""
        Dim NomeFoglio As String
        Dim RigaIniziale, ColonnaIniziale As Integer
        Dim RigaFinale, ColonnaFinale, RigaIniziale2, ColonnaIniziale2 As Integer
        Dim TotalePagine As Integer = 0
        Dim PrimoRecord As Boolean
        NomeFoglio = NomeFolderTemp & "\ExpForm.xlsx"

        ' Every later line works through MyXl and xlSheet, so after this call they must refer to
        ' the opened template.
        GetExcel(NomeFoglio)

        MyXl.Application.Visible = True
        NomeFoglio = "ExpForm"
        GestisciExcel.FocusSheet(NomeFoglio)
        MyXl.Application.Visible = False
        ' Selects every cell so the two font blocks below apply to the whole sheet; the second
        ' block is the one that sets the body size to 8.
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
        sql = "select * from datiazienda"
        ' Uses the shared rrcd0, which must not be open here; it is closed again straight after
        ' the company fields are read.
        rrcd0.Open(sql, cn, adOpenKeyset, adLockPessimistic)

        If Not rrcd0.EOF Then
            ' Company details go in rows 1 to 5 of column C. The fiscal code and VAT lines are
            ' written only when they have a value.
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 3).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 3).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If

            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 3).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If
        rrcd0.Close()
        MyXl.Application.Cells(6, 3).Value = "Periodo: " & DataFine.Text
        Max = 7
        RigaIniziale = 8
        Dim X As Integer
        'INTESTAZIONE COLONNE TOT
        RigaIniziale = 7

        ' Styles columns B to H of the header row before the paste. The two column deletions below
        ' shift this formatting, and the company text in column C, two columns to the left.
        For I = 2 To 8
            MyXl.Application.Cells(RigaIniziale, I).Select()
            MyXl.Application.Cells(RigaIniziale, I).Font.Bold = True
            With MyXl.Application.Selection.Font

                .NAME = "Times New Roman"
                .Size = 12

            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next
        MyXl.Application.Visible = True
        ' Copies every grid cell to the clipboard and pastes it into the sheet, so the export
        ' shows the grid as it is currently filtered and sorted.
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
        xlSheet.Range("A7").Activate()
        xlSheet.Paste()
        xlSheet.Columns("A:A").Select()
        ' Deleting column A twice, each time shifting left, removes the first two pasted columns
        ' and moves the whole sheet two columns left.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        On Error Resume Next
        ' Places the totals two rows below the data. For 20 grid rows, RigaIniziale is 28 and the
        ' totals go in row 30.
        RigaIniziale = 8 + DataGrid1.Rows.Count
        RigaIniziale2 = RigaIniziale + 2
        ' This loop and the next one style the same seven cells; the second pass runs last, so its
        ' ColorIndex 44 is the one that stays.
        For I = 1 To 7
            MyXl.Application.Cells(RigaIniziale2, I).Select()
            MyXl.Application.Cells(RigaIniziale2, I).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next
        For I = 1 To 7
            MyXl.Application.Cells(RigaIniziale2, I).Select()
            MyXl.Application.Cells(RigaIniziale2, I).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 44
            End With
        Next
        Dim NRecIniziale As Integer
        ' For 20 grid rows, NRecIniziale is 28 - 6 = 22, so from row 30 the formula R[-22]C:R[-1]C
        ' sums rows 8 to 29: the data plus the blank rows under it.
        NRecIniziale = RigaIniziale - 6
        If IsNt(NRecIniziale) Then
            NRecIniziale = 2
        End If
        MyXl.Application.Cells(RigaIniziale2, 1).Value = "Totali"
        ' The formulas are written in R1C1 relative form, so the same text in every column sums
        ' that column's own cells.
        MyXl.Application.Cells(RigaIniziale2, 2).Value = "=sum(R[-" & NRecIniziale & "]C:R[-1]C)"
        MyXl.Application.Cells(RigaIniziale2, 3).Value = "=sum(R[-" & NRecIniziale & "]C:R[-1]C)"
        MyXl.Application.Cells(RigaIniziale2, 4).Value = "=sum(R[-" & NRecIniziale & "]C:R[-1]C)"
        MyXl.Application.Cells(RigaIniziale2, 5).Value = "=sum(R[-" & NRecIniziale & "]C:R[-1]C)"
        MyXl.Application.Cells(RigaIniziale2, 6).Value = "=sum(R[-" & NRecIniziale & "]C:R[-1]C)"
        MyXl.Application.Cells(RigaIniziale2, 7).Value = "=sum(R[-" & NRecIniziale & "]C:R[-1]C)"

        MyXl.Application.Visible = False
        Mid(NumeroCampi, 1, 1) = "C"
        ' The name joins the zero-padded day, month and year of the end date without separators.
        Dim NomeG As String = "NoteDiDebito" & Strings.Format(CDate(DataFine.Text), "ddMMyyyy") & ".xlsx"
        SalvaXls(NomeG)
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns every CalcoloForfait row, across all projects, into a debit note, then recalculates
    ''' the summary and refreshes both grids.
    ''' </summary>
    Private Sub Command1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Click
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Apri_SCTemp()
        TblInput = "Select "
        TblInput += " * "
        TblInput += " from "
        TblInput += " calcoloforfait"
        ' rrcd10 stays open during the loop because Memorizza_notaDebito reads the current row's
        ' idconto, dataTransazione and ImportoNoteDaEmmettere through it.
        rrcd10.Open(TblInput, cn_temp, adOpenKeyset, adLockPessimistic)

        If rrcd10.EOF Then
        Else
            Passi2 = 0
            Absolute_Positione2 = 0
            ProgressBar2.Visible = True
            If Not rrcd10.EOF Then
                rrcd10.MoveLast()
                ' With Maximum 100 and 8 rows, each step is 12.5. After seven steps the position
                ' is 87.5; the eighth step would reach 100, which is not below Maximum, so the bar
                ' stays at 87.5.
                Passi2 = ProgressBar2.Maximum / rrcd10.RecordCount
                rrcd10.MoveFirst()
            End If
            Do While Not rrcd10.EOF
                ' Memorizza_notaDebito exits early when IsNt flags C_Progetto, so the project of
                ' each row is loaded before the call.
                C_Progetto = rrcd10.Fields("idprogetto").Value
                Memorizza_notaDebito()
                If Absolute_Positione2 + Passi2 < ProgressBar2.Maximum Then Absolute_Positione2 += Passi2
                ProgressBar2.Value = Absolute_Positione2
                'aggiornamento informazioni
                EseguiSqlCommTmp("delete from calcoloforfait where idconto = " & rrcd10.Fields("idconto").Value)
                rrcd10.MoveNext()
            Loop
        End If

        rrcd10.Close()
        ' Runs the full calculation again, which empties and rebuilds CalcoloForfait for the
        ' current dates.
        Command24_Click(Command24, New System.EventArgs())
        On Error Resume Next
        On Error Resume Next
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Clears the project filter so that the next Ridimensiona lists debit notes for every project.
    ''' </summary>
    Private Sub Azzera()
        C_Progetto = 0
    End Sub

    ''' <summary>
    ''' Reloads both grids. DataGrid1 shows the whole CalcoloForfait table from the temp connection.
    ''' DataGrid2 shows debit notes with zero quota that have no registered transaction, joined to
    ''' their account, project and fixed-quota rows, and narrowed to C_Progetto when one is set.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        Apri_Cs()

        Elenco = New DataTable
        CommandDG = cs_Temp.CreateCommand
        CommandDG.CommandText = "select  CalcoloForfait.* from CalcoloForfait   order by titolobreve"

        StringaExportDataGrid1 = CommandDG.CommandText

        Elenco.Clear()
        ' The DataTable is filled from a live reader, so the command is disposed only after Load
        ' has read every row.
        Elenco.Load(CommandDG.ExecuteReader)
        CommandDG.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bindingSource1

        If DataGrid1.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each header cell in an auto-filter header so the user can filter the grid
                ' by column values.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                ' apply new style
                c.DefaultCellStyle.Font = New  _
                Font("Microsoft Sans Serif", 10.2F,  _
                     GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs_Temp, CommandDG)

        DataGrid1.ReadOnly = True

        ' The index-based column settings below are skipped silently if the grid has fewer columns
        ' than expected.
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next

        ' Of the first four columns, only column 1 (DataTransazione) stays visible; ID, idProgetto
        ' and idconto are hidden.
        DataGrid1.Columns(0).Visible = True
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(2).Visible = True
        DataGrid1.Columns(3).Visible = True
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = False


        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(4).Width = 220
        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        ' Indexes follow the column order of CREATE TABLE CalcoloForfait in Load. Column 5 is
        ' ImportoRecuperoSpese, 6 ImportoSpeso, 7 ImportoForfaitRegistrato, 8 ImportoForfait, 9
        ' ImportoNote, and 10 ImportoNoteDaEmmettere.
        DataGrid1.Columns(5).HeaderText = "Spese  Recuperate"
        DataGrid1.Columns(6).HeaderText = "Spese  Registrate"
        DataGrid1.Columns(7).HeaderText = "Spese Forfait Registrate"
        DataGrid1.Columns(8).HeaderText = "Totale Forfait"
        DataGrid1.Columns(9).HeaderText = "Note Debito da Stampare"
        DataGrid1.Columns(10).HeaderText = "Note Debito da Aggiungere"

        ' Columns 5 to 10 are the six amount columns; they are right-aligned and shown with
        ' thousands separators and two decimals.
        For i = 5 To 10
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
        Next
        DataGrid1.Columns(11).Width = 250

        ' The column order of this SELECT fixes the DataGrid2 indexes used below. Column 0 is
        ' idAutoNumber, 3 is IDConto and 10 is idprogetto, and all three are hidden.
        sql = "Select "
        sql += vbCrLf & "  NoteDiDebito.idAutoNumber,"
        sql += vbCrLf & "  progetti.titolobreve,"
        sql += vbCrLf & "  IDNota,"
        sql += vbCrLf & "  NoteDiDebito.IDConto,"
        sql += vbCrLf & "  conti.nomeconto,"
        sql += vbCrLf & "  DataTransazione,"
        sql += vbCrLf & "  NoteDiDebito.QuotaForfait,"
        sql += vbCrLf & "  EuroImponibile,"
        sql += vbCrLf & "  EuroDepositi,"
        sql += vbCrLf & "  NoteDiDebito.Descrizione, "
        sql += vbCrLf & " conti.idprogetto "
        sql += vbCrLf & "  from "
        sql += vbCrLf & "  NoteDiDebito "
        sql += vbCrLf & "  inner join conti "
        sql += vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql += vbCrLf & "  inner join progetti "
        sql += vbCrLf & "  on conti.idprogetto = progetti.id "
        sql += vbCrLf & "  INNER JOIN ContiForfait"
        sql += vbCrLf & "  ON conti.IdConto = ContiForfait.IDConto"
        sql += vbCrLf & "  where NoteDiDebito.quotaforfait =0"
        ' The project filter is added only when a project is set; otherwise notes for all projects
        ' are listed.
        If IsNt(C_Progetto) Then
        Else
            sql += vbCrLf & "  and conti.idprogetto = " & C_Progetto
        End If
        sql += vbCrLf & "  and "
        ' A note counts as pending while its registered transaction number is 0 or NULL;
        ' Memorizza_notaDebito writes 0 there.
        sql += vbCrLf & "  (IdNumeroTransazioneRegistrato = 0 "
        sql += vbCrLf & "  or "
        sql += vbCrLf & "  IdNumeroTransazioneRegistrato is null) "
        sql += vbCrLf & "  order by "
        sql += vbCrLf & "  titolobreve,"
        sql += vbCrLf & "  nomeconto"

        Apri_Cs()
        NoteDebito = New DataTable
        Command = cs.CreateCommand

        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText


        NoteDebito.Clear()
        NoteDebito.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid2.InitializeLifetimeService()

        Dim bindingSource2 As New BindingSource(NoteDebito, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bindingSource2

        If DataGrid2.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid2.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                ' apply new style
                c.DefaultCellStyle.Font = New  _
                Font("Microsoft Sans Serif", 10.2F,  _
                     GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        ' Closes the connection and command used for DataGrid2; the rows stay in NoteDebito
        ' because Load has already read them.
        Cs_close(cs, Command)
        DataGrid2.ReadOnly = True

        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 250
        DataGrid2.Columns(2).Width = 80
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(4).Width = 150
        DataGrid2.Columns(5).Width = 90
        DataGrid2.Columns(6).Width = 70
        DataGrid2.Columns(7).Width = 120
        DataGrid2.Columns(8).Width = 120
        DataGrid2.Columns(9).Width = 200
        DataGrid2.Columns(10).Visible = False
        DataGrid2.Columns(1).HeaderText = "Progetto"
        DataGrid2.Columns(2).HeaderText = "N.Nota"
        DataGrid2.Columns(4).HeaderText = "Budget Item "
        DataGrid2.Columns(5).HeaderText = "Data Nota "
        DataGrid2.Columns(6).HeaderText = " Quota" & vbCrLf & "forfait"
        DataGrid2.Columns(7).HeaderText = "Imponibile" & vbCrLf & "forfait"
        DataGrid2.Columns(8).HeaderText = "Importo"
        DataGrid2.Columns(9).HeaderText = "Descrizione "

        ' Columns 6 to 8 hold QuotaForfait, EuroImponibile and EuroDepositi, so they get the
        ' amount format.
        For i = 6 To 8
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        TraduciFormDataGrid_ElaboraBudgetFisso()
    End Sub


    ''' <summary>
    ''' Same processing as Command1, limited to the CalcoloForfait rows of the selected project; it
    ''' does nothing unless both a project and an end date are set.
    ''' </summary>
    Private Sub Command2_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(C_Progetto) Or IsNt(DataFine.Text) Then Exit Sub
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Apri_SCTemp()

        TblInput = "Select "
        TblInput += " * "
        TblInput += " from "
        TblInput += " calcoloforfait"
        TblInput += " where"
        ' C_Progetto stays fixed for the whole loop, so Memorizza_notaDebito sees the selected
        ' project on every row.
        TblInput += " idprogetto =" & C_Progetto
        rrcd10.Open(TblInput, cn_temp, adOpenKeyset, adLockPessimistic)
        If rrcd10.EOF Then
        Else
            Passi2 = 0
            Absolute_Positione2 = 0
            ProgressBar2.Visible = True
            If Not rrcd10.EOF Then
                rrcd10.MoveLast()
                Passi2 = ProgressBar2.Maximum / rrcd10.RecordCount
                rrcd10.MoveFirst()
            End If
            Do While Not rrcd10.EOF

                Memorizza_notaDebito()
                If Absolute_Positione2 + Passi2 < ProgressBar2.Maximum Then Absolute_Positione2 += Passi2
                ProgressBar2.Value = Absolute_Positione2
                'aggiornamento informazioni
                EseguiSqlCommTmp("delete from calcoloforfait where idconto = " & rrcd10.Fields("idconto").Value)
                rrcd10.MoveNext()

            Loop
        End If

        rrcd10.Close()
        ' Clears the selection before recalculating, so the grid refresh at the end of Command24
        ' lists notes for every project.
        C_Progetto = 0
        Command24_Click(Command24, New System.EventArgs())


    End Sub

    ''' <summary>
    ''' Writes one debit note in the main database from the current rrcd10 row. It first looks for a
    ''' pending note for the same account on the end date; if it finds one, it updates the first
    ''' match, otherwise it adds a new note. Running it twice for the same date therefore rewrites
    ''' one note instead of adding a second.
    ''' </summary>
    Private Sub Memorizza_notaDebito()
        If IsNt(C_Progetto) Or IsNt(DataFine.Text) Then Exit Sub

        TblInput = "Select "
        TblInput += " *"
        TblInput += " from "
        TblInput += " notedidebito "
        TblInput += " where "
        TblInput += " idconto =" & rrcd10.Fields("idconto").Value
        TblInput += " and "
        TblInput += " DataTransazione = "
        ' The date literal is built from the year, month and day of DataFine and converted on the
        ' server, so the match does not depend on how the client formats dates.
        TblInput += " CONVERT(DATETIME, '" & Year(CDate(DataFine.Text)) & "-" & Month(CDate(DataFine.Text)) & "-" & Day(CDate(DataFine.Text)) & "', 102)  "
        TblInput += " and "
        TblInput += " (IdNumeroTransazioneRegistrato = 0 "
        TblInput += " or "
        TblInput += " IdNumeroTransazioneRegistrato is null) "


        ' Opened on cn, the main connection, not on the temp connection that holds the work table
        ' of the same name.
        rrcd1.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
        Else
            rrcd1.MoveFirst()
        End If
        With rrcd1

            .Fields("idnota").Value = 0
            .Fields("IdValuta").Value = 1001
            .Fields("idconto").Value = rrcd10.Fields("idconto").Value
            ' The counterpart account comes from IdContoLeggiRecupero.
            .Fields("idcontocp").Value = Funzioni_leggi_conto_fornitori.IdContoLeggiRecupero()
            .Fields("dataTransazione").Value = rrcd10.Fields("dataTransazione").Value
            .Fields("numerotransazione").Value = 0
            .Fields("idsede").Value = 0
            .Fields("quotaForfait").Value = 0
            ' The amount equals ImportoNoteDaEmmettere, from which ImportoNote was already
            ' subtracted; e.g. 1000 - 300 - 200 = 500.
            .Fields("eurodepositi").Value = rrcd10.Fields("ImportoNoteDaEmmettere").Value
            .Fields("EuroImponibile").Value = 0
            .Fields("descrizione").Value = "Addebito a progetto Quote Budget Fisse"
            .Fields("Seleziona").Value = -1
            ' Writing 0 keeps the note in the pending set that the lookup above and the DataGrid2
            ' query select, so it can be found and overwritten on a later run.
            .Fields("IdNumeroTransazioneRegistrato").Value = 0
            .Fields("IdSedeRegistrato").Value = 0
            .Update()
            .Close()
        End With
        ' Removes the source row from the work table; the callers' loops send the same delete
        ' again after this returns.
        EseguiSqlCommTmp("delete from calcoloforfait  where idconto = " & rrcd10.Fields("idconto").Value)
        ProgressBar2.Visible = False
        ProgressBar1.Visible = False
    End Sub
    ''' <summary>
    ''' Rebuilds CalcoloForfait for the period from DataInizio to DataFine. Pass one adds a zero row
    ''' for each fixed-quota account; pass two stores ledger spending; pass three adds earlier
    ''' pending notes; pass four computes the prorated budget; pass five sets the amount still to
    ''' charge. It ends by refreshing the grids.
    ''' </summary>
    Private Sub Command24_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command24.Click
        Dim Tblpassaggio As String

        ' Both dates must be present and valid; otherwise nothing is recalculated and the work
        ' tables keep their old contents.
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Exit Sub
        End If
        Passi = 0
        Absolute_Positione = 0
        ApriDbSede.Apri_SCTemp()
        ' Processing and deleting are enabled here, and DataFine_Enter disables them again, so
        ' notes can only be written after a calculation for the confirmed dates.
        Command1.Enabled = True
        Command8.Enabled = True
        DataCombo3.Enabled = True

        ' Any error in the passes below shows its message, and execution then continues with the
        ' next statement.
        On Error GoTo L0

        'Vengono eliminate tutte le righe
        TblInput = ""
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Dim crs As Recordset

        ' Removes any time of day from the end date, so the CONVERT literals built from it below
        ' hold the date only.
        DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))
        ' Both deletes run on the temp connection, so they empty the work tables and leave the
        ' main database's debit notes alone.
        EseguiSqlCommTmp("delete from CalcoloForfait")
        EseguiSqlCommTmp("delete from notedidebito")

        ' Lists each fixed-quota account once (through GROUP BY) for projects whose start date is
        ' on or before the end date. It keeps only accounts with a non-zero, non-null quotafissa
        ' and projects whose id passes the idprogetto filter.
        TblInput = "Select "
        TblInput += " contiforfait.idconto,"
        TblInput += " conti.idprogetto,"
        TblInput += " conti.nomeconto,"
        TblInput += " progetti.titolobreve"
        TblInput += " from "
        TblInput += " contiforfait "

        TblInput += " inner join conti on conti.idconto = contiforfait.idconto"
        TblInput += " inner join progetti on conti.idprogetto = progetti.id"
        TblInput += " where "
        TblInput += " conti.idprogetto > 10000001"
        TblInput += " and (ContiForfait.quotafissa <>0 and not ContiForfait.quotafissa is null)"


        TblInput += " and progetti.IdDateStart <= "
        TblInput += " CONVERT(DATETIME, '" & Year(DataComodo) & "-" & Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "

        TblInput += " group by "
        TblInput += " contiforfait.idconto,"
        TblInput += " conti.idprogetto,"
        TblInput += " conti.nomeconto,"
        TblInput += " progetti.titolobreve"

        TblInput += " order by conti.idprogetto"

        rrcd0.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        ApriDbSede.Apri_SCTemp()
        Passi = 0
        Absolute_Positione = 0


        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        ' Opens the whole work table by name so that rows can be appended with AddNew.
        rrcd1.Open("CalcoloForfait", cn_temp, adOpenKeyset, adLockPessimistic)
        Do While Not rrcd0.EOF
            With rrcd1
                .AddNew()
                ' Stores the end date as typed; Memorizza_notaDebito later copies this value into
                ' the note's transaction date.
                .Fields("dataTransazione").Value = DataFine.Text
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("titolobreve").Value = rrcd0.Fields("titolobreve").Value
                .Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
                ' Every amount starts at 0, so accounts with no ledger rows or notes still take
                ' part in the final subtraction.
                .Fields("ImportoSpeso").Value = 0
                .Fields("ImportoRecuperoSpese").Value = 0
                .Fields("ImportoForfaitRegistrato").Value = 0
                .Fields("ImportoForfait").Value = 0
                .Fields("ImportoNote").Value = 0
                .Fields("ImportoNoteDaEmmettere").Value = 0
                .Update()

            End With
            If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione += Passi
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        rrcd1.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Ledger totals per fixed-quota account for rows whose DataReport falls between the start
        ' and end dates, both dates included.
        TblInput = "Select "
        TblInput += " contiforfait.idconto,"
        TblInput += " sum(eurodepositi) as Dare,"
        TblInput += " sum(europrelievi) as avere"
        TblInput += " from "
        TblInput += " contiforfait "

        TblInput += " inner join partitadoppia on partitadoppia.idconto = contiforfait.idconto"
        TblInput += " where "
        TblInput += "("
        TblInput += " partitadoppia.DataReport  "
        TblInput += " between "
        TblInput += " CONVERT"
        TblInput += " ("
        TblInput += " DATETIME, '" & Year(CDate(DataInizio.Text)) & "-"
        TblInput += Month(CDate(DataInizio.Text)) & "-"
        TblInput += Day(CDate(DataInizio.Text)) & "', 102)"
        TblInput += " and CONVERT"
        TblInput += " ("
        TblInput += " DATETIME, '" & Year(DataComodo) & "-"
        TblInput += Month(DataComodo) & "-"
        TblInput += Day(DataComodo) & "', 102)"
        TblInput += ")"
        TblInput += " and "
        TblInput += " (ContiForfait.quotafissa <>0 and not ContiForfait.quotafissa is null)"

        TblInput += " group by "
        TblInput += " contiforfait.idconto"

        rrcd0.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)


        ApriDbSede.Apri_SCTemp()

        Passi = 0
        Absolute_Positione = 0


        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        Do While Not rrcd0.EOF
            TblInput = "Select "
            TblInput += " *"
            TblInput += " from "
            TblInput += " CalcoloForfait"
            TblInput += " where "
            TblInput += " Idconto =" & rrcd0.Fields("idconto").Value
            ' Accounts with ledger rows but no work-table row (for example, projects that start
            ' after the end date) find nothing here and are skipped.
            rrcd1.Open(TblInput, cn_temp, adOpenKeyset, adLockPessimistic)
            With rrcd1
                If Not .EOF Then
                    .MoveFirst()
                    ' Net spending is debits minus credits; with 1200 in dare and 200 in avere,
                    ' ImportoSpeso becomes 1000.
                    .Fields("ImportoSpeso").Value = rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value
                    .Update()


                End If
                .Close()
            End With
            If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione += Passi
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()

        Loop


        rrcd0.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting


        ' Sums pending notes dated strictly before the end date; a note dated on the end date
        ' itself is left out of ImportoNote.
        TblInput = "Select "
        TblInput += " NoteDiDebito.idconto,"
        TblInput += " sum (EuroDepositi) as NotaDaEmettere"
        TblInput += " from "
        TblInput += " NoteDiDebito"
        TblInput += " inner join contiforfait on NoteDiDebito.idconto = contiforfait.idconto"
        TblInput += " where "
        TblInput += " DataTransazione < "
        TblInput += " CONVERT(DATETIME, '" & Year(DataComodo) & "-" & Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "
        TblInput += " and (ContiForfait.quotafissa <>0 and not ContiForfait.quotafissa is null) "
        TblInput += " and "
        TblInput += " (IdNumeroTransazioneRegistrato = 0 "
        TblInput += " or "
        TblInput += " IdNumeroTransazioneRegistrato is null) "

        TblInput += " group by "
        TblInput += " NoteDiDebito.idconto"

        rrcd0.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        ApriDbSede.Apri_SCTemp()

        Passi = 0
        Absolute_Positione = 0


        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()


            Do While Not rrcd0.EOF
                TblInput = "Select "
                TblInput += "*"
                TblInput += " from "
                TblInput += " CalcoloForfait"
                TblInput += " where "
                TblInput += " idconto = " & rrcd0.Fields("idconto").Value
                rrcd1.Open(TblInput, cn_temp, adOpenKeyset, adLockPessimistic)
                With rrcd1
                    If Not .EOF Then
                        .MoveFirst()
                        ' Adds to the value already stored rather than replacing it.
                        .Fields("ImportoNote").Value = rrcd1.Fields("ImportoNote").Value + rrcd0.Fields("NotaDaEmettere").Value
                        .Update()
                    End If
                    .Close()
                End With
                If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione += Passi
                ProgressBar1.Value = Absolute_Positione

                rrcd0.MoveNext()

            Loop
        End If
        rrcd0.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        TblInput = "Select ImportoForfait,"
        TblInput += " idconto, "
        TblInput += " idprogetto "
        TblInput += " from "
        TblInput += " calcoloforfait"
        ApriDbSede.Apri_SCTemp()
        ' The work table is read through rrcd0 because CalcolaQuotaFissa reads idprogetto and
        ' idconto from rrcd0 and writes ImportoForfait back through it; the cursor must stay on
        ' the current row until the call returns.
        rrcd0.Open(TblInput, cn_temp, adOpenKeyset, adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0

        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If


        Do While Not rrcd0.EOF
            ' CalcolaQuotaFissa builds its project filters from C_Progetto, so it is loaded from
            ' the current row first.
            C_Progetto = rrcd0.Fields("idprogetto").Value
            CalcolaQuotaFissa()
            If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione += Passi

            ProgressBar1.Value = Absolute_Positione
            If rrcd0.EOF Then
            Else
                rrcd0.MoveNext()
            End If
        Loop
        rrcd0.Close()
        C_Progetto = 0
        ' Remaining charge equals the prorated budget minus net spending minus pending notes; a
        ' negative result is stored as it is.
        sql = "update CalcoloForfait set ImportoNoteDaEmmettere = "
        sql += vbCrLf & " ([ImportoForfait]-[Importospeso]"
        sql += vbCrLf & " -[ImportoNote])"
        EseguiSqlCommTmp(sql)
        ProgressBar1.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error GoTo L0
        Ridimensiona()
        Exit Sub

' Error handler shared by the whole calculation: it shows the message and resumes at the statement
' after the one that failed.
L0:
        MsgBox(Err.Description)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets ImportoForfait for the current rrcd0 row. It finds the last report period before the
    ''' end date and sums the budget columns up to that period. When the end date falls inside the
    ''' next, still open period, it also counts that period and scales the sum by elapsed days. If
    ''' the start date, the reports or the budget table are missing, it returns without writing.
    ''' </summary>
    Private Sub CalcolaQuotaFissa()
        Dim NotaDebito As Decimal
        Dim NumeroTrans As Long
        Dim cm As Decimal
        Dim tipoquota As Short

        Dim Azzerato As Boolean
        Dim DataInizioProgetto, DataFineProgetto As Date
        Dim Data_Fine_Progetto, Data_Fine_Effettiva, Data_Anno_Corrente As Date
        Dim Periodo_Progetto, Periodo_Anno_Corrente As Integer
        Dim Periodo_Effettivo As Short
        Dim DataReport As Date
        Dim Periodo As Integer
        Dim Giorni_Periodo_Effettivo, Giorni_Periodo_Progetto As Integer
        Dim numeromesi As Integer

        sql = "SELECT IdDateStart, IdDateProroga from progetti where id = " & rrcd0.Fields("idprogetto").Value
        rrcd20.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        If rrcd20.EOF Then Exit Sub
        DataInizioProgetto = rrcd20.Fields("iddatestart").Value
        DataFineProgetto = rrcd20.Fields("IdDateProroga").Value
        rrcd20.Close()


        ' A project that starts after the chosen end date gets no budget, so ImportoForfait stays
        ' 0.
        If DataInizioProgetto > CDate(Me.DataFine.Text) Then
            'se la data di inizio progetto è maggiore della data odierna
            Exit Sub
        End If

        Data_Fine_Progetto = DataFineProgetto

        ' Takes the latest Report date and highest period that are before DataComodo and not after
        ' the project end or extension date.
        sql = "SELECT max(IdData) as IdData, max(periodo) as periodo "
        sql += vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " ( "
        sql += vbCrLf & " (((DateReport.IdData)<[progetti].[IdDateProroga]) AND ((DateReport.ID)= " & C_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
        sql += vbCrLf & " OR (((DateReport.IdData)<[progetti].[IdDateEnd]) AND ((DateReport.ID)= " & C_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
        sql += vbCrLf & " OR (((DateReport.IdData)=[progetti].[IdDateEnd]) AND ((DateReport.ID)= " & C_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
        sql += vbCrLf & " OR (((DateReport.IdData)=[progetti].[IdDateProroga]) AND ((DateReport.ID)= " & C_Progetto & " ) AND ((DateReport.KindOfReport)='Report'))"
        sql += vbCrLf & " ) "
        sql += vbCrLf & " and "
        sql += vbCrLf & " ( "

        sql += vbCrLf & " (DateReport.IdData)<"
        sql += vbCrLf & " CONVERT(DATETIME, '" & Year(DataComodo) & "-" &
            Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "
        sql += vbCrLf & " ) "
        sql += vbCrLf & " and "
        sql += vbCrLf & " ( "
        sql += vbCrLf & " DateReport.ID=" & rrcd0.Fields("idprogetto").Value
        sql += vbCrLf & " ) "

        rrcd20.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        'ultima data di report prima della data inserita nella informazione passata come argomento
        On Error GoTo L0
        ' Without a previous report the project has no closed period to charge yet, so the row is
        ' left at 0.
        If Not rrcd20.EOF And Not IsNt(rrcd20.Fields("iddata").Value) Then
            Data_Fine_Effettiva = DateSerial(Year(rrcd20.Fields("iddata").Value), Month(rrcd20.Fields("iddata").Value), Day(rrcd20.Fields("iddata").Value))
            Periodo_Effettivo = rrcd20.Fields("periodo").Value
        Else
            rrcd20.Close()
            Exit Sub
        End If
        rrcd20.Close()
        Data_Anno_Corrente = Data_Fine_Effettiva
        ' The next period's report date is looked up only while the last report is still before
        ' the project end date.
        If Data_Fine_Effettiva < Data_Fine_Progetto Then
            sql = "SELECT  IdData "
            sql += vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID "
            sql += vbCrLf & " WHERE "
            sql += vbCrLf & " ("
            sql += vbCrLf & " ((DateReport.KindOfReport)='Report') "
            sql += vbCrLf & " and  "
            sql += vbCrLf & " ((DateReport.ID)= " & C_Progetto & " )"
            sql += vbCrLf & " and  "
            ' The next period is the last one found plus 1; its date becomes Data_Anno_Corrente,
            ' the end of the period now under way.
            sql += vbCrLf & " periodo = " & Periodo_Effettivo + 1
            sql += vbCrLf & " ) "
            sql += vbCrLf & " and "
            sql += vbCrLf & " ("
            sql += vbCrLf & " (DateReport.IdData<progetti.IdDateProroga)"
            sql += vbCrLf & " OR (DateReport.IdData<progetti.IdDateEnd)"
            sql += vbCrLf & " OR (DateReport.IdData=progetti.IdDateEnd)"
            sql += vbCrLf & " OR (DateReport.IdData=progetti.IdDateProroga)"
            sql += vbCrLf & " ) "
            sql += vbCrLf & " order by DateReport.iddata "
            rrcd20.Open(sql, cn, adOpenKeyset, adLockPessimistic)
            If Not rrcd20.EOF Then
                If Not IsNt(rrcd20.Fields("iddata").Value) Then
                    Data_Anno_Corrente = rrcd20.Fields("iddata").Value
                End If
            Else
                Data_Anno_Corrente = Data_Fine_Effettiva
            End If
            rrcd20.Close()
        End If
        'late end, in questa data probabilmente terminerà il progetto se è già terminata non esisterà nel reports corrente

        Dim Data_Fine_Considerata As Date = Data_Fine_Effettiva
        If Not IsNt(Data_Anno_Corrente) Then
            If Data_Anno_Corrente > Data_Fine_Effettiva Then
                Data_Fine_Considerata = Data_Anno_Corrente
            End If
        End If


        Giorni_Periodo_Effettivo = 0
        Giorni_Periodo_Progetto = 0

        'giorni sino alla data corrente rispetto al periodo corrente
        Giorni_Periodo_Progetto = DateDiff(DateInterval.Day, DataInizioProgetto, Data_Anno_Corrente)
        DataReport = DateSerial(Year(Data_Fine_Effettiva), Month(Data_Fine_Effettiva), Day(Data_Fine_Effettiva))
        'Data_fine_considerata contiene la data NUOVA di fine progetto non è possibile che si incontrino due periodi maggiori di 1 odifferenza di date.
        'giorni sino alla data corrente rispetto al periodo corrente
        'modifica inserita per togliere la spesa dalla quota itnera se minore dellla data di fine progetto effettiva
        If Date.Compare(Data_Anno_Corrente, CDate(DataFine.Text)) > 0 And Date.Compare(CDate(DataFine.Text), Data_Fine_Progetto) < 0 Then
            Periodo_Effettivo = Periodo_Effettivo + 1
            Dim DataPeriodo As Date
            DataPeriodo = DataFine.Text
            Dim DataComodoX As Date
            DataComodoX = DateSerial(Year(DataPeriodo), Month(DataPeriodo), Day(DataPeriodo))
            Data_Fine_Effettiva = CDate(DataFine.Text)
            Giorni_Periodo_Effettivo = DateDiff(DateInterval.Day, DataInizioProgetto, DataComodoX)
        Else
            'ultima data reports
            Giorni_Periodo_Effettivo = 1
            Giorni_Periodo_Progetto = 1
        End If
        If IsNt(Periodo_Effettivo) Then Exit Sub

        sql = " select"
        ' Seleziona_revisione chooses which budget revision column is summed. Only the column
        ' aliased Budget is read below; the revision sum is selected alongside it.
        Select Case Seleziona_revisione(rrcd0.Fields("idprogetto").Value)
            Case 0
                sql += vbCrLf & " sum(budgetapproved),"
            Case 1
                sql += vbCrLf & " sum(budgetrevised1),"
            Case 2
                sql += vbCrLf & " sum(budgetrevised2),"
            Case 3
                sql += vbCrLf & " sum(budgetrevised3),"
            Case 4
                sql += vbCrLf & " sum(budgetrevised4),"
            Case 5
                sql += vbCrLf & " sum(budgetrevised5),"

        End Select
        If IsNt(Periodo_Effettivo) Then

            sql += vbCrLf & " sum(budget_1_1)"
        Else
            ' Each period adds one more column, in the order budget_1_1, budget_2_1, budget_1_2,
            ' budget_2_2 and so on; for example, period 3 sums budget_1_1 + budget_2_1 +
            ' budget_1_2. Periods 1 to 12 are listed.
            Select Case Periodo_Effettivo
                Case 1
                    sql += vbCrLf & " sum(budget_1_1)  As Budget "
                Case 2
                    sql += vbCrLf & " sum(budget_1_1 +"
                    sql += vbCrLf & " budget_2_1)  As Budget "
                Case 3
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & "  + budget_1_2)  As Budget "
                Case 4
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2)  As Budget "
                Case 5
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3)  As Budget "
                Case 6
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3)  As Budget "
                Case 7
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3 "
                    sql += vbCrLf & " + budget_1_4)  As Budget "
                Case 8
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3 "
                    sql += vbCrLf & " + budget_1_4 "
                    sql += vbCrLf & " + budget_2_4)  As Budget "

                Case 9
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3 "
                    sql += vbCrLf & " + budget_1_4 "
                    sql += vbCrLf & " + budget_2_4 "
                    sql += vbCrLf & " + budget_1_5)  As Budget "

                Case 10
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3 "
                    sql += vbCrLf & " + budget_1_4 "
                    sql += vbCrLf & " + budget_2_4 "
                    sql += vbCrLf & " + budget_1_5 "
                    sql += vbCrLf & " + budget_2_5)  As Budget "

                Case 11
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3 "
                    sql += vbCrLf & " + budget_1_4 "
                    sql += vbCrLf & " + budget_2_4 "
                    sql += vbCrLf & " + budget_1_5 "
                    sql += vbCrLf & " + budget_2_5 "
                    sql += vbCrLf & " + budget_1_6)  As Budget "
                Case 12
                    sql += vbCrLf & " sum(budget_1_1 "
                    sql += vbCrLf & " + budget_2_1 "
                    sql += vbCrLf & " + budget_1_2 "
                    sql += vbCrLf & " + budget_2_2 "
                    sql += vbCrLf & " + budget_1_3 "
                    sql += vbCrLf & " + budget_2_3 "
                    sql += vbCrLf & " + budget_1_4 "
                    sql += vbCrLf & " + budget_2_4 "
                    sql += vbCrLf & " + budget_1_5 "
                    sql += vbCrLf & " + budget_2_5 "
                    sql += vbCrLf & " + budget_1_6"
                    sql += vbCrLf & " + budget_2_6)  As Budget "
            End Select
        End If
        Dim TabBudget As String
        ' The budget table name depends on the project, and it is checked before the query is run
        ' against it.
        TabBudget = F_TabBudget(C_Progetto)
        If Not VerificaBudgetInSqlMain(TabBudget) Then Exit Sub
        sql += vbCrLf & " FROM "
        sql += TabBudget
        sql += vbCrLf & " where "
        sql += vbCrLf & " idconto =  " & rrcd0.Fields("idconto").Value
        rrcd20.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        On Error Resume Next
        Dim Budget As Decimal
        Budget = 0

        If Not IsDBNull(rrcd20.Fields("Budget").Value) Then
            Budget = rrcd20.Fields("Budget").Value
        End If
        If Not IsNt(Giorni_Periodo_Progetto) Then
            ' For a Budget of 10000 with 300 and 400 days, the result is 10000 * 300 / 400 =
            ' 7500.00. When both counts are 1, the value is unchanged.
            Budget = Budget * Giorni_Periodo_Effettivo / Giorni_Periodo_Progetto
            Budget = Round(Budget, 2)
        End If
        ' Writes straight into the work-table row under the caller's rrcd0 cursor.
        rrcd0.Fields("ImportoForfait").Value = Budget
        rrcd0.Update()
        rrcd20.Close()
        On Error Resume Next
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Closes the shared recordsets before closing the form.
    ''' </summary>
    Private Sub Command3_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command3.Click
        Close_rrcd()
        Me.Close()
    End Sub

    Private Sub Command4_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command4.Click
        ' Crea_Excel_DC sets the wait cursor and exits on many paths without restoring it, so the
        ' cursor is reset here.
        Crea_Excel_DC()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Deletes the debit note selected in DataGrid2 from the main database. It needs a row picked
    ''' by double-click, delete permission and confirmation, and it refreshes the grids afterwards.
    ''' </summary>
    Private Sub Command8_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command8.Click
        Dim Resp As Integer
        If IsNt(Id_Riga) Then Exit Sub
        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Resp = MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If Resp = MsgBoxResult.Yes Then
            EseguiSqlComm("Delete from notedidebito where idAutoNumber=" & Id_Riga)

            On Error Resume Next
            Ridimensiona()

            Id_Riga = 0
        End If
    End Sub


    ''' <summary>
    ''' Makes the chosen project current and refreshes the grids. Any error jumps to L0, which also
    ''' refreshes, so the grids are reloaded on both paths unless IsNt flags the id.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error GoTo L0
        C_Progetto = 0
        C_Progetto = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        If IsNt(C_Progetto) Then Exit Sub
        On Error Resume Next
        ' Processing a single project is allowed only once a project id has been set.
        Command2.Enabled = True

L0:
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Refreshes the grids and selects the combo text so that typing replaces it.
    ''' </summary>
    Private Sub DataCombo3_Enter(eventSender As Object, eventArgs As System.EventArgs) Handles DataCombo3.Enter
        On Error Resume Next
        Ridimensiona()
        With DataCombo3
            .Select(0, Len(.Text))


        End With

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) clears the project, so the refresh lists debit notes for every
    ''' project.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            C_Progetto = 0
            On Error Resume Next
            Ridimensiona()
            Command2.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' On Enter or Tab, normalises the end date with FormatData and checks it with ControllaDate.
    ''' It requires the end date to be on or after the start date before enabling the calculation.
    ''' </summary>
    Private Sub Datafine_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(DataFine.Text) Then
                Exit Sub
            End If
            Valore_Data = DataFine.Text
            FormatData(Valore_Data, Risultato_Data)
            If Risultato_Data = True Then
                DataFine.Text = Valore_Data
                Dim Data_iniziale, Data_finale As Date
                Data_iniziale = CDate(DataFine.Text)
                Data_finale = CDate(DataFine.Text)
                Dim Periodo, Differenza, Periodoiniziale, PeriodoFinale As Double
                ' The same date is passed as both start and end, so this checks the single date
                ' entered.
                If Not ControllaDate(Data_iniziale, Data_finale, Periodo, Differenza) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Exit Sub
                End If
                If CDate(DataFine.Text) < CDate(DataInizio.Text) Then
                    DataFine.Focus()
                    Exit Sub
                End If
                Command24.Enabled = True
                Command24.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Editing the end date disables calculation and processing until the new date is confirmed
    ''' with Enter or Tab.
    ''' </summary>
    Private Sub DataFine_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataFine.Enter
        Command24.Enabled = False
        Command1.Enabled = False
        Command2.Enabled = False
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Picks the project of the clicked summary row and enables single-project processing; the row
    ''' is read at index C_rig.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(sender As Object, e As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        C_Progetto = DataGrid1.Rows(C_rig).Cells("idprogetto").Value
        DataCombo3.Text = DataGrid1.Rows(C_rig).Cells("titolobreve").Value

        Command2.Enabled = True
        Command2.Focus()
    End Sub
    Private Sub DataGrid2_DoubleClick(sender As Object, e As System.EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Selection is allowed only after a calculation has enabled Command8.
        If Command8.Enabled = False Then Exit Sub
        Id_Riga = DataGrid2.Rows(C_rig).Cells("IdAutonumber").Value
        Command8.Focus()
    End Sub
    Private Sub DataInizio_Enter(eventSender As Object, eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab, normalises the start date with FormatData and then moves focus to the end
    ''' date.
    ''' </summary>
    Private Sub DataInizio_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(DataInizio.Text) Then GoTo EventExitSub
            Valore_Data = DataInizio.Text
            FormatData(Valore_Data, Risultato_Data)
            If Risultato_Data = True Then
                DataInizio.Text = Valore_Data
                DataFine.Enabled = True
                DataFine.Focus()
            End If
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Prepares the form. It translates captions, disables the action buttons, presets the end date
    ''' to today, recreates the two work tables and loads the projects that have fixed quotas.
    ''' </summary>
    Private Sub ElaboraBudgetFisso_Load(eventSender As Object, eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormElaboraBudgetFisso()
        Command1.Enabled = False
        Command2.Enabled = False

        Command8.Enabled = False
        TblInput3 = "select min(datatransazione) as iddate from partitadoppia"

        rrcd20.Open(TblInput3, cn, adOpenKeyset, adLockPessimistic)

        ' With no ledger rows the user is warned, and the end date is left empty.
        If rrcd20.EOF = True Then
            MsgBox(S_NoRcd)
        Else
            If Not IsNt(rrcd20.Fields("iddate").Value) Then
                DataComodo = DateSerial(Year(rrcd20.Fields("iddate").Value),
                                        Month(rrcd20.Fields("iddate").Value),
                                        Day(rrcd20.Fields("iddate").Value))
            End If
            DataFine.Text = Today
        End If
        rrcd20.Close()

L0:
        On Error Resume Next
        ' The combo ends up disabled; Command24 enables it after the first calculation.
        DataCombo3.Enabled = True
        DataCombo3.Enabled = False

        ' The work tables live on the temp connection, so the form closes if that connection
        ' cannot be opened.
        If Not Apri_SCTemp() Then
            Me.Close()
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        On Error Resume Next

        ' Errors from the drops are skipped, so a first run where the tables do not exist yet
        ' continues to the CREATE statements.
        sql = "drop TABLE CalcoloForfait "
        EseguiSqlCommTmp(sql)
        sql = "drop TABLE [NoteDiDebito] "
        EseguiSqlCommTmp(sql)
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting


        ' The column order here fixes the DataGrid1 indexes used in Ridimensiona.
        sql = "CREATE TABLE CalcoloForfait ("
        sql += vbCrLf & " [ID] int identity(1,1) NOT NULL,"
        sql += vbCrLf & " [DataTransazione] datetime NULL,"
        sql += vbCrLf & " [idProgetto] int NULL,"
        sql += vbCrLf & " [idconto] int NULL,"
        sql += vbCrLf & " [TitoloBreve] [nvarchar] (30)  NULL ,"
        sql += vbCrLf & " [ImportoRecuperoSpese] Decimal (18,2) NULL ,"
        sql += vbCrLf & " [ImportoSpeso] Decimal (18,2) NULL ,"
        sql += vbCrLf & " [ImportoForfaitRegistrato] Decimal (18,2) NULL ,"
        sql += vbCrLf & " [ImportoForfait] Decimal (18,2) NULL ,"
        sql += vbCrLf & " [ImportoNote] Decimal (18,2) NULL ,"
        sql += vbCrLf & " [ImportoNoteDaEmmettere] Decimal (18,2) NULL ,"
        sql += vbCrLf & " [Nomeconto] [nvarchar] (60)  NULL "
        sql += vbCrLf & " )"

        EseguiSqlCommTmp(sql)

        sql = "CREATE TABLE [NoteDiDebito] ("
        sql += vbCrLf & "  [IDNota] [int] NULL ,"
        sql += vbCrLf & "  [IDConto] [int] NULL ,"
        sql += vbCrLf & "  [IDContoCp] [int] NULL ,"
        sql += vbCrLf & "  [DataTransazione] [datetime] NULL ,"
        sql += vbCrLf & "  [NumeroTransazione] [int] NULL ,"
        sql += vbCrLf & "  [IDSede] [int] NULL ,"
        sql += vbCrLf & "  [idValuta] int NULL,"
        sql += vbCrLf & "  [DataNotaDebito] [datetime] NULL ,"
        sql += vbCrLf & "  [QuotaForfait] [Decimal] (18,2)  NULL ,"
        sql += vbCrLf & "  [EuroImponibile] [Decimal] (18,2)  NULL ,"
        sql += vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql += vbCrLf & "  [Descrizione] [nvarchar] (100)  NULL ,"
        sql += vbCrLf & "  [Seleziona] [bit] NULL, "
        sql += vbCrLf & "  [IdNumeroTransazioneRegistrato] [int] NULL , "
        sql += vbCrLf & "  [IdSedeRegistrato] [int] NULL , "
        sql += vbCrLf & "  [idAutoNumber] [int] IDENTITY (1, 1) NOT NULL "
        sql += vbCrLf & ") "


        EseguiSqlCommTmp(sql)

        Me.Cursor = System.Windows.Forms.Cursors.Default


        TblInput = "Select "
        TblInput += " id, progetti.titolobreve"
        TblInput += " from progetti"
        TblInput += " inner join conti"
        TblInput += " on progetti.id = conti.idprogetto"
        TblInput += " INNER JOIN ContiForfait"
        TblInput += "  ON conti.IdConto = ContiForfait.IDConto"
        ' Only projects with an account whose quotafissa is -1 or 1 appear in the combo.
        TblInput += " where ContiForfait.quotafissa =-1  or ContiForfait.quotafissa =1"
        TblInput += " GROUP BY id,progetti.TitoloBreve"
        TblInput += " order BY progetti.TitoloBreve"

        CaricaValoriControlli.CaricaCB(DataCombo3, TblInput, "titolobreve", "id")

        On Error Resume Next

        On Error Resume Next

        Azzera()
        Ridimensiona()
        Exit Sub
        Resume L0
    End Sub

    ''' <summary>
    ''' On every close, copies group and project ids from Conti into NoteDiDebito on the main
    ''' connection, for both the account and the counterpart account. Rows whose lookup returns NULL
    ''' keep their current value.
    ''' </summary>
    Private Sub ElaboraBudgetFisso_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next

        sql = "Update NoteDiDebito Set IdGruppo = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto)"
        sql += vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
        cn.Execute(sql)

        sql = "Update NoteDiDebito Set IdGruppoCp = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp)"
        sql += vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
        cn.Execute(sql)

        sql = "Update NoteDiDebito Set IdProgetto = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto)"
        sql += vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
        cn.Execute(sql)

        sql = "Update NoteDiDebito Set IdProgettoCp = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp)"
        sql += vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
        cn.Execute(sql)

        Back_Form()
    End Sub
    ''' <summary>
    ''' F12 resets every row of DataGrid1, and the template for new rows, to a height of 19.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' se non si preme F12 non fa nulla
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If
    End Sub

    ''' <summary>
    ''' F12 resets every row of DataGrid2, and the template for new rows, to a height of 19.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets button and label captions from Id_LinguaClient; any code other than EN, ES, PO and FR
    ''' gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormElaboraBudgetFisso()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "All projects"
                Command2.Text = "Project selected"
                Command24.Text = "Calculates summary values"
                Command4.Text = "Export Summary"
                Label1.Text = "Period"
                Label21.Text = "Process Fixed Budget "
                Label8.Text = "Project"

            Case "ES"
                Command1.Text = "Todos los proyectos"
                Command2.Text = "Proyecto seleccionado"
                Command24.Text = "Calcula los valores de resumen"
                Command4.Text = "Exportar valores Resumen"
                Label1.Text = "Período"
                Label21.Text = "Proceso de Presupuesto Fijo"
                Label8.Text = "Proyecto"

            Case "PO"
                Command1.Text = "Todos os projetos"
                Command2.Text = "Projeto selecionado"
                Command24.Text = "Calcule os valores de resumo"
                Command4.Text = "Exportação Os valores Summary"
                Label1.Text = "Período"
                Label21.Text = "Processo de Orçamento Fixo"
                Label8.Text = "Projeto"

            Case "FR"
                Command1.Text = "Tous les projets"
                Command2.Text = "Projet sélectionné"
                Command24.Text = "Calculer les valeurs sommaires"
                Command4.Text = "Exporter des valeurs Résumé"
                Label1.Text = "Période"
                Label21.Text = "Élaborer budgétaire fixe"
                Label8.Text = "Projet"

            Case Else
                Command1.Text = "Tutti i progetti"
                Command2.Text = "Progetto selezionato"
                Command24.Text = "Calcola Valori Riepilogativi"
                Command4.Text = "Esporta Valori Riepilogativi"
                Label1.Text = "Periodo"
                Label21.Text = "Elabora Budget Fisso"
                Label8.Text = "Progetto"


        End Select
    End Sub
End Class
