' Lists suppliers with their summed debts, summed scheduled payments and the scheduled amount
' still unpaid, filtered by contact type and by company name. Ridimensiona builds the query,
' reloads the grid and restores the earlier scroll and selection; it runs on load, when a combo
' choice is committed and after every key release in Nome. A grid click stores the row positions
' in form fields and sets the shared Id_Fornitore. Command1 and Command2 read that value to open
' another form and hide this one.
Option Strict Off
Option Explicit On

Friend Class FrmCercaErroriFornitori
	Inherits System.Windows.Forms.Form

    Dim C_Saldo As Decimal
    Dim Command03 As New SqlClient.SqlCommand
	Dim PosDgv3 As Integer
	Dim PosStart3 As Integer
	Dim StringaExportDataGrid3 As String
	Dim valida As Boolean
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Acts only when IsNt(Id_Fornitore) is False. A grid click sets Id_Fornitore beforehand. Hide
    ''' keeps this form alive, so FormClosed and Back_Form do not run here.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Id_Fornitore) = False Then
            LoadForm("frmFornitoriDebiti", True)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same guard as Command1, written as an early exit, and then opens the payment
    ''' schedule form.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Id_Fornitore) = True Then
            Exit Sub
        End If

        LoadForm("VisualizzaScadenziarioFornitori", True)
        Me.Hide()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Call Me.Close()
    End Sub


    ''' <summary>
    ''' An empty selection leaves the grid unchanged. Otherwise the grid is reloaded with the new
    ''' type filter, and focus moves to Nome so typing can narrow the list further.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        Ridimensiona()
        Nome.Focus()
        Me.Cursor = Cursors.Default


    End Sub


    ''' <summary>
    ''' Saves the scroll position and the row index that Ridimensiona restores after each reload.
    ''' PosDgv3 is reset to 0 first, so if reading CurrentRow fails under Resume Next, a stale index
    ''' is not kept.
    ''' </summary>
    Private Sub DataGrid3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid3.Click
        If IsNt(DataGrid3.Rows.Count) = True Then
            Exit Sub
        End If

        On Error Resume Next
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        Id_Fornitore = DataGrid3.Rows.Item(DataGrid3.CurrentRow.Index).Cells(
            "idFornitore").Value
    End Sub

    Private Sub FrmCercaErroriFornitori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormFrmCercaErroriFornitori()
        ' The combo shows TipoAnagrafe and returns idTipoAnagrafica. Type 1 and types 14 to 16 are
        ' left out of the list.
        CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica where idtipoanagrafica > 1 and not idtipoanagrafica between 14 and 16  ORDER BY TipoAnagrafica.TipoAnagrafe",
                                       "TipoAnagrafe", "idTipoAnagrafica")
        ' Errors from the schedule check or from the first load are skipped, so the form still
        ' opens.
        On Error Resume Next
        On Error Resume Next
        CalcolaScadenze.ControllaScadenziari()
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Rebuilds the SQL text from the current filters, runs it, binds the result and formats the
    ''' columns. Any error is reported in a message box.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error GoTo ErroreRidimensiona
        TblInput3 = "SELECT  "
        TblInput3 = TblInput3 & " FornitoriDebiti.idFornitore, "
        TblInput3 = TblInput3 & " contatti.NomeSocietà, "
        TblInput3 = TblInput3 & " SUM(FornitoriDebiti.ImportoDebito) AS Debiti,"
        TblInput3 = TblInput3 & " SUM(FornitoriPagamenti.ImportoPagamento) AS Scadenze,"
        ' Gives scheduled minus paid. For example, 500 scheduled and 300 paid gives 200. Debts
        ' with no payment rows give NULL in both payment columns.
        TblInput3 = TblInput3 & " (SUM(FornitoriPagamenti.ImportoPagamento)-SUM(FornitoriPagamenti.ImportoPagato)) AS Pagato"
        TblInput3 = TblInput3 & " FROM  FornitoriDebiti   "
        TblInput3 = TblInput3 & " inner join contatti"
        TblInput3 = TblInput3 & " ON contatti.IdContatto = FornitoriDebiti.IDFornitore"
        ' Payments are summed per IdDebito before the join, so each debt meets at most one row.
        ' Without this, a debt of 100 with two payment rows would be counted as 200 in Debiti.
        TblInput3 = TblInput3 & " left join (SELECT IdDebito, SUM(ImportoPagamento) AS ImportoPagamento, SUM(ImportoPagato) AS ImportoPagato FROM FornitoriPagamenti GROUP BY IdDebito) AS FornitoriPagamenti"
        TblInput3 = TblInput3 & " on FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"

        ' The type filter is added only for a numeric combo value, and its value is concatenated
        ' into the text.
        If IsNumeric(DataCombo1.SelectedValue) = True AndAlso IsNt(DataCombo1.SelectedValue) = False Then
            TblInput3 = TblInput3 & " where contatti.IdTipoAnagrafica =" & DataCombo1.SelectedValue
        End If


        If Nome.Text <> "" Then



            ' Starts the name condition with "where" when no type filter exists, and with "and"
            ' when one does. The InStr test relies on no earlier part of the text containing
            ' lowercase "where".
            If InStr(1, TblInput3, "where") <> 0 Then

            Else
                TblInput3 = TblInput3 & " where "
                GoTo e
            End If

            TblInput3 = TblInput3 & " and "
e:
            TblInput3 = TblInput3 & " contatti.NomeSocietà like @NomeSocieta"
        End If



        TblInput3 = TblInput3 & " GROUP BY "
        TblInput3 = TblInput3 & " FornitoriDebiti.idFornitore, "
        TblInput3 = TblInput3 & " contatti.NomeSocietà"
        TblInput3 = TblInput3 & " ORDER BY contatti.NomeSocietà"

        Apri_Cs()

        SaldiFornitori = New System.Data.DataTable()
        Command03 = cs.CreateCommand
        Command03.CommandText = TblInput3
        ' Wraps the typed text in % signs so it matches anywhere in the name. For example, "ros"
        ' finds "Rossi".
        If Nome.Text <> "" Then
            Command03.Parameters.AddWithValue("@NomeSocieta", "%" & Nome.Text & "%")
        End If
        StringaExportDataGrid3 = Command03.CommandText
        SaldiFornitori.Clear()


        SaldiFornitori.Load(Command03.ExecuteReader)
        Command03.Dispose()

        DataGrid3.InitializeLifetimeService()


        ' Each column header is replaced with an auto-filter header cell, and every reload does
        ' this again for the new columns.
        Dim SourceDataGrid03 As New BindingSource(SaldiFornitori, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = SourceDataGrid03
        If Not DataGrid3.DataSource Is Nothing Then

            For Each column As DataGridViewColumn In DataGrid3.Columns

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid3.RowTemplate.Height = 19
        Cs_close(cs, Command03)
        ' The loop starts at 1 and leaves column 0 out, though the whole grid is already
        ' read-only.
        DataGrid3.ReadOnly = True

        On Error Resume Next
        With DataGrid3

            For i = 1 To .Columns.Count - 1
                .Columns.Item(i).ReadOnly = True
            Next i


            ' Column indexes follow the SELECT order: 0 idFornitore, 1 NomeSocietà, 2 Debiti, 3
            ' Scadenze, 4 Pagato.
            .Columns.Item(0).HeaderText = "idCreditore"
            .Columns.Item(1).HeaderText = "Creditore"
            .Columns.Item(2).HeaderText = "  Debiti"
            .Columns.Item(3).HeaderText = "  Saldo" & vbCrLf & "Scadenziario"
            .Columns.Item(4).HeaderText = "  Differenza"

            .Columns.Item(0).Visible = False
            .Columns.Item(1).Width = 280
            .Columns.Item(2).Width = 120
            .Columns.Item(3).Width = 120
            .Columns.Item(4).Width = 120

            .Columns.Item(5).Visible = False

            .Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With

        ' Amounts are shown with thousands separators and four decimals. For example, 1234.5 is
        ' shown as 1,234.5000.
        DataGrid3.Columns.Item(2).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid3.Columns.Item(3).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid3.Columns.Item(4).DefaultCellStyle.Format = "#,##0.0000"


        On Error Resume Next

        ' Restores the saved scroll position and selection. If the new result has fewer rows, the
        ' out-of-range index errors are skipped.
        DataGrid3.FirstDisplayedScrollingRowIndex = PosStart3
        DataGrid3.Rows.Item(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid3.Rows.Item(0).Selected = False

        DataGrid3.Rows.Item(PosDgv3).Selected = True
        Exit Sub
ErroreRidimensiona:
        ' Shows the error text and then closes the connection and command, ignoring any further
        ' errors.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        On Error Resume Next
        Cs_close(cs, Command03)
    End Sub

    Private Sub FrmCercaErroriFornitori_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    ''' <summary>
    ''' Runs the whole query again after every key release, including navigation keys.
    ''' </summary>
    Private Sub Nome_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Nome.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Call Ridimensiona()
    End Sub

    Private Sub DataGrid3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid3.KeyUp
        On Error Resume Next

        If DataGrid3 Is Nothing Then
            Exit Sub
        End If


        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then


            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid3.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid3.Rows
                r.Height = 19
            Next

        Else
        End If
    End Sub

    ''' <summary>
    ''' Sets the captions from Id_LinguaClient. Any code other than EN, ES, PO or FR falls to the
    ''' Italian captions.
    ''' </summary>
    Private Sub TraduciFormFrmCercaErroriFornitori()
        Dim Linguka As String
        On Error Resume Next
        Linguka = Id_LinguaClient
        Select Case Linguka
            Case "EN"
                Command1.Text = "Edit"
                Label1.Text = "Company Name"
                Label21.Text = "Errors in Outstanding Balances"
                Label9.Text = "Balance"
                Label2.Text = "Contract Kind"
            Case "ES"
                Command1.Text = "Enmendar"
                Label1.Text = "Nombre de la empresa"
                Label21.Text = "Errores en Sobresaliente B"
                Label9.Text = "Plazos de Balance"
                Label2.Text = "Tipo contrato"
            Case "PO"
                Command1.Text = "Correção"
                Label1.Text = "Nome da empresa"
                Label21.Text = "Erros horários"
                Label9.Text = "Balanza Programação"
                Label2.Text = "Tipo contrato"
            Case "FR"
                Command1.Text = "Correction"
                Label1.Text = "Nom de l'entreprise"
                Label21.Text = "Erreurs horaires"
                Label9.Text = "Solde d'équilibre"
                Label2.Text = "Type de contrat"
            Case Else
                Command1.Text = "Correzione"
                Label1.Text = "Nome azienda"
                Label21.Text = "Errori Scadenziari"
                Label9.Text = "Saldo Scadenze"
                Label2.Text = "Tipo contratto"
        End Select
    End Sub


End Class
