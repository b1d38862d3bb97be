' Computes, for a chosen period, the forfait charge of each project (a quotaforfait percentage of
' its spending), shows it in a summary grid and turns the part not yet covered into debit-note
' rows in NoteDiDebito. Command24_Click and Ricalcola rebuild a scratch table, CalcoloForfait plus
' the NomePc suffix, from partitadoppia, NoteDiDebito and contiforfait, and end with
' ImportoNoteDaEmmettere = ImportoForfait − ImportoForfaitRegistrato − ImportoNote.
' Memorizza_notaDebito reads that table for the project in C_Progetto and writes or tops up one
' note per forfait account. Command1_Click and Command2_Click then rebuild the table, and
' Ridimensiona reloads both grids. The buttons unlock in order: a valid end date enables
' Command24, the recompute enables Command1, Command8 and the project combo, and choosing a
' project enables Command2.
Imports System.Data.SqlClient

Imports Missing = System.Reflection.Missing
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Interop
Imports ADODB
Friend Class ElaboraForfait
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Text of the date box being checked; FormatData receives it together with Risultato_Data, and
    ''' the key handlers read both back afterwards as the reformatted text and the success flag.
    ''' </summary>
    Dim Valore_Data As String
    Dim StringaCs As String
    ''' <summary>
    ''' Query text behind the notes grid; StringaExportDataGrid1 holds the summary grid's query, and
    ''' Crea_Excel_DC stops before exporting when IsNt holds for that one.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Tables bound to DataGrid1 (summary rows) and DataGrid2 (unregistered notes); Ridimensiona
    ''' replaces both with new instances on every reload, so references kept from an earlier load go
    ''' stale.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents NoteDebito As New System.Data.DataTable
    ''' <summary>
    ''' Commands reused by Ridimensiona; each is created again just before use, so these initial
    ''' instances only exist until the first reload.
    ''' </summary>
    Dim Command As SqlCommand = New SqlCommand
    Dim CommandDG As SqlCommand = cs.CreateCommand
    Dim Risultato_Data As Boolean
    Dim TblOutput As String
    Dim sql1 As String
    Dim sql As String
    Dim sql3 As String
    Dim Risposta As String
    Dim stDocName As String
    Dim ContoMemoria As Integer
    Dim ContattoMemoria As Integer
    Dim ProgressivoEuro As Decimal
    Dim ProgressivoLocal As Decimal
    ''' <summary>
    ''' Progress step and running position for ProgressBar1: Passi is the bar's Maximum divided by
    ''' the record count of the current loop, and Absolute_Positione grows by one step per record.
    ''' </summary>
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    Dim DateStart As Date
    Dim DateEnd As Date
    Dim DataComodo As Date
    Dim NomeFile As String
    ''' <summary>
    ''' Working amount in Memorizza_notaDebito and the recompute: a percentage of the project spend,
    ''' from which Memorizza_notaDebito subtracts what is already posted and what is already in
    ''' notes.
    ''' </summary>
    Dim CalcoloForfait As Decimal
    ''' <summary>
    ''' Cell value captured when a DataGrid1 cell is entered or begins editing.
    ''' </summary>
    Dim SalvaValore As String
    ''' <summary>
    ''' Position and step for ProgressBar2, which Command1_Click advances once per project while
    ''' ProgressBar1 tracks the accounts inside each project.
    ''' </summary>
    Dim Absolute_Positione As Decimal
    Dim Absolute_Positione2 As Decimal
    Dim Passi2 As Decimal
    ''' <summary>
    ''' Project spend and already-posted forfait amount used while Memorizza_notaDebito works out
    ''' one account's note.
    ''' </summary>
    Dim ImportoSpeso As Decimal
    Dim ImportoForfaitRegistrato As Decimal
    ''' <summary>
    ''' Project being processed; Memorizza_notaDebito sets it back to 0 when its account loop
    ''' finishes, so every caller must set it again before each call.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' IdAutonumber of the note row picked by double-clicking DataGrid2; Command8_Click deletes
    ''' that row and then resets this to 0.
    ''' </summary>
    Dim Id_Riga As Integer
    Dim C_Row As Integer
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Scroll offset and current row index of DataGrid1, stored by its mouse and edit handlers; a
    ''' header click resets PosDgv1 to 0.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double

    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces the previous date instead of inserting
    ''' into it.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Enter (13) or Tab (9) commits the start date: when FormatData accepts it, the reformatted
    ''' text goes back into the box and DataFine is enabled and focused; any other key passes
    ''' through untouched.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Text for which IsNt holds skips the check, and the key is still passed on below.
            If IsNt(DataInizio.Text) Then GoTo EventExitSub
            Valore_Data = DataInizio.Text
            FormatData(Valore_Data, Risultato_Data)
            If Risultato_Data Then
                DataInizio.Text = Valore_Data
                DataFine.Enabled = True
                DataFine.Focus()
            End If
        End If
