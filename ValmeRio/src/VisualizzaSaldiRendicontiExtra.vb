' Shows, for the project picked in DcProgetto, the summed amounts of extra-accounting transactions
' grouped by destination and origin project and account, optionally limited to a date range, and
' can copy that grid into Excel. Ridimensiona builds the SQL, loads it into Elenco, binds it to
' DataGrid1 and formats the columns by position. It runs on load, when a project is committed,
' when Enter or Tab is pressed in DcProgetto and when Enter is pressed in DataFine. A double-click
' stores the scroll position and current row in PosStart1 and PosDgv1, so a later Ridimensiona can
' restore the selection. Id_Progetto, sql, cn, cs and rrcd0 are shared with code outside this
' class.
Imports excel=Microsoft.Office.Interop.Excel
Imports stdole
Imports ADODB
Friend Class VisualizzaSaldiRendicontiExtra
	Inherits System.Windows.Forms.Form
    Private Saldo_euro, Ricevuto_euro, Pagato_euro As Double
    ''' <summary>
    ''' Replaced by a new DataTable on each Ridimensiona run and shown through a BindingSource, so
    ''' handlers on the old instance are not carried over.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
    Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
    Private StringaExportDataGrid1 As String
	''' <summary>
	''' PosStart1 holds the first visible row index and PosDgv1 the current row index, both captured
	''' on double-click; Ridimensiona scrolls to the first and reselects the second after reloading.
	''' </summary>
	Private PosStart1 As Double
	Private PosDgv1 As Double
	Dim valida As Boolean
	Dim C_Progetto As Double
	Dim Pagato_locale As Double
	Dim Ricevuto_locale As Double
	Dim Saldo_locale As Double
    Private C_Valuta As Double
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Ignores commits with no selected value; otherwise sets the shared Id_Progetto, so the next
    ''' query filters on the new project, then reloads.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        Else
            Id_Progetto = DcProgetto.SelectedValue
            DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
            Ridimensiona()
        End If
    End Sub
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        With DcProgetto
            ' Selecting all the text lets typing replace the current project name.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' Enter (13) or Tab (9) reloads the grid with the current Id_Progetto; errors from the
        ' reload are ignored.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            Ridimensiona()

        End If
    End Sub
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub

	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        If DataGrid1 Is Nothing Then Exit Sub
        Dim lstring As String
        ' MyXl and xlSheet, used below, are expected to point at the workbook opened by GetExcel
        ' and the ExpForm sheet chosen by FocusSheet.
        Dim NomeFile As String = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(NomeFile)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
		' The whole grid goes through the clipboard and is pasted at A1; only visible columns are
		' copied, so the hidden id columns stay out of the sheet.
		DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A1", System.Reflection.Missing.Value).Activate()
		xlSheet.Paste(System.Reflection.Missing.Value, System.Reflection.Missing.Value)
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
		xlSheet.Cells.EntireColumn.AutoFit()
		xlSheet.Cells.EntireRow.AutoFit()
		' Column A is deleted because the pasted block starts with the grid's row-header cells
		' when the copy mode includes headers.
		xlSheet.Columns("A:A").Select()
		MyXl.Selection.Delete(Shift:=excel.XlDirection.xlToLeft)
		lstring = Me.Name
		GEstisciExcel.SalvaXls(lstring)
    End Sub

	''' <summary>
	''' On Enter the end date is normalised through Formatta_data, but only written back when valid;
	''' the grid reloads either way. The local valida hides the field of the same name.
	''' </summary>
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim val As Short = Asc(eventArgs.KeyChar)
        Dim strData As String
        Dim valida As Boolean
        If val = 13 Then
			If Not IsNt(DataFine.Text) Then
                strData = DataFine.Text
				Formatta_data(strData, valida)
                If valida = True Then

                    DataFine.Text = strData
				End If
			End If
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(val)
		If val = 0 Then
			eventArgs.Handled = True
		End If
	End Sub



    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        ' Nothing happens when no row is current.
        If IsNt(DataGrid1.Rows.Count) Or DataGrid1.CurrentRow Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' Cells(0) is Destinazione; the account id is read by name from the hidden idconto column,
        ' which stays readable although it is not visible.
        If Not (IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value)) Then
            Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            Ripeti = True

            ' After the account form opens, this form hides rather than closes, so its fields,
            ' including the saved row positions, are kept.
            TreatForms.LoadForm("movimenti_contoExtra", True)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Each time the start date gets focus, both date fields are overwritten with the earliest and
    ''' latest datatransazione in partitadoppiaextra, discarding any dates typed before.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        On Error Resume Next
        With cmdByRoyalty
            .CommandType = CommandTypeEnum.adCmdStoredProc
            .CommandTimeout = 0
        End With
        rrcd0.Open("select max(datatransazione) as Datareport from partitadoppiaextra", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' A MIN or MAX query always returns one row, whose value is null when the table is empty;
        ' in that case the field keeps its text.
        If Not IsNt(rrcd0.Fields("DataReport").Value) And rrcd0.EOF = False Then
            DataFine.Text = CDate(rrcd0.Fields("DataReport").Value)
        End If
        rrcd0.Close()
        rrcd0.Open("select min(datatransazione) as Datareport from partitadoppiaextra", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not IsNt(rrcd0.Fields("DataReport").Value) And rrcd0.EOF = False Then
            Datainizio.Text = CDate(rrcd0.Fields("DataReport").Value)

        End If
        rrcd0.Close()
        With Datainizio
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter checks the start date: if invalid, the text is reselected and focus stays; if valid,
    ''' the formatted text is written back and focus moves to DataFine, without reloading.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim val As Short = Asc(eventArgs.KeyChar)

        If val = 13 Then
            If Not IsNt(Datainizio.Text) Then
                val_Data = Datainizio.Text
                Formatta_data(val_Data, valida)
                If Not valida Then

                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()

                Else
                    Datainizio.Text = val_Data
                    Datainizio.Text = val_Data
                    DataFine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(val)
        If val = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    
    Private Sub VisualizzaSaldiRendicontiExtra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Labels are translated first, then the combo is filled so Id_Progetto can be shown by
        ' title, then the grid loads.
        TraduciFormVisualizzaSaldiRendicontiExtra()
        CaricaDcProgettiL()
        Ridimensiona()
    End Sub
    Private Sub CaricaDcProgettiL()

        ' A null Id_Progetto becomes 0, so the later query always has a number to filter on.
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaCB(DcProgetto, sql, "TitoloBreve", "id")


        On Error Resume Next
        ' Shows the title of the current project; any lookup error is ignored and the text is left
        ' as it was.
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

    End Sub
	''' <summary>
	''' Each call rebuilds the grid from scratch; the column order of the SELECT fixes the column
	''' indexes used in the formatting steps below.
	''' </summary>
	Private Sub Ridimensiona()
        On Error Resume Next
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If

        sql = "SELECT     "
        sql = sql + vbCrLf + " progetti_1.TitoloBreve AS Destinazione, "
        sql = sql + vbCrLf + " progetti.TitoloBreve AS Origine, "
        sql = sql + vbCrLf + " conti_1.NomeConto AS NomeDestinazione, "
        sql = sql + vbCrLf + " conti.NomeConto AS NomeOrigine,"
        sql = sql + vbCrLf + " conti_1.ContoReport AS ContoDestinazione,"
        sql = sql + vbCrLf + " conti.ContoReport AS ContoOrigine, "
        ' Importo sums deposits minus withdrawals of the extra rows; e.g. two rows of 100 deposit
        ' and 30 withdrawal give 70 for their group.
        sql = sql + vbCrLf + " SUM(partitadoppiaExtra.EuroDepositi - partitadoppiaExtra.EuroPrelievi) AS [Importo], "
        ' Importo Origine sums the same difference over the partitadoppia row each extra row
        ' points to through IdOrigine = idtransazione.
        sql = sql + vbCrLf + " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [Importo Origine], "
        sql = sql + vbCrLf + " progetti.quotaong,"
        sql = sql + vbCrLf + " partitadoppiaextra.IDConto,"
        sql = sql + vbCrLf + " partitadoppiaExtra.idprogettorendiconto AS IdDestinazione, "
        sql = sql + vbCrLf + " partitadoppia.idprogettorendiconto AS idOrigine"
        sql = sql + vbCrLf + " FROM   partitadoppiaExtra      "
        sql = sql + vbCrLf + " INNER JOIN progetti AS progetti_1  ON progetti_1.ID = partitadoppiaExtra.idprogettorendiconto "
        sql = sql + vbCrLf + " INNER JOIN conti AS conti_1 ON conti_1.IdConto = partitadoppiaExtra.IDConto "
        sql = sql + vbCrLf + " INNER JOIN partitadoppia ON partitadoppiaExtra.IdOrigine = partitadoppia.idtransazione"
        sql = sql + vbCrLf + " INNER JOIN conti            ON conti.IdConto = partitadoppia.IDConto "
        sql = sql + vbCrLf + " INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID "
        sql = sql + vbCrLf + " where "
        ' The project filter uses the shared Id_Progetto, concatenated into the text as a number.
        sql += vbCrLf + " partitadoppiaExtra.idprogettorendiconto = " & Id_Progetto
        ' The date range is applied only when both fields have text; StringaData gives the literal
        ' form the query compares with.
        If Not IsNt(Datainizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql + vbCrLf + " and "
            sql = sql + vbCrLf + " partitadoppiaExtra.datatransazione between " & StringaData(CDate(Datainizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        End If
        ' Both the destination and the origin account must belong to IdMastro 4.
        sql = sql & vbCrLf & " and (conti.IdMastro = 4) And (conti_1.IdMastro = 4)"
        sql += vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppiaExtra.idprogettorendiconto, "
        sql = sql + vbCrLf + " partitadoppia.idprogettorendiconto, "
        sql = sql + vbCrLf + " progetti.TitoloBreve, "
        sql = sql + vbCrLf + " progetti_1.TitoloBreve, "
        sql = sql + vbCrLf + " progetti.quotaong, "
        sql = sql + vbCrLf + " partitadoppiaextra.IDConto, "
        sql = sql + vbCrLf + " conti.NomeConto, "
        sql = sql + vbCrLf + " conti.ContoReport, "
        sql = sql + vbCrLf + " conti_1.NomeConto, "
        sql = sql + vbCrLf + " conti_1.ContoReport"
        sql = sql + vbCrLf + " ORDER BY conti_1.contoreport,progetti_1.titolobreve,progetti.titolobreve"
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' From here on, an error shows its message and execution resumes at the next statement.
        On Error GoTo Errore
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim BS As BindingSource
        BS = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BS

        If Not DataGrid1.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Every reload wraps each header in an auto-filter header cell, since the columns
                ' are regenerated when the data source changes.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        On Error Resume Next

        Me.Cursor = System.Windows.Forms.Cursors.Default
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' Layout: 0 to 5 text columns, 6 and 7 Importo and Importo Origine, 8 quotaong in a narrow
        ' column, 9 to 11 the id columns, hidden below.
        DataGrid1.Columns(0).Width = 200
        DataGrid1.Columns(1).Width = 200
        DataGrid1.Columns(2).Width = 250
        DataGrid1.Columns(3).Width = 250
        DataGrid1.Columns(4).Width = 100
        DataGrid1.Columns(5).Width = 100
        For i = 6 To 7
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        For i = 8 To 8
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 50
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 9 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i
        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next
        ' PosDgv1 starts at 0, so without a prior double-click row 0 is selected; a saved index
        ' past the new row count fails silently under Resume Next.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If

        Exit Sub
' Reached only from the GoTo handler set above.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub


	Private Sub VisualizzaSaldiRendicontiExtra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' Hands control back through TreatForms when the form closes; errors are ignored.
		TreatForms.Back_Form()
	End Sub
	''' <summary>
	''' Hides Excel, then saves through SalvaXls under the form's name and closes the shared
	''' recordsets via Close_rrcd.
	''' </summary>
	Private Sub Salva()
        MyXl.Application.Visible = False
        Dim lstring As String
        lstring = Me.Name
        GEstisciExcel.SalvaXls(lstring)

        Me.Cursor = System.Windows.Forms.Cursors.Default
		Close_rrcd()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        Dim KeyCode As Short = eventArgs.KeyCode
		Select Case KeyCode
			' F12 resets the template and every existing row to 19 pixels, the same height
			' Ridimensiona sets.
			Case System.Windows.Forms.Keys.F12
				DataGrid1.RowTemplate.Height = 19
				For Each r As DataGridViewRow In DataGrid1.Rows
					r.Height = 19
				Next
			Case Else
		End Select
	End Sub


    Private Sub VisualizzaSaldiRendicontiExtra_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        ' The title label spans the whole form width at the top.
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        ' The grid fills the form, leaving 25 pixels on the right and 60 at the bottom.
        DataGrid1.Width = Me.Width - 25 - DataGrid1.Left
        DataGrid1.Height = Me.Height - DataGrid1.Top - 60

    End Sub

    Private Sub TraduciFormVisualizzaSaldiRendicontiExtra()
        On Error Resume Next
        ' Chooses label texts by Id_LinguaClient; any code other than EN, ES, PO or FR gets the
        ' Italian texts.
        Select Case Id_LinguaClient
            Case "EN"
                Me.DatafinetransEtichetta.Text = "To"
                Me.DatainiziotransEtichetta.Text = "From"
                Me.Label1.Text = "Project"
                Me.Label21.Text = "View Balances Extra - Accounting System"

            Case "ES"
                Me.DatafinetransEtichetta.Text = "A"
                Me.DatainiziotransEtichetta.Text = "Del"
                Me.Label1.Text = "Proyecto"
                Me.Label21.Text = "Mostrar saldos extra Contabilidad"
            Case "PO"
                Me.DatafinetransEtichetta.Text = "A"
                Me.DatainiziotransEtichetta.Text = "De"
                Me.Label1.Text = "Projeto"
                Me.Label21.Text = "Exibição Saldos extra de contabilidade"
            Case "FR"
                Me.DatafinetransEtichetta.Text = "Un"
                Me.DatainiziotransEtichetta.Text = "De"
                Me.Label1.Text = "Projet"
                Me.Label21.Text = "Afficher soldes comptabilité importè"
            Case Else
                Me.DatafinetransEtichetta.Text = "Al"
                Me.DatainiziotransEtichetta.Text = "Dal"
                Me.Label1.Text = "Progetto"
                Me.Label21.Text = "Visualizzazione Saldi Rendiconto Extra Contabile"
        End Select
    End Sub
End Class
