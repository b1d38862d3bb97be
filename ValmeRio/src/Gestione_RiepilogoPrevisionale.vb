' Loads a per-account summary that sets one budget column of the project's budget table against
' yearly forecast totals, and shows it in a read-only, filterable grid. The Load handler reads the
' project id, revision and budget table name from VariabiliComuni, builds the SQL into
' VariabiliComuni.sql, fills the Budget table and binds it through a BindingSource.
' Double-clicking a row passes its account code through the shared FiltroConto to the forecast
' form, if that form is loaded. F12 clears the grid's column filters.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataGridView
Friend Class Gestione_RiepilogoPrevisionale

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Filled by Load from the summary query and replaced with a new table on each load.
    ''' </summary>
    Public WithEvents Budget As New System.Data.DataTable
    Dim Command02 As New SqlCommand
    ''' <summary>
    ''' Set on double-click to the index of the selected row.
    ''' </summary>
    Dim PosDgv2 As Integer
    ''' <summary>
    ''' Set on double-click to the index of the first visible row.
    ''' </summary>
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Keeps the SQL text of the last load.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index

        ' Runs only when the forecast form is loaded: the account code goes into the shared
        ' FiltroConto, then that form filters and takes focus.
        If IsLd("gestione_Previsionaleanno") Then
            FiltroConto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("contoreport").Value
            Gestione_PrevisionaleAnno.DataGridFiltra()
            Gestione_PrevisionaleAnno.DataGridAtt.Focus()
        End If


    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = Keys.F12 Then
            ' Undoes the auto-filter header cells set up in Load and puts every row back to the
            ' template height of 19.
            DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid2)
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If

    End Sub
    Private Sub Gestione_RiepilogoPrevisionale_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim bs As BindingSource
        Dim Id_Progetto As Double = VariabiliComuni.Id_Progetto
        Combo2.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))

        ' If either budget check fails, Load stops here and the grid stays unbound.
        If VerificaBudget(Id_Progetto) = False Then Exit Sub
        VariabiliComuni.N_revisione = Seleziona_revisione(Id_Progetto)

        VariabiliComuni.Nome_tabella = F_TabBudget(VariabiliComuni.Id_Progetto)

        If VerificaBudgetNome(VariabiliComuni.Nome_tabella) = False Then
            MsgBox(S_NoBudget)
            Exit Sub
        End If

        TraduciFormGestione_RiepilogoPrevisionale()

        VariabiliComuni.sql = "Select "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.contoreport,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.nomeconto,"

        ' The revision picks which budget column is summed. For example, revision 3 gives
        ' sum(BudgetRevised3) as Budget. Revision 1 is aliased BudgetApproved. Any other value
        ' uses BudgetApproved when the report currency is 1001, otherwise Budgetproposal.
        Select Case VariabiliComuni.N_revisione
            Case 1 : VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(BudgetRevised1) as BudgetApproved, "
            Case 2 : VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(BudgetRevised2) as Budget, "
            Case 3 : VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(BudgetRevised3) as Budget, "
            Case 4 : VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(BudgetRevised4) as Budget, "
            Case 5 : VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(BudgetRevised5) as Budget, "
            Case Else
                If F_ValutaReport(VariabiliComuni.Id_Progetto) = 1001 Then
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(BudgetApproved) as Budget, "
                Else
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(Budgetproposal) as Budget, "
                End If

        End Select

        ' This correlated subquery adds the twelve monthly values of each forecast row for the
        ' same idconto and divides by tasso. Rows with tasso zero are skipped so the division
        ' cannot fail. For example, months totalling 1200 at tasso 1.2 give 1000.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (select sum((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) as Previsionale"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from previsionaleanno as B    where not tasso =0 and b.idconto =  " & VariabiliComuni.Nome_tabella & ".idconto) as Previsionale"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM " + VariabiliComuni.Nome_tabella
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " left join conti on conti.idconto = " & VariabiliComuni.Nome_tabella & ".idconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        ' Because this test is on the left-joined conti table, budget rows without a matching
        ' account are dropped as well as report codes ending in ".0".
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " not conti.contoreport like '%.0'"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " group by "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.contoreport, "
        ' Grouping also by idconto keeps two accounts with the same report code as separate rows.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & VariabiliComuni.Nome_tabella + ".idconto,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.nomeconto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.contoreport"

        ' Opens the shared connection cs. Cs_close releases it once the grid is bound.
        Apri_Cs()

        Budget = New System.Data.DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = VariabiliComuni.sql

        StringaExportDataGrid2 = Command02.CommandText

        Budget.Clear()
        Budget.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        bs = New BindingSource(Budget, vbNullString)

        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = bs

        If (DataGrid2.DataSource IsNot Nothing) Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter cell, which F12 later removes.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True
        ' From here errors are ignored, so a result with fewer than four columns does not stop the
        ' form.
        On Error Resume Next
        On Error Resume Next
        With DataGrid2

            For I = 0 To .Columns.Count - 1
                DataGrid2.Columns(I).ReadOnly = True
            Next

            .Columns(0).Width = 90 ' contoREPORT
            .Columns(1).Width = 250 'Voce
            .Columns(2).Width = 120
            .Columns(3).Width = 120

            ' Every column from the budget column onward is numeric: right-aligned and shown with
            ' thousands separators and two decimals.
            For I = 2 To .Columns.Count - 1
                .Columns(I).Width = 120
                .Columns(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(I).DefaultCellStyle.Format = "#,##0.00"
            Next

        End With


    End Sub
    Private Sub TraduciFormGestione_RiepilogoPrevisionale()
        On Error Resume Next

        ' Only the currency label is translated. The client language code selects the text, and
        ' Italian is the default.
        Select Case Id_LinguaClient
            Case "EN"
                Label8.Text = "Currency"
            Case "ES"
                Label8.Text = "Divisa"
            Case "PO"
                Label8.Text = "Moeda"
            Case "FR"
                Label8.Text = "Devise"
            Case Else
                Label8.Text = "Valuta"
        End Select
    End Sub

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
