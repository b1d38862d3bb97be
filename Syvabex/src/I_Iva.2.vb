' Holds the entry form for a VAT journal registration: its lines sit in the session's temporary
' table `NomeTemp` until Command1 checks them and posts them. Command1 validates the invoice
' number, the balances and the dates, then calls `Aggiorna_Iva`, empties the temporary tables and
' shows Command5. Command5 clears the line editor, recalculates the totals and reloads `DataGrid2`
' through `Ridimensiona`. `Ridimensiona` queries the temporary table and binds the result, then
' styles columns by position, so the SELECT order and `FormattaDatagrid` must stay in step.
' Double-clicking a grid row loads that line back into the editor through `Visualizza`.
Imports System.Data.OleDb
Imports System.Data.SqlClient


Imports System.Windows.Forms


Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label41 As System.Windows.Forms.Label
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents DcBadge As System.Windows.Forms.ComboBox

    Public WithEvents Label43 As System.Windows.Forms.Label

    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        ' An invoice number is required only for VAT types "A" and "AR". A missing one stops here
        ' and sets `OraPuoi` to False.
        If tipoiva = "A" Or tipoiva = "AR" Then
            If IsNt(NumeroFattura.Text) Then
                Me.Cursor = Cursors.Default
                MsgBox(S_MancaCampoObbl)
                NumeroFattura.Focus()
                OraPuoi = False
                Exit Sub
            End If
        End If

        ' Posting becomes possible once the counterpart total matches a non-empty invoice total.
        If C_TotaleContropartite = C_TotaleFattura And (Not IsNt(C_TotaleFattura)) Then OraPuoi = True

        If OraPuoi = False Then
            Me.Cursor = Cursors.Default
            MsgBox(S_WrongBalance)
            Exit Sub
        End If
        Dim Va As Decimal
        Dim Va1 As Decimal
        ' With no administrative site chosen, the global site is filled in and the click ends, so
        ' the user reviews the site and presses again.
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
            If UsaSedeAmm() Then ComboSedeAmm.Focus()
            ComboSedeAmm.Text = CaricaValore("elencosedi",
                                  "città",
                                  "idsede",
                                  C_SedeAmm)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Nothing is posted while both euro debit and credit fields are empty.
        If IsNt(Eurodare.Text) And IsNt(Euroavere.Text) Then Exit Sub

        ' The entry is refused when both balance fields hold text.
        If Not IsNt(saldoeuro.Text) And Not IsNt(saldo.Text) Then
            Me.Cursor = Cursors.Default
            MsgBox(S_WrongBalance)
            Exit Sub
        Else
            ' Each balance that is not numeric leaves its variable at 0.
            If IsNumeric(saldo.Text) Then Va = CDec(saldo.Text)
            If IsNumeric(saldoeuro.Text) Then Va1 = CDec(saldoeuro.Text)
            ' Until `On Error Resume Next` below, a runtime error jumps to L1, which shows the
            ' message and resumes at the following statement.
            On Error GoTo L1
            If IsNumeric(saldoeuro.Text) Then
            Else
                MsgBox(S_WrongBalance, MsgBoxStyle.Critical)
                Data.Focus()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        ' Both the registration date and the report date must parse, and focus goes to whichever
        ' one fails.
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' `ControllaDate` checks the two dates against the reporting project and the global site.
        ' A rejection keeps the user on the registration date.
        If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical, )
            Data.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' From here on, errors are ignored, so selecting row 0 of an empty grid does not interrupt
        ' the click.
        On Error Resume Next

        DataGrid2.Rows(0).Selected = True
        If IsNt(DataGrid2.Rows.Count) Then

            On Error Resume Next
            PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid2.CurrentRow.Index
            Close_rrcd()
        Else

            ' Posting needs a zero euro balance. For example, "0,00" gives `Va1` = 0 and posting
            ' goes ahead, while "10,00" gives 10 and stops with the balance message.
            If Va1 = 0 Then
            Else
                MsgBox(S_WrongBalance)
                Exit Sub
            End If


            ' The global site is resolved first when it is still unset, because posting and the
            ' later steps use it.
            If IsNt(Id_SedeGlobale) Then IdSedeGlobal()
            ' `Errore` is cleared just before `Aggiorna_Iva`, so only a failure in that call is
            ' seen by the check below.
            Errore = False
            Aggiorna_Iva()
            ' A posting that failed is rolled back and the entry stays on the form.
            If Errore Then GoTo L0
            MemorizzaData()
            MemorizzaData()
            Elimina_tmp()
            Prepara_inserimento()
            ' Totals are reset with a comma decimal separator, matching the "0,00" format used
            ' throughout the form.
            Euroavere.Text = "0,00"
            Eurodare.Text = "0,00"
            Dare.Text = "0,00"
            avere.Text = "0,00"
            saldo.Text = "0,00"
            saldoeuro.Text = "0,00"
            Ref_Nr.Text = ""
            NumeroFattura.Text = ""
            DataFattura.Text = ""

            ' Both temporary tables are emptied, so the next registration starts with no lines and
            ' no totals.
            EseguiSqlComm("delete  from " & NomeTemp)
            EseguiSqlComm("delete from " & NomeTempTotali)
            ' Command5 becomes the way to begin the next registration.
            Command5.Visible = True
            Command5.Focus()
        End If

