''' <summary>
''' Lists remittance batches from ribadistinte, one grid row per batch with its bill amounts summed,
''' and lets the user remove or correct a batch. Double-clicking a row fills Id_Distinta and
''' N_transizione, and the two buttons read them. Command1 clears the ClientiRiba and partitadoppia
''' rows tied to that transaction and then deletes the batch rows. Command2 opens the correction
''' form. Before each reload, PosStart1 and PosDgv1 store the scroll position and the current row,
''' and Ridimensiona uses them to select that row again after the grid is rebound.
''' </summary>
Friend Class RibaDistintaModifica
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' sql is rebuilt from scratch by every routine that runs a statement, and Ridimensiona
	''' replaces Command with a new one created from cs on each reload.
	''' </summary>
	Dim sql As String
	Dim Command As New SqlClient.SqlCommand
	''' <summary>
	''' Holds the text of the most recent grid query, including the literal start date and the
	''' parameter name.
	''' </summary>
	Dim StringaExportDataGrid1 As String
    Dim DataDefinitiva As Date
	''' <summary>
	''' PosDgv1 is the index of the row that was current and PosStart1 the first visible row, both
	''' captured before a reload.
	''' </summary>
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
    Dim C_Sede As Short
    Private Sub Ridimensiona()
        On Error GoTo ERR_Ridimensiona
        sql = "Select "
        sql = sql & vbNewLine & " NumeroDistinta,"
        sql = sql & vbNewLine & " DataDistinta,"
        sql = sql & vbNewLine & " conti.nomeconto,"
        sql = sql & vbNewLine & " sum(importoriba) as Importo,"
        sql = sql & vbNewLine & " idbancasbf,"
        sql = sql & vbNewLine & " NumeroTransazione"
        sql = sql & vbNewLine & " from "
        sql = sql & vbNewLine & " ribadistinte inner join conti on conti.idconto = ribadistinte.idbancasbf"
        ' Only batches dated after DataStartElaborazione() are listed. The number filter is added
        ' only when isNt(Numero_Ricerca) is false.
        sql = sql & vbNewLine & " where DataDistinta > " & DataStartElaborazione()
        If Not isNt(Numero_Ricerca) Then
            sql = sql & vbNewLine & "  and NumeroDistinta = @NumeroDistinta"
        End If
        ' Batches whose transaction number is 0 are left out, so every listed row carries a
        ' transaction number that the delete button can use.
        sql = sql & vbNewLine & " and not numerotransazione =0 "
        sql = sql & vbNewLine & " group by"
        sql = sql & vbNewLine & " NumeroDistinta,"
        sql = sql & vbNewLine & " DataDistinta,"
        sql = sql & vbNewLine & " conti.nomeconto,"
        sql = sql & vbNewLine & " idbancasbf,"
        sql = sql & vbNewLine & " NumeroTransazione"
        sql = sql & vbNewLine & " order by"
        sql = sql & vbNewLine & " NumeroDistinta,"
        sql = sql & vbNewLine & " DataDistinta,"
        sql = sql & vbNewLine & " conti.nomeconto"
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' The parameter is added under the same test that put @NumeroDistinta into the text, so
        ' the command text and its parameters always match.
        If Not isNt(Numero_Ricerca) Then
            Command.Parameters.AddWithValue("@NumeroDistinta", Numero_Ricerca.Text)
        End If
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        ' The grouping collapses each batch's bills into one row. For example, bills of 100, 250
        ' and 50 in batch 7 show as a single row with Importo 400.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell built from the original, so
                ' the columns can be filtered from the grid.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        ' The connection is closed once the reader has been loaded, because the grid works from
        ' the copy held in Elenco.
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' These indexes follow the SELECT order: number, date, account name, summed amount,
        ' idbancasbf, NumeroTransazione. Reordering the select list would format the wrong
        ' columns.
        DataGrid1.Columns(0).Width = 100
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(2).Width = 450
        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' The hidden columns still hold values, and the double-click handler reads
        ' NumeroTransazione from one of them.
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False
        ' An amount of 1234.5 is shown as 1,234.50, with separators taken from the current
        ' culture.
        DataGrid1.Columns(3).DefaultCellStyle.Format = "#,##0.00"
        ' From here errors are ignored, so an empty grid or a saved index that is now out of range
        ' does not reach the message handler.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not isNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        Exit Sub
