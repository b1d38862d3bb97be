' Lists rows of the work table named by NomeTabellaArrDC that have Curr = 0, lets the user tick
' rows in the Sel column, posts the ticked rows and exports a grid to Excel. DGARidimensiona1
' rebuilds DataGridDif2 from the database after every change. It restores the scroll position and
' selected row from PosStart11 and PosDgv11, which the click handlers record. Handlers share
' module-level state (Sql, N_riga, Errore and the Id_ variables) and do not pass values as
' parameters. After any change the code calls DGACalcolaTotali1 and then DGARidimensiona1, so the
' totals and grid match the table.
Imports Microsoft.Office.Interop
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    ''' <summary>
    ''' Exports DataGrid1 to the ExpForm workbook in the temp folder through the clipboard, then
    ''' saves it under a name built from the project and site boxes.
    ''' </summary>
    Private Sub DCButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DCButton2.Click
        If DataGrid1 Is Nothing Then Exit Sub
        Dim NomeFoglio As String

        Dim xPathExcel As String
        xPathExcel = VariabiliComuni.NomeFolderTemp & "\ExpForm.xlsx"

        GestisciExcel.GetExcel(xPathExcel)
        GestisciExcel.MyXl.Application.Visible = True
        ' The variable is reused to hold the sheet name passed to FocusSheet; it no longer holds
        ' the file path.
        xPathExcel = "ExpForm"
        GestisciExcel.FocusSheet(xPathExcel)

        ' GetClipboardContent copies only selected cells, so selecting everything first puts the
        ' whole grid on the clipboard.
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
        ' Activating A1 anchors the paste at the top-left corner of the sheet.
        xlSheet.Range("A1").Activate()

        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' The first pasted column is deleted and the remaining columns shift left.
        xlSheet.Columns("A:A").Select()

        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        ' Each part is appended only when IsNt returns False for it; project P1 and site S2 give
        ' Diff_Cambi_P1_S2, and empty boxes leave just Diff_Cambi.
        NomeFoglio = "Diff_Cambi"
        If IsNt(DcProgettoL.Text) = False Then
            NomeFoglio = NomeFoglio & "_" & DcProgettoL.Text
        End If

        If IsNt(DCSede.Text) = False Then
            NomeFoglio = NomeFoglio & "_" & DCSede.Text
        End If

        GestisciExcel.SalvaXls(NomeFoglio)

    End Sub

    ''' <summary>
    ''' Reloads DataGridDif2 from the work table, then styles and sizes its columns by position and
    ''' restores the previous row position.
    ''' </summary>
    Private Sub DGARidimensiona1()
        ' Any failing step is skipped and the method goes on, so a bad query or a missing column
        ' index leaves a partly built grid instead of an error.
        On Error Resume Next
        Sql = "select "
        Sql = Sql & NomeTabellaArrDC & ".ID"
        Sql = Sql & vbCrLf & ",   conti.contoreport "
        Sql = Sql & vbCrLf & ",   conti.nomeconto "
        Sql = Sql & vbCrLf & ",   Contatti.NomeSocietà "
        Sql = Sql & ", " & NomeTabellaArrDC & ".Badge  "
        ' Sel is cast to Bit so the grid can show it as a check box, which the CellMouseClick
        ' handler toggles.
        Sql = Sql & ", Cast(" & NomeTabellaArrDC & ".Sel as Bit) As Sel"
        Sql = Sql & vbCrLf & ", valute.descrizione as Curr"
        ' Column order fixes the positions used below: 0 ID, 1–4 account and contact data, 5 Sel,
        ' 6 currency name, 7–12 Curr, Euro, Saldo, CurrG, EuroG, SaldoG, 13–15 project and the two
        ' cities, and from 16 on the IDs.
        Sql = Sql & ", " & NomeTabellaArrDC & ".Curr  "
        Sql = Sql & ", " & NomeTabellaArrDC & ".Euro  "
        Sql = Sql & ", " & NomeTabellaArrDC & ".Saldo  "
        Sql = Sql & vbCrLf & " , " & NomeTabellaArrDC & ".CurrG"
        Sql = Sql & vbCrLf & " , " & NomeTabellaArrDC & ".EuroG"
        Sql = Sql & ", " & NomeTabellaArrDC & ".SaldoG  "
        Sql = Sql & vbCrLf & ", progetti.titolobreve"
        Sql = Sql & vbCrLf & ", E.Città as Competenza"
        Sql = Sql & vbCrLf & ", EE.Città as Field"
        Sql = Sql & ", " & NomeTabellaArrDC & ".IdProgettoRendiconto  "
        Sql = Sql & ", " & NomeTabellaArrDC & ".idgruppo "
        Sql = Sql & ", " & NomeTabellaArrDC & ".IDConto"
        Sql = Sql & ", " & NomeTabellaArrDC & ".IDContatto "
        Sql = Sql & ", " & NomeTabellaArrDC & ".IdValuta"
        Sql = Sql & ", " & NomeTabellaArrDC & ".IdSedeCompetenza"
        Sql = Sql & ", " & NomeTabellaArrDC & ".IdSedeamm"
        Sql = Sql & vbCrLf & " from "
        Sql = Sql & NomeTabellaArrDC
        Sql = Sql & vbCrLf & "  inner join conti         on " & NomeTabellaArrDC & ".idconto = conti.idconto"
        Sql = Sql & vbCrLf & "  left join contatti       on " & NomeTabellaArrDC & ".idcontatto = contatti.idcontatto"
        Sql = Sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabellaArrDC & ".idgruppo = gruppicoge.idgruppo"
        Sql = Sql & vbCrLf & "  inner join valute        on " & NomeTabellaArrDC & ".idValuta = valute.id"
        Sql = Sql & vbCrLf & "  inner join progetti      on " & NomeTabellaArrDC & ".idprogettorendiconto = progetti.id"
        Sql = Sql & vbCrLf & "  left join elencosedi E   on " & NomeTabellaArrDC & ".idsedecompetenza = E.idsede"
        Sql = Sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabellaArrDC & ".idsedeamm = EE.idsede"

        ' Only rows with Curr = 0 are listed; DGACommand31_Click uses the same filter, so it posts
        ' only rows the grid can show.
        Sql = Sql & " Where " & " " & NomeTabellaArrDC & ".Curr  =0 "

        Sql = Sql & vbCrLf & " order by "
        Sql = Sql & vbCrLf & "  conti.nomeconto ,"
        Sql = Sql & vbCrLf & "  contatti.NomeSocietà ,"

        Sql = Sql & NomeTabellaArrDC & ".badge,"
        Sql = Sql & NomeTabellaArrDC & ".Sel ,"
        Sql = Sql & vbCrLf & " progetti.titolobreve"
        Sql = Sql & vbCrLf & ", E.Città"
        Sql = Sql & vbCrLf & ", EE.Città "

        ' cs5 must be open before CreateCommand; it stays open until Cs_close runs after the grid
        ' has been bound.
        Apri_Cs5()

        Dim dt5 As New System.Data.DataTable

        Command05 = cs5.CreateCommand()

        Command05.CommandText = Sql

        ' The query text is kept in StringaExportDataGridDif2 for later use.
        StringaExportDataGridDif2 = Command05.CommandText
        dt5.Clear()
        ' Load reads every row into dt5 before the command is disposed, so the grid does not
        ' depend on the open reader.
        dt5.Load(Command05.ExecuteReader())
        Command05.Dispose()
        DataGridDif2.InitializeLifetimeService()

        Dim bs As BindingSource

        bs = New BindingSource(dt5, Nothing)

        DataGridDif2.ReadOnly = False

        DataGridDif2.DataSource = bs
        If Not DataGridDif2.DataSource Is Nothing Then

            Dim column As DataGridViewColumn

            ' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell that keeps the
            ' original header cell, and each column gets a 10.2-pixel font.
            For Each column In DataGridDif2.Columns
                column.HeaderCell = New _
                    DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGridDif2.RowTemplate.Height = 19

        Cs_close(cs5, Command05)

        With DataGridDif2
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            For i = 5 To 5
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next

            ' Columns 7 to 12 are the amount columns, so they are right-aligned; 5 is the Sel
            ' check box and is centred.
            For i = 7 To 12
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            .Columns(5).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(7).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(8).DefaultCellStyle.BackColor = Color.LightGray

            .Columns(10).DefaultCellStyle.BackColor = Color.BlanchedAlmond
            .Columns(11).DefaultCellStyle.BackColor = Color.BlanchedAlmond
            .Columns(12).DefaultCellStyle.BackColor = Color.BlanchedAlmond
        End With

        DataGridDif2.ReadOnly = True


        On Error Resume Next

        ' The ID column is hidden, and column 12 (SaldoG) is hidden even though it was coloured
        ' above.
        DataGridDif2.Columns(0).Visible = False
        DataGridDif2.Columns(1).Visible = True
        DataGridDif2.Columns(2).Width = 300
        DataGridDif2.Columns(3).Width = 200
        DataGridDif2.Columns(4).Width = 80
        DataGridDif2.Columns(5).HeaderText = "Sel"
        DataGridDif2.Columns(5).Width = 30
        DataGridDif2.Columns(6).Width = 100
        DataGridDif2.Columns(7).Width = 100
        DataGridDif2.Columns(7).HeaderText = "Saldo Val"
        DataGridDif2.Columns(8).HeaderText = "Saldo  €"
        DataGridDif2.Columns(12).Visible = False
        DataGridDif2.Columns(13).Width = 150
        DataGridDif2.Columns(14).Width = 100

        For i = 0 To DataGridDif2.Columns.Count - 1

            DataGridDif2.Columns(i).ReadOnly = True
        Next

        ' Amounts show thousands separators and two decimals; 1234.5 shows as 1,234.50 in the
        ' current culture.
        For i = 7 To 12
            DataGridDif2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridDif2.Columns(i).Width = 100
            DataGridDif2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' The ID columns from 16 on stay in the grid but are hidden, because the double-click
        ' handler reads them by name.
        For i = 16 To DataGridDif2.Columns.Count - 1
            DataGridDif2.Columns(i).Visible = False
        Next

        On Error Resume Next
        ' This scrolls to PosStart11 and selects row PosDgv11. With On Error Resume Next, an index
        ' past the last row passes without effect.
        DataGridDif2.Rows(0).Selected = False
        ' Position is restored only when a row index has been recorded.
        If IsNt(PosDgv11) = False Then
            DataGridDif2.FirstDisplayedScrollingRowIndex = PosStart11
            DataGridDif2.Rows(DataGridDif2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridDif2.Rows(0).Selected = False
            DataGridDif2.Rows(PosDgv11).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Resets N_riga to 0 unless an earlier validation failure has set Errore.
    ''' </summary>
    Private Sub DGAPrepara_inserimento1()
        If Errore = True Then Exit Sub
        N_riga = 0
    End Sub

    ''' <summary>
    ''' Validates the description and dates, then posts each selected row through
    ''' DGAChiudiSaldiDcReal and deletes it from the work table.
    ''' </summary>
    Private Sub DGACommand31_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand31.Click
        If IsNt(DGADescrizione1.Text) = True Then
            Errore = True

            DGADescrizione1.Focus()
            Exit Sub
        End If

        ' Each failing check sets Errore, moves focus to the bad field and stops before any data
        ' is read.
        If IsNt(DataFine.Text) = True Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(DataTransazione.Text) = True Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataTransazione.Focus()
            Exit Sub
        End If

        If IsNt(DataFine.Text) = True Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) = True Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) = True Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataTransazione.Focus()
            Exit Sub
        End If

        ' From here errors do not stop the method; the loop tests Err.Number to decide whether to
        ' skip or delete a row.
        On Error Resume Next
        iii = 0
        Inizio = 0
        Fine = 0

        Dim EsisteDataCont As Date
        Dim EsisteDataFinCont As Date
        Dim DoveLoTrovi1 As Double

        ' Both dates come from DataTransazione, so ControllaDate checks a single-day range; a
        ' False result ends the run with nothing posted.
        EsisteDataCont = CDate(DataTransazione.Text)
        EsisteDataFinCont = CDate(DataTransazione.Text)
        DoveLoTrovi1 = 10000001
        If ControllaDate(EsisteDataCont, EsisteDataFinCont, DoveLoTrovi1, Id_SedeGlobale) = False Then
            Exit Sub
        End If

        SalvaSC = True
        SalvaSA = False

        Inizio = 0
        ProgressBar1.Visible = True

        ' Selects ticked rows that pass the grid's Curr = 0 filter, ordered by account.
        Sql = "select * from " & NomeTabellaArrDC & " where Sel = 1 "
        Sql = Sql & " and " & " " & NomeTabellaArrDC & ".Curr  =0 "
        Sql = Sql & " order by idConto"
        N_Trans1 = 0
        N_Trans2 = 0
        ' A keyset cursor with pessimistic locking allows the rows to be deleted in place inside
        ' the loop.
        rrcd0.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
             ADODB.LockTypeEnum.adLockPessimistic)



        ' With no selected rows the recordset is closed and the method exits without a message or
        ' grid refresh.
        If rrcd0.EOF = True Then
            Call Close_rrcd()
            Call DGAPrepara_inserimento1()
            Exit Sub
        End If
        ' MoveLast comes before RecordCount so the count is complete; with Maximum 100 and 4 rows
        ' the step is 25.
        rrcd0.MoveLast()
        PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
        ProgressBar1.Visible = True
        PosizioneBarra = 0
        rrcd0.MoveFirst()
        N_Trans1 = 0
        Do While rrcd0.EOF = False
            ' Clearing the error for each row stops a failure on one row from blocking the delete
            ' of the next.
            Err.Clear()

            C_valuta1 = CDbl(rrcd0.Fields("IdValuta").Value)
            C_Progetto1 = CDbl(rrcd0.Fields("idprogettorendiconto").Value)
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeAMM").Value

            ' A row with neither Curr nor Euro set is not posted and goes straight to the progress
            ' update.
            If IsNt(rrcd0.Fields("Curr").Value) = True And IsNt(rrcd0.Fields("Euro").Value) = True Then
                GoTo ProssimoRecord1
            End If
            ' Importo and Euro are shared variables that carry the row's amounts into
            ' DGAChiudiSaldiDcReal.
            Importo = rrcd0.Fields("Curr").Value
            Euro = rrcd0.Fields("euro").Value
            If Err.Number <> 0 Then GoTo ProssimoRecord1

            ' rrcd4 is opened on partitadoppia with idtransazione = 0 before the posting call; if
            ' the open fails, the row is not posted.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                    ADODB.LockTypeEnum.adLockPessimistic)
            If Err.Number <> 0 Then GoTo ProssimoRecord1

            ' Passes the row's project, competence site, administrative site and currency; the
            ' amounts travel through the shared variables set above.
            Call DGAChiudiSaldiDcReal(C_Progetto1, C_Comp, C_Amm, C_valuta1)

ProssimoRecord1:

            ' The bar goes back to 0 instead of reaching Maximum; with step 25 it shows 25, 50,
            ' 75, and then 0 because 75 + 25 is not below 100.
            If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra

            Else
                PosizioneBarra = 0
            End If
            Me.ProgressBar1.Value = PosizioneBarra

            ' Every row that reaches this line without an error is deleted from the work table, including rows
            ' skipped by the GoTo above. A later refresh or run never shows or posts it again.
            If Err.Number = 0 Then rrcd0.Delete(ADODB.AffectEnum.adAffectCurrent)
            rrcd0.MoveNext()
        Loop

        ProgressBar1.Visible = False

        rrcd0.Close()

        ' Reports the two counters that were zeroed before the loop.
        MsgBox(S_InfoRegTra & N_Trans1 & S_InfoAnd & N_Trans2)

        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        ' Resets the row number, recalculates totals and reloads the grid, so posted and deleted
        ' rows disappear from view.
        DGAPrepara_inserimento1()
        DGACalcolaTotali1()
        DGARidimensiona1()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Clears C_Sede, reloads the closing data, then refreshes totals and the grid in that order.
    ''' </summary>
    Private Sub DGACommand91_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand91.Click

        C_Sede = 0
        Call DGACaricaChiusure1()
        DGACalcolaTotali1()
        DGARidimensiona1()

    End Sub
    ''' <summary>
    ''' Records the scroll position and current row so that DGARidimensiona1 can restore them.
    ''' </summary>
    Private Sub DataGridDif2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridDif2.Click
        'CambiorigaDif 
        On Error Resume Next
        If IsNt(DataGridDif2.Rows.Count) = True Then Exit Sub

        PosStart11 = DataGridDif2.FirstDisplayedScrollingRowIndex
        ' PosDgv11 is zeroed first, so if there is no current row the failing assignment leaves it
        ' at 0 under Resume Next.
        PosDgv11 = 0
        PosDgv11 = DataGridDif2.CurrentRow.Index

    End Sub

    ''' <summary>
    ''' Loads the hidden ID columns of the current row into shared filter variables and opens
    ''' MovimentiFiltri_Pd for that row's movements.
    ''' </summary>
    Private Sub DataGridDif2_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridDif2.DoubleClick
        'CambiorigaDif 

        If DataGridDif2 Is Nothing Then Exit Sub
        On Error Resume Next
        If IsNt(DataGridDif2.Rows.Count) = True Then Exit Sub

        PosStart11 = DataGridDif2.FirstDisplayedScrollingRowIndex
        PosDgv11 = 0
        PosDgv11 = DataGridDif2.CurrentRow.Index

        ' Zeroing first means a null cell gives 0 or empty, not the value from a previously opened
        ' row.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("IdSedeAmm").Value) = False Then
            Id_SedeAmm = DataGridDif2.Rows(PosDgv11).Cells("IdSedeAmm").Value
        End If
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("IdSedeCompetenza").Value) = False Then
            Id_SedeCompetenza = DataGridDif2.Rows(PosDgv11).Cells("IdSedeCompetenza").Value
        End If
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("IdValuta").Value) = False Then
            Id_Valuta = DataGridDif2.Rows(PosDgv11).Cells("IdValuta").Value
        End If
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("IDgruppo").Value) = False Then
            Id_gruppoMastro = DataGridDif2.Rows(PosDgv11).Cells("idgruppo").Value
        End If
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("IDContatto").Value) = False Then
            Id_Fornitore = DataGridDif2.Rows(PosDgv11).Cells("IDContatto").Value
        End If
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("Badge").Value) = False Then
            N_Badge = DataGridDif2.Rows(PosDgv11).Cells("Badge").Value
        End If
        If IsNt(DataGridDif2.Rows(PosDgv11).Cells("idprogettorendiconto").Value) = False Then
            Id_Progetto = DataGridDif2.Rows(PosDgv11).Cells("idprogettorendiconto").Value
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The movements form gets this form's period and a fixed set of check boxes before it is
        ' loaded.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check13.CheckState = 1
        MovimentiFiltri_Pd.Check10.CheckState = 1
        MovimentiFiltri_Pd.Check7.CheckState = 1
        MovimentiFiltri_Pd.Check14.CheckState = 1
        MovimentiFiltri_Pd.Check15.CheckState = 0
        MovimentiFiltri_Pd.Check1.CheckState = 0
        ' The shared IDs are filled only around LoadForm and are reset to zero as soon as it
        ' returns.
        LoadForm("MovimentiFiltri_Pd", True)
        Me.Hide()
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Toggles the Sel flag of the clicked row in the work table; clicks on other columns or on the
    ''' header row are ignored.
    ''' </summary>
    Private Sub DataGridDif2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridDif2.CellMouseClick
        'CambiorigaDif 
        On Error Resume Next
        If DataGridDif2 Is Nothing Then Exit Sub
        If IsNt(DataGridDif2.Rows.Count) = True Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub

        Dim NomedelCampo As String

        NomedelCampo = DataGridDif2.Columns(e.ColumnIndex).Name
        Select Case LCase(NomedelCampo)
            Case "sel"

            Case Else
                Exit Sub
        End Select


        Dim Msel As Integer


        ' ControllaCheckCell supplies the new check value; a negative result is made positive, so
        ' -1 is stored as 1.
        Msel = CaricaValoriControlli.ControllaCheckCell(DataGridDif2, e.ColumnIndex)

        PosStart11 = DataGridDif2.FirstDisplayedScrollingRowIndex
        PosDgv11 = DataGridDif2.CurrentRow.Index

        ' N_riga takes the work table ID from the hidden id column and is used in the WHERE
        ' clauses below.
        N_riga = DataGridDif2.Rows(DataGridDif2.CurrentRow.Index).Cells("id").Value

        If Msel < 0 Then
            Msel = Msel * -1
        End If

        ' Writes the new Sel value for just the clicked row.
        Sql = "update " & NomeTabellaArrDC & " set Sel = " & Msel
        Sql = Sql & vbCrLf & " where Id = " & N_riga

        EseguiSqlComm(Sql)

        ' Turns a stored -1 into 1 for this row, so a selected row has Sel = 1, which the posting
        ' query filters on.
        Sql = "update " & NomeTabellaArrDC & " set Sel = 1 where sel = -1"
        Sql = Sql & vbCrLf & " and Id = " & N_riga

        EseguiSqlComm(Sql)
        ' The refresh rebuilds the grid, and the position recorded above puts the user back on the
        ' same row.
        DGACalcolaTotali1()
        DGARidimensiona1()
        Exit Sub

    End Sub


End Class