EventExitSub:
        ' KeyAscii is not changed above, so the original character is written back and the event
        ' is marked handled only when the code is zero.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Issues notes for every project: after a Yes/No confirmation it walks each project that has a
    ''' forfait account without a fixed quota, runs Memorizza_notaDebito for it, then rebuilds the
    ''' summary with Ricalcola and reloads the grids.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If


        ' Grouping by idprogetto gives one row per project, so a project with several forfait
        ' accounts is visited once; Memorizza_notaDebito loops over its accounts itself.
        sql = "Select "
        sql = sql & vbCrLf & " conti.idprogetto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " contiforfait"
        sql = sql & vbCrLf & " inner join conti "
        sql = sql & vbCrLf & " on conti.idconto = contiforfait.idconto "
        sql = sql & vbCrLf & " where (ContiForfait.quotafissa =0 or ContiForfait.quotafissa is null) "
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " conti.idprogetto"


        rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd10.EOF Then
        Else
            Passi2 = 0
            Absolute_Positione2 = 0
            ProgressBar2.Visible = True
            ' Moving to the last record before reading RecordCount makes the keyset cursor report
            ' the full count; with Maximum 100 and four projects each step is 25, and MoveFirst
            ' returns to the start for the loop.
            If rrcd10.EOF Then
            Else
                rrcd10.MoveLast()
                Passi2 = (ProgressBar2.Maximum / rrcd10.RecordCount)
                rrcd10.MoveFirst()
            End If

            Do While Not rrcd10.EOF
                ' The id must be set before each call, because Memorizza_notaDebito leaves
                ' C_Progetto at 0 when its loop ends.
                C_Progetto = rrcd10.Fields("idprogetto").Value
                Memorizza_notaDebito()

                ' A step is added only while the sum stays below Maximum: with four steps of 25
                ' the bar stops at 75, since the fourth would reach 100.
                If Absolute_Positione2 + Passi2 < ProgressBar2.Maximum Then
                    Absolute_Positione2 += Passi2
                End If

                ProgressBar2.Value = Absolute_Positione2

                ' Removing the project's summary row means a second run finds no pending amount
                ' for it until Ricalcola rebuilds the table, so the same sum is not added to a
                ' note twice.
                cn.Execute("delete from CalcoloForfait" & NomePc & " where idprogetto = " & C_Progetto)

                rrcd10.MoveNext() 'deve essere l'ultima a destra

            Loop
        End If


        rrcd10.Close()

        ' Ricalcola rebuilds the summary so the notes just written count in ImportoNote, then
        ' Ridimensiona shows the result.
        Ricalcola()

        On Error Resume Next
        Ridimensiona()




    End Sub
    ''' <summary>
    ''' Clears the selected project; the form's Load calls it before the first grid load.
    ''' </summary>
    Private Sub Azzera()
        C_Progetto = 0
    End Sub
    ''' <summary>
    ''' Reloads both grids: the scratch summary table into DataGrid1 ordered by short title, and
    ''' unregistered NoteDiDebito rows with a nonzero quota into DataGrid2, then sets read-only
    ''' flags, visibility, widths, headers and number formats, and finally applies the grid captions
    ''' through TraduciPFormsCondDG_14.
    ''' </summary>
    Private Sub Ridimensiona()

        ' Errors in every step are passed over and the next statement runs, so a missing scratch
        ' table or a missing column index leaves that part of a grid empty or unformatted instead
        ' of stopping the form.
        On Error Resume Next

        Apri_Cs()

        Elenco = New DataTable
        CommandDG = cs.CreateCommand

        CommandDG.CommandText = "select   * from CalcoloForfait" & NomePc & "   order by titolobreve"
        StringaExportDataGrid1 = CommandDG.CommandText

        Elenco.Clear()
        ' Aggiungo le righe al DataTable
        Elenco.Load(CommandDG.ExecuteReader())
        ' Chiudo le connessioni inutilizzate
        CommandDG.Dispose()
        ' Popolo il datagrid
        DataGrid1.InitializeLifetimeService()
        Dim BindingSource As BindingSource = New BindingSource(Elenco, Nothing)


        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BindingSource
        If DataGrid1.DataSource Is Nothing Then
        Else
            ' Each column's header is wrapped in an auto-filter header cell and its cells get a
            ' 10.2-pixel font; the loop runs only when the binding took effect.
            For Each col As DataGridViewColumn In DataGrid1.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, CommandDG)
        DataGrid1.ReadOnly = False
        '-------------------------------------------
        On Error Resume Next
        ' Only notes on forfait accounts with a nonzero quota and no registration id (0 or null)
        ' are listed; these include the temporary notes from Memorizza_notaDebito, whose
        ' IdNumeroTransazioneRegistrato is written as 0.
        sql = "Select "
        sql = sql & vbCrLf & "  NoteDiDebito.IdAutonumber,"
        sql = sql & vbCrLf & "  progetti.titolobreve,"
        sql = sql & vbCrLf & "  IDNota,"
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
        sql = sql & vbCrLf & "  conti.nomeconto,"
        sql = sql & vbCrLf & "  DataTransazione,"
        sql = sql & vbCrLf & "  NoteDiDebito.QuotaForfait,"
        sql = sql & vbCrLf & "  EuroImponibile,"
        sql = sql & vbCrLf & "  EuroDepositi,"
        sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
        sql = sql & vbCrLf & "  conti.idprogetto "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = NoteDiDebito.idconto "
        sql = sql & vbCrLf & "  inner join progetti "
        sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
        sql = sql & vbCrLf & "  INNER JOIN ContiForfait"
        sql = sql & vbCrLf & "  ON NoteDiDebito.idconto = ContiForfait.IDConto"
        sql = sql & vbCrLf & "  where  NoteDiDebito.quotaforfait <>0"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (IdNumeroTransazioneRegistrato = 0 "
        sql = sql & vbCrLf & "  or "
        sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato is null) "

        sql = sql & vbCrLf & "  order by "
        sql = sql & vbCrLf & "  titolobreve,"
        sql = sql & vbCrLf & "  nomeconto"

        Apri_Cs()

        NoteDebito = New DataTable
        Command = cs.CreateCommand

        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText

        NoteDebito.Clear()
        NoteDebito.Load(Command.ExecuteReader())
        ' Chiudo le connessioni inutilizzate
        Command.Dispose()
        ' Popolo il datagrid
        DataGrid2.InitializeLifetimeService()
        BindingSource = New BindingSource(NoteDebito, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BindingSource
        If DataGrid2.DataSource Is Nothing Then
        Else
            For Each col As DataGridViewColumn In DataGrid2.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command)


        ' The notes grid is read-only as a whole; DataGrid1 stays editable at grid level, but the
        ' loop below sets every column of both grids read-only.
        DataGrid2.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next

        ' Indexes follow the CREATE TABLE order of the summary table: 0 ID, 1 DataTransazione, 2
        ' idProgetto, 3 TitoloBreve, then the six amounts from ImportoRecuperoSpese to
        ' ImportoNoteDaEmmettere at 4 to 9. Adding or moving a column in that table shifts every
        ' index here; only the date and title stay visible before the amounts.
        DataGrid1.Columns(0).Visible = True
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(2).Visible = True
        DataGrid1.Columns(3).Visible = True

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = True


        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(3).Width = 250
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft


        DataGrid1.Columns(4).HeaderText = "Spese Recuperate"
        DataGrid1.Columns(5).HeaderText = "Spese Registrate"
        DataGrid1.Columns(6).HeaderText = "Spese Forfait Registrate"
        DataGrid1.Columns(7).HeaderText = "Totale Forfait"
        DataGrid1.Columns(8).HeaderText = "Note Debito da Stampare"
        DataGrid1.Columns(9).HeaderText = "Note Debito da Aggiungere"

        ' Amount columns 4 to 9 are right-aligned with grouping and two decimals, so 1234.5 shows
        ' as 1,234.50 or 1.234,50 depending on the culture's separators.
        For i = 4 To 9
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 95
        Next

        ' Indexes follow the SELECT list above: IdAutonumber (0), IDConto (3) and idprogetto (10)
        ' are hidden; 1 is the project title, 2 the note number, 4 the account name, 5 the date, 6
        ' the quota, 7 the taxable base, 8 the amount and 9 the description.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 220
        DataGrid2.Columns(2).Width = 70
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(4).Width = 150
        DataGrid2.Columns(5).Width = 70
        DataGrid2.Columns(6).Width = 70
        DataGrid2.Columns(7).Width = 90
        DataGrid2.Columns(8).Width = 90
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

        ' Quota, taxable base and amount (columns 6 to 8) are right-aligned with two decimals.
        For i = 6 To 8
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        ' Runs last, once every header and width above is in place.
        TraduciPFormsCondDG_14.TraduciFormDataGrid_ElaboraForfait()

    End Sub

    ''' <summary>
    ''' Same sequence as Command1_Click for the single project in C_Progetto: write its notes,
    ''' rebuild the summary, reload the grids. It returns at once when IsNt holds for the project id
    ''' or for the end date.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(C_Progetto) Or IsNt(DataFine.Text) Then Exit Sub
        Memorizza_notaDebito()
        Ricalcola()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Writes the pending forfait charge of project C_Progetto into NoteDiDebito, one note per
    ''' forfait account of the project. For each account the charge is the project spend times
    ''' quotaforfait over 100, minus the net amount already posted on that account in the period,
    ''' minus unregistered notes already on it; the result is added to the account's first
    ''' unregistered note or to a new one. Afterwards group and project ids are refreshed from Conti
    ''' and the project's summary row is deleted.
    ''' </summary>
    Private Sub Memorizza_notaDebito()
        ' The project and both dates must be present per IsNt; the date texts are later parsed
        ' with CDate.
        If IsNt(C_Progetto) Or IsNt(DataFine.Text) Or IsNt(DataInizio.Text) Then Exit Sub


        'potenzialmente qui nella tabella CalcoloForfait potrei trovare anche le note da emettere precedentemente scaricate, quindi non appena trovo una riga lo devo cancellare
        sql = "Select "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  NOT ImportoNoteDaEmmettere = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND idprogetto = " & C_Progetto
        End If

        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' No summary row with a nonzero pending amount for this project means nothing to issue,
        ' and the method returns before touching any note; on this path C_Progetto keeps its value
        ' and the progress bars are left as they were.
        If rrcd3.EOF Then
            rrcd3.Close()
            Exit Sub
        Else
            rrcd3.Close()
        End If

        ' Only accounts of this project with no fixed quota and a nonzero quotaforfait take part.
        sql = "Select "
        sql = sql & vbCrLf & " contiforfait.idconto,"
        sql = sql & vbCrLf & " quotaforfait,"
        sql = sql & vbCrLf & " idprogetto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " contiforfait"
        sql = sql & vbCrLf & " inner join conti "
        sql = sql & vbCrLf & " on conti.idconto = contiforfait.idconto "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " conti.idprogetto = " & (C_Progetto)
        sql = sql & vbCrLf & " and (ContiForfait.quotafissa =0 or ContiForfait.quotafissa is null) "


        sql = sql & vbCrLf & " and not (ContiForfait.quotaforfait =0 or ContiForfait.quotaforfait is null)"


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Absolute_Positione = 0

        ProgressBar1.Visible = True
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            ' Same stepping rule as in Command1_Click, here one step per account on ProgressBar1.
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        Do While Not rrcd0.EOF

            ' The summary row is read again for every account; its ImportoSpeso is the
            ' project-wide spend, so each account's charge is a percentage of the same base.
            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " NOT ImportoNoteDaEmmettere = 0"
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND idprogetto = " & C_Progetto
            End If


            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If rrcd3.EOF Then
            Else

                With rrcd3
                    CalcoloForfait = 0
                    ' Charge = spend × percent ÷ 100, rounded to cents: a spend of 10,000.00 at
                    ' quota 7 gives 700.00.
                    CalcoloForfait = (.Fields("ImportoSpeso").Value * rrcd0.Fields("quotaForfait").Value) / 100

                    CalcoloForfait = Math.Round(CalcoloForfait, 2)

                    ImportoForfaitRegistrato = 0

                    ' Net amount already posted on the forfait account in the period, dated by
                    ' transaction date when Check1 is checked and by DataReport otherwise, leaving
                    ' out any transaction (same NumeroTransazione and idsede) that has a line on
                    ' the accounts from Id_contoChiusuraE, Id_contoChiusuraP or Id_contoApertura.
                    sql = "Select "
                    sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
                    sql = sql & vbCrLf & " sum(europrelievi) as avere"
                    sql = sql & vbCrLf & " from "
                    sql = sql & vbCrLf & " partitadoppia"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " idconto =" & (rrcd0.Fields("idconto").Value)
                    sql = sql & vbCrLf & " and "

                    If Check1.CheckState = 1 Then
                        sql = sql & vbCrLf & " datatransazione "
                    Else
                        sql = sql & vbCrLf & " DataReport "
                    End If

                    sql = sql & vbCrLf & " Between " & StringaData(CDate(DataInizio.Text))
                    sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

                    sql = sql & vbCrLf & " and  (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                    sql = sql & vbCrLf & ")))  "


                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ImportoForfaitRegistrato = 0

                    Dim importoModificaIForfaitRegistrato As Decimal = 0

                    ' Null sums are skipped, so an account with no postings contributes 0; with
                    ' Dare 300 and Avere 50 the posted amount is 250 and the charge falls from 700
                    ' to 450.
                    Do While Not rrcd2.EOF

                        If IsNt(rrcd2.Fields("dare").Value) = False Then
                            importoModificaIForfaitRegistrato = importoModificaIForfaitRegistrato + rrcd2.Fields("dare").Value
                        End If
                        If IsNt(rrcd2.Fields("avere").Value) = False Then
                            importoModificaIForfaitRegistrato = importoModificaIForfaitRegistrato - rrcd2.Fields("avere").Value
                        End If

                        rrcd2.MoveNext()
                    Loop

                    ImportoForfaitRegistrato += importoModificaIForfaitRegistrato

                    CalcoloForfait = Math.Round(CalcoloForfait - ImportoForfaitRegistrato, 2)
                    rrcd2.Close()

                    ' The spend is kept for the note's taxable base written below.
                    ImportoSpeso = .Fields("ImportoSpeso").Value

                    '  ...poi devo calcolare i conti delle note da emiettere e sottrarre
                    sql = "Select "
                    ' Unregistered notes already on the account and dated in the period are
                    ' subtracted as well: with 100 in such notes the 450 becomes 350.
                    sql = sql & vbCrLf & " sum (EuroDepositi) as NotaDaEmettere, "
                    sql = sql & vbCrLf & " NoteDiDebito.idconto"
                    sql = sql & vbCrLf & " from "
                    sql = sql & vbCrLf & " NoteDiDebito"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NoteDiDebito.idconto = " & (rrcd0.Fields("idconto").Value)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " (IdNumeroTransazioneRegistrato = 0 "
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " IdNumeroTransazioneRegistrato is null) "

                    sql = sql & vbCrLf & " and datatransazione between  " & StringaData(CDate(DataInizio.Text))
                    sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
                    sql = sql & vbCrLf & " group by"
                    sql = sql & vbCrLf & " NoteDiDebito.idconto"
                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If rrcd2.EOF Then
                    Else
                        If IsNt(rrcd2.Fields("NotaDaEmettere").Value) Then
                        Else
                            CalcoloForfait = CalcoloForfait - rrcd2.Fields("NotaDaEmettere").Value
                        End If

                    End If
                    rrcd2.Close()

                End With

                ' The same unregistered notes are opened for update; the first one is topped up,
                ' so repeated runs keep one growing note per account instead of adding rows.
                sql = "Select "
                sql = sql & vbCrLf & " *"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " notedidebito "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idconto =" & (rrcd0.Fields("idconto").Value)
                sql = sql & vbCrLf & " and "
                ' cmq mi prendo tutte le note perchè tanto sono già filtrate per data e per non emesse
                sql = sql & vbCrLf & " DataTransazione between " & StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " (IdNumeroTransazioneRegistrato = 0 "
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " IdNumeroTransazioneRegistrato is null) "
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    'nel caso in cui non esiste registro la Nota di Debito "temporanea"
                    rrcd1.AddNew()
                Else
                    rrcd1.MoveFirst()
                End If

                ' Every write resets the note's number, transaction, site and registration ids to
                ' 0; the zero registration id keeps the note inside the unregistered filters used
                ' here, in Ridimensiona and in the recompute, and with IDNota 0 and no
                ' DataNotaDebito it matches the temporary-note delete in Command24_Click.
                With rrcd1
                    .Fields("idnota").Value = 0
                    .Fields("IdValuta").Value = 1001
                    .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    .Fields("idcontocp").Value = IdContoLeggiRecupero()
                    ' The date comes from the summary row, which the recompute fills with
                    ' DataFine, so the note falls inside the period the next recompute reads.
                    .Fields("dataTransazione").Value = rrcd3.Fields("dataTransazione").Value
                    .Fields("numerotransazione").Value = 0
                    .Fields("idsede").Value = 0
                    .Fields("quotaForfait").Value = rrcd0.Fields("quotaForfait").Value

                    ' Adding to the stored amount completes the example: an existing 100 plus 350
                    ' gives 450, which together with the 250 already posted equals the full 700.
                    .Fields("eurodepositi").Value = 0 + .Fields("eurodepositi").Value + CalcoloForfait
                    ' The taxable base is replaced, not added to, with the project spend rounded
                    ' to cents.
                    .Fields("EuroImponibile").Value = Math.Round(ImportoSpeso, 2)

                    .Fields("descrizione").Value = "Addebito a progetto quote forfettarie"
                    ' Seleziona gets -1, the Visual Basic value of True.
                    .Fields("Seleziona").Value = -1
                    .Fields("IdNumeroTransazioneRegistrato").Value = 0
                    .Fields("IdSedeRegistrato").Value = 0
                    .Update()
                    .Close()
                End With
                rrcd3.Close()
            End If

            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()

        Loop
        rrcd0.Close()


        ' These four updates touch every NoteDiDebito row, not only the ones just written, copying
        ' group and project ids from Conti for the account and for the counter-account; rows whose
        ' Conti value is null keep what they had.
        sql = "Update NoteDiDebito Set IdGruppo = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto)"
        sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
        cn.Execute(sql)
        sql = "Update NoteDiDebito Set IdGruppoCp = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp)"
        sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
        cn.Execute(sql)

        sql = "Update NoteDiDebito Set IdProgetto = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto)"
        sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
        cn.Execute(sql)

        sql = "Update NoteDiDebito Set IdProgettoCp = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp)"
        sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
        cn.Execute(sql)


        ' Not on the integer part is a bitwise complement, so the test holds for any id other than
        ' -1 and the project's summary row is deleted, as Command1_Click also does after each
        ' call.
        If Not Int(C_Progetto) Then
            cn.Execute("delete from CalcoloForfait" & NomePc & "  where idprogetto = " & CStr(C_Progetto))
        End If
        ' Both bars are hidden and the project id is cleared, so the next call needs C_Progetto
        ' set again.
        ProgressBar2.Visible = False
        ProgressBar1.Visible = False
        C_Progetto = 0
    End Sub

    ''' <summary>
    ''' Recomputes the summary for the period and shows it. It runs the same passes as Ricalcola,
    ''' plus deleting temporary notes before any totals are read and reloading the grids at the end.
    ''' The order of passes matters: spend rows must exist before later passes add notes, posted
    ''' forfait and recoveries to them, and the final update needs all of these.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        ' Both boxes must hold text that IsDate accepts; a False result compares equal to 0.
        If IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = 0 Then Exit Sub

        If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = 0 Then Exit Sub
        Passi = 0
        Absolute_Positione = 0

        ' Errors are passed over while dropping, since the tables may not exist yet, and while
        ' creating the summary table; from the notes table onward errors go to ErrorProcess.
        On Error Resume Next

        ' Table names carry the NomePc suffix, so each value of NomePc has its own pair of tables
        ' and runs with different suffixes do not touch each other's rows.
        sql = "drop TABLE CalcoloForfait" & NomePc
        cn.Execute(sql)


        sql = "drop TABLE [NoteDiDebito" & NomePc & "] "
        cn.Execute(sql)


        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The column order fixed here sets the grid indexes used in Ridimensiona; amounts are
        ' Decimal(18,2), so values are stored to cents.
        sql = "CREATE TABLE CalcoloForfait" & NomePc & " ("
        sql = sql & vbCrLf & " [ID] int identity(1,1) NOT NULL,"
        sql = sql & vbCrLf & " [DataTransazione] datetime NULL,"
        sql = sql & vbCrLf & " [idProgetto] int NULL,"
        sql = sql & vbCrLf & " [TitoloBreve] [nvarchar] (30)  NULL ,"
        sql = sql & vbCrLf & " [ImportoRecuperoSpese] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoSpeso] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoForfaitRegistrato] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoForfait] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoNote] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoNoteDaEmmettere] Decimal (18,2) NULL "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        On Error GoTo ErrorProcess

        ' Scratch notes table; in this form it is only created, emptied and dropped, and
        ' Command8_Click deletes from it.
        sql = "CREATE TABLE [NoteDiDebito" & NomePc & "] ("
        sql = sql & vbCrLf & "  [IDNota] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
        sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
        sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDSede] [int] NULL ,"
        sql = sql & vbCrLf & "  [DataNotaDebito] [datetime] NULL ,"
        sql = sql & vbCrLf & "  [QuotaForfait] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroImponibile] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [Descrizione] [nvarchar] (100)  NULL ,"
        sql = sql & vbCrLf & "  [Seleziona] [bit] NULL, "
        sql = sql & vbCrLf & "  [IdNumeroTransazioneRegistrato] [int] NULL , "
        sql = sql & vbCrLf & "  [IdSedeRegistrato] [int] NULL , "
        sql = sql & vbCrLf & "  [IdNum] [int] IDENTITY (1, 1) NOT NULL, "

        sql = sql & vbCrLf & "  [idValuta] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL,"

        sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NOT NULL"
        sql = sql & vbCrLf & ") "

        cn.Execute(sql)

        ' A recompute unlocks issuing for all projects, note deletion and the project choice.
        Command1.Enabled = True
        Command8.Enabled = True
        DataCombo3.Enabled = True
        On Error GoTo ErrorProcess
        sql = ""

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' DateEnd is the day after DataFine; DateSerial carries an overflowing day into the next
        ' month or year, so the last day of a month becomes the first of the next. Comparing
        ' IdDateStart with less-than DateEnd still includes projects that start on DataFine
        ' itself.
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)

        ' The new tables are emptied as well, which also clears rows left behind when a drop did
        ' not succeed and the old table stayed.
        cn.Execute("delete from CalcoloForfait" & NomePc)
        cn.Execute("delete from NoteDiDebito" & NomePc)

        ' Notes written by Memorizza_notaDebito have IDNota 0 and leave DataNotaDebito unset, so
        ' they match this filter. Ricalcola has the same steps without this delete.
        sql = "DELETE FROM notedidebito"
        sql = sql & vbCrLf & " WHERE  DataNotaDebito IS NULL"
        sql = sql & vbCrLf & " AND IDNota =0"
        cn.Execute(sql)
        'INSERISCO  I RECORD

        sql = "Select "
        ' First pass: one summary row per project with spend = debits − credits in the period, for
        ' project ids above 10000001 whose IdDateStart is before DateEnd, leaving out transactions
        ' that touch the closing or opening accounts and lines on forfait accounts, so posted
        ' forfait amounts do not count as spend.
        sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
        sql = sql & vbCrLf & " sum(europrelievi) as avere,"
        sql = sql & vbCrLf & " partitadoppia.idprogetto,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " progetti"
        sql = sql & vbCrLf & " inner join partitadoppia on progetti.id =partitadoppia.idprogetto"
        sql = sql & vbCrLf & " where "

        If Check1.CheckState <> 1 Then
            sql = sql & vbCrLf & " partitadoppia.DataReport  "
        Else
            sql = sql & vbCrLf & " partitadoppia.datatransazione  "
        End If

        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogetto > 10000001"
        sql = sql & vbCrLf & " and progetti.IdDateStart < " & StringaData(DateEnd)

        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "

        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  contiforfait AS c "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " c.idconto = partitadoppia.idconto"
        sql = sql & vbCrLf & "))  "

        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " partitadoppia.idprogetto,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & " order by idprogetto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0

        ProgressBar1.Visible = True
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        ' Opening the table by name gives an updatable recordset used here only to append rows.
        rrcd1.Open("CalcoloForfait" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do While Not rrcd0.EOF
            With rrcd1

                .AddNew()
                ' DataTransazione takes the DataFine text; notes later written from this row
                ' inherit that date.
                .Fields("dataTransazione").Value = DataFine.Text
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("titolobreve").Value = rrcd0.Fields("titolobreve").Value
                ' With Dare 12,000 and Avere 2,000 the spend is 10,000; the other five amounts
                ' start at 0 so later passes can add to them.
                .Fields("ImportoSpeso").Value = rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value

                .Fields("ImportoRecuperoSpese").Value = 0
                .Fields("ImportoForfaitRegistrato").Value = 0

                .Fields("ImportoForfait").Value = 0
                .Fields("ImportoNote").Value = 0
                .Fields("ImportoNoteDaEmmettere").Value = 0

                .Update()
            End With

            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        rrcd1.Close()
        'a questo punto siamo pronti per ciclare i progetti singolarmente


        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Second pass: unregistered notes on forfait accounts dated in the period are totalled per
        ' project into ImportoNote, for projects whose start passes the MinoreStringaData test on
        ' DataFine; projects without a summary row are skipped.
        sql = "Select "
        sql = sql & vbCrLf & " sum (EuroDepositi) as NotaDaEmettere, conti.idprogetto"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " NoteDiDebito"
        sql = sql & vbCrLf & " inner join conti on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & " inner join contiforfait on contiforfait.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & " inner join progetti on conti.idprogetto = progetti.id "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (IdNumeroTransazioneRegistrato = 0 "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " IdNumeroTransazioneRegistrato is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (datatransazione  "
        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & ") and (progetti.IdDateStart < " & MinoreStringaData(CDate(DataFine.Text)) & ")"
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " conti.idprogetto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
            Do While Not rrcd0.EOF
                sql = "Select "
                sql = sql & vbCrLf & "*"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value

                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                With rrcd1
                    If .EOF Then
                    Else

                        .Fields("ImportoSpeso").Value = .Fields("ImportoSpeso").Value

                        ' ImportoNote starts at 0, so after this pass it equals the project's
                        ' unregistered note total, for example 100.
                        .Fields("ImportoNote").Value = .Fields("ImportoNote").Value + rrcd0.Fields("NotaDaEmettere").Value
                        .Update()

                    End If
                    .Close()
                End With
                If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                    Absolute_Positione += Passi
                End If
                ProgressBar1.Value = Absolute_Positione

                rrcd0.MoveNext()
            Loop
        End If
        rrcd0.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Third pass: net postings on forfait accounts with no fixed quota in the period, with the
        ' same project, date and closing-transaction filters as the first pass, go into
        ' ImportoForfaitRegistrato.
        sql = "Select "
        sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
        sql = sql & vbCrLf & " sum(europrelievi) as avere,"
        sql = sql & vbCrLf & " idprogetto"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " inner join contiforfait on partitadoppia.idconto = contiforfait.idconto"
        sql = sql & vbCrLf & " inner join progetti on partitadoppia.idprogetto = progetti.id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idprogetto > 10000001"

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "("
        If Check1.CheckState <> 1 Then
            sql = sql & vbCrLf & " partitadoppia.DataReport  "
        Else
            sql = sql & vbCrLf & " partitadoppia.datatransazione  "
        End If

        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))


        sql = sql & vbCrLf & ") and (ContiForfait.quotafissa =0 or ContiForfait.quotafissa is null) "

        sql = sql & vbCrLf & " and progetti.IdDateStart < " & StringaData(DateEnd)


        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "


        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " idprogetto"
        sql = sql & vbCrLf & " order by idprogetto"


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If
        Do While Not rrcd0.EOF
            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            With rrcd1
                ' A summary row from the first pass is expected here; when it is absent, the
                ' failing statements go through ErrorProcess, which shows the message and resumes.
                .MoveFirst()


                ' Dare 300 and Avere 50 add 250 to ImportoForfaitRegistrato.
                .Fields("ImportoForfaitRegistrato").Value = rrcd1.Fields("ImportoForfaitRegistrato").Value + rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value
                .Update()
                .Close()
            End With
            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Fourth pass: postings on the account from IdContoLeggiRecupero, grouped by
        ' idprogettorendiconto with the same filters, go into ImportoRecuperoSpese as credits
        ' minus debits, the opposite sign of the other passes.
        sql = "Select "
        sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
        sql = sql & vbCrLf & " sum(europrelievi) as avere,"
        sql = sql & vbCrLf & " idprogettorendiconto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " inner join progetti on partitadoppia.idprogettorendiconto = progetti.id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idprogettorendiconto > 10000001"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " partitadoppia.idconto = " & IdContoLeggiRecupero()
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "("
        If Check1.CheckState <> 1 Then
            sql = sql & vbCrLf & " partitadoppia.DataReport  "
        Else
            sql = sql & vbCrLf & " partitadoppia.datatransazione  "
        End If


        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " and progetti.IdDateStart < " & StringaData(DateEnd)

        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "

        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " idprogettorendiconto"
        sql = sql & vbCrLf & " order by idprogettorendiconto"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        Do While Not rrcd0.EOF
            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogettorendiconto").Value

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
            Else
                With rrcd1
                    .MoveFirst()

                    ' Avere 500 and Dare 100 add 400 to the recovered amount.
                    .Fields("ImportoRecuperoSpese").Value = rrcd1.Fields("ImportoRecuperoSpese").Value + rrcd0.Fields("avere").Value - rrcd0.Fields("dare").Value
                    .Update()
                End With
            End If
            rrcd1.Close()


            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Fifth pass: each forfait account with no fixed quota adds its percentage of the project
        ' spend to ImportoForfait, so a project with accounts at 7 and 3 on a spend of 10,000 gets
        ' 700 + 300 = 1,000.
        sql = "Select "
        sql = sql & vbCrLf & " contiforfait.idconto,"
        sql = sql & vbCrLf & " quotaforfait,"
        sql = sql & vbCrLf & " idprogetto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " contiforfait"
        sql = sql & vbCrLf & " inner join conti "
        sql = sql & vbCrLf & " on conti.idconto = contiforfait.idconto "

        sql = sql & vbCrLf & " where (ContiForfait.quotafissa =0  or ContiForfait.quotafissa is null)"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Absolute_Positione = 0

        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If
        Do While Not (rrcd0.EOF)


            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value


            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            CalcoloForfait = 0
            If rrcd1.EOF Then
            Else
                With rrcd1
                    sql = "Select "
                    sql = sql & vbCrLf & " sum (EuroDepositi) as NotaDaEmettere, "
                    sql = sql & vbCrLf & " NoteDiDebito.idconto"
                    sql = sql & vbCrLf & " from "
                    sql = sql & vbCrLf & " NoteDiDebito"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " not EXISTS"
                    sql = sql & vbCrLf & " (SELECT  B.idconto"
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " contiforfait as b"
                    sql = sql & vbCrLf & ") and "
                    '---------------------------
                    sql = sql & vbCrLf & " NoteDiDebito.idconto = " & rrcd0.Fields("idconto").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " datatransazione  "
                    sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
                    sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))


                    sql = sql & vbCrLf & " group by"
                    sql = sql & vbCrLf & " NoteDiDebito.idconto"

                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .MoveFirst()
                    ' The whole project spend is the base for every account of the project.
                    CalcoloForfait = (.Fields("ImportoSpeso").Value * rrcd0.Fields("quotaForfait").Value) / 100

                    ' FormatNumber gives text rounded to two places, which is converted back to a
                    ' number for the sum; when the notes query returns a non-null total it is
                    ' added to ImportoNote the same way.
                    .Fields("ImportoForfait").Value = .Fields("ImportoForfait").Value + FormatNumber(CalcoloForfait, 2)
                    If rrcd2.EOF Then
                    Else
                        If IsNt(rrcd2.Fields("NotaDaEmettere").Value) Then
                        Else
                            .Fields("ImportoNote").Value = rrcd1.Fields("ImportoNote").Value + FormatNumber(rrcd2.Fields("NotaDaEmettere").Value, 2)
                        End If
                    End If

                    .Update()
                    rrcd2.Close()
                End With
            End If
            rrcd1.Close()

            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()


        ' Last step, for every row: pending = forfait − posted − notes. With 700, 250 and 100 the
        ' pending amount is 350; once Memorizza_notaDebito writes that 350 and the summary is
        ' rebuilt, notes reach 450 and pending becomes 0.
        sql = "update CalcoloForfait" & NomePc & " set ImportoNoteDaEmmettere = "

        sql = sql & vbCrLf & " ([ImportoForfait]-[ImportoForfaitRegistrato]"
        sql = sql & vbCrLf & " -[ImportoNote])"
        cn.Execute(sql)

        ProgressBar1.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Command24_Click reloads the grids itself; Ricalcola leaves that to its callers.
        Ridimensiona()
        Exit Sub
