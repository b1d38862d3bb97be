' Lists the records of tipo_infoamministrative in a read-only grid and lets the user add or rename
' one by typing a description. Double-clicking a row loads its id into C_tipo and its text into
' the tipo box. Pressing Enter saves through an ADO recordset: it inserts when C_tipo is zero and
' updates that row otherwise, then clears the box. Ridimensiona rebuilds the grid from a fresh
' query after each save and restores the scroll position saved by the double-click. The save
' shares module-level sql, rrcd1 and connection objects with other code.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Reflection.Emit
Imports ADODB.LockTypeEnum
Friend Class InfoAmmTipo
    Inherits System.Windows.Forms.Form
    Public WithEvents Elenco As New System.Data.DataTable
    ''' <summary>
    ''' Id of the record being edited; zero means the next save inserts a new record.
    ''' </summary>
    Dim C_tipo As Double
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Scroll position and row index saved on double-click, so Ridimensiona can bring the same row
    ''' back into view after reloading.
    ''' </summary>
    Private PosStart1, PosDgv1 As Double
    ''' <summary>
    ''' Holds the text of the last query used to fill the grid.
    ''' </summary>
    Private StringaExportDataGrid1 As String
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        ' Under Resume Next, a failed read leaves C_tipo and the box with their previous values.
        C_tipo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idTipoInfoAmm").Value
        tipo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Descrizione").Value
        tipo.Focus()

    End Sub
	
	Private Sub InfoAmmTipo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormInfoAmmTipo()
        On Error Resume Next

        Ridimensiona()
        C_tipo = 0

    End Sub
	
	Private Sub Salvataggio()
        If IsNt(C_tipo) Then C_tipo = 0
        ' When the duplicate check returns True, nothing is written, and Errore tells
        ' tipo_KeyPress to keep the typed text and the current id.
        If F_DoubleString("tipo_infoamministrative", "Descrizione", "idTipoInfoAmm", tipo.Text, CStr(C_tipo)) = True Then

            MsgBox(S_DoubledData)

            Errore = True

            Exit Sub

        End If

        On Error GoTo ErroreSalvataggio
        ' A zero id opens the whole table and appends a record. Otherwise only the matching record
        ' is opened, with a pessimistic lock, and then edited.
        If IsNt(C_tipo) Then
            sql = "select * from tipo_infoamministrative "
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            sql = "select * from tipo_infoamministrative  where idTipoInfoAmm=" & C_tipo
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If

        rrcd1.Fields("Descrizione").Value = tipo.Text
        rrcd1.Update()

        Close_rrcd()
        On Error Resume Next
        Ridimensiona()
        Exit Sub

ErroreSalvataggio:
        Dim ex As Exception = Err.GetException()
        ' GoTo -1 clears the active error so that Resume Next can cover the cleanup. The pending
        ' edit is cancelled and the recordset closed before the original exception is rethrown to
        ' the caller.
        On Error GoTo -1
        On Error Resume Next
        If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        On Error GoTo 0
        Throw ex


    End Sub
	
	Private Sub InfoAmmTipo_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Back_Form()

    End Sub
	
	Private Sub Tipo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tipo.Enter
		With tipo
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub tipo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles tipo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) with non-empty text saves. Apostrophes are escaped first, and the box is
		' cleared only when the save reported no error.
		If KeyAscii = 13 Then
            If Not IsNt(tipo.Text) Then
                tipo.Text = Apostrofo(tipo.Text)


                Errore = False
                Salvataggio()
                If Errore = False Then
                    Azzera()
                    tipo.Focus()
                End If
            End If
		End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Azzera()
		tipo.Text = ""
        C_tipo = 0
    End Sub
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "SELECT * FROM tipo_infoamministrative order by Descrizione"


        Apri_Cs()

        ' This local table shadows the Elenco field, so the grid is bound to a new table on every
        ' reload.
        Dim Elenco As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql

        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()

        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim source As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False


        DataGrid1.DataSource = source

        If DataGrid1.DataSource IsNot Nothing Then

            ' Each column gets an auto-filter header cell, which wraps its existing header cell.
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Insert the auto filter header cell.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)

                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.Refresh()
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' The first column is hidden, the second is shown at 500 pixels, and every later column is
        ' hidden, so only one column stays visible.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 500
        For i = 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the view saved by the last double-click: it scrolls back to the earlier first
        ' visible row and reselects the same row index.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 resets every row, and the template for new rows, to 19 pixels high.
        If e.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else


        End If
    End Sub
    Private Sub TraduciFormInfoAmmTipo()
        On Error Resume Next

        ' Sets the title from the client language code. Any code not listed here falls through to
        ' the Italian text.
        Select Case Id_LinguaClient
            Case "EN"
                Label21.Text = "Administrative Information - Kinds"


            Case "ES"
                Label21.Text = "Información Administrativa - Tipos"


            Case "PO"
                Label21.Text = "Informações Administrativo - Tipos"


            Case "FR"
                Label21.Text = "Infos administratif - Types"

            Case Else ' Italian
                Label21.Text = "Info Amministrative - Tipi"

        End Select


    End Sub
End Class
