' Shows every project with its last statement amount and date, and lets the user edit and save
' those two values. Ridimensiona queries the projects left-joined to progettitermine, binds the
' result to DataGrid1 through a BindingSource and restores the earlier scroll position. A
' double-click copies the row's id, title, date and amount into the edit boxes. Enter or Tab in
' Data formats the date and moves to Number, and Enter or Tab in Number formats the amount and
' calls Salvataggio, which writes the row through an ADODB recordset and then calls Ridimensiona
' again. C_Progetto carries the chosen project id from the double-click to the save.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports ValmeRio.ModuleTraduzioni
Imports ValmeRio.ModuliUniversali
Partial Friend Class ProgettiRendiconto
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Id of the project picked by double-click; Salvataggio writes to this Id, and sets it to 0
    ''' when the user declines to save.
    ''' </summary>
    Dim C_Progetto As Double
    Public WithEvents Elenco As New DataTable
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Scroll offset and current row index captured on double-click, so that Ridimensiona can put
    ''' the grid back where it was after a reload.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    ''' <summary>
    ''' Copy of the grid query text, taken each time Ridimensiona runs.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim C_Valuta As Double
    Dim Contabilità As Boolean
	Dim C_periodo As Integer
	Dim Passi As Decimal
	Dim Passo_attuale As Decimal
	Dim i As Integer
	Dim F As Integer
	Dim DateArray() As String

    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
		Close()
	End Sub
	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		With Data
			' Selecting all the text on entry means typing replaces the whole date.
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Data_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Data.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Ctrl As Boolean
		' Only Enter (13) or Tab (9) triggers formatting; every other key passes through
		' unchanged.
		If KeyCode = 13 Or KeyCode = 9 Then
            Dim Testo As String = Data.Text
            ' Formatta_data works on a copy of the text, and the branch below depends on Ctrl
            ' after the call: False keeps focus on Data with the text selected for retyping, True
            ' writes the formatted text back and moves focus to Number.
            Formatta_data(Testo, Ctrl)
			If Ctrl = False Then
				Data.SelectionStart = 0
				Data.SelectionLength = Len(Data.Text)
				Data.Focus()
            Else
				Data.Text = Testo
				Number.Focus()
			End If
		End If
	End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' The left join gives null date and amount for projects with no progettitermine row; the
        ' conversion errors this causes below are skipped, leaving those boxes empty.
        On Error Resume Next

        ' Saved before the boxes are filled, so the reload after a save can return to this row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If Not IsNt(DataGrid1.Rows.Count) Then
            On Error Resume Next
            C_Progetto = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value)
            ' Cleared first so that, if a null value makes the assignment below fail, the box does
            ' not keep the previous project's value.
            Data.Text = ""
            Number.Text = ""
            progetto.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("titolobreve").Value
            Data.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataRendiconto").Value
            Number.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("UltimoReport").Value, 2)
            Data.Focus()
        Else
        End If
        Exit Sub
    End Sub

    Private Sub ProgettiRendiconto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        On Error Resume Next
        TraduciFormProgettiRendiconto()


        Ridimensiona()
    End Sub
    Private Sub Ridimensiona()
        ' Every project appears once, even without a statement, because of the left join; the
        ' ordering by title fixes the row order that PosDgv1 indexes into.
        TblInput = "select "
        TblInput += " progetti.Id, "
        TblInput += " progetti.Titolobreve,"
        TblInput += " progettitermine.UltimoReport, "
        TblInput += " progettitermine.dataRendiconto "
        TblInput += " from "
        TblInput += " progetti "
        TblInput += " left JOIN progettitermine"
        TblInput += " ON progetti.Id = progettitermine.Id "
        TblInput += " order by "
        TblInput += " progetti.Titolobreve"
        Apri_Cs()
        ' A fresh DataTable on each call keeps rows from the previous load out of the grid.
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = TblInput
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim BS As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BS
        If Not DataGrid1.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header, and the font is set per
                ' column after binding, because the columns exist only once DataSource is set.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        ' The grid is made read-only after binding, so edits go only through the text boxes and
        ' Salvataggio.
        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next
        ' Column indices follow the SELECT order: 0 Id (hidden), 1 title, 2 UltimoReport, 3
        ' dataRendiconto.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(1).HeaderText = "Progetto  "
        DataGrid1.Columns(1).Width = 350

        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).Width = 120

        DataGrid1.Columns(2).HeaderText = "Importo  "
        DataGrid1.Columns(3).HeaderText = "Data report  "
        ' Under a culture with comma thousands and dot decimals, an amount of 1234.5 is shown as
        ' 1,234.50.
        DataGrid1.Columns(2).DefaultCellStyle.Format = "#,##0.00"

        DataGrid1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        On Error Resume Next
        ' This clears the default first-row selection, then restores the scroll offset and the row
        ' saved at double-click; errors such as an empty grid are skipped.
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        TraduciFormDataGrid_ProgettiRendiconto()

    End Sub
    Private Sub ProgettiRendiconto_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Back_Form()
        Exit Sub
    End Sub
    Private Sub Salvataggio()
        ' Confirmation comes before any check; declining clears the project id and the amount, so
        ' the row must be picked again before saving.
        If MsgBox(S_Salvo, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            C_Progetto = 0
            Number.Text = ""
            Exit Sub
        End If
        If IsNt(Number.Text) Or IsNt(C_Progetto) Then Exit Sub

        Dim Valore As Decimal = CDec(Number.Text)


        sql = "select * from progettitermine "
        sql = sql & vbCrLf & "  where Id = " & C_Progetto
        ' A keyset cursor with a pessimistic lock allows the row to be edited or added in place.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Try
        ' No matching row means the project has no statement yet, so a new one is added, keyed on
        ' the project id.
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("id").Value = C_Progetto
        End If
        With rrcd1
            If Not IsNt(Data.Text) Then
                .Fields("DataRendiconto").Value = Data.Text
            Else
                .Fields("DataRendiconto").Value = DBNull.Value
            End If
            .Fields("UltimoReport").Value = FormatNumber(Valore, 2)
            .Update()
        End With
        Finally
            ' If Update failed, the pending add or edit is cancelled so that the recordset can
            ' still be closed; the error then propagates.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End Try
        ' Reached only when no error escaped the Try; it reloads the grid so the saved values
        ' show.
        Ridimensiona()
    End Sub
    Private Sub Number_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Number.Enter
        With Number
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Number_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Number.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' A non-numeric amount is not saved; the text is reselected for correction instead.
            If IsNumeric(Number.Text) Then
                Dim Testo As String = Number.Text
                ControllaVirgola(Testo)
                Number.Text = FormatNumber(Testo, 2)
                Salvataggio()
            Else
                Number.Focus()
                Number.SelectionStart = 0
                Number.SelectionLength = Len(Number.Text)
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 resets the template height and every existing row's height to 19 pixels.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    Private Sub TraduciFormProgettiRendiconto()
        On Error Resume Next

        ' Labels follow the client language code; any code other than EN, ES, PO or FR gets
        ' Italian.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label2.Text = "Amount Last Statement"
                Label25.Text = "Projects - Last Statement"
            Case "ES"
                Label1.Text = "Fecha"
                Label2.Text = "Importe Última Declaración"
                Label25.Text = "Proyectos - Última declaración"
            Case "PO"
                Label1.Text = "Data"
                Label2.Text = "Valor última declaração"
                Label25.Text = "Projetos - última declaração"
            Case "FR"
                Label1.Text = "Date"
                Label2.Text = "Montant dernière déclaration"
                Label25.Text = "Projets - Dernière Déclaration"
            Case Else
                Label1.Text = "Data"
                Label2.Text = "Importo Ultimo Rendiconto"
                Label25.Text = "Progetti - Ultimo Rendiconto"
        End Select
    End Sub

End Class