' Each error shows its text, restores the cursor and resumes at the next statement, so one failed
' step does not stop the later passes.
ErrorProcess:
        MsgBox(Err.Description)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds the summary table for the period with the same passes as Command24_Click but keeps
    ''' temporary notes and does not reload the grids, so notes just written by Memorizza_notaDebito
    ''' survive and are counted in ImportoNote. Command1_Click and Command2_Click call it after
    ''' issuing notes.
    ''' </summary>
    Private Sub Ricalcola()

        If IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = 0 Then Exit Sub

        If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = 0 Then Exit Sub
        Passi = 0
        Absolute_Positione = 0

        ' Drop and create may fail when the tables are missing or still present; such errors are
        ' passed over until the notes table is created.
        On Error Resume Next

        sql = "drop TABLE CalcoloForfait" & NomePc
        cn.Execute(sql)


        sql = "drop TABLE [NoteDiDebito" & NomePc & "] "
        cn.Execute(sql)


        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = "CREATE TABLE CalcoloForfait" & NomePc & " ("
        sql = sql & vbCrLf & " [ID] int identity(1,1) NOT NULL,"
        sql = sql & vbCrLf & " [DataTransazione] datetime NULL,"
        sql = sql & vbCrLf & " [idProgetto] int NULL,"
        sql = sql & vbCrLf & " [TitoloBreve] [nvarchar] (30)  NULL ,"
        sql = sql & vbCrLf & " [ImportoRecuperoSpese] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoSpeso] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoForfaitRegistrato] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoForfait] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoNote] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoNoteDaEmmettere] Decimal (18,2) NULL "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        On Error GoTo ErrorProcess

        sql = "CREATE TABLE [NoteDiDebito" & NomePc & "] ("
        sql = sql & vbCrLf & "  [IDNota] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
        sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
        sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDSede] [int] NULL ,"
        sql = sql & vbCrLf & "  [DataNotaDebito] [datetime] NULL ,"
        sql = sql & vbCrLf & "  [QuotaForfait] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroImponibile] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [Descrizione] [nvarchar] (100)  NULL ,"
        sql = sql & vbCrLf & "  [Seleziona] [bit] NULL, "
        sql = sql & vbCrLf & "  [IdNumeroTransazioneRegistrato] [int] NULL , "
        sql = sql & vbCrLf & "  [IdSedeRegistrato] [int] NULL , "
        sql = sql & vbCrLf & "  [IdNum] [int] IDENTITY (1, 1) NOT NULL, "

        sql = sql & vbCrLf & "  [idValuta] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL,"

        sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NOT NULL"
        sql = sql & vbCrLf & ") "

        cn.Execute(sql)

        Command1.Enabled = True
        Command8.Enabled = True
        DataCombo3.Enabled = True
        On Error GoTo ErrorProcess
        sql = ""

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Day after DataFine, the exclusive upper bound for project start dates in the passes
        ' below.
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)

        ' Emptying the fresh tables also covers rows left when a drop did not succeed.
        cn.Execute("delete from CalcoloForfait" & NomePc)
        cn.Execute("delete from NoteDiDebito" & NomePc)
        'INSERISCO  I RECORD

        sql = "Select "
        ' Per-project spend outside forfait accounts, filtered as in Command24_Click.
        sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
        sql = sql & vbCrLf & " sum(europrelievi) as avere,"
        sql = sql & vbCrLf & " partitadoppia.idprogetto,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " progetti"
        sql = sql & vbCrLf & " inner join partitadoppia on progetti.id =partitadoppia.idprogetto"
        sql = sql & vbCrLf & " where "

        If Check1.CheckState <> 1 Then
            sql = sql & vbCrLf & " partitadoppia.DataReport  "
        Else
            sql = sql & vbCrLf & " partitadoppia.datatransazione  "
        End If

        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogetto > 10000001"
        sql = sql & vbCrLf & " and progetti.IdDateStart < " & StringaData(DateEnd)

        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "

        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  contiforfait AS c "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " c.idconto = partitadoppia.idconto"
        sql = sql & vbCrLf & "))  "

        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " partitadoppia.idprogetto,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & " order by idprogetto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0

        ProgressBar1.Visible = True
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        rrcd1.Open("CalcoloForfait" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do While Not rrcd0.EOF
            With rrcd1

                .AddNew()
                .Fields("dataTransazione").Value = DataFine.Text
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("titolobreve").Value = rrcd0.Fields("titolobreve").Value
                ' Spend = Dare − Avere; the remaining amounts start at 0 for the passes that
                ' follow.
                .Fields("ImportoSpeso").Value = rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value

                .Fields("ImportoRecuperoSpese").Value = 0
                .Fields("ImportoForfaitRegistrato").Value = 0

                .Fields("ImportoForfait").Value = 0
                .Fields("ImportoNote").Value = 0
                .Fields("ImportoNoteDaEmmettere").Value = 0

                .Update()
            End With

            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        rrcd1.Close()
        'a questo punto siamo pronti per ciclare i progetti singolarmente


        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        sql = "Select "
        ' Unregistered notes on forfait accounts dated in the period, including the temporary ones
        ' Memorizza_notaDebito has just written, which this routine does not delete.
        sql = sql & vbCrLf & " sum (EuroDepositi) as NotaDaEmettere, conti.idprogetto"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " NoteDiDebito"
        sql = sql & vbCrLf & " inner join conti on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & " inner join contiforfait on contiforfait.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & " inner join progetti on conti.idprogetto = progetti.id "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (IdNumeroTransazioneRegistrato = 0 "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " IdNumeroTransazioneRegistrato is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (datatransazione  "
        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & ") and (progetti.IdDateStart < " & MinoreStringaData(CDate(DataFine.Text)) & ")"
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " conti.idprogetto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
            Do While Not rrcd0.EOF
                sql = "Select "
                sql = sql & vbCrLf & "*"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value

                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                With rrcd1
                    If .EOF Then
                    Else

                        .Fields("ImportoSpeso").Value = .Fields("ImportoSpeso").Value

                        .Fields("ImportoNote").Value = .Fields("ImportoNote").Value + rrcd0.Fields("NotaDaEmettere").Value
                        .Update()

                    End If
                    .Close()
                End With
                If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                    Absolute_Positione += Passi
                End If
                ProgressBar1.Value = Absolute_Positione

                rrcd0.MoveNext()
            Loop
        End If
        rrcd0.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = "Select "
        ' Net postings on forfait accounts without a fixed quota, added to
        ' ImportoForfaitRegistrato.
        sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
        sql = sql & vbCrLf & " sum(europrelievi) as avere,"
        sql = sql & vbCrLf & " idprogetto"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " inner join contiforfait on partitadoppia.idconto = contiforfait.idconto"
        sql = sql & vbCrLf & " inner join progetti on partitadoppia.idprogetto = progetti.id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idprogetto > 10000001"

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "("
        If Check1.CheckState <> 1 Then
            sql = sql & vbCrLf & " partitadoppia.DataReport  "
        Else
            sql = sql & vbCrLf & " partitadoppia.datatransazione  "
        End If

        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))


        sql = sql & vbCrLf & ") and (ContiForfait.quotafissa =0 or ContiForfait.quotafissa is null) "

        sql = sql & vbCrLf & " and progetti.IdDateStart < " & StringaData(DateEnd)


        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "


        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " idprogetto"
        sql = sql & vbCrLf & " order by idprogetto"


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If
        Do While Not rrcd0.EOF
            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            With rrcd1
                .MoveFirst()


                .Fields("ImportoForfaitRegistrato").Value = rrcd1.Fields("ImportoForfaitRegistrato").Value + rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value
                .Update()
                .Close()
            End With
            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = "Select "
        ' Recoveries on the IdContoLeggiRecupero account, credits minus debits per
        ' idprogettorendiconto.
        sql = sql & vbCrLf & " sum(eurodepositi) as Dare,"
        sql = sql & vbCrLf & " sum(europrelievi) as avere,"
        sql = sql & vbCrLf & " idprogettorendiconto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " inner join progetti on partitadoppia.idprogettorendiconto = progetti.id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idprogettorendiconto > 10000001"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " partitadoppia.idconto = " & IdContoLeggiRecupero()
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "("
        If Check1.CheckState <> 1 Then
            sql = sql & vbCrLf & " partitadoppia.DataReport  "
        Else
            sql = sql & vbCrLf & " partitadoppia.datatransazione  "
        End If


        sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " and progetti.IdDateStart < " & StringaData(DateEnd)

        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "

        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " idprogettorendiconto"
        sql = sql & vbCrLf & " order by idprogettorendiconto"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        Do While Not rrcd0.EOF
            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogettorendiconto").Value

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
            Else
                With rrcd1
                    .MoveFirst()

                    .Fields("ImportoRecuperoSpese").Value = rrcd1.Fields("ImportoRecuperoSpese").Value + rrcd0.Fields("avere").Value - rrcd0.Fields("dare").Value
                    .Update()
                End With
            End If
            rrcd1.Close()


            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Each forfait account without a fixed quota adds its percentage of the project spend to
        ' ImportoForfait.
        sql = "Select "
        sql = sql & vbCrLf & " contiforfait.idconto,"
        sql = sql & vbCrLf & " quotaforfait,"
        sql = sql & vbCrLf & " idprogetto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " contiforfait"
        sql = sql & vbCrLf & " inner join conti "
        sql = sql & vbCrLf & " on conti.idconto = contiforfait.idconto "

        sql = sql & vbCrLf & " where (ContiForfait.quotafissa =0  or ContiForfait.quotafissa is null)"


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Absolute_Positione = 0

        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Value = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveLast()
            Passi = (ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If
        Do While Not (rrcd0.EOF)


            sql = "Select "
            sql = sql & vbCrLf & "*"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CalcoloForfait" & NomePc & ""
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value


            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            CalcoloForfait = 0
            If rrcd1.EOF Then
            Else
                With rrcd1
                    sql = "Select "
                    sql = sql & vbCrLf & " sum (EuroDepositi) as NotaDaEmettere, "
                    sql = sql & vbCrLf & " NoteDiDebito.idconto"
                    sql = sql & vbCrLf & " from "
                    sql = sql & vbCrLf & " NoteDiDebito"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " not EXISTS"
                    sql = sql & vbCrLf & " (SELECT  B.idconto"
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " contiforfait as b"
                    sql = sql & vbCrLf & ") and "
                    '---------------------------
                    sql = sql & vbCrLf & " NoteDiDebito.idconto = " & rrcd0.Fields("idconto").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " datatransazione  "
                    sql = sql & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
                    sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))


                    sql = sql & vbCrLf & " group by"
                    sql = sql & vbCrLf & " NoteDiDebito.idconto"

                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .MoveFirst()
                    CalcoloForfait = (.Fields("ImportoSpeso").Value * rrcd0.Fields("quotaForfait").Value) / 100

                    .Fields("ImportoForfait").Value = .Fields("ImportoForfait").Value + FormatNumber(CalcoloForfait, 2)
                    If rrcd2.EOF Then
                    Else
                        If IsNt(rrcd2.Fields("NotaDaEmettere").Value) Then
                        Else
                            .Fields("ImportoNote").Value = rrcd1.Fields("ImportoNote").Value + FormatNumber(rrcd2.Fields("NotaDaEmettere").Value, 2)
                        End If
                    End If

                    .Update()
                    rrcd2.Close()
                End With
            End If
            rrcd1.Close()

            If Absolute_Positione + Passi < ProgressBar1.Maximum Then
                Absolute_Positione += Passi
            End If
            ProgressBar1.Value = Absolute_Positione
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()


        ' Pending amount per project; it turns negative when posted forfait plus notes exceed the
        ' computed charge, for example 700 − 500 − 300 = −100.
        sql = "update CalcoloForfait" & NomePc & " set ImportoNoteDaEmmettere = "

        sql = sql & vbCrLf & " ([ImportoForfait]-[ImportoForfaitRegistrato]"
        sql = sql & vbCrLf & " -[ImportoNote])"
        cn.Execute(sql)

        ProgressBar1.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Exit Sub