ERR_Ridimensiona:
        ' Shows the error and closes the connection the failed step may have left open.
        MsgBox(Err.Description)
        Cs_close(cs, Command)
    End Sub
    ''' <summary>
    ''' Deletes the selected batch in this order: ClientiRiba rows of the transaction get their
    ''' bank, ABI, CAB, transaction, presented flag and bill number set to 0, then the matching
    ''' partitadoppia entries are deleted, then the ribadistinte rows with that batch number.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        If isNt(Id_Distinta) Then Exit Sub
        If isNt(N_transizione) Then Exit Sub

        ' Nothing is changed unless the user answers Yes to the confirmation.
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        On Error GoTo ERR_Renamed
        sql = "UPDATE    ClientiRiba"
        sql = sql & vbNewLine & "  SET  IDBanca = 0, Abi = 0, Cab = 0, idTransazione = 0, Presentata = 0, NumeroRiba = 0"
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " idTransazione = " & N_transizione
        EseguiSqlComm(sql)

        sql = "delete "
        sql = sql & vbNewLine & " FROM partitadoppia"
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " idTransazione = " & N_transizione
        EseguiSqlComm(sql)


        sql = "delete "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " ribadistinte  "
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " NumeroDistinta = " & Id_Distinta
        EseguiSqlComm(sql)
        ' Id_Distinta is reset and both buttons are disabled, so neither acts again until another
        ' row is double-clicked.
        Id_Distinta = 0
        Command1.Enabled = False
        Command2.Enabled = False
        On Error Resume Next
        ' The scroll and row positions are saved before the reload so the list reopens near the
        ' same place.
        If Not isNt(DataGrid1.Rows.Count) Then
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
        End If
        Ridimensiona()
        Exit Sub
ERR_Renamed:
        ' Resume Next continues with the statement after the one that failed, so the later updates
        ' and deletes still run after an earlier one raises an error.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        If isNt(Id_Distinta) Then Exit Sub
        ' Id_Distinta is left set when the correction form opens, and this form is hidden rather
        ' than closed.
        LoadForm("Correggi_DistintaRiba", True)
        Me.Hide()
    End Sub
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
	Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick
		If isNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        ' Saves the scroll and row positions, then reads the batch and transaction numbers from
        ' the current row. Column-name lookup in a DataGridView ignores case, so
        ' "numerotransazione" finds NumeroTransazione.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        On Error Resume Next
        If isNt(DataGrid1.Rows.Count) Then Exit Sub
        Id_Distinta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroDistinta").Value
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        ' The buttons are enabled only when a batch number was read from the row.
        If isNt(Id_Distinta) Then
            Command1.Enabled = False
            Command2.Enabled = False
        Else
            Command1.Enabled = True
            Command2.Enabled = True
            Command2.Focus()
        End If
    End Sub

    Private Sub RibaDistintaModifica_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormRibaDistintaModifica()
        On Error Resume Next
        ' Id_Distinta is cleared on load, so both buttons start disabled until a row is chosen.
        Id_Distinta = 0
        If isNt(Id_Distinta) Then
            Command1.Enabled = False
            Command2.Enabled = False
        Else
            Command1.Enabled = True
            Command2.Enabled = True
            Command2.Focus()
        End If
        On Error Resume Next
        Ridimensiona()
    End Sub
    Private Sub RibaDistintaModifica_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Back_Form runs on every close, and any error it raises is ignored.
        Back_Form()
    End Sub

	''' <summary>
	''' Entering the search box reloads the list, disables the buttons because the old selection no
	''' longer applies, and selects the text so that typing replaces it.
	''' </summary>
	Private Sub Numero_Ricerca_Enter(eventSender As Object, eventArgs As EventArgs) Handles Numero_Ricerca.Enter
		On Error Resume Next
		If Not isNt(DataGrid1.Rows.Count) Then
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
        End If
		Ridimensiona()
        Command2.Enabled = False
        Command1.Enabled = False
        With Numero_Ricerca
            .Select(0, Len(.Text))
        End With
    End Sub
	Private Sub Numero_Ricerca_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Numero_Ricerca.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) runs the search. KeyAscii is never changed, so other keys pass
		' through as typed.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			Call Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing = True Then Exit Sub
        ' F12 sets every row back to the 19-pixel height that Ridimensiona gives new rows.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If
    End Sub
    Private Sub TraduciFormRibaDistintaModifica()
        On Error Resume Next
        ' Any language code other than the four listed gets the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "Edit"
                Label21.Text = "Edit Riba"
                lblLabels.Text = "Bill number"
            Case "ES"
                Command2.Text = "Enmendar"
                Label21.Text = "Enmendar Riba"
                lblLabels.Text = "Número Bill"
            Case "PO"
                Command2.Text = "Fixar"
                Label21.Text = "Correção Riba"
                lblLabels.Text = "Número Bill"
            Case "FR"
                Command2.Text = "Fixer"
                Label21.Text = "Correction Riba"
                lblLabels.Text = "Numéro de liste"
            Case Else
                Command2.Text = "Correggi"
                Label21.Text = "Correzione Riba"
                lblLabels.Text = "Numero Distinta"
        End Select
    End Sub

End Class