L0:
        Me.Cursor = Cursors.Default

        Exit Sub
' Reports the error text, then continues with the statement after the one that failed.
L1:
        MsgBox(Err.Description)
        Resume Next
        Resume L0
    End Sub


    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        ' Errors are ignored so that the form closes even when the temporary-data cleanup fails.
        On Error Resume Next
        Elimina_tmp()
        Me.Close()
    End Sub


    Private Sub Command5_Click(eventSender As Object, eventArgs As EventArgs) Handles Command5.Click
        Me.Cursor = Cursors.Default
        ' The scratch table name is `templgg` plus `NomePc`, so each machine clears only its own
        ' table.
        sql = "delete  from templgg" & NomePc
        EseguiSqlComm(sql)

        On Error Resume Next
        Ridimensiona()
        Nrmov.Text = ""
        NrPr.Text = ""
        DCBItem.Text = "Seleziona"
        DescrizioneRiga.Text = ""
        DataCombo2.Text = "Seleziona"
        DataCombo3.Text = "Seleziona"
        Ref_Nr.Text = ""
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        ' Account, contact and currency ids go back to 0 and the badge to empty, so the next line
        ' starts with nothing selected.
        C_Conto = 0
        C_Contatto = 0
        DescrizioneRiga.Text = ""
        C_Valuta = 0
        N_Badge = ""

        ' Totals are recomputed after the reload, so they reflect the lines now in the temporary
        ' table.
        CalcolaContropartite()
        CalcolaTotaliPCP()
        ' The project combo is unlocked and given back its editable background, then gets focus as
        ' the first field of a new line.
        DcProgetto.Enabled = True
        DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        DcProgetto.Focus()

        Frame2.Enabled = True


        DataGrid2.Visible = True

        Me.Cursor = Cursors.Default


    End Sub


    Private Sub Ridimensiona()

        On Error Resume Next
        ' The SELECT lists 20 columns in a fixed order, from `IDTransazione` at index 0 to
        ' `DataReport` at 19. Every column index used below and in `FormattaDatagrid` relies on
        ' that order.
        Stringa_sql = "SELECT  " & NomeTemp & " .IDTransazione"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".SezIva"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".TipoIva"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".NumeroFattura"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".NumeroFatturaAcquisto"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".DataFattura"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".TraIva"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Aliquota"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".QuotaDeduzione"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".tassoCambio"
        Stringa_sql = Stringa_sql & vbCrLf & " , gruppicoge.BudgetItem + ' ' +  gruppicoge.Dettagli as budgetitem"
        Stringa_sql = Stringa_sql & vbCrLf & " , conti.NomeConto  "
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Description"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Ref_Nr"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".ImportoDepositi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".ImportoPrelievi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".EuroDepositi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".EuroPrelievi, NrPr"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".DataReport"
        Stringa_sql &= " FROM  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp
        ' The LEFT JOINs keep lines that have no account or budget group, which then show empty
        ' names.
        Stringa_sql = Stringa_sql & vbCrLf & " LEFT JOIN Conti ON  " & NomeTemp & ".IDConto = Conti.IdConto"
        Stringa_sql = Stringa_sql & vbCrLf & " left JOIN gruppicoge ON  " & NomeTemp & ".idGruppo = gruppicoge.IDGruppo "
        ' Lines are grouped by VAT treatment, then by rate.
        Stringa_sql &= vbCrLf & " order by  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp & ".traiva"
        Stringa_sql = Stringa_sql & vbCrLf & ", " & NomeTemp & ".aliquota"

        Call Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = Stringa_sql
        ' The query text is kept in `StringaExportDataGrid2` beside the grid data.
        StringaExportDataGrid2 = Command01.CommandText
        Elenco.Clear()
        Dim d0 As SqlDataReader
        d0 = Command01.ExecuteReader()
        Elenco.Load(d0)
        Command01.Dispose()
        ' If the read failed, the connection is closed and the grid keeps its previous data
        ' source.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Cs_close(cs, Command01)
            Exit Sub
        End If
        DataGrid2.InitializeLifetimeService()
        Dim tbs2 As BindingSource
        tbs2 = New BindingSource(Elenco, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = tbs2
        If (Not DataGrid2.DataSource Is Nothing) Then
            For Each aColonna As DataGridViewColumn In DataGrid2.Columns
                aColonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.AutoResizeColumns()
        DataGrid2.AutoResizeRows()
        Cs_close(cs, Command01)
        Call FormattaDatagrid()

        Select Case Id_LinguaClient
            Case "EN"
                DataGrid2.Text = "Detailles"
            Case Else
                DataGrid2.Text = "Dettaglio registrazione"
        End Select

        ' Hidden columns stay in the data. For example, the double-click handler still reads
        ' `idtransazione` from column 0.
        DataGrid2.Columns(0).Visible = False '"Numero Transazione"
        DataGrid2.Columns(1).Visible = False

        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(1).HeaderText = "Sez Iva"
        DataGrid2.Columns(2).Visible = False
        DataGrid2.Columns(2).Width = 70
        DataGrid2.Columns(2).HeaderText = "Tipo Iva"
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(3).HeaderText = "Prog.Fatt."
        DataGrid2.Columns(4).Visible = False
        DataGrid2.Columns(4).Width = 70
        DataGrid2.Columns(4).HeaderText = "Num.Fatt."
        DataGrid2.Columns(5).Visible = False
        DataGrid2.Columns(5).Width = 90
        DataGrid2.Columns(5).HeaderText = "Data Fatt."
        DataGrid2.Columns(6).Visible = False
        DataGrid2.Columns(7).Width = 70
        DataGrid2.Columns(7).HeaderText = "Aliq./Art."
        DataGrid2.Columns(8).Width = 70
        DataGrid2.Columns(8).HeaderText = "Quota Detr."
        DataGrid2.Columns(9).Width = 60
        DataGrid2.Columns(9).HeaderText = "Tasso Cambio"
        DataGrid2.Columns(10).Width = 250
        DataGrid2.Columns(10).HeaderText = "Budget Item"
        DataGrid2.Columns(10).Visible = False
        DataGrid2.Columns(11).Width = 200
        DataGrid2.Columns(11).HeaderText = "Conto "
        DataGrid2.Columns(12).Width = 200
        DataGrid2.Columns(12).HeaderText = "Descrizione"
        DataGrid2.Columns(13).Visible = False
        DataGrid2.Columns(14).Width = 100
        ' Columns 14 and 15 carry the currency amounts and 16 and 17 the euro amounts. All four,
        ' plus rate, deduction share and exchange rate, use two decimals with thousands grouping.
        DataGrid2.Columns(14).HeaderText = "Dare Valuta"
        DataGrid2.Columns(15).Width = 100
        DataGrid2.Columns(15).HeaderText = "Avere Valuta"

        DataGrid2.Columns(16).Width = 100
        DataGrid2.Columns(16).HeaderText = "Dare  €"
        DataGrid2.Columns(17).Width = 100
        DataGrid2.Columns(17).HeaderText = "Avere €"
        DataGrid2.Columns(18).Width = 80
        DataGrid2.Columns(19).Visible = False


        DataGrid2.Columns(14).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(15).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(16).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(17).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(8).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.00"

        DataGrid2.Columns(14).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(15).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(16).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Call TraduciFormDataGrid_I_Iva()


        On Error Resume Next

        ' Clears the default selection of the first row. On an empty grid, the resulting error is
        ' ignored.
        DataGrid2.Rows(0).Selected = False


    End Sub


    Private Sub FormattaDatagrid()
        ' Light yellow marks read-only columns and white marks editable ones. The colour ranges
        ' and the `ReadOnly` ranges below must cover the same indices.
        On Error Resume Next
        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            ' Columns 12 to 18 are the description, reference, the four amounts and `NrPr`.
            For i = 12 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            ' Column 9 is the exchange rate, the only editable column before the description.
            For i = 9 To 9
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

        End With
        DataGrid2.ReadOnly = False
        With DataGrid2
            ' Columns 0 to 8 (ids, invoice data, VAT treatment, rate and deduction share) cannot
            ' be edited in the grid.
            For i = 0 To 8

                .Columns(i).ReadOnly = True

            Next

            For i = 9 To 9

                .Columns(i).ReadOnly = False

            Next

            ' The budget item and account name come from joined tables, so they are read-only.
            For i = 10 To 11
                .Columns(i).ReadOnly = True
            Next

            For i = 12 To 18
                .Columns(i).ReadOnly = False
            Next


        End With
    End Sub

    Private Sub DataGrid2_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' The scroll offset and current row index are saved in `PosStart1` and `PosDgv1` before
        ' the editor is loaded.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        Me.Cursor = Cursors.Default
        N_riga = 0
        ' The line is identified by its `idtransazione` cell. An empty value stops before anything
        ' is loaded.
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
        If IsNt(N_riga) Then Exit Sub
        Call Visualizza()
        Me.Cursor = Cursors.Default
        ' When `C_tipo` is below 90, focus goes to the VAT treatment combo, otherwise to the line
        ' description.
        If C_tipo < 90 Then
            DCIvaTrattamento.Focus()
        Else
            DescrizioneRiga.Focus()
        End If

    End Sub

    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        ' Only F12 does anything, and every other key leaves the grid as it is.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F12
                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next
                Exit Sub
            Case Else
        End Select

    End Sub
End Class
