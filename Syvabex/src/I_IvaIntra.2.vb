' Drives a data-entry form that posts a registration from temporary tables and shows its detail
' rows in DataGrid2. Command1_Click runs a fixed chain of checks: invoice number, balance between
' counterparts and invoice, administrative site, saldo fields, dates, and ControllaDate. Depending
' on the grid row count, it then either records the grid position and calls Close_rrcd, or posts
' through Aggiorna_Iva, MemorizzaData, Carica_Intra, Aggiorna_IvaIntra and Addebita_IvaIntra and
' resets the form. Command5_Click clears the per-machine temp table and reloads the grid through
' Ridimensiona, which calls FormattaDatagrid. The handlers share module-level state such as
' NomeTemp, tipoiva, OraPuoi and the connection cs.
#Region "Imports"

Imports System.Data.OleDb
Imports System.data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
#End Region

Partial Class I_IvaIntra
	Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
		
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Eurodare As System.Windows.Forms.TextBox
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Euroavere As System.Windows.Forms.TextBox
	''' <summary>
	''' saldoeuro and saldo are read as Decimal by Command1_Click, which refuses to post when
	''' IsNothing.IsNt reports neither as empty; after a posting both are reset to "0,00".
	''' </summary>
	Public WithEvents saldoeuro As System.Windows.Forms.TextBox
	Public WithEvents saldo As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents avere As System.Windows.Forms.TextBox
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Dare As System.Windows.Forms.TextBox
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents S_budget As System.Windows.Forms.TextBox
	Public WithEvents Label28 As System.Windows.Forms.Label
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Saldo1 As System.Windows.Forms.TextBox
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	''' <summary>
	''' NrPr is cleared after a successful posting; the grid query also reads an NrPr column.
	''' </summary>
	Public WithEvents NrPr As System.Windows.Forms.TextBox
	Public WithEvents Label41 As System.Windows.Forms.Label
#End Region 

    ''' <summary>
    ''' Each failed check ends the click with its own message and focus, so the order of the checks
    ''' decides which error the user sees first.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        With Me

        ' The invoice number is compulsory only for tipoiva "A" or "AR"; the other types skip this
        ' check.
        If tipoiva = "A" Or tipoiva = "AR" Then
            If IsNothing.IsNt(.NumeroFattura.Text) Then
                Cursor = Cursors.Default
                MsgBox(S_MancaCampoObbl)
                .NumeroFattura.Focus()
                OraPuoi = False
                Exit Sub
            End If
        End If

        ' OraPuoi is set here on every pass, so only a balanced entry gets through.
        If C_TotaleContropartite = C_TotaleFattura And
            Not IsNothing.IsNt(C_TotaleFattura) Then
            OraPuoi = True
        Else
            OraPuoi = False
        End If

        If OraPuoi = False Then
            Cursor = Cursors.Default
            MsgBox(S_WrongBalance)
            Exit Sub
        End If

        ' With no administrative site, the global site id is copied in, its city is shown in
        ' ComboSedeAmm and the click stops, so the user must click again to go on.
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = Identificasede.Id_SedeGlobale
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            End If
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' When both euro amount fields are empty, the click ends silently without a message.
        If IsNothing.IsNt(.Eurodare.Text) And IsNothing.IsNt(.Euroavere.Text) Then
            Exit Sub
        End If
        If Not IsNothing.IsNt(.saldoeuro.Text) And Not IsNothing.IsNt(.saldo.Text) Then
            Cursor = Cursors.Default
            MsgBox(S_WrongBalance)
            Exit Sub
        End If

        ' These conversions run after the On Error handler is set. Text that is not a number here
        ' is handled by erro_Form.
        On Error GoTo erro_Form
        Dim s As Decimal = CDec(.saldo.Text)
        Dim Lira2000 As Decimal = CDec(.saldoeuro.Text)

        ' A failure here sends focus to the Data field, not to the balance fields.
        If IsNumeric(.saldoeuro.Text) Then
        Else
            MsgBox(S_WrongBalance, MsgBoxStyle.Critical)
            .Data.Focus()
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' Invalid dates end the click without a message; only the focus shows which field is
        ' wrong.
        If Not IsDate(.Data.Text) Then
            .Data.Focus()
            Cursor = Cursors.Default
            Exit Sub
        End If

        If Not IsDate(.Data_report.Text) Then
            .Data_report.Focus()
            Cursor = Cursors.Default
            Exit Sub
        End If

            Dim Dataora As Date = CDate(.Data.Text)
            Dim dataora2 As Date = CDate(.Data_report.Text)


        ' ControllaDate checks the entry date and the report date against the current project and
        ' the global site; False blocks the posting.
        If ControllaDate(dataora, dataora2, C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            .Data.Focus()
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' Resume Next keeps an empty grid from raising when row 0 is selected.
        On Error Resume Next
        .DataGrid2.Rows(0).Selected = True

        If IsNothing.IsNt(.DataGrid2.Rows.Count) Then
            On Error Resume Next
            ' PosDgv1 is set to 0 before reading CurrentRow.Index, so if that read fails under
            ' Resume Next the saved index stays 0.
            PosStart1 = .DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = .DataGrid2.CurrentRow.Index
            Close_rrcd()
        Else

            ' The euro balance must be exactly zero: "0,00" passes, while "0,01" gives the balance
            ' message.
            If Lira2000 = 0 Then

            Else
                MsgBox(S_WrongBalance)
                Exit Sub
            End If

            ' Loads the global site id when it is empty, before the posting routines run.
            If IsNothing.IsNt(Identificasede.Id_SedeGlobale) Then
                Identificasede.IdSedeGlobal()
            End If
            ' The posting steps run in this order, each after the one before it.
            Aggiorna_Iva()
            MemorizzaData()
            Carica_Intra()
            Aggiorna_IvaIntra()
            Addebita_IvaIntra()

            ' Turns every uppercase "V" in tipoiva into "A", so "V" becomes "A" and "VR" becomes
            ' "AR".
            tipoiva = Replace(tipoiva, "V", "A")

            ' The temporary data is removed before Prepara_inserimento sets up the next entry.
            Elimina_tmp()
            Prepara_inserimento()

            ' Resets the exchange rate to 1, the currency and both counters so the next entry
            ' starts fresh.
            C_TassoRend = 1
            C_ValRend = ""
            Nr_ContatorePd = 0
            Nr_Contatore = 0
            .NrPr.Text = ""
            .Euroavere.Text = "0,00"
            .Eurodare.Text = "0,00"
            .Dare.Text = "0,00"
            .avere.Text = "0,00"
            .saldo.Text = "0,00"
            .saldoeuro.Text = "0,00"
            .Ref_Nr.Text = ""
            .NumeroFattura.Text = ""
            .DataFattura.Text = ""

            ' Empties both temp tables, whose names come from NomeTemp and NomeTempTotali, so the
            ' next entry's totals start from nothing.
            EseguiSqlComm("delete  from " & NomeTemp)
            EseguiSqlComm("delete from " & NomeTempTotali)

            ' Combo4 is shown and focused to start the next entry.
            .Combo4.Visible = True
            .Combo4.Focus()
        End If
' Common exit for every path that reaches the end, including the error handler, so the cursor is
' always reset here.
uscirediq:
        Cursor = Cursors.Default
        Exit Sub
erro_Form:
        MsgBox(Err.Description)
        ' After the message the click ends at uscirediq, so no step after the error runs.
        Resume uscirediq
    End With
    End Sub

	''' <summary>
	''' Resume Next lets the form close even if Elimina_tmp fails.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		On Error Resume Next
		Elimina_tmp()
		Me.Close()

	End Sub

	''' <summary>
	''' Empties the per-machine table (templgg plus NomePc), reloads the grid, resets the row-entry
	''' fields and recomputes the counterpart and PCP totals before giving focus back to DcProgetto.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click

    With Me
        Cursor = Cursors.Default
        sql = "delete  from templgg" & NomePc
        EseguiSqlComm(sql)


        ' From here on, errors are skipped and the next statement runs.
        On Error Resume Next
        Ridimensiona()

        .Nrmov.Text = ""
        .DCBItem.Text = "Seleziona"

        .DescrizioneRiga.Text = ""


        .DataCombo2.Text = "Seleziona"
        .DataCombo3.Text = "Seleziona"


        .Ref_Nr.Text = ""

        .Eurodepositi.Text = "0,00"
        .Europrelievi.Text = "0,00"
        .ImportoDepositi.Text = "0,00"
        .ImportoPrelievi.Text = "0,00"


        C_Conto = 0
        C_Contatto = 0

        .DescrizioneRiga.Text = ""
        C_Valuta = 0
        N_Badge = ""
        CalcolaContropartite()
        CalcolaTotaliPCP()

        .DcProgetto.Enabled = True
        .DcProgetto.BackColor = ColorTranslator.FromOle(&H80000005)

        .DcProgetto.Focus()

        .Frame2.Enabled = True

        .DataGrid2.Visible = True
        Cursor = Cursors.Default
    End With
    End Sub
		
	''' <summary>
	''' Rebuilds DataGrid2 from the NomeTemp table: it loads a new DataTable, binds it through a
	''' BindingSource, then sets widths, headers, formats and alignment by column index.
	''' </summary>
	Private Sub Ridimensiona()
    On Error Resume Next
    With Me
        ' The column positions fixed by this SELECT are the indexes used below and in
        ' FormattaDatagrid: 0 IDTransazione through 9 tassoCambio, 10 budgetitem, 11 NomeConto, 12
        ' Description, 13 Ref_Nr, 14–17 the four amounts, 18 NrPr and 19 DataReport; adding or
        ' reordering a field shifts them all.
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
        ' Joins BudgetItem and Dettagli with a space into one budgetitem column.
        Stringa_sql = Stringa_sql & vbCrLf & " , gruppicoge.BudgetItem + ' ' +  gruppicoge.Dettagli as budgetitem"
        Stringa_sql = Stringa_sql & vbCrLf & " , conti.NomeConto  "
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Description"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Ref_Nr"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".ImportoDepositi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".ImportoPrelievi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".euroDepositi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".euroPrelievi, NrPr"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".DataReport"
        Stringa_sql &= " FROM  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp
        ' LEFT JOINs keep temp rows that have no matching account or group; for those rows the
        ' joined columns come back null.
        Stringa_sql = Stringa_sql & vbCrLf & " LEFT JOIN Conti ON  " & NomeTemp & ".IDConto = Conti.IdConto"
        Stringa_sql = Stringa_sql & vbCrLf & " left JOIN gruppicoge ON  " & NomeTemp & ".idGruppo = gruppicoge.IDGruppo "
        ' Rows are sorted by traiva, then by aliquota.
        Stringa_sql &= vbCrLf & " order by  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp & ".traiva"
        Stringa_sql = Stringa_sql & vbCrLf & ", " & NomeTemp & ".aliquota"
        Apri_Cs()

        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = Stringa_sql
        ' A copy of the query text is kept in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command01.CommandText
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        .DataGrid2.InitializeLifetimeService()
        Dim source = New BindingSource(Elenco, Nothing)

        .DataGrid2.ReadOnly = False
        .DataGrid2.DataSource = source
        If Not .DataGrid2.DataSource Is Nothing Then
            For Each Column As DataGridViewColumn In .DataGrid2.Columns 'For each column in your datagrid
                ' Sets every bound column to a 10.2-pixel Microsoft Sans Serif font.
                Column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel) 'Set the new font
            Next
        End If

        .DataGrid2.AutoResizeColumns()
        .DataGrid2.AutoResizeRows()
        ' The rows are already in Elenco, so the connection can be closed before the layout is
        ' set.
        Cs_close(cs, Command01)
        FormattaDatagrid()
        ' The grid caption follows Id_LinguaClient: "EN" gets the English text, and any other
        ' value gets the Italian text.
        Select Case Id_LinguaClient
            Case Is = "EN"
                .DataGrid2.Text = "Detailles"
            Case Else
                .DataGrid2.Text = "Dettaglio registrazione"
        End Select

        .DataGrid2.Columns(0).Visible() = False
        .DataGrid2.Columns(1).Visible() = False
        .DataGrid2.Columns(1).Width = 70
        .DataGrid2.Columns(1).HeaderText = "Sez" & vbCrLf & "Iva"

        .DataGrid2.Columns(2).Visible() = False
        .DataGrid2.Columns(2).Width = 70
        .DataGrid2.Columns(2).HeaderText = "Tipo" & vbCrLf & "Iva"
        .DataGrid2.Columns(3).Visible() = False
        .DataGrid2.Columns(3).Visible() = False
        .DataGrid2.Columns(3).HeaderText = "Prog." & vbCrLf & "Fatt."

        .DataGrid2.Columns(4).Visible() = False
        .DataGrid2.Columns(4).Width = 70
        .DataGrid2.Columns(4).HeaderText = "Num." & vbCrLf & "Fatt."

        .DataGrid2.Columns(5).Visible() = False
        .DataGrid2.Columns(5).Width = 90
        .DataGrid2.Columns(5).HeaderText = "Data" & vbCrLf & "Fatt."
        .DataGrid2.Columns(6).Visible() = False
        .DataGrid2.Columns(7).Width = 70
        .DataGrid2.Columns(7).HeaderText = "Aliq." & vbCrLf & "/Art."

        .DataGrid2.Columns(8).Width = 70
        .DataGrid2.Columns(8).HeaderText = "Quota" & vbCrLf & "Detr."

        .DataGrid2.Columns(9).Width = 70
        .DataGrid2.Columns(9).HeaderText = "Tasso" & vbCrLf & "Cambio"

        .DataGrid2.Columns(10).Width = 250
        .DataGrid2.Columns(10).HeaderText = "Budget Item"
        .DataGrid2.Columns(10).Visible = False

        .DataGrid2.Columns(11).Width = 250
        .DataGrid2.Columns(11).HeaderText = "Conto "

        .DataGrid2.Columns(12).Width = 250
        .DataGrid2.Columns(12).HeaderText = "Descrizione"

        .DataGrid2.Columns(13).Visible() = False

        .DataGrid2.Columns(14).Width = 100
        .DataGrid2.Columns(14).HeaderText = "Dare" & vbCrLf & "Valuta"

        .DataGrid2.Columns(15).Width = 100
        .DataGrid2.Columns(15).HeaderText = "Avere" & vbCrLf & "Valuta"
        .DataGrid2.Columns(16).Width = 100
        .DataGrid2.Columns(16).HeaderText = "Dare  €"

        .DataGrid2.Columns(17).Width = 100
        .DataGrid2.Columns(17).HeaderText = "Avere €"
        .DataGrid2.Columns(19).Visible() = False

        ' Amount, rate and deduction columns show two decimals with grouping; the exchange rate
        ' shows four, so 1.23456 is displayed as 1.2346 with the culture's separator.
        .DataGrid2.Columns(14).DefaultCellStyle.Format = "#,##0.00"
        .DataGrid2.Columns(15).DefaultCellStyle.Format = "#,##0.00"
        .DataGrid2.Columns(16).DefaultCellStyle.Format = "#,##0.00"
        .DataGrid2.Columns(17).DefaultCellStyle.Format = "#,##0.00"

        .DataGrid2.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        .DataGrid2.Columns(8).DefaultCellStyle.Format = "#,##0.00"
        .DataGrid2.Columns(9).DefaultCellStyle.Format = "##0.0000"

        .DataGrid2.Columns(14).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .DataGrid2.Columns(15).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .DataGrid2.Columns(16).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .DataGrid2.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .DataGrid2.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .DataGrid2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .DataGrid2.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

    End With
    ' The translation routine runs after the headers above have been set.
    TraduciPForm1DG.TraduciFormDataGrid_I_IvaIntra()
        On Error Resume Next
        ' Clears the row selection; Resume Next covers a grid with no rows.
        Me.DataGrid2.Rows(0).Selected = False
    End Sub

	''' <summary>
	''' Paints columns 9 and 12–18 white and makes them editable, while the other listed columns
	''' stay light yellow and read-only, so color shows the user what can be edited. Resume Next
	''' ignores indexes beyond ColumnCount.
	''' </summary>
	Private Sub FormattaDatagrid()
    On Error Resume Next
    With Me.DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 12 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 9 To 9
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With
        ' The grid itself is set editable so that the per-column ReadOnly flags below decide what
        ' the user can change.
        DataGrid2.ReadOnly = False
        With Me.DataGrid2
            For i = 0 To 8
                .Columns(i).ReadOnly = True
            Next
            For i = 9 To 9
                .Columns(i).ReadOnly = False
            Next
            For i = 10 To 11
                .Columns(i).ReadOnly = True
            Next
            For i = 12 To 18
                .Columns(i).ReadOnly = False
            Next

        End With
    End Sub
End Class
