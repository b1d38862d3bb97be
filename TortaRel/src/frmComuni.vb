' Maintains the table of towns and postal codes: a read-only grid lists each town joined to its
' country, and a small edit area saves one record at a time. The grid is filled through the
' SqlClient connection `cs`, but saving goes through the ADODB recordset `rrcd1` on `cn`, after
' which `ridimensiona` reloads the grid. `C_Comune` and `C_Stato` are shared state:
' double-clicking a grid row loads its id and country into them, and `Azzera` resets them so the
' next save inserts a new row. Enter or Tab moves focus through the name, province, postal code,
' country combo and Save button in turn.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Friend Class frmComuni
    Inherits System.Windows.Forms.Form
    Dim da As New SqlClient.SqlDataAdapter
    Dim ds As New DataSet
    Dim StringaCs As String
    Dim Command As New SqlClient.SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' `C_Comune` holds the idautonumber of the town being edited, and `C_Stato` holds the country
    ''' id that `Salvataggio` writes to IdStato. Assigning Nothing to a Double stores 0.
    ''' </summary>
    Dim C_Comune, C_Stato As Double
    Private statusStrip1 As New StatusStrip
    Private filterStatusLabel As New ToolStripStatusLabel
    Private WithEvents showAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Selecting all the text on entry lets typing replace the old value. The town name, postal
    ''' code and country combo handle Enter the same way.
    ''' </summary>
    Private Sub DES_PROVIN_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DES_PROVIN.Enter
        With DES_PROVIN
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub DES_COMUNE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DES_COMUNE.Enter
        With DES_COMUNE
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub COD_CAP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles COD_CAP.Enter
        With COD_CAP
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) turns a blank postal code into "0" before moving on to the country
    ''' combo.
    ''' </summary>
    Private Sub COD_CAP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles COD_CAP.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(COD_CAP.Text) Then COD_CAP.Text = "0"
            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the edit area into new-record state, so the next save inserts a row.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Azzera()
        DES_COMUNE.Focus()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The committed item's SelectedValue becomes the country id for the save, and focus jumps
    ''' straight to Save.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Stato = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        cmdSave.Focus()
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            cmdSave.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears `Ripeti`, opens the form registered as "stati" through `LoadForm`, and hides this
    ''' form. `frmComuni_Activated` reloads the combo only when `Ripeti` is True again.
    ''' </summary>
    Private Sub DataCombo1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataCombo1.MouseDoubleClick
        If Asc(e.Clicks) < 2 Then Exit Sub
        Ripeti = False
        Call LoadForm("stati", True)
        Me.Hide()
    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter


        ' Sends focus back when the postal code is neither numeric nor blank for `IsNt`. For
        ' example, "12a" returns focus to the postal code box.
        If Not IsNumeric(COD_CAP.Text) And Not IsNt(COD_CAP.Text) Then COD_CAP.Focus()
        DataCombo1.Select(0, Len(DataCombo1.Text))
    End Sub

    Private Sub DES_COMUNE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DES_COMUNE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DES_PROVIN.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DES_PROVIN_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DES_PROVIN.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' When the province is left blank and a name exists, the province defaults to the
            ' name's first two characters. For example, "Roma" gives "Ro".
            If IsNt(DES_PROVIN.Text) And Not IsNt(DES_COMUNE.Text) Then DES_PROVIN.Text = Strings.Left(DES_COMUNE.Text, 2)
            COD_CAP.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub frmComuni_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' `Ripeti` is cleared before reloading, so later activations skip the reload.
        If Ripeti Then
            Ripeti = False
            CaricaCB(DataCombo1, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        End If
    End Sub

    Private Sub frmComuni_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        CaricaCB(DataCombo1, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        ' The default country comes from `Id_StatoGlobale`, and its description is looked up only
        ' to display it in the combo.
        C_Stato = Id_StatoGlobale()
        DataCombo1.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
        On Error Resume Next
        ridimensiona()
        ' With the id cleared, the first save inserts a new record.
        C_Comune = Nothing
        Ripeti = False
    End Sub
    ''' <summary>
    ''' Reloads the grid. Because `On Error Resume Next` is in effect, a failure anywhere leaves the
    ''' remaining steps to run against whatever state exists.
    ''' </summary>
    Private Sub ridimensiona()
        On Error Resume Next
        Apri_Cs()
        Dim dt As New DataTable
        Command = cs.CreateCommand
        ' The LEFT JOIN still lists a town whose IdStato matches no country, with its country
        ' columns left empty. The column order here fixes the cell indexes used below and in
        ' `Visualizza`, so both must change together.
        Command.CommandText = "SELECT Comuni.idautonumber, Comuni.DES_COMUNE, Comuni.DES_PROVIN, Comuni.COD_CAP, Stati.IdStato, Stati.DescStato FROM Comuni LEFT JOIN Stati ON Comuni.IdStato = Stati.IdStato order by descstato,des_comune"


        StringaExportDataGrid1 = Command.CommandText
        dt.Clear()
        ' The rows are copied into `dt`, so the grid keeps showing them after `cs.Close()` below.
        dt.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As BindingSource = New BindingSource(dt, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell. This needs the DataSource
                ' bound first so that the columns exist.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If
        DataGrid1.RowTemplate.Height = 19

        cs.Close()
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Columns 0 and 4 are the ids. They stay in the grid so `Visualizza` can read them, but
        ' they are hidden from view.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 250
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 120

    End Sub
    Private Sub Salvataggio()
        If IsNt(C_Comune) Then
            sql = "select * from comuni"
            ' A keyset cursor with pessimistic locking lets `AddNew` or an in-place edit be
            ' written with `Update`.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            sql = "select * from  comuni where idautonumber=" & C_Comune
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        ' The handler is armed only after the recordset is open. An error from `Open` or
        ' `MoveFirst` therefore goes to the caller and is not handled here.
        On Error GoTo ErroreSalvataggio
        rrcd1.Fields("DES_COMUNE").Value = DES_COMUNE.Text
        If Not IsNt(Mid(DES_PROVIN.Text, 1, 2)) Then
            rrcd1.Fields("DES_PROVIN").Value = Mid(DES_PROVIN.Text, 1, 2)
        End If
        ' The postal code is cut to 5 characters and the province to 2, whatever was typed. An
        ' empty postal code is not written either, as a town may have none.
        If Not IsNt(Mid(COD_CAP.Text, 1, 5)) Then rrcd1.Fields("COD_CAP").Value = Mid(COD_CAP.Text, 1, 5)
        ' The country is always written, unlike the province and postal code, which are skipped
        ' when blank and so keep their stored value on an edit.
        rrcd1.Fields("IdStato").Value = C_Stato
        rrcd1.Update()
        Close_rrcd()
        On Error Resume Next
        ' After a successful update, the form is reset to new-record state and the grid is
        ' reloaded to show the change.
        Azzera()
        ridimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
ErroreSalvataggio:
        MsgBox(Err.Description)
        ' `Resume` clears the error state. The pending add or edit is then cancelled and the
        ' recordset closed, so `rrcd1` is free for the next save.
        Resume AnnullaSalvataggio
AnnullaSalvataggio:
        On Error Resume Next
        rrcd1.CancelUpdate()
        Close_rrcd()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Puts the form back into new-record state with the default country.
    ''' </summary>
    Private Sub Azzera()
        C_Comune = Nothing
        C_Stato = Id_StatoGlobale()
        DataCombo1.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
        DES_COMUNE.Text = ""
        DES_PROVIN.Text = ""
        COD_CAP.Text = ""
    End Sub
    ''' <summary>
    ''' Copies the current grid row into the edit area, using the cell indexes fixed by the grid's
    ''' SELECT. When a cell is blank, the matching box keeps whatever text it already had.
    ''' </summary>
    Private Sub Visualizza()
        On Error Resume Next
        If Not IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            C_Comune = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(0).Value
            DES_COMUNE.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(1).Value
        End If
        If Not IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(2).Value) Then
            DES_PROVIN.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(2).Value
        End If
        If Not IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(3).Value) Then
            COD_CAP.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(3).Value
            ' The postal code is left-padded with zeros to five characters. Each step rebuilds
            ' from the cell value, so only one prefix sticks. For example, "123" reaches the
            ' length-below-4 test and becomes "00123", then fails the last test. An empty value
            ' becomes "00000".
            If Len(COD_CAP.Text) < 1 Then
                COD_CAP.Text = "00000"
            End If
            If Len(COD_CAP.Text) < 2 Then
                COD_CAP.Text = "0000" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(3).Value
            End If
            If Len(COD_CAP.Text) < 3 Then
                COD_CAP.Text = "000" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(3).Value
            End If
            If Len(COD_CAP.Text) < 4 Then
                COD_CAP.Text = "00" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(3).Value
            End If
            If Len(COD_CAP.Text) < 5 Then
                COD_CAP.Text = "0" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(3).Value
            End If
        End If
        ' Cell 4 is the hidden IdStato. The combo shows its description.
        C_Stato = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(4).Value
        If Not IsNt(C_Stato) Then DataCombo1.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
    End Sub

    Private Sub frmComuni_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        If Not IsNt(DataGrid1.Rows.Count) Then
            Call Visualizza()
            DES_COMUNE.Focus()
        End If
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' Key code 123 is F12. It resets every row, and the template for new rows, to the 19-pixel
        ' height set by `ridimensiona`.
        If KeyCode = 123 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If IsNt(DES_COMUNE.Text) Then Exit Sub
        If IsNt(C_Stato) Then Exit Sub
        ' VB's `And` does not short-circuit, so `F_DoubleString` is called even for a new record.
        ' Its result only blocks the save when an existing record is being edited.
        If Not IsNt(C_Comune) And F_DoubleString("comuni", "DES_COMUNE", "idautonumber", DES_COMUNE.Text, C_Comune) Then MsgBox(S_DoubledData) : Exit Sub
        Call Salvataggio()
    End Sub

End Class
