' Copies the PartitaDoppia rows that match the shared filter string Str_Filtri into a per-machine
' scratch table named TempMov plus NomePc, and shows them in DataGrid1 with a Sel tick-box column.
' The user ticks rows, then writes a report date or an administrative branch id back to the source
' tables for every ticked transaction. The flow is InizializzaTabella, which rebuilds the scratch
' table, then Ridimensiona, which reads that table with lookup joins into the grid. Tick clicks
' and the Ctrl shortcuts update Sel in the scratch table and reload the grid, and the write-back
' updates match source rows against the rows with Sel=1. InizializzaTabella must therefore run
' before any other step that reads the scratch table, and FormClosed drops the table.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.Office.Interop

Friend Class MovimentiContoDR_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced by a new DataTable on every Ridimensiona call, so the grid never shows rows from an
    ''' earlier load.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Dim Saldo_euro, Ricevuto_euro, Pagato_euro, C_Valuta As Double
    Private StringaCs, StringaExportDataGrid2, StringaExportDataGrid1 As String
    Dim Command As New System.Data.SqlClient.SqlCommand
    Dim CommandDL As New System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Scroll offset and selected row index, saved before each reload by the tick click and the key
    ''' handler, and restored at the end of Ridimensiona.
    ''' </summary>
    Dim PosStart1, PosDgv1 As Double
    Dim Pagato_locale, Ricevuto_locale As Double, Saldo_locale
    Dim C_Badge As Double, S_badge As String
    Dim C_SedeI, C_SedeC, C_SedeA, C_FiltraP As Double
    ''' <summary>
    ''' Branch id picked in DataCombo4. Nothing is written until Command1 is pressed, and Command1
    ''' sets it back to 0 after saving.
    ''' </summary>
    Private C_SedeAmm_Nuova As Double

    Dim sqlS As String, P As Double, PP As Double

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' When a branch has been picked, the ticked transactions are saved and the combo is cleared.
    ''' The scratch table is then rebuilt from PartitaDoppia so the grid shows the new branch city,
    ''' and the rebuild inserts Sel as 0, which clears all ticks.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' With no branch picked nothing is written; the Ridimensiona call below still reloads the
        ' grid.
        If IsNt(C_SedeAmm_Nuova) = True Then

        Else
            SalvataggioSede()
            DataCombo4.Text = ""
            C_SedeAmm_Nuova = 0
            InizializzaTabella()
        End If

        Ridimensiona()
    End Sub
    ''' <summary>
    ''' The date is checked before any database write, so an invalid entry changes nothing. The
    ''' AppStarting cursor is shown only while the update runs.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click

        If Not IsDate(DataReport.Text) Then
            MsgBox(S_WrongDate())
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting

        CambiaDataReport()

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Close()
    End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub

    ''' <summary>
    ''' Sets DataReport on every PartitaDoppia row whose NumeroTransazione and IdSede pair matches a
    ''' ticked scratch row. For example, ticking one row with transaction 15 at site 3 updates every
    ''' PartitaDoppia line carrying 15 and 3. The grid select list has no DataReport column, so the
    ''' reload does not show the new date.
    ''' </summary>
    Private Sub CambiaDataReport()


        sql = "update partitadoppia "
        sql = Sql & vbCrLf & " set DataReport = " & StringaData((DataReport.Text))

        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = Partitadoppia.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= Partitadoppia.IdSede"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))
        Ridimensiona()


    End Sub
    ''' <summary>
    ''' Writes C_SedeAmm_Nuova into idsedeamm of seven tables, each using the same EXISTS test
    ''' against the ticked scratch rows. The branch column compared with the scratch IdSede differs
    ''' by table: IdSede for partitadoppia and BustePaga2024, idsedelocale for acquisti,
    ''' acquistipagamenti, bustetesta and bustetestapagamento, and IdSede1 for Transfershq. The
    ''' statements run one after another, so the Sel ticks must stay unchanged until the last one
    ''' finishes.
    ''' </summary>
    Private Sub SalvataggioSede()

        ' Repeats the caller's check, so a direct call with no branch picked writes nothing.
        If IsNt(C_SedeAmm_Nuova) = True Then Exit Sub
        sql = "update partitadoppia "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = Partitadoppia.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= Partitadoppia.IdSede"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))

        ' Purchase rows link to the scratch site through idsedelocale, not IdSede.
        sql = "update acquisti "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = acquisti.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= acquisti.idsedelocale"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))


        sql = "update acquistipagamenti "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = acquistipagamenti.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= acquistipagamenti.idsedelocale"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))

        sql = "update BustePaga2024 "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = BustePaga2024.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= BustePaga2024.IdSede"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))


        sql = "update bustetesta "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = bustetesta.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= bustetesta.idsedelocale"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))


        sql = "update bustetestapagamento "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = bustetestapagamento.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= bustetestapagamento.idsedelocale"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))


        ' Transfer rows are matched on IdSede1 only, so a transfer is updated when its first site
        ' matches the ticked row.
        sql = "update Transfershq "
        sql = Sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
        sql = Sql & vbCrLf & " where "
        sql = Sql & vbCrLf & " EXISTS (SELECT numeroTransazione from [TempMov" & NomePc & "]"
        sql = Sql & vbCrLf & " Where  numerotransazione = Transfershq.NumeroTransazione"
        sql = Sql & vbCrLf & " and  idsede= Transfershq.IdSede1"
        sql = Sql & vbCrLf & " and  Sel=1)"
        EseguiSqlComm((sql))
        ' This reload shows the scratch data before the rebuild; Command1_Click then rebuilds the
        ' table and reloads the grid again.
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Only stores the picked id and shows the item's display text. Focus then moves to Command1 so
    ''' the next Enter triggers the save.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm_Nuova = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)

        Command1.Focus()
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) in the combo moves focus to the save button without choosing an item.
    ''' </summary>
    Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Command1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Selects the whole current text, so a new date typed on entry replaces the old one.
    ''' </summary>
    Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
        With DataReport
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, Formatta_data rewrites the typed text in place and reports through Messaggio
    ''' whether it was accepted. An accepted date enables Command9 and moves focus to it; otherwise
    ''' focus stays in the field. An empty field exits before formatting.
    ''' </summary>
    Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim txt As String
        Dim Messaggio As Boolean
        If KeyAscii = 13 Then
            ' Marking the key handled stops the TextBox from processing Enter itself.
            eventArgs.Handled = True    's'é premuto invio

            If IsNt(DataReport.Text) = True Then Exit Sub


            txt = DataReport.Text
            Formatta_data(txt, Messaggio)
            DataReport.Text = txt


            If Messaggio = False Then

                DataReport.Focus()

            Else
                Command9.Enabled = True
                Command9.Focus()

            End If


        End If


    End Sub
    ''' <summary>
    ''' Uses C_rig, the row index last stored by DataGrid1_KeyUp or the Ctrl+X branch, rather than
    ''' the row under the mouse. The id and number are joined with a space into the shared Stringa.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        Stringa = DataGrid1.Rows(C_rig).Cells("idtransazione").Value & " " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value

    End Sub

    ''' <summary>
    ''' Opens ExpForm.xlsx from the temp folder through GetExcel and makes Excel visible. It then
    ''' copies the whole grid to the clipboard and pastes it at A1, replacing the user's clipboard
    ''' content. Column widths and row heights are fitted, the first pasted column is deleted with
    ''' the rest shifted left, and SalvaXls saves the workbook under the form's Name.
    ''' </summary>
    Private Sub EsportaInExcel()
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If


        Dim NomePagina As String

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True

        NomePagina = "ExpForm"
        FocusSheet(NomePagina)


        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()



        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Dim NomeSheetSuPortatile As String = Me.Name

        SalvaXls((NomeSheetSuPortatile))


    End Sub
    ''' <summary>
    ''' The grid keeps a 20-pixel side margin and leaves 300 pixels for the controls above it; a
    ''' 1000x700 form gives a 980x400 grid. Label21 is stretched across the top, and any error
    ''' during the resize is ignored.
    ''' </summary>
    Private Sub MovimentiContoDR_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        On Error Resume Next
        DataGrid1.Width = Me.Width - 20
        DataGrid1.Height = Me.Height - 300

        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub
    ''' <summary>
    ''' Clears the three branch fields. The Cancel value is written back unchanged, so this handler
    ''' never blocks closing.
    ''' </summary>
    Private Sub MovimentiContoDR_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        C_SedeI = 0
        C_SedeC = 0
        C_SedeA = 0

        eventArgs.Cancel = Cancel

    End Sub
    ''' <summary>
    ''' Empties TempLgg for this machine and drops the scratch table. Errors are ignored, which
    ''' covers a form closed from Shown before the table was created. Back_Form runs last.
    ''' </summary>
    Private Sub MovimentiContoDR_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        EseguiSqlComm("delete  from TempLgg" & NomePc & " ")

        sql = "Drop TABLE [TempMov" & NomePc & "]"
        cn.Execute(sql)
        Back_Form()

    End Sub

    ''' <summary>
    ''' Rebuilds the scratch table, then removes rows dated before the F_DataEsercizio date, so the
    ''' grid lists only movements from that date on. All ticks start cleared.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        If IsNt(Str_Filtri) = True Then Exit Sub
        InizializzaTabella()

        sql = "DELETE from [TempMov" & NomePc & "]"
        sql = sql & vbCrLf & " Where  DataTransazione <" & StringaData(F_DataEsercizio())
        EseguiSqlComm(sql)

        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Fills DataCombo4 with branches sorted by city, showing Città and returning idSede as
    ''' SelectedValue. The final On Error Resume Next has no statements after it.
    ''' </summary>
    Private Sub MovimentiContoDR_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormMovimentiContoDR()

        sql = "SELECT idsede,Città from elencosedi order by città "
        CaricaCB(DataCombo4, sql, "Città", "idSede")
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Turns NULL amounts in PartitaDoppia into 0 in the source table itself, because the scratch
    ''' amount columns are NOT NULL and an explicit NULL in the INSERT would be rejected. The old
    ''' scratch table is dropped with errors ignored, since it may not exist yet.
    ''' </summary>
    Private Sub InizializzaTabella()

        On Error Resume Next

        sql = "Update PartitaDoppia set ImportoDepositi =0 Where ImportoDepositi IS NULL"
        cn.Execute(sql)
        sql = "Update PartitaDoppia set ImportoPrelievi =0 Where ImportoPrelievi IS NULL"
        cn.Execute(sql)
        sql = "Update PartitaDoppia set EuroDepositi =0 Where EuroDepositi IS NULL"
        cn.Execute(sql)
        sql = "Update PartitaDoppia set EuroPrelievi =0 Where EuroPrelievi IS NULL"
        cn.Execute(sql)


        sql = "Drop TABLE [TempMov" & NomePc & "]"
        cn.Execute(sql)


        ' From here each failure shows the error text, and SalvaInTxtComando saves the failing
        ' SQL. Resume Next then continues, so the INSERT is still attempted if CREATE fails.
        On Error GoTo Errore

        ' IDAutonumber numbers the copied rows, and Sel defaults to 0. Amount columns are
        ' Decimal(18,2), so values are stored with two decimals.
        sql = "CREATE TABLE [TempMov" & NomePc & "] ("

        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL  IDENTITY (1, 1)"

        sql = sql & vbCrLf & ", [Sel] bit not NULL default '0'"


        sql = sql & vbCrLf & ", [IdTransazione] int NULL"
        sql = sql & vbCrLf & ", [DataTransazione] smalldatetime NULL"
        sql = sql & vbCrLf & ", [NumeroTransazione] int NULL"
        sql = sql & vbCrLf & ", [Description] nvarchar (255) NULL"
        sql = sql & vbCrLf & ", [Ref_Nr] nvarchar (255) NULL"
        sql = sql & vbCrLf & ", [IdValuta] int NULL"

        sql = Sql & vbCrLf & ", [ImportoDepositi] Decimal(18,2) not NULL default 0"   'Valuta Moneta Locale euro dollari
        sql = Sql & vbCrLf & ", [ImportoPrelievi] Decimal(18,2) not NULL default 0"   'Valuta Moneta Locale euro dollari
        sql = Sql & vbCrLf & ", [EuroDepositi] Decimal(18,2) not NULL default 0"    ' Conversione in Euro Per fare i totali se non si spunta Euro Locali
        sql = Sql & vbCrLf & ", [EuroPrelievi] Decimal(18,2) not NULL default 0"    ' Conversione in Euro Per fare i totali se non si spunta Euro Locali


        sql = sql & vbCrLf & ", [IdProgettoRendiconto] int NULL"
        sql = sql & vbCrLf & ", [Spunta] bit  NULL"
        sql = sql & vbCrLf & ", [IdSede] int NULL"
        sql = sql & vbCrLf & ", [IdConto] int NULL"
        sql = sql & vbCrLf & ", [IdContatto] int NULL"
        sql = sql & vbCrLf & ", [Badge] nvarchar (20) NULL"

        sql = sql & vbCrLf & ", [SezIva] int NULL"
        sql = sql & vbCrLf & ", [DataReport] smalldatetime NULL"

        sql = sql & vbCrLf & ", [IdProgetto] int NULL"
        sql = sql & vbCrLf & ", [idGruppo] int NULL"
        sql = sql & vbCrLf & ", [IdSedeCompetenza] int NULL"
        sql = sql & vbCrLf & ", [idSedeAmm] int NULL"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        ' The insert and select column lists are in the same order, and Sel is written as 0 so
        ' every rebuild starts unticked. Str_Filtri is appended directly after "PartitaDoppia AS
        ' P", so it must be valid SQL written against the alias P. Every caller checks it with
        ' IsNt first.
        sql = "INSERT INTO [TempMov" & NomePc & "] ("
        sql = sql & vbCrLf & " Sel "
        sql = sql & vbCrLf & ", IDTransazione"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", NumeroTransazione"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", Ref_Nr"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ",  EuroDepositi"
        sql = sql & vbCrLf & ",  EuroPrelievi"
        sql = sql & vbCrLf & ", idprogettorendiconto"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContatto "
        sql = sql & vbCrLf & ", badge"
        sql = sql & vbCrLf & ", seziva"
        sql = sql & vbCrLf & ", DataReport"

        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"


        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0, IDTransazione"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", NumeroTransazione"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", Ref_Nr"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ",  EuroDepositi"
        sql = sql & vbCrLf & ",  EuroPrelievi"
        sql = sql & vbCrLf & ", idprogettorendiconto"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContatto "
        sql = sql & vbCrLf & ", badge"
        sql = sql & vbCrLf & ", seziva"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia AS P "
        sql = sql & vbCrLf & Str_Filtri
        cn.Execute(sql)
        ' Keeps the normal path out of the error handler below.
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' The left joins keep rows with no currency, project or branch, giving NULL names for them.
    ''' The grid code below sets columns by position, so this select list fixes the indexes. Index 0
    ''' is Sel, 6 is IdValuta, 7 the currency name, 8 to 11 the four amounts, 12 the project id, 13
    ''' its title, 15 IdSede, 16 the administrative branch city, 17 the competence branch city, and
    ''' 18 to 21 badge, seziva, IDConto and IDContatto.
    ''' </summary>
    Private Sub Ridimensiona()

        sql = "SELECT "
        sql = sql & vbCrLf & " Sel "
        sql = sql & vbCrLf & ",  P.IDTransazione "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description"
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  P.IdValuta "
        sql = sql & vbCrLf & ",  V.Descrizione "


        sql = sql & vbCrLf & ",  P.ImportoDepositi "
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",   P.EuroDepositi"
        sql = sql & vbCrLf & ",   P.EuroPrelievi "

        sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        sql = sql & vbCrLf & ",  Progetti.TitoloBreve as Progetto "
        sql = sql & vbCrLf & ",  (P.spunta) as Spunta "
        sql = sql & vbCrLf & ",  P.IdSede "
        sql = sql & vbCrLf & ",  SA.Città"
        sql = sql & vbCrLf & ",  E.Città"


        sql = sql & vbCrLf & ",  p.badge"

        sql = sql & vbCrLf & ",  P.seziva"


        sql = sql & vbCrLf & ",  p.IDConto"
        sql = sql & vbCrLf & ",  p.IDContatto "

        sql = sql & vbCrLf & "FROM "
        sql = sql & vbCrLf & "[TempMov" & NomePc & "] AS P "

        sql = sql & vbCrLf & "LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & "LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS E ON E.IdSede = P.IdSedeCompetenza"
        sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS SA ON SA.IdSede = P.IdSedeamm "

        sql = sql & vbCrLf & "  ORDER BY P.DataTransazione, P.NumeroTransazione"




        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql

        ' Keeps the query text in StringaExportDataGrid1.
        StringaExportDataGrid1 = Command.CommandText

        Elenco.Clear()

        ' The reader is read completely into memory, so the connection can be closed before the
        ' grid is formatted.
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim w As New BindingSource(Elenco, Nothing)


        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = w
        If DataGrid1.DataSource IsNot Nothing Then
            ' Replaces each header with an auto-filter header cell, so columns can be filtered
            ' from the header.
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F,
            Drawing.GraphicsUnit.Pixel)

            Next

        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close((cs), Command)

        ' Makes every column read-only except column 0, so the Sel tick box is the only cell the
        ' user can change. If the result has fewer columns, the index errors below are skipped.
        DataGrid1.ReadOnly = True
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next


        DataGrid1.Columns(0).ReadOnly = False
        DataGrid1.Columns(0).Width = 70


        DataGrid1.Columns(1).Width = 70

        DataGrid1.Columns(2).Width = 95

        DataGrid1.Columns(3).Width = 95
        DataGrid1.Columns(4).Width = 350
        DataGrid1.Columns(5).Width = 200

        ' Hides the id columns (6, 12, 15 and 19 to 21) while keeping them in the table for the
        ' handlers that read them.
        DataGrid1.Columns(6).Visible = False

        DataGrid1.Columns(7).Width = 70

        DataGrid1.Columns(8).Width = 120

        DataGrid1.Columns(9).Width = 120
        DataGrid1.Columns(10).Width = 120

        DataGrid1.Columns(11).Width = 120

        DataGrid1.Columns(12).Visible = False

        DataGrid1.Columns(13).Width = 220

        DataGrid1.Columns(14).Width = 70

        DataGrid1.Columns(15).Visible = False

        DataGrid1.Columns(16).HeaderText = "Field"
        DataGrid1.Columns(16).Width = 80
        DataGrid1.Columns(17).Width = 80
        DataGrid1.Columns(18).Width = 80
        For i = 19 To 21
            DataGrid1.Columns(i).Visible = False
        Next

        ' Overrides the 120 widths set above with 90 for the four amount columns, right-aligned
        ' with two decimals. With comma grouping, 1234.5 displays as 1,234.50.
        For i = 8 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        ' An empty result skips translation and the restore of the saved position.
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        TraduciFormDataGrid_MovimentiContoDR()
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' Restores the scroll offset and selected row saved before the reload. If the saved index
        ' is past the new row count, the error is ignored.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub


    ''' <summary>
    ''' Acts only on clicks in the Sel column. ControllaCheckCell returns the value to store, and
    ''' the update is keyed on idtransazione, so every scratch row sharing that id gets the same
    ''' tick. The grid is reloaded after the position has been saved.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        Dim C As Integer
        On Error Resume Next


        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If


        Dim vale As String
        Dim col As System.Windows.Forms.DataGridViewColumn = DataGrid1.Columns(e.ColumnIndex)
        vale = col.Name
        If LCase(vale) <> "sel" Then


            Exit Sub
        End If


        C = ControllaCheckCell(DataGrid1, e.ColumnIndex)


        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        sql = "update [TempMov" & NomePc & "] set Sel= " & C

        sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value


        EseguiSqlComm(sql)

        On Error Resume Next

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Saves the grid position on every key release. F12 resets every row height to 19. With Ctrl
    ''' held, [ shows the shortcut help, X clears all ticks after confirmation, and Z ticks every
    ''' row dated after DataStartElaborazione, each followed by a reload.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If Not DataGrid1 Is Nothing Then

            If IsNt(DataGrid1.Rows.Count) = True Then
                Exit Sub
            End If
            '*************    Forse e' inutile il codice dopo*********************
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            C_rig = PosDgv1
            '***************************************************************************************
            If e.KeyCode = Keys.F12 Then    'tasto funzione che permette di far vedere la Riga di comando

                ' The template is made editable only while the row heights are reset, then set
                ' back to read-only.
                DataGrid1.RowTemplate.ReadOnly = False
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
                DataGrid1.RowTemplate.ReadOnly = True
                Exit Sub

            End If
            If IsNt(e.KeyCode) = True Then Exit Sub
            ' Keys pressed without Ctrl end here, after the position has been saved.
            If e.Control = False Then Exit Sub
            On Error Resume Next

            If e.KeyCode = (Keys.OemOpenBrackets) Then
                MsgBox(S_InfoCtrlX_UnFlagAll() & vbCrLf & S_InfoCtrlZ_FlagtAll() & vbCrLf)

            ElseIf e.KeyCode = (Keys.X) Then
                If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

                sql = "update [TempMov" & NomePc & "] set Sel=0 "

                EseguiSqlComm(sql)
                ' Moves the stored row index one row down before the reload.
                C_rig = C_rig + 1
                Ridimensiona()
            ElseIf e.KeyCode = (Keys.Z) Then
                If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

                ' Clears every tick first, so after Ctrl+Z only rows newer than the start date
                ' stay ticked.
                sql = "update [TempMov" & NomePc & "] set Sel=0 "
                EseguiSqlComm(sql)

                sql = "update [TempMov" & NomePc & "] set Sel=1 "
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " (datatransazione > " & DataStartElaborazione() & ")"

                ' A failure of the flag-all update goes to Errore, which shows the message and
                ' resumes with the reload.
                On Error GoTo Errore
                EseguiSqlComm(sql)

                Ridimensiona()
            End If
        End If
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next


    End Sub

    ''' <summary>
    ''' Without a filter the form warns and closes at once, and FormClosed then ignores the missing
    ''' scratch table. Otherwise the table is built and the grid is loaded after the form has
    ''' appeared.
    ''' </summary>
    Private Sub MovimentiContoDR_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        On Error Resume Next
        If IsNt(Str_Filtri) = True Then
            MsgBox("No filters are applied")
            Me.Close()
        Else

            InizializzaTabella()

            Ridimensiona()


        End If
    End Sub

    ''' <summary>
    ''' Rebuilds from PartitaDoppia, which drops all ticks and any rows Button2 removed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If IsNt(Str_Filtri) = True Then Exit Sub
        InizializzaTabella()

        Ridimensiona()


    End Sub
    ''' <summary>
    ''' Sets tab and label texts from Id_LinguaClient. Any code other than EN, ES, PO or FR gets the
    ''' Italian texts, and missing controls are skipped.
    ''' </summary>
    Private Sub TraduciFormMovimentiContoDR()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me._SSTab1_TabPage2.Text = "Report Date"
                Me._SSTab1_TabPage3.Text = "Administrative Branch"
                Me.Label10.Text = ("Report Date")
                Me.Label21.Text = ("Records by Account")
                Me.Label4.Text = "Administrative Branch"
            Case "ES"

                Me._SSTab1_TabPage2.Text = "Informe Fecha"
                Me._SSTab1_TabPage3.Text = "Rama"
                Me.Label10.Text = ("Informe Fecha")
                Me.Label21.Text = ("Registros de Cuenta")
                Me.Label4.Text = "Rama Adm."
            Case "PO"
                Me._SSTab1_TabPage2.Text = "Data do relatório"
                Me._SSTab1_TabPage3.Text = "Filial"
                Me.Label10.Text = ("Data do relatório")
                Me.Label21.Text = ("Movimentos de conta")
                Me.Label4.Text = "Filial debitado"

            Case "FR"
                Me._SSTab1_TabPage2.Text = "Date du rapport"
                Me._SSTab1_TabPage3.Text = "Branche"
                Me.Label10.Text = ("Date du rapport")
                Me.Label21.Text = ("Mouvements de compte")
                Me.Label4.Text = "Branche Adm"
            Case Else

                Me._SSTab1_TabPage2.Text = "Data report"
                Me._SSTab1_TabPage3.Text = "Sede Amm."
                Me.Label10.Text = "Data report"
                Me.Label21.Text = "Movimenti del conto"
                Me.Label4.Text = "Sede Amministrativa"

        End Select

    End Sub

End Class