ErrorProcess:
        MsgBox(Err.Description)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Resume Next
    End Sub
    ''' <summary>
    ''' Closes open recordsets through Close_rrcd, drops this NomePc's two scratch tables while
    ''' passing over errors if they are already gone, and closes the form.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Close_rrcd()

        On Error Resume Next

        sql = "drop TABLE CalcoloForfait" & NomePc & " "
        cn.Execute(sql)


        sql = "drop TABLE [NoteDiDebito" & NomePc & "] "
        cn.Execute(sql)

        Close()
    End Sub

    ''' <summary>
    ''' Runs the export and puts back the default cursor, since the export switches to the wait
    ''' cursor.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Crea_Excel_DC()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills a workbook from the ExpForm.xlsx template in NomeFolderTemp: company details at the
    ''' top, the period, a styled header row, the summary grid pasted through the clipboard and a
    ''' totals row, then saves it via SalvaXls under a name built from DataFine.
    ''' </summary>
    Sub Crea_Excel_DC()
        If DataGrid1 Is Nothing Then
            MsgBox("Error - Datagrid is Nothing")
            Exit Sub
        End If

        If IsNt(StringaExportDataGrid1) = True Then
            Exit Sub
        End If

        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        ' More than 65,000 grid rows stops the export with a message.
        If DataGrid1.RowCount > 65000 Then
            MsgBox("Rows exceed max allowed by excel, please apply some filters")
            Exit Sub
        End If

        ' From here errors are passed over, so a failure while driving the workbook leaves the
        ' export partly done without a message.
        On Error Resume Next

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim NomeDataGridOutput As String
        Dim MyStringa As String = ""
        Dim C As Integer
        Dim FR As Integer
        Dim FR1 As Integer
        Dim mySource As String

        mySource = NomeFolderTemp & "\ExpForm.xlsx"

        ' The application is shown while the ExpForm sheet is brought into focus and hidden while
        ' the whole sheet is reformatted.
        GetExcel(mySource)
        MyXl.Application.Visible = True

        FocusSheet("ExpForm")
        MyXl.Application.Visible = False

        ' Every cell gets Times New Roman; the second block also sets the size to 8.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()


        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        MyXl.Application.Visible = True

        ' Rows 1 to 5 of column C take the nome, Via, cap with città, and the Codicefiscale and
        ' PartitaIva fields, the last two only when present per IsNt.
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 3).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 3).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 3).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If


        End If
        rrcd0.Close()


        ' Row 6 shows the end date as the period.
        MyXl.Application.Cells(6, 3).Value = "Periodo: " & DataFine.Text
        FR1 = 7
        FR = 8


        C = 7  ' Indica la colonna in cui si trovano i dati che si intendo esportare. 
        ' Cells B7 to H7 become bold, size 12 and colour index 46 before the grid content is
        ' pasted starting at A7.
        For C = 2 To 8
            MyXl.Application.Cells(7, C).Select()
            With MyXl.Application.Cells(7, C).Font
                .Bold = True
            End With
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next C

        MyXl.Application.Visible = True
        ' The whole grid is selected and its clipboard content pasted starting at A7.
        DataGrid1.SelectAll()
        System.Windows.Forms.Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A7").Activate()

        xlSheet.Paste()

        ' Column A is deleted twice, shifting the pasted block two columns to the left.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        xlSheet.Cells.Select()

        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()


        On Error Resume Next
        ' Totals go two rows below the pasted block. With 10 grid rows, FR is 18, the totals land
        ' on row 20, and each formula sums the 12 rows above it (rows 8 to 19).
        FR = 8 + DataGrid1.Rows.Count
        FR1 = FR + 2
        C = 1  ' Indica la colonna in cui si trovano i dati che si intendo esportare. 
        ' The totals row is styled twice; the second pass leaves colour index 44.
        For C = 1 To 7
            MyXl.Application.Cells(FR1, C).Select()
            With MyXl.Application.Cells(FR1, C).Font
                .Bold = True
            End With
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next C

        For C = 1 To 7
            MyXl.Application.Cells(FR1, C).Select()
            With MyXl.Application.Cells(FR1, C).Font
                .Bold = True
            End With
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 44
            End With
        Next C
        C = FR - 6
        If IsNt(C) Then C = 2
        MyXl.Application.Cells(FR1, 1).Value = "Totali"
        MyXl.Application.Cells(FR1, 2).Value = "=sum(R[-" & C & "]C:R[-1]C)"
        MyXl.Application.Cells(FR1, 3).Value = "=sum(R[-" & C & "]C:R[-1]C)"
        MyXl.Application.Cells(FR1, 4).Value = "=sum(R[-" & C & "]C:R[-1]C)"
        MyXl.Application.Cells(FR1, 5).Value = "=sum(R[-" & C & "]C:R[-1]C)"
        MyXl.Application.Cells(FR1, 6).Value = "=sum(R[-" & C & "]C:R[-1]C)"
        MyXl.Application.Cells(FR1, 7).Value = "=sum(R[-" & C & "]C:R[-1]C)"


        MyXl.Application.Visible = False
        Mid$(MyStringa, 1, 1) = "C"
        ' Day and month are zero-padded, so each end date gives its own file name.
        NomeDataGridOutput = "NoteDiDebito" & Format(CDate(DataFine.Text), "ddMMyyyy") & ".xlsx"
        SalvaXls(NomeDataGridOutput)
        Exit Sub

ErrorProcess:
        Resume Next
    End Sub

    ''' <summary>
    ''' Deletes the note row chosen by double-clicking DataGrid2 from the NomePc notes table, after
    ''' the AB_Cancella permission check and a Yes/No question, then clears the choice and reloads
    ''' the grids.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        If IsNt(Id_Riga) Then
            Exit Sub
        End If

        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' Style 36 is Question (32) plus YesNo (4), and 6 is the Yes result.
        If MsgBox(S_SicuroCancella, 36) = 6 Then
            EseguiSqlComm("Delete from NoteDiDebito" & NomePc & " where IdAutonumber=" & Id_Riga)
            On Error Resume Next

            On Error Resume Next


            Id_Riga = 0
            Ridimensiona()
        End If

    End Sub

    ''' <summary>
    ''' Puts the chosen project id into C_Progetto and enables Command2; execution then falls
    ''' through into ErrorProcess, so the grids reload both after success and after an error, but
    ''' not when IsNt holds for the id.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        On Error GoTo ErrorProcess
        C_Progetto = 0
        C_Progetto = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        If IsNt(C_Progetto) Then Exit Sub

        On Error Resume Next
        Command2.Enabled = True

' Reached both by falling through and on error.
ErrorProcess:
        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Reloads the grids whenever the combo gains focus, then selects its text for replacement.
    ''' </summary>
    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        On Error Resume Next
        Ridimensiona()
        With DataCombo3
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter or Tab clears C_Progetto, reloads the grids and enables Command2.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            C_Progetto = 0
            On Error Resume Next
            Ridimensiona()

            Command2.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Enter or Tab checks the end date: FormatData reformats it, ControllaDate must accept it, and
    ''' only an end date not earlier than the start date enables and focuses Command24; an earlier
    ''' one keeps focus in the box.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(DataFine.Text) Then
                GoTo EventExitSub
            End If

            Valore_Data = DataFine.Text
            FormatData(Valore_Data, Risultato_Data)

            If Risultato_Data Then

                DataFine.Text = Valore_Data
                ' ControllaDate receives the same date twice and two zeroed numbers; only its
                ' Boolean result is used.
                Dim DFine As Date = CDate(DataFine.Text)
                Dim DataFineEsercizio As Date = CDate(DataFine.Text)
                Dim TestoDataInizio As Double = 0
                Dim TestoDataFine As Double = 0


                If ControllaDate(DFine, DataFineEsercizio, TestoDataInizio, TestoDataFine) = False Then
                    MsgBox(S_WrongDate, vbCritical)
                Else

                    ' Both boxes are parsed with CDate here, so the start date must already hold a
                    ' valid date.
                    If CDate(DataFine.Text) < CDate(DataInizio.Text) Then
                        DataFine.Focus()
                    Else

                        Command24.Enabled = True
                        Command24.Focus()
                    End If
                End If
            End If
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Entering the end date disables the recompute and issue buttons, so a changed period must be
    ''' confirmed with Enter or Tab before they run again.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        DataFine.Focus()
        Command24.Enabled = False
        Command1.Enabled = False
        Command2.Enabled = False
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' With rows present and Command8 enabled, the IdAutonumber of the row at index C_rig goes into
    ''' Id_Riga and focus moves to Command8.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) = False And Command8.Enabled = True Then
            Id_Riga = DataGrid2.Rows(C_rig).Cells("IdAutonumber").Value
            Command8.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Translates the captions, locks the issue and delete buttons, presets the period, fills the
    ''' project combo, checks Apri_SCTemp and loads the grids. The combo stays disabled until a
    ''' recompute enables it.
    ''' </summary>
    Private Sub ElaboraForfait_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormElaboraForfait()
        Command1.Enabled = False
        Command2.Enabled = False
        Command8.Enabled = False


        sql3 = "select min(datatransazione) as iddate from partitadoppia"
        rrcd20.Open(sql3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd20.EOF Then
            MsgBox(S_NoRcd)
        Else

            On Error Resume Next

            rrcd20.MoveFirst()
            DataComodo = DateSerial(Year(CDate(rrcd20.Fields("iddate").Value)), Month(CDate(rrcd20.Fields("iddate").Value)), Day(CDate(rrcd20.Fields("iddate").Value)))
            DataFine.Text = Today()

        End If
        rrcd20.Close()

        ' The start date defaults to Id_DataEsercizio; DataFine was set to today above.
        DataInizio.Text = Id_DataEsercizio

L0:

        ' The combo lists each project with at least one forfait account whose quotafissa is 0 or
        ' null, the same quota filter Command1_Click applies.
        sql = "Select "
        sql = sql & vbCrLf & " id, progetti.titolobreve"
        sql = sql & vbCrLf & " from progetti"
        sql = sql & vbCrLf & " inner join conti"
        sql = sql & vbCrLf & " on progetti.id = conti.idprogetto"


        sql = sql & vbCrLf & " INNER JOIN ContiForfait"
        sql = sql & vbCrLf & "  ON conti.IdConto = ContiForfait.IDConto"
        sql = sql & vbCrLf & " where (ContiForfait.quotafissa =0 or ContiForfait.quotafissa is null) "
        sql = sql & vbCrLf & " GROUP BY id,progetti.TitoloBreve"
        sql = sql & vbCrLf & " order BY progetti.TitoloBreve"

        CaricaCB(DataCombo3, sql, "titolobreve", "id")

        On Error Resume Next

        ' When Apri_SCTemp returns False the form closes at once.
        If Apri_SCTemp() = False Then
            Close()
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Azzera()
        Ridimensiona()

        On Error Resume Next
        ' Enabling and then disabling leaves the combo off; Command24_Click or Ricalcola turns it
        ' on.
        DataCombo3.Enabled = True
        DataCombo3.Enabled = False
        DataInizio.Focus()
        Exit Sub
        Resume L0
ErrorProcess:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Private Sub ElaboraForfait_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()

    End Sub

    ''' <summary>
    ''' F12 resets the row template and every existing row to 19 pixels.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next

        Else

        End If
    End Sub

    ''' <summary>
    ''' Stores C_rig from the current row's IdAutonumber cell and keeps the entered cell's value in
    ''' SalvaValore, reading it from the row at PosDgv1; a DBNull value leaves SalvaValore empty.
    ''' </summary>
    Private Sub DataGrid1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEnter
        Dim ColonnaAperta As String
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        C_rig = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value ' Set the current row variable upon cell entry

        ColonnaAperta = DataGrid1.Columns(e.ColumnIndex).Name
        SalvaValore = ""
        If IsDBNull(DataGrid1.Rows.Item(CInt(PosDgv1)).Cells(ColonnaAperta).Value) Then
        Else
            SalvaValore = DataGrid1.Rows.Item(CInt(PosDgv1)).Cells(ColonnaAperta).Value
        End If

    End Sub

    ''' <summary>
    ''' Takes the row at index C_rig as the project for Command2: its id goes into C_Progetto and
    ''' its title into the combo text, the scroll and row positions are stored, and Command2 is
    ''' enabled and focused.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) = False Then
            C_Progetto = DataGrid1.Rows(C_rig).Cells("idprogetto").Value
            DataCombo3.Text = DataGrid1.Rows(C_rig).Cells("titolobreve").Value

            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDautonumber").Value) = False Then C_Row = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDautonumber").Value

            Me.Cursor = System.Windows.Forms.Cursors.Default
            Command2.Enabled = True
            Command2.Focus()

        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        Else

        End If
    End Sub

    ''' <summary>
    ''' Sorting by a header reorders rows, so the stored row index goes back to the first row.
    ''' </summary>
    Private Sub DataGrid1_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.ColumnHeaderMouseClick
        PosDgv1 = 0
    End Sub

    ''' <summary>
    ''' Stores the scroll offset, the current row index and that row's IdAutonumber in C_Row.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_Row = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
    End Sub

    ''' <summary>
    ''' Captures the scroll offset, the row and the cell's value before editing starts.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        Dim ColonnaAperta As String
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0

        PosDgv1 = DataGrid1.CurrentRow.Index

        C_rig = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value ' Set the current row variable upon cell entry

        ColonnaAperta = DataGrid1.Columns(e.ColumnIndex).Name

        On Error Resume Next
        SalvaValore = DataGrid1.Rows.Item(CInt(PosDgv1)).Cells(ColonnaAperta).Value
    End Sub

    ''' <summary>
    ''' Writes an edited amount back to the summary scratch table: the cell value is normalised,
    ''' converted to Double and stored through a one-column recordset picked by IdAutonumber =
    ''' C_rig, but only when the edited column is one of the six amounts. The grids then reload.
    ''' </summary>
    Private Sub DataGridGV_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit

        Dim ValoreDaScrivere As String
        Dim AppoggioNew As String
        Dim ColonnaAperta As String

        Dim SrcTable As String
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Rows for which IsNt holds on IdAutonumber are not written.
        If IsNt(DataGrid1.Rows.Item(CInt(PosDgv1)).Cells("IdAutonumber").Value) Then
            Exit Sub
        End If

        ColonnaAperta = DataGrid1.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ValoreDaScrivere = DataGrid1.Rows.Item(CInt(PosDgv1)).Cells(ColonnaAperta).Value

        On Error GoTo ErrDoubleValue

        ' Dots become commas before CDbl, so under a comma-decimal culture 12.5 is read as twelve
        ' and a half; the number is turned back into text for the branches below.
        If IsNumeric(ValoreDaScrivere) Then

            AppoggioNew = ValoreDaScrivere
            AppoggioNew = Replace(AppoggioNew, ".", ",")
            Dim MyDoubleNum As Double = CDbl(AppoggioNew)
            Dim MyNumString As String = CStr(MyDoubleNum)
            ValoreDaScrivere = CStr(MyNumString)

        End If

        SrcTable = "CalcoloForfait" & NomePc
        ' Like with no wildcard characters matches the whole name, so ImportoForfait does not also
        ' catch ImportoForfaitRegistrato, and the order of the branches does not matter.
        If ColonnaAperta Like "ImportoRecuperoSpese" Then

            Dim MyDoubleImportoRecuperoSpese As Double = CDbl(ValoreDaScrivere)

            With rrcd1
                sql = "Select  " & ColonnaAperta & " from " & SrcTable
                sql = sql & vbCrLf & " where  IdAutonumber=" & C_rig
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = MyDoubleImportoRecuperoSpese

                rrcd1.Update()
                rrcd1.Close()
            End With

        ElseIf ColonnaAperta Like "ImportoSpeso" Then
            Dim MyDoubleImportoSpeso As Double = CDbl(ValoreDaScrivere)
            With rrcd1
                sql = "Select  " & ColonnaAperta & " from " & SrcTable
                sql = sql & vbCrLf & " where  IdAutonumber=" & C_rig
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = MyDoubleImportoSpeso

                rrcd1.Update()
                rrcd1.Close()
            End With

        ElseIf ColonnaAperta Like "ImportoForfaitRegistrato" Then
            Dim MyDoubleImportoForfaitRegistrato As Double = CDbl(ValoreDaScrivere)
            With rrcd1
                sql = "Select  " & ColonnaAperta & " from " & SrcTable
                sql = sql & vbCrLf & " where  IdAutonumber=" & C_rig
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = MyDoubleImportoForfaitRegistrato

                rrcd1.Update()
                rrcd1.Close()
            End With

        ElseIf ColonnaAperta Like "ImportoForfait" Then
            Dim MyDoubleImportoForfait As Double = CDbl(ValoreDaScrivere)
            With rrcd1
                sql = "Select  " & ColonnaAperta & " from " & SrcTable
                sql = sql & vbCrLf & " where  IdAutonumber=" & C_rig
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = MyDoubleImportoForfait

                rrcd1.Update()
                rrcd1.Close()
            End With
        ElseIf ColonnaAperta Like "ImportoNote" Then
            Dim MyDoubleImportoNote As Double = CDbl(ValoreDaScrivere)
            With rrcd1
                sql = "Select  " & ColonnaAperta & " from " & SrcTable
                sql = sql & vbCrLf & " where  IdAutonumber=" & C_rig
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = MyDoubleImportoNote

                rrcd1.Update()
                rrcd1.Close()
            End With
        ElseIf ColonnaAperta Like "ImportoNoteDaEmmettere" Then
            Dim MyDoubleImportoNoteDaEmmettere As Double = CDbl(ValoreDaScrivere)
            With rrcd1
                sql = "Select  " & ColonnaAperta & " from " & SrcTable
                sql = sql & vbCrLf & " where  IdAutonumber=" & C_rig
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = MyDoubleImportoNoteDaEmmettere

                rrcd1.Update()
                rrcd1.Close()
            End With


        End If
        Ridimensiona()
        Exit Sub

' Conversion or write errors resume at the next statement, so a failed branch still reaches the
' grid reload.
ErrDoubleValue:
        Resume Next


    End Sub
    ''' <summary>
    ''' Sets button and label captions from Id_LinguaClient: EN, ES, PO and FR each have their own
    ''' texts, and any other value gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormElaboraForfait()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                Command1.Text = "All projects"
                Command2.Text = "Project selected"
                Command24.Text = "Calculates summary values"
                Command4.Text = "Export Summary"
                Label1.Text = "Period"
                Label18.Text = "Use Summary Date"
                Label21.Text = "Process FORFAIT"
                Label8.Text = "Project"


            Case "ES"
                Command1.Text = "Todos los proyectos"
                Command2.Text = "Proyecto seleccionado"
                Command24.Text = "Calcula los valores de resumen"
                Command4.Text = "Exportar valores Resumen"
                Label1.Text = "Período"
                Label18.Text = "Uso Fecha Balance"
                Label21.Text = "Proceso FORFAIT"
                Label8.Text = "Proyecto"

            Case "PO"

                Command1.Text = "Todos os projetos"
                Command2.Text = "Projeto selecionado"
                Command24.Text = "Calcule os valores de resumo"
                Command4.Text = "Exportação Os valores Summary"
                Label1.Text = "Período"
                Label18.Text = "Use Data Balanço"
                Label21.Text = "Processo FORFAIT"
                Label8.Text = "Projeto"


            Case "FR"
                Command1.Text = "Tous les projets"
                Command2.Text = "Projet sélectionné"
                Command24.Text = "Calculer les valeurs sommaires"
                Command4.Text = "Exporter des valeurs Résumé"
                Label1.Text = "Période"
                Label18.Text = "Utiliser la date Bilan"
                Label21.Text = "Élaborer FORFAIT"
                Label8.Text = "Projet"

            Case Else
                Command1.Text = "Tutti i progetti"
                Command2.Text = "Progetto selezionato"
                Command24.Text = "Calcola Valori Riepilogativi"
                Command4.Text = "Esporta Valori Riepilogativi"
                Label1.Text = "Periodo"
                Label18.Text = "Usa Data Bilancio"
                Label21.Text = "Elabora Forfait"
                Label8.Text = "Progetto"
        End Select

    End Sub
End Class
