' Maintains the list of subsectors, each tied to a sector. Ridimensiona loads all subsectors,
' joined to their sector, into a read-only grid. Double-clicking a row copies its sector and
' description into the combo and text box through Visualizza. Leaving the description box runs
' Salvataggio, which inserts or updates the row and then reloads the grid. The fields C_settore
' and C_sottosettore carry the current selection between these handlers, and PosStart1/PosDgv1
' carry the grid position across reloads.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Friend Class Sottosettori
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Replaced in Ridimensiona by a command created from the connection, so this first instance is
    ''' never executed.
    ''' </summary>
    Private Command As New SqlCommand
    ''' <summary>
    ''' Set on double-click and read by Ridimensiona after each reload to restore the scroll
    ''' position and the selected row.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double

    ''' <summary>
    ''' Keeps the SQL text of the last grid load; it is only assigned in this class.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    ''' <summary>
    ''' Ids of the sector and subsector being edited. Assigning Nothing to a Double gives 0, which
    ''' is how Azzera and the load handler reset them.
    ''' </summary>
    Dim C_settore As Double
    Dim C_sottosettore As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Azzera()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the chosen sector id and shows its display text. Focus then moves to the description
    ''' so the user can go on typing.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_settore = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Descrizione.Focus()
    End Sub

    Private Sub DataCombo1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        ' F3 without Shift opens the sectors form and hides this one.
        If eventArgs.KeyCode = Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = Cursors.AppStarting
            TreatForms.LoadForm("settori", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then Descrizione.Focus()
    End Sub

    Private Sub DataGrid1_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' Records the position before Visualizza so that the reload after a save can return to the
        ' same place.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Visualizza()
    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then DataCombo1.Focus()

        ' Only Enter has an effect (it moves focus to the combo); every character is passed
        ' through unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving the description box is what commits an edit, so tabbing or clicking away saves.
    ''' </summary>
    Private Sub Descrizione_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Leave
        Salvataggio()
    End Sub

    Private Sub Sottosettori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormSottosettori()

        On Error Resume Next
        CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT * from settori order by tipo", "tipo", "idsettore")
        On Error Resume Next
        On Error Resume Next
        Ridimensiona()

        ' Starts with no subsector loaded, the same reset state Azzera sets and Salvataggio tests
        ' to choose an insert.
        C_sottosettore = Nothing
    End Sub
    Private Sub Ridimensiona()
        On Error Resume Next

        ' Visualizza and the column setup below read cells by position: 0 subsector id, 1 sector
        ' id, 2 sector name, 3 description. The left join keeps subsectors with no matching
        ' sector, and their name cell comes back null.
        sql = "SELECT SS.idsottotipo,SS.idsettore,S.tipo,SS.sottotipo from sottosettori AS SS left join Settori AS S on SS.idsettore=S.idsettore order by S.tipo"

        Apri_Cs()

        Dim dt_1 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        dt_1.Clear()
        dt_1.Load(Command.ExecuteReader)
        ' With Resume Next active, a failed query shows its message and the grid is bound to an
        ' empty table.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim S As New BindingSource()
        S.DataSource = dt_1
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = S
        If (Not DataGrid1.DataSource Is Nothing) Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each header in an auto-filter header cell so columns can be filtered.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        ' The grid is writable only while binding; after this every column is read-only.
        DataGrid1.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        ' Hides the two id columns; they stay readable by index.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False

        DataGrid1.Columns(2).Width = 300
        DataGrid1.Columns(2).ReadOnly = True
        DataGrid1.Columns(3).Width = 400
        DataGrid1.Columns(3).ReadOnly = True

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' Restores the view saved at the last double-click. For example, if row 10 was at the top
        ' and row 25 was double-clicked, the reload after saving puts row 10 on top and selects
        ' row 25.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub
    Private Sub Visualizza()
        C_sottosettore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        ' Uses the sector id only when the sector name cell is filled. A subsector whose sector is
        ' missing clears the combo instead.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(2).Value) = False Then
            C_settore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(1).Value
            DataCombo1.Text = CaricaValore("Settori", "tipo", "idsettore", C_settore)
        Else
            C_settore = Nothing
            DataCombo1.Text = ""
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value) = False Then
            ' The description is read again from the table by subsector id, not taken from the
            ' grid cell.
            Descrizione.Text = CaricaValore("sottosettori", "sottotipo", "IdSottoTipo", C_sottosettore)
        End If
    End Sub

    Private Sub Salvataggio()
        ' A missing sector keeps the typed text and returns focus to the combo. A missing
        ' description instead clears the whole form.
        If IsNt(C_settore) Then
            Risposta = MsgBox(S_WrongData, MsgBoxStyle.Critical)
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then
            Risposta = MsgBox(S_WrongData, MsgBoxStyle.Critical)
            Azzera()
            Exit Sub
        End If

        On Error GoTo ErrSalvataggio
        ' With no subsector id the save adds a new row; otherwise it opens the existing row by its
        ' id and edits it.
        If IsNt(C_sottosettore) Then
            sql = "select * from sottosettori "
            rrcd1.Open(sql, cn, 1, 2)
            rrcd1.AddNew()
        Else
            sql = "select * from sottosettori  where IdSottoTipo=" & C_sottosettore
            rrcd1.Open(sql, cn, 1, 2)
            rrcd1.MoveFirst()
        End If

        rrcd1("idSettore").Value = C_settore
        rrcd1("sottotipo").Value = Descrizione.Text
        rrcd1.Update()
        Close_rrcd()
        ' Reloads the grid so it shows the saved row. Azzera then returns the form to insert mode.
        Ridimensiona()
        Azzera()
        Exit Sub

ErrSalvataggio:
        ' Cancels any pending edit before closing the recordset, then shows the error message.
        If rrcd1.State <> 0 AndAlso rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
        Close_rrcd()
        Risposta = MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Clears both ids as well as the visible fields, so the next save inserts. Command1 and a
    ''' failed description check also call it.
    ''' </summary>
    Private Sub Azzera()
        DataCombo1.Text = ""
        C_settore = Nothing
        Descrizione.Text = ""
        C_sottosettore = Nothing
        DataCombo1.Focus()
    End Sub

    Private Sub Sottosettori_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Back_Form()
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        '=====Ridimensiona la riga secondo il comando ====
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 resets the template and every existing row to 19, the height Ridimensiona sets.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
        '=====Ridimensiona la riga secondo il comando ====
    End Sub
    Private Sub TraduciFormSottosettori()
        On Error Resume Next
        ' Sets the label texts for the client language; any other code gets the Italian texts.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Sectors"
                Label2.Text = "Description"

                Label21.Text = "Detail areas of intervention"

            Case "ES"
                Label1.Text = "Sectores"
                Label2.Text = "Descripción"

                Label21.Text = "Detalle áreas de intervención"

            Case "PO"
                Label1.Text = "Setor"
                Label2.Text = "Descrição"

                Label21.Text = "Detalhe áreas de intervenção"

            Case "FR"
                Label1.Text = "Secteur"
                Label2.Text = "Description"

                Label21.Text = "Détail Domaines d'intervention"

            Case Else
                Label1.Text = "Settore"
                Label2.Text = "Descrizione"

                Label21.Text = "Dettaglio settori d'intervento"

        End Select

    End Sub

End Class
