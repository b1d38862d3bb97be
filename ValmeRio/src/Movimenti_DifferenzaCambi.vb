Imports System.Data.SqlClient
Imports ADODB
Partial Friend Class Movimenti_DifferenzaCambi
	Inherits System.Windows.Forms.Form
Private Saldo_euro As Double
Private Ricevuto_euro As Double
Private Pagato_euro As Double
Private i As Integer
    ''' <summary>
    ''' One command object is shared by the grid queries: Ridimensiona replaces it with a new
    ''' command from cs each time, runs it, then disposes it.
    ''' </summary>
    Private Command01 As New SqlCommand
''' <summary>
''' PosDgv1 is the index of the grid row to select after a reload, and PosStart1 is the row scrolled
''' to the top; Ridimensiona reads both and nothing here assigns them.
''' </summary>
Private PosDgv1 As Integer
Private PosStart1 As Integer
''' <summary>
''' Holds the exact SQL text of the query that last filled DataGrid1.
''' </summary>
Private StringaExportDataGrid1 As String
''' <summary>
''' Branch id used as a grid filter; handlers set it to 0 to drop the filter.
''' </summary>
Private C_Sede As Double
Private Pagato_locale As Double
Private Ricevuto_locale As Double
Private Saldo_locale As Double
''' <summary>
''' Currency id used to filter both the grid and the totals; handlers set it to 0 to drop the
''' filter.
''' </summary>
Private C_Valuta As Double
Private Posizione_datagr As Double
Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

