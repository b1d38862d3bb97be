' Lists the open differences from a per-workstation movements table and hands the chosen one to
' the customer or supplier schedule form. On load the form hides several other forms by name and
' calls Ridimensiona, which runs the query, binds the rows to DataGrid2 and lays out the columns.
' A double-click on a row stores the client id, transaction id and amount in shared variables and
' sets Option1 from that row. Command1 or Command2 then opens the matching schedule form and hides
' this one. Closing empties templgg and calls Back_Form.
Imports System.Data.Sql
Imports System.Data.SqlClient


Friend Class FrmScadenziarioManuale
    Inherits System.Windows.Forms.Form
    Dim C_Saldo As Decimal
    Dim AccontoPrecedente As Decimal
    ''' <summary>
    ''' Rows returned by the Ridimensiona query; a new table is made on each load, and DataGrid2
    ''' reads it through a BindingSource.
    ''' </summary>
    Public WithEvents primanota As New DataTable
    Dim Command02 As New SqlCommand
    ''' <summary>
    ''' Row index of the current row and of the first visible row, saved from DataGrid2 on
    ''' double-click and in Ridimensiona.
    ''' </summary>
    Dim PosDgv2, PosStart2 As Integer
    ''' <summary>
    ''' Holds the text of the last SQL run by Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    Dim C_Pagamento_Old, NumeroRigaTemp As Double
    Dim Importo_Adesso As Double
    Dim Rata_Pagato As Double ' gestione totale pagato
    Dim Totale_Pagamento As Double ' gestione totale pagato
    Dim Totale_Registrato As Double ' gestione totale pagato
    Dim Rata_Precedente As Double ' gestione totale pagato
    Dim Importo_Residuo As Double ' gestione totale pagato
    Dim ImportoConVirgola As String
    Dim C_Pagamento, N_riga As Double
    Dim NomeTabella As String
    ''' <summary>
    ''' Amount taken from the Saldo cell of the double-clicked row; Command1 passes it on to the
    ''' schedule form.
    ''' </summary>
    Dim Importo As Decimal
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Opens a schedule form filled with the selected row's amount, date and description, so a row
    ''' must have been double-clicked first to set Id_Transizione, Id_Cliente and Importo.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        On Error Resume Next
        If IsNt(Id_Transizione) Then Exit Sub
        If IsNt(Id_Cliente) Then Exit Sub


        'PER CARICARE LA COLLEZIONE PAGAMENTI CLIENTE
        If Option1.Checked = True Then
            'annullo il conto contrario
            Importo = Importo * -1

            ' For customers the stored Importo has already been negated in place, so the field
            ' itself changes sign, not a copy.
            LoadForm("frmScadenziarioManualeCliente", True)

            ' Example: a Saldo of 250.5 reaches the customer form as -250.50, and the same value
            ' reaches the supplier form as 250.50.
            FrmScadenziarioManualeCliente.TotalePagamento.Text = FormatNumber(Importo, 2)
            FrmScadenziarioManualeCliente.DataPagato.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataTransazione").Value
            FrmScadenziarioManualeCliente.Descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
            ' Hidden rather than closed, so FormClosed, which clears templgg and calls Back_Form,
            ' does not run here.
            Me.Hide()

        Else ' PER CARICARE LA COLLEZIONE PAGAMENTI FORNITORE

            LoadForm("frmScadenziarioManualeFornitore", True)

            FrmScadenziarioManualeFornitore.TotalePagamento.Text = FormatNumber(Importo, 2)
            FrmScadenziarioManualeFornitore.DataPagato.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataTransazione").Value
            FrmScadenziarioManualeFornitore.Descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' Needs only a transaction id and opens the customer or supplier form per Option1 without
    ''' filling in any of its fields.
    ''' </summary>
    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        If IsNt(Id_Transizione) Then
            Exit Sub
        End If

        'PER CARICARE LA COLLEZIONE PAGAMENTI CLIENTE

        Select Case Option1.Checked
            Case 1
                LoadForm("frmScadenziarioManualeCliente", True)
                Me.Hide()
            Case Else ' PER CARICARE LA COLLEZIONE PAGAMENTI FORNITORE
                LoadForm("frmScadenziarioManualeFornitore", True)
                Me.Hide()

        End Select

    End Sub
    ''' <summary>
    ''' Double-click selects the row the buttons act on; with On Error Resume Next, a missing
    ''' current row makes these reads fail silently and the earlier values stay.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index



        ' Id_Cliente and Id_Transizione are shared with the rest of the program, and the checks in
        ' Command1 and Command2 read them.
        Id_Cliente = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idContatto").Value
        Id_Transizione = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value

        ' The two totals come from SaldoScadClienti and SaldoScadFornitori and are shown with two
        ' decimals.
        TotaleScadCliente.Text = FormatNumber(SaldoScadClienti, 2)
        TotaleScadFornitore.Text = FormatNumber(SaldoScadFornitori, 2)

        ' RECUPERO L'IMPORTO PER COME VA INSERITO NELLE SCADENZE
        Importo = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value

        ' Column 8 holds the customer schedule balance, hidden in Ridimensiona; a value there sets
        ' the customer option, otherwise the supplier one. The index depends on the column order
        ' of the query.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(8).Value) = False Then
            Option1.Checked = True
        Else
            Option1.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Translates the labels, hides other open forms by name, resets both totals to 0.00 and then
    ''' loads the grid.
    ''' </summary>
    Private Sub FrmScadenziarioManuale_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormFrmScadenziarioManuale()

        If IsLd("PagamentiEmissione3") Then PagamentiEmissione3.Hide()
        If IsLd("correzione_contabilità") Then Correzione_contabilità.Hide()
        If IsLd("i_partita_doppia_ConValuta") Then I_partita_doppia_ConValuta.Hide()
        If IsLd("PagamentiEmissione3") Then PagamentiEmissione3.Hide()
        If IsLd("M_Partitadoppia_errori") Then M_Partitadoppia_errori.Hide()
        If IsLd("IncassoDonorPrivato") Then IncassoDonorPrivato.Hide()
        If IsLd("M_Partitadoppia_errori") Then M_Partitadoppia_errori.Hide()
        If IsLd("PercipientiCorrezione") Then
        End If


        If IsLd("S_Partita_doppia_aa") Then S_Partita_doppia_aa.Hide()
        If IsLd("S_Partita_doppia_aa") Then S_Partita_doppia_aa.Hide()
        If IsLd("S_Partita_doppia_dd") Then S_Partita_doppia_dd.Hide()
        If IsLd("S_Partita_doppia_dd") Then S_Partita_doppia_dd.Hide()

        On Error Resume Next
        On Error Resume Next

        Dim Nomefile As String = "Movimenti" & NomePc
        ' PER CARICARE LA COLLEZIONE PAGAMENTI CLIENTE/FORNITORE


        TotaleScadCliente.Text = FormatNumber(0, 2)
        TotaleScadFornitore.Text = FormatNumber(0, 2)
        On Error Resume Next
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Loads the rows into DataGrid2 and sets headers, widths, alignment and number formats by
    ''' column index.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        On Error Resume Next
        Dim q As String = "Movimenti" & NomePc

        ' Column 0 is NomeSocietà, then every column of the movements table, then the computed
        ' Differenza, so the indexes below follow the table's own column order.
        sql = " SELECT     contatti.NomeSocietà, "
        sql = sql & q & ".*, "
        sql = sql & q & ".Pagato - " & q & ".Incassato - " & q & ".Saldo AS Differenza"
        sql = sql & vbCrLf & " FROM         " & q & " INNER JOIN"
        sql = sql & vbCrLf & " contatti ON " & q & ".IDContatto = contatti.IdContatto"
        ' Keeps only rows where Pagato - Incassato - Saldo is not zero: Pagato 100, Incassato 0,
        ' Saldo 60 gives 40 and the row is shown; Saldo 100 gives 0 and it is left out.
        sql = sql & vbCrLf & " Where (Not (" & q & ".Pagato - " & q & ".Incassato - " & q & ".Saldo = 0))"

        Apri_Cs()
        primanota = New DataTable
        Command02 = cs.CreateCommand()
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        primanota.Clear()
        primanota.Load(Command02.ExecuteReader())
        ' Errors are ignored by On Error Resume Next, so a failed query shows its message here and
        ' the form goes on with an empty or partial table.
        If Err.Number <> 0 Then MsgBox(Err.Description)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim bsPrimanota As BindingSource = New BindingSource(primanota, Nothing)

        ' Editing stays allowed while the auto-filter header cells are installed and is turned off
        ' again after the connection is closed.
        DataGrid2.ReadOnly = False ' PER PERMETTERE IL FILTRO SULL'HEADER
        DataGrid2.DataSource = bsPrimanota
        If DataGrid2.DataSource IsNot Nothing Then
            For Each d As DataGridViewColumn In DataGrid2.Columns
                ' Each header cell is wrapped in an auto-filter cell so the user can filter the
                ' grid by that column's values.
                d.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(d.HeaderCell)
                d.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If
        ' RowTemplate height applies to rows added afterwards, not to rows already bound.
        DataGrid2.RowTemplate.Height() = 19

        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True

        ' When IsNt is true for the row count, the position is saved and the form closes itself.
        If IsNt(DataGrid2.Rows.Count) Then
            On Error Resume Next
            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv2 = 0
            PosDgv2 = DataGrid2.CurrentRow.Index
            Me.Close()
        End If

        With DataGrid2
            ' Starts at 1, but the grid-wide ReadOnly set above already covers column 0.
            For i = 1 To .Columns.Count() - 1
                .Columns.Item(i).ReadOnly = True
            Next
            'Set header names
            .Columns(0).HeaderText = "Nome"
            .Columns(1).HeaderText = "N. Reg."
            .Columns(2).HeaderText = "Data"
            .Columns(7).HeaderText = "Importo"
            .Columns(8).HeaderText = "Saldo " & vbCrLf & "Sc.Cliente"
            .Columns(9).HeaderText = "Saldo " & vbCrLf & "Sc.Forn."
            .Columns(10).HeaderText = "Differenza"

            'Set column widths
            .Columns(0).Width = 450
            .Columns(1).Visible = False
            .Columns(2).Width = 100
            .Columns(3).Visible = False
            .Columns(4).Visible = False
            .Columns(5).Width = 220
            .Columns(6).Visible = False
            .Columns(7).Width = 120 ' importo
            .Columns(8).Visible = False ' Scaced
            .Columns(9).Visible = False ' ScadForn
            ' The last column is hidden whatever its index.
            .Columns(.Columns.Count - 1).Visible = False


            'the numbers shoul be right aligned
            .Columns(1).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            .Columns(2).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleCenter

            .Columns(4).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight

            .Columns(5).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleLeft
            .Columns(6).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight

            .Columns(7).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            .Columns(8).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            .Columns(9).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            .Columns(10).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight

        End With


        ' Four decimals with thousands grouping: 1234.5 shows as 1,234.5000, with separators taken
        ' from the current culture.
        DataGrid2.Columns(7).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(8).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(10).DefaultCellStyle.Format = "#,##0.0000"

        ' Repeats the hiding done in Load, so forms opened in the meantime are hidden each time
        ' the grid is reloaded.
        If IsLd("PagamentiEmissione3") Then PagamentiEmissione3.Hide()
        If IsLd("correzione_contabilità") Then Correzione_contabilità.Hide()
        If IsLd("i_partita_doppia_ConValuta") Then I_partita_doppia_ConValuta.Hide()
        If IsLd("PagamentiEmissione3") Then PagamentiEmissione3.Hide()
        If IsLd("M_Partitadoppia_errori") Then M_Partitadoppia_errori.Hide()
        If IsLd("IncassoDonorPrivato") Then IncassoDonorPrivato.Hide()
        If IsLd("M_Partitadoppia_errori") Then M_Partitadoppia_errori.Hide()
        If IsLd("PercipientiCorrezione") Then
        End If

        If IsLd("S_Partita_doppia_aa") Then S_Partita_doppia_aa.Hide()
        If IsLd("S_Partita_doppia_aa") Then S_Partita_doppia_aa.Hide()
        If IsLd("S_Partita_doppia_dd") Then S_Partita_doppia_dd.Hide()
        If IsLd("S_Partita_doppia_dd") Then S_Partita_doppia_dd.Hide()
    End Sub

    ''' <summary>
    ''' Errors are ignored, so a failed delete on templgg still lets Back_Form run.
    ''' </summary>
    Private Sub FrmScadenziarioManuale_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Close_rrcd()
        ' Removes every row of templgg through cnn, not through the cs connection the grid query
        ' used.
        cnn.Execute("Delete * from templgg")

        Back_Form()
    End Sub

    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub
        ' F12 resets the template row height to 19, the same value Ridimensiona sets; other keys
        ' do nothing.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height() = 19
        Else

        End If
    End Sub

    ''' <summary>
    ''' Sets the texts of three labels and of Option1 from Id_LinguaClient.
    ''' </summary>
    Private Sub TraduciFormFrmScadenziarioManuale()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label10.Text = "Balance Debitors Ri.Ba. Excluded"
                Label11.Text = "Balance Creditors"
                Label21.Text = "Timetable Deb/Credits"
                Option1.Text = "Debitors"

            Case "ES"
                Label10.Text = "Equilibrio Debitors Ri.Ba. Excluidos"
                Label11.Text = "Balance Provedore"
                Label21.Text = "Programación"
                Option1.Text = "Créditos por fecha"
            Case "PO"
                Label10.Text = "Balanço Ri.Ba. cliente excluídos"
                Label11.Text = "Saldo Balanço Credores"
                Label21.Text = "Períodos de pagamento"
                Option1.Text = "Programação Cliente"
            Case "FR"
                Label10.Text = "Solde Ri.Ba. annexe à la clientèle exclu"
                Label11.Text = "Balance Créancier"
                Label21.Text = "Calendrier"
                Option1.Text = "Calendrier clientèle"
            ' Any code other than EN, ES, PO or FR, an empty one included, gets the Italian texts.
            Case Else
                Label10.Text = "Saldo Scadenziario Cliente Ri.Ba. escluse"
                Label11.Text = "Saldo Scadenziario Fornitore"
                Label21.Text = "Scadenziario"
                Option1.Text = "Scadenziario Clienti"
        End Select


    End Sub

End Class