''' <summary>
''' Fills the four total labels with debit and credit sums for the current project, currency and
''' date range. It opens the recordset rrcd0, reads its single aggregate row, and releases it
''' through Close_rrcd. The branch filter is not part of this query, so the totals can differ from
''' the rows shown in the grid.
''' </summary>
Private Sub Calcola_totali()
        Dim DataFiltro As Date
        ' ImportoDepositi and ImportoPrelievi are summed as the local-currency debit and credit,
        ' and DareRendiconto and AvereRendiconto as the reporting-currency debit and credit.
        sql = "Select sum(ImportoDepositi) as LocaleDare, sum(ImportoPrelievi) as LocaleAvere, sum(DareRendiconto) as EuroDare,  sum(AvereRendiconto) as EuroAvere from " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".idprogettorendiconto = " & Id_Progetto
        ' The date range is applied only when IsNt is false for both boxes, so filling in just one
        ' date leaves the totals unfiltered by date.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione between "
            DataFiltro = CDate(DataInizio.Text)
            sql = sql & StringaData(DataFiltro)
            DataFiltro = CDate(DataFine.Text)
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(DataFiltro)
        End If
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta = " & C_Valuta
        End If
        ' If opening fails, the message is shown and Resume Next continues at the next statement,
        ' which switches to Resume Next. The reads and Close_rrcd that follow then run with their
        ' errors ignored.
        On Error GoTo Errore_Reindex
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        rrcd0.MoveFirst()
        ' Two decimals with IncludeLeadingDigit False, so a sum of 0.5 shows as ".50" and 1234.5
        ' as "1,234.50" under the usual grouping. If a sum comes back NULL because no rows
        ' matched, the conversion fails, the error is skipped, and the label keeps its previous
        ' text.
        s_Dare_locale.Text = FormatNumber(rrcd0.Fields("LocaleDare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        S_Avere_Locale.Text = FormatNumber(rrcd0.Fields("LocaleAvere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        s_Dare_euro.Text = FormatNumber(rrcd0.Fields("eurodare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        S_Avere_Euro.Text = FormatNumber(rrcd0.Fields("euroavere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        Close_rrcd()
        Exit Sub
Errore_Reindex:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		Close()
	End Sub
	''' <summary>
	''' Clears the project, currency and branch filters and reloads the grid; the total labels are
	''' not recomputed here.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Id_Progetto = 0
		C_Valuta = 0
        DataCombo2.Text = ""
		C_Sede = 0
        DataCombo3.Text = ""
		Ridimensiona()
	End Sub
    
    ''' <summary>
    ''' A committed currency choice updates C_Valuta, reloads the grid and recomputes the totals,
    ''' then moves focus to the branch box.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

		If DataCombo2.SelectedValue Is Nothing Then
			Exit Sub
		End If
		On Error Resume Next
        C_Valuta = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		Ridimensiona()
        Calcola_totali()
        DataCombo3.Focus()
		
	End Sub
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        DataCombo2.Select(0, Len(DataCombo2.Text))
	End Sub
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		' Enter (13) or Tab (9) is swallowed, the grid is reloaded with the current filters, and
		' focus moves to the branch box.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			Ridimensiona()
            DataCombo3.Focus()
			
		End If
	End Sub
    ''' <summary>
    ''' Delete clears only the currency filter and reloads the grid; the totals keep their previous
    ''' values until Calcola_totali runs again.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
            Ridimensiona()
		End If
	End Sub
    ''' <summary>
    ''' A committed branch choice sets C_Sede and reloads the grid; totals are not affected because
    ''' Calcola_totali has no branch filter.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted

		If DataCombo3.SelectedValue Is Nothing Then
			Exit Sub
		End If
		On Error Resume Next
        C_Sede = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		Ridimensiona()
        DataGrid1.Focus()
		
	End Sub
	''' <summary>
	''' Entering the box resets C_Sede to 0 and shows "Seleziona", so the branch filter is dropped
	''' as soon as the box gets focus. The grid is not reloaded until a selection is committed or
	''' Enter/Tab is pressed.
	''' </summary>
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        DataCombo3.Text = "Seleziona"
        C_Sede = 0
        DataCombo3.Select(0, Len(DataCombo3.Text))
	End Sub
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
            Ridimensiona()
            DataGrid1.Focus()
		End If
	End Sub
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Sede = 0
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' After a project is chosen, its short title is read back from the progetti table and the grid
    ''' is reloaded. The currency and branch lists are not refilled here; Load built them for the
    ''' project that was current then.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        If DcProgettoL.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Id_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        If Not IsNt(Id_Progetto) Then
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Fills the project box with only those projects that have at least one row in the ledger
    ''' table named by NomeContabilità. It then shows the title of the current Id_Progetto, which is
    ''' set to 0 first when IsNt reports it empty.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        If IsNt(Id_Progetto) Then
            Id_Progetto = 0
        End If
        sql = "Select id,titolobreve from progetti "
        ' The inner join removes projects with no ledger rows, and the GROUP BY turns the many
        ' joined rows of each project back into one entry.
        sql = sql & vbCrLf & " inner join " & NomeContabilità & " on progetti.id = " & NomeContabilità & ".idprogettorendiconto"
        sql = sql & vbCrLf & " group by id,titolobreve"
        sql = sql & vbCrLf & " order by titolobreve"
        CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
        On Error Resume Next
        ' Errors are ignored here, so if CaricaValore finds no title for the id, the box text is
        ' left as it was.
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
    End Sub
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        If IsNt(Id_Progetto) Then
            Id_Progetto = 0
        End If
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        With DcProgettoL
            .Select(0, Len(DcProgettoL.Text))
        End With
    End Sub
    ''' <summary>
    ''' Only Enter reloads the grid in this box, and only when a project is set; Tab keeps its
    ''' normal focus behaviour.
    ''' </summary>
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If Not IsNt(Id_Progetto) Then
                Ridimensiona()
            End If
        End If
    End Sub
    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        ' Delete without Shift clears the project filter and reloads the grid, which then covers
        ' all projects.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_Progetto = 0
            Ridimensiona()
        End If
    End Sub
	''' <summary>
	''' Keeps the grid 19 pixels narrower than the form and stretches the title label across the
	''' full width at the top.
	''' </summary>
	Private Sub Movimenti_DifferenzaCambi_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next
        DataGrid1.Width = Me.Width - 19
		Label21.Width = Me.Width
        ' Height is not in the BoundsSpecified mask, so the 0 passed for height leaves the label's
        ' height unchanged.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub
    ''' <summary>
    ''' Startup order matters: the ledger table name must be set before any query is built. Then
    ''' come the translation, the project list, the currency and branch lists for the current
    ''' project, the grid, and finally the totals.
    ''' </summary>
    Private Sub Movimenti_DifferenzaCambi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Posizione_datagr = 0
        C_Valuta = 0
        ' The ledger table name defaults to partitadoppiaValuta when no other name is set; every
        ' query built on this form uses it.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "partitadoppiaValuta"
        End If
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormMovimenti_DifferenzaCambi()
        CaricaDcProgettiL()
        ' Builds the currency list from the IdValuta values actually used in the ledger. It is
        ' limited to the current project when one is set. The left join keeps currencies that have
        ' no row in valute, which then appear with an empty description.
        TblInput = " SELECT  " & NomeContabilità & ".IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " FROM " & NomeContabilità & "  left JOIN"
        TblInput = TblInput & " valute ON valute.Id = " & NomeContabilità & ".IdValuta"
        If Not IsNt(Id_Progetto) Then
            TblInput = TblInput & " where "
            TblInput = TblInput & " " & NomeContabilità & ".idprogettorendiconto=" & Id_Progetto
        End If
        TblInput = TblInput & " GROUP BY " & NomeContabilità & ".IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " valute.Descrizione"
        CaricaCB(DataCombo2, TblInput, "Descrizione", "idValuta")
        On Error Resume Next
        ' The branch list always filters on the current Id_Progetto, even when it is 0, and lists
        ' each IdSedecompetenza once with its city.
        CaricaCB(DataCombo3, "SELECT  P.IdSedecompetenza,E.Città FROM " & NomeContabilità & " As P " &
                     "  LEFT JOIN ElencoSedi AS E ON P.IdSedeCompetenza = E.IdSede where P.idprogettorendiconto=" & Id_Progetto & " group by  P.IdSedecompetenza, E.Città ORDER BY E.Città",
                     "Città", "IdSedecompetenza")
        On Error Resume Next
        Ridimensiona()
        On Error Resume Next
        If Posizione_datagr > 1 Then
        End If
        ' Totals are computed last, using the same project, currency and date values that the grid
        ' has just used.
        Calcola_totali()
    End Sub
    ''' <summary>
    ''' Reloads DataGrid1 from the ledger table with the current project, branch, currency and date
    ''' filters. It then restores the column layout, headers and selection. Every filter change on
    ''' the form goes through here, and all errors are ignored throughout.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        Dim DataFiltro As Date
        ' Before reading, NULL Spunta values in partitadoppia are set to 0, limited to the current
        ' project when one is set.
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idprogettorendiconto = " & Id_Progetto
        End If
        cn.Execute(sql)
        sql = "SELECT "
        sql = sql & vbCrLf & " P.IDTransazione,"
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.Datareport, "
        sql = sql & vbCrLf & " P.NumeroTransazione, "
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.Ref_Nr, "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.ImportoDepositi, "
        sql = sql & vbCrLf & " P.ImportoPrelievi, "
        sql = sql & vbCrLf & " P.DareRendiconto, "
        sql = sql & vbCrLf & " P.AvereRendiconto, "
        sql = sql & vbCrLf & " P.TassoCambio, "
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto, "
        ' A Spunta of 1 or -1 becomes a true bit and anything else becomes false, so -1 shows as
        ' checked and 0 as unchecked in the grid.
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql = sql & vbCrLf & " P.IdSede, "
        sql = sql & vbCrLf & " E.Città, "
        sql = sql & vbCrLf & " P.seziva "
        sql = sql & vbCrLf & " FROM "
        ' All joins are LEFT, so ledger rows lacking a currency, project or branch match still
        ' appear, with empty descriptive columns.
        sql = sql & vbCrLf & " ((" & NomeContabilità & " AS P LEFT JOIN Valute AS V ON P.IdValuta = V.Id) "
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID) "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSedecompetenza = E.IdSede "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " P.idprogettorendiconto = " & Id_Progetto
        End If
        If Not IsNt(C_Sede) Then
            ' The first filter added opens the WHERE clause and later ones are joined with AND.
            ' For example, project 5 and currency 3 give "where P.idprogettorendiconto = 5 and
            ' (P.idValuta = 3)".
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            sql = sql & vbCrLf & " (  P.idsedeamm = " & C_Sede & ")"
        End If
        If Not IsNt(C_Valuta) Then
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & "and "
            End If
            sql = sql & vbCrLf & "  (  P.idValuta = " & C_Valuta & ")"
        End If
        ' A row passes the date filter when either its transaction date or its report date falls
        ' inside the range; both ends are inclusive because BETWEEN is used.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " p.datatransazione between "
            DataFiltro = CDate(DataInizio.Text)
            sql = sql & StringaData(DataFiltro)
            DataFiltro = CDate(DataFine.Text)
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(DataFiltro)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Or "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " p.DataReport between "
            DataFiltro = CDate(DataInizio.Text)
            sql = sql & StringaData(DataFiltro)
            DataFiltro = CDate(DataFine.Text)
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(DataFiltro)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
        End If
        sql = sql & vbCrLf & " ORDER BY P.DataTransazione, P.NumeroTransazione"
        Apri_Cs()
        Dim dataTable1 As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        dataTable1.Clear()
        ' DataTable.Load reads the whole result before returning, so the grid keeps its rows after
        ' the command and connection are closed below.
        dataTable1.Load(Command01.ExecuteReader())
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim ba As BindingSource = New BindingSource(dataTable1, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = ba
        If DataGrid1.DataSource IsNot Nothing Then
            For Each dataGridViewColumn As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell built from the original
                ' header, so the user can filter column values from the headers.
                dataGridViewColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dataGridViewColumn.HeaderCell)
                dataGridViewColumn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        ' The grid is set to read-only after binding, and each column is set again below.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        On Error Resume Next
		For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
		Next 
		' Columns follow the SELECT order: 0 IDTransazione, 1–2 the two dates, 3 number, 4
		' description, 5 Ref_Nr, 6 IdValuta, 7 currency name, 8–11 amounts, 12 rate, 13 project,
		' 14 Spunta, 15 IdSede, 16 city, 17 seziva. Adding or moving a selected field shifts every
		' index used here.
		DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 90
		DataGrid1.Columns(2).Width = 90
		DataGrid1.Columns(3).Width = 70
		DataGrid1.Columns(4).Width = 250
		DataGrid1.Columns(5).Visible = False
		DataGrid1.Columns(6).Visible = False
		DataGrid1.Columns(7).Width = 70
		
		DataGrid1.Columns(8).HeaderText = "Dare in Valuta"
        
		DataGrid1.Columns(9).HeaderText = "Avere in Valuta"
		DataGrid1.Columns(10).HeaderText = "Dare "
		DataGrid1.Columns(11).HeaderText = "Avere "
		
		
		DataGrid1.Columns(12).Width = 70
        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Width = 70
        DataGrid1.Columns(15).Visible = False
		DataGrid1.Columns(16).Width = 160
		DataGrid1.Columns(17).Visible = False
		
		DataGrid1.Columns(18).Visible = False
        ' The four amount columns and the rate column are right-aligned; columns 10 and 11 are
        ' then widened again to 140 below.
        For i = 8 To 11
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 12 To 12
            DataGrid1.Columns(i).Width = 70
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid1.Columns(10).Width = 140
		DataGrid1.Columns(11).Width = 140
     
        On Error Resume Next
        ' Clears the automatic selection of the first row. When PosDgv1 is set, the view scrolls
        ' to PosStart1 and only row PosDgv1 is selected.
        DataGrid1.Rows(0).Selected = False
		
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
        End If
        ' Column header texts are translated after the layout is set, so they replace the Italian
        ' headers assigned above.
        TraduciPFormsCondDG_14.TraduciFormDataGrid_movimenti_DifferenzaCambi()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	''' <summary>
	''' On close, Id_conto is reset to 0 and Back_Form is called, with errors ignored.
	''' </summary>
	Private Sub Movimenti_DifferenzaCambi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
        Id_conto = 0
        Back_Form()
	End Sub
	''' <summary>
	''' An empty choice is ignored; otherwise the language box is hidden and the labels are
	''' translated again.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		If ComboLingua.Text = "" Then
			Exit Sub
		End If
		ComboLingua.Visible = False
		TraduciFormMovimenti_DifferenzaCambi()
	End Sub
	''' <summary>
	''' Each time the box gets focus, it is refilled with the three language codes and shows the
	''' value that F_Lingua returns, all selected.
	''' </summary>
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
		
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(ComboLingua.Text))
        End With
        
	End Sub
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If ComboLingua.Text = "" Then
				Exit Sub
			End If
			ComboLingua.Visible = False
			TraduciFormMovimenti_DifferenzaCambi()
		End If
	End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
	''' <summary>
	''' Label texts are chosen by Id_LinguaClient. Any code not listed, including IT, falls to the
	''' Italian texts in Case Else.
	''' </summary>
	Private Sub TraduciFormMovimenti_DifferenzaCambi()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
                Label13.Text = "Debit"
                Label14.Text = "Credit"
                Label2.Text = "Period"
				Label21.Text = "Accounting records Exchange Differences"
				Label3.Text = "Project"
				Label4.Text = "Curr"
				Label5.Text = "Amount"
                Label6.Text = "Branch"
            Case "ES"
                Label13.Text = "Débito"
                Label14.Text = "Crédito"
                Label2.Text = "Período"
                Label21.Text = "Registros contables"
                Label3.Text = "Proyecto"
                Label4.Text = "Moeda"
                Label5.Text = "Quantia"
                Label6.Text = " Filial"
            Case "PO"
                Label13.Text = "Débito"
                Label14.Text = "Crédito"
                Label2.Text = "Período"
                Label21.Text = "Transacções contábeis"
                Label3.Text = "Projeto"
                Label4.Text = "Divisa"
                Label5.Text = "Cantidad"
                Label6.Text = "Rama"
            Case "FR"
                Label13.Text = "Débit"
                Label14.Text = "Crédit"
                Label2.Text = "Période"
                Label21.Text = "Mouvements Comptables"
                Label3.Text = "Projet"
                Label4.Text = "Dev"
                Label5.Text = "Montant"
                Label6.Text = "Oficine"
            Case Else
                Label13.Text = "Dare" 'Debito
                Label14.Text = "Avere" 'Credito
                Label2.Text = "Periodo"
                Label21.Text = "Movimenti Contabili Differenze Cambio"
                Label3.Text = "Progetto"
                Label4.Text = "Val"
                Label5.Text = "Importo"
                Label6.Text = "Sede"
        End Select
	End Sub
End Class
