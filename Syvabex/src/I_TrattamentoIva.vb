' Maintains the Ivatrattamento table of VAT treatments. A read-only grid lists the rows whose Tipo
' is between 2 and 90, and an entry panel edits one row at a time. Double-clicking a grid row
' copies it into the fields through Visualizza and sets N_riga and C_tipo. Enter or Tab then moves
' focus from the type combo through rate, code, deduction and description, and leaving the
' description saves through Salvataggio, which inserts or updates, clears the panel with Azzera
' and reloads the grid with Ridimensiona. PosStart2 and PosDgv2 carry the scroll position and
' selected row across each reload, and clicking a DetrazioneIva cell writes that flag straight to
' the table.
Imports System.Data.SqlClient
Imports ADODB
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Friend Class I_TrattamentoIva
    Inherits System.Windows.Forms.Form
    Dim Command02 As New SqlCommand
    ''' <summary>
    ''' Index of the grid's current row, saved before a reload and reselected by Ridimensiona
    ''' afterwards.
    ''' </summary>
    Dim PosDgv2 As Integer
    ''' <summary>
    ''' First visible row index, restored as the grid's scroll position after a reload.
    ''' </summary>
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Holds the query text last used to fill the grid.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Treatment type code of the entry panel; the values 2, 6 and 7 make Aliquota a rate, any
    ''' other value makes it an exemption article, and this decides which column receives it.
    ''' </summary>
    Dim C_tipo As Double
    ''' <summary>
    ''' IdAutoNumber of the row loaded by Visualizza; Salvataggio updates that row, or adds a new
    ''' one when IsNt(N_riga) is true. Azzera sets it back to 0.
    ''' </summary>
    Dim N_riga As Double
    ''' <summary>
    ''' Scratch text for the rounded rate appended to Sigla.
    ''' </summary>
    Dim Stringa As String
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Writes the panel to Ivatrattamento through a keyset, pessimistically locked ADO recordset.
    ''' It targets a new row when IsNt(N_riga) is true, otherwise the row whose IdAutoNumber equals
    ''' N_riga, positioned with MoveFirst. Errors before the update jump to chiudi, which rethrows
    ''' them to the caller.
    ''' </summary>
    Private Sub Salvataggio()
        On Error GoTo chiudi
        If IsNt(N_riga) Then
            TblInput = "select * from Ivatrattamento"
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            GoTo continua
        End If
        TblInput = "select * from Ivatrattamento where IdAutoNumber = " & N_riga
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.MoveFirst()
continua:
        rrcd1.Fields("Sigla").Value = Sigla.Text
        rrcd1.Fields("descrizione").Value = Descrizione.Text
        ' CheckState is 0 when unchecked and 1 when checked, so the stored flag becomes 0 or -1.
        rrcd1.Fields("DetrazioneIva").Value = DetrazioneIva.CheckState * -1
        rrcd1.Fields("quotadetrazione").Value = Detrazione.Text
        rrcd1.Fields("tipo").Value = C_tipo
        ' Example: with C_tipo 6 and Aliquota 22 the row stores Aliquota 22 and Articolo 0; with
        ' another type, say 3, and text 10 it stores Aliquota 0 and Articolo 10.
        If C_tipo = 2 Or C_tipo = 6 Or C_tipo = 7 Then
            rrcd1.Fields("Aliquota").Value = Aliquota.Text
            rrcd1.Fields("Articolo").Value = 0
        Else
            rrcd1.Fields("Aliquota").Value = 0
            rrcd1.Fields("Articolo").Value = Aliquota.Text
        End If
        rrcd1.Update()
        Close_rrcd()
        ' Azzera clears the panel and zeroes N_riga and C_tipo, so the panel no longer refers to
        ' the row just written.
        Azzera()
        ' From here on errors are ignored rather than sent to chiudi, so a failure while reloading
        ' the grid is not reported as a failed save after the row has already been written.
        On Error Resume Next
        Ridimensiona()
        Exit Sub
chiudi:
        ' Captures the error as an exception so it can be rethrown unchanged once the recordset
        ' has been cancelled and closed.
        Dim ex As Exception = Err.GetException()
        On Error GoTo 0
        ' Close_rrcd cannot close a recordset whose new or edited row is still pending.
        If rrcd1.State <> ObjectStateEnum.adStateClosed AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        Throw ex
    End Sub
    ''' <summary>
    ''' Copies the grid's current row into the entry panel and keeps its IdAutoNumber in N_riga and
    ''' its type in C_tipo, which steer the next Salvataggio. Errors are skipped, so a failing
    ''' assignment does not stop the rest.
    ''' </summary>
    Private Sub Visualizza()

        On Error Resume Next
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        ' Saved so Ridimensiona can return the grid to this scroll position and row after the next
        ' reload.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then
            Exit Sub
        End If
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutoNumber").Value
        C_tipo = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("tipo").Value
        Sigla.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Sigla").Value
        ' The combo shows the type's description, looked up in ivatipotrattamento by its code.
        Combo4.Text = CaricaValore("ivatipotrattamento", "descrizione", "tipo", C_tipo)
        ' The checkbox is set from the type here, not from the stored flag: it ends checked only
        ' for type 6.
        DetrazioneIva.CheckState = System.Windows.Forms.CheckState.Unchecked
        If C_tipo = 2 Or C_tipo = 6 Or C_tipo = 7 Then
            Aliquota.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Aliquota").Value
            If C_tipo = 6 Then
                DetrazioneIva.CheckState = System.Windows.Forms.CheckState.Checked
            End If
        Else
            ' Non-rate types keep an exemption article in Articolo, shown with two decimals and no
            ' leading zero, so 0.5 appears as .50.
            Aliquota.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Articolo").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        End If
        ' Cells 5 and 7 are Descrizione and QuotaDetrazione in the column order of Ridimensiona's
        ' query.
        Descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(5).Value
        Detrazione.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(7).Value, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
    End Sub
    ''' <summary>
    ''' Returns the panel to a blank entry: type and row cleared, combo prompt restored, and
    ''' deduction share defaulted to 100 with two decimals. Both deduction controls are re-enabled
    ''' after Combo4_Leave may have disabled them.
    ''' </summary>
    Private Sub Azzera()
        DetrazioneIva.Enabled = True
        Detrazione.Enabled = True
        Aliquota.Text = ""
        C_tipo = 0
        N_riga = 0
        Sigla.Text = ""
        Combo4.Text = "Seleziona"
        Descrizione.Text = ""
        DetrazioneIva.CheckState = System.Windows.Forms.CheckState.Unchecked
        Detrazione.Text = FormatNumber(100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
    End Sub
    ''' <summary>
    ''' Reloads the grid from IvaTrattamento, limited to types 2 through 90 and sorted by type,
    ''' article, rate, flag and share, into a fresh DataTable bound through a BindingSource.
    ''' Formats, widths and visibility are then set by column position, so the column order of the
    ''' SELECT must stay as it is. Errors are skipped step by step.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        TblInput = "SELECT "
        TblInput = TblInput & "IdAutoNumber"
        TblInput = TblInput & ", IvaTrattamento.Sigla"
        TblInput = TblInput & ", IvaTrattamento.Tipo"
        TblInput = TblInput & ",Articolo"
        TblInput = TblInput & ", Aliquota"
        TblInput = TblInput & ", Descrizione"
        ' Casting to Bit makes the grid show the flag as a checkbox column, which
        ' DataGrid2_CellMouseClick toggles.
        TblInput = TblInput & ", Cast(DetrazioneIva as Bit) As DetrazioneIva"
        TblInput = TblInput & ", QuotaDetrazione"
        TblInput = TblInput & " From IvaTrattamento"
        TblInput = TblInput & " where IvaTrattamento.Tipo between 2 and 90 "
        TblInput = TblInput & " ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

        Apri_Cs()

        TrattamentoIva = New DataTable
        Command02 = cs.CreateCommand()
        Command02.CommandText = TblInput
        ' Keeps the query text after the command is disposed.
        StringaExportDataGrid2 = Command02.CommandText
        TrattamentoIva.Clear()
        TrattamentoIva.Load(Command02.ExecuteReader())
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim localBind5 As New BindingSource(TrattamentoIva, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = localBind5

        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each column gets an auto-filter header cell and a fixed 10.2-pixel font.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True
        ' Columns 4 and 7 are Aliquota and QuotaDetrazione; columns 0 and 2, IdAutoNumber and
        ' Tipo, are hidden below.
        DataGrid2.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(4).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        For i = 1 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(2).Visible = False
        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(3).Width = 70
        DataGrid2.Columns(4).Width = 70
        DataGrid2.Columns(5).Width = 150
        DataGrid2.Columns(6).Width = 70
        DataGrid2.Columns(7).Width = 70
        On Error Resume Next
        ' Restores the scroll position and reselects the row saved in PosStart2 and PosDgv2,
        ' clearing any selection left on the first displayed row and on row 0.
        If Not IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the value; Combo4 and Detrazione do
    ''' the same.
    ''' </summary>
    Private Sub Aliquota_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Aliquota.Enter
        With Aliquota
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter (13) or Tab (9) the key is swallowed and the rate is reformatted: rate types get
    ''' two decimals, while other types keep their text. If FormatNumber fails on non-numeric text,
    ''' the error stays in Err and focus stays here; otherwise focus moves to Sigla.
    ''' </summary>
    Private Sub Aliquota_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Aliquota.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            If C_tipo = 2 Or C_tipo = 6 Or C_tipo = 7 Then
                Aliquota.Text = FormatNumber(Aliquota.Text, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            Else
                Aliquota.Text = Aliquota.Text
            End If
            If Err.Number > 0 Then
                Aliquota.Focus()
            Else
                Sigla.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' SelectedValue is taken as the type code, matching the Tipo column of the query passed to
    ''' CaricaCB in the Load handler.
    ''' </summary>
    Private Sub Combo4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles Combo4.SelectionChangeCommitted
        If Combo4.Text Is Nothing Then
            Exit Sub
        End If
        C_tipo = Combo4.SelectedValue
        Combo4.Text = Combo4.GetItemText(Combo4.SelectedItem)
        Aliquota.Focus()
    End Sub
    Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter
        With Combo4
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on to the rate only when IsNt(C_tipo) is false.
    ''' </summary>
    Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(C_tipo) = False Then
                Aliquota.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets up the panel for the chosen type. For types 2, 6 and 7 the rate is shown without
    ''' decimals (22.4 becomes 22), DetrazioneIva is checked, and the deduction share is forced to 0
    ''' and locked. Other types show the value with two decimals and re-enable the checkbox.
    ''' </summary>
    Private Sub Combo4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Leave
        On Error Resume Next
        If IsNt(C_tipo) = False Then
            If C_tipo = 2 Or C_tipo = 6 Or C_tipo = 7 Then
                Aliquota.Text = FormatNumber(Aliquota.Text, 0, TriState.False, TriState.UseDefault, TriState.UseDefault)
                DetrazioneIva.CheckState = System.Windows.Forms.CheckState.Checked
                Detrazione.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                Detrazione.Enabled = False
            Else
                Aliquota.Text = FormatNumber(Aliquota.Text, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
                DetrazioneIva.Enabled = True
            End If
        End If

    End Sub
    Private Sub Detrazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Detrazione.Enter
        With Detrazione
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Closes the form; the FormClosed handler then calls Back_Form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the double-clicked row into the panel and starts editing at the type combo.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        Visualizza()
        Combo4.Focus()
    End Sub
    ''' <summary>
    ''' Entry is allowed only when Sigla begins with I_, N_, E_, Es_, F_ or P_. Like treats the
    ''' underscore literally, so Es_ needs its own test because E_ does not match it. An empty
    ''' description is prefilled with the type's description plus the rounded rate, for example a
    ''' trailing 22% for rate 22.4.
    ''' </summary>
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        Dim Err2 As Boolean
        On Error Resume Next
        Err2 = Sigla.Text Like "I_*" = False And Sigla.Text Like "N_*" = False And Sigla.Text Like "E_*" = False And Sigla.Text Like "Es_*" = False And Sigla.Text Like "F_*" = False And Sigla.Text Like "P_*" = False
        If Err2 Then
            Sigla.Focus()
        Else
            If IsNt(Descrizione.Text) Then
                Descrizione.Text = CaricaValore("ivatipotrattamento", "descrizione", "tipo", C_tipo) & " " & Math.Round(CDbl(Aliquota.Text), 0) & "%"
            End If
            With Descrizione
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab returns to Sigla if the code still lacks an accepted prefix; otherwise it
    ''' cycles back to the type combo, and leaving the description then saves through
    ''' Descrizione_Leave.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Sigla.Text Like "I_*" = False And Sigla.Text Like "N_*" = False And Sigla.Text Like "E_*" = False And Sigla.Text Like "Es_*" = False And Sigla.Text Like "F_*" = False And Sigla.Text Like "P_*" = False Then
                Sigla.Focus()
            Else
                Combo4.Focus()
            End If
        End If
    End Sub
    Private Sub Descrizione_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Leave
        If Sigla.Text Like "I_*" = False And Sigla.Text Like "N_*" = False And Sigla.Text Like "E_*" = False And Sigla.Text Like "Es_*" = False And Sigla.Text Like "F_*" = False And Sigla.Text Like "P_*" = False Then
            MsgBox(S_WrongData())
            On Error Resume Next
            Stringa = ""
            Stringa = Math.Round(CDbl(Aliquota.Text), 0)
            If IsNt(C_tipo) = False Then
                Sigla.Text = CaricaValore("IvaTipoTrattamento", "Sigla", "Tipo", C_tipo) & "_"
            End If
            Sigla.Text = Sigla.Text & Stringa
            Sigla.Focus()
            Exit Sub
        End If
        Salvataggio()
        Combo4.Focus()
    End Sub
    Private Sub Detrazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Detrazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Descrizione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Normalises the share to two decimals; non-numeric text is left as typed because the error is
    ''' ignored.
    ''' </summary>
    Private Sub Detrazione_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Detrazione.Leave
        On Error Resume Next
        Detrazione.Text = FormatNumber(Detrazione.Text, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
    End Sub
    Private Sub DetrazioneIva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DetrazioneIva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Detrazione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Translates the captions, sets the title and fills the grid, then loads Combo4 with the same
    ''' type range, 2 to 90, that the grid shows, ordered by description.
    ''' </summary>
    Private Sub I_TrattamentoIva_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormI_TrattamentoIva()
        Me.Text = F_Versione()
        On Error Resume Next
        Ridimensiona()
        sql = "SELECT  Tipo, Descrizione as descrizione"
        sql = sql & vbCrLf & " From IvaTipoTrattamento where tipo between 2 and 90 order by descrizione"
        CaricaCB(Combo4, sql, "descrizione", "Tipo")
    End Sub

    Private Sub I_TrattamentoIva_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
    ''' <summary>
    ''' Without a type, focus is sent back to Combo4. An empty code is proposed as the type's Sigla,
    ''' an underscore and the rate rounded to a whole number and cut to its first three characters,
    ''' so rate 1234.4 gives 123.
    ''' </summary>
    Private Sub Sigla_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sigla.Enter
        On Error Resume Next
        If IsNt(C_tipo) Then
            Combo4.Focus()
            Exit Sub
        End If
        On Error Resume Next
        Stringa = ""
        Stringa = Math.Round(CDbl(Aliquota.Text), 0)
        If Len(Stringa) > 3 Then
            Stringa = Mid(Stringa, 1, 3)
        Else
            Stringa = Math.Round(CDbl(Aliquota.Text), 0)
        End If
        If IsNt(Sigla.Text) Then
            If IsNt(C_tipo) = False Then
                Sigla.Text = CaricaValore("IvaTipoTrattamento", "Sigla", "Tipo", C_tipo) & "_"
            End If
            Sigla.Text = Sigla.Text & Stringa
        End If
        With Sigla
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab, a code without an accepted prefix is rebuilt from the type and the rounded
    ''' rate and a warning from S_WrongData is shown. A valid code enables the deduction share and
    ''' moves focus to it.
    ''' </summary>
    Private Sub Sigla_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Sigla.KeyPress
        Dim keyAscii As Short = Asc(eventArgs.KeyChar)
        If keyAscii = 13 Or keyAscii = 9 Then
            eventArgs.Handled = True
            If Sigla.Text Like "I_*" = False And Sigla.Text Like "N_*" = False And Sigla.Text Like "E_*" = False And Sigla.Text Like "Es_*" = False And Sigla.Text Like "F_*" = False And Sigla.Text Like "P_*" = False Then
                On Error Resume Next
                Stringa = ""
                Stringa = Math.Round(CDbl(Aliquota.Text), 0)
                If IsNt(C_tipo) = False Then
                    Sigla.Text = CaricaValore("IvaTipoTrattamento", "Sigla", "Tipo", C_tipo) & "_"
                End If
                Sigla.Text = Sigla.Text & Stringa
                MsgBox(S_WrongData())
                Exit Sub
            End If
            On Error Resume Next
            Detrazione.Enabled = True
            Detrazione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F12 resets every row, and the template for new rows, to 19 pixels high.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        Select Case eventArgs.KeyCode
            Case Keys.F12
                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' A click on the DetrazioneIva column saves the flag at once: ControllaCheckCell supplies the
    ''' new value, an UPDATE by IdAutoNumber writes it, and the grid is reloaded with its position
    ''' restored. Header clicks (row index below 0) and other columns do nothing.
    ''' </summary>
    Private Sub DataGrid2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim nomecol As String
        nomecol = DataGrid2.Columns(e.ColumnIndex).Name
        Select Case LCase(nomecol)
            Case "detrazioneiva"
                Dim Cheksta As Integer
                Cheksta = ControllaCheckCell(DataGrid2, e.ColumnIndex)
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                PosDgv2 = DataGrid2.CurrentRow.Index
                sql = "update IvaTrattamento set DetrazioneIva= " & Cheksta
                sql = sql & vbCrLf & " where  IdAutoNumber=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutoNumber").Value
                EseguiSqlComm(sql)
                On Error Resume Next
                Ridimensiona()
                On Error Resume Next
                DataGrid2.Rows(0).Selected = False
                If Not IsNt(PosDgv2) Then
                    DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
                    DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
                    DataGrid2.Rows(0).Selected = False
                    DataGrid2.Rows(PosDgv2).Selected = True
                End If
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Sets captions from Id_LinguaClient: EN, ES, PO and FR have their own texts, and any other
    ''' code falls back to Italian.
    ''' </summary>
    Private Sub TraduciFormI_TrattamentoIva()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame4.Text = "Tax treatment"
                Label1.Text = "VAT Not Deductible"
                Label17.Text = "Tax treatment"
                Label18.Text = "Type VAT Treatment"
                Label2.Text = "Description"
                Label21.Text = "Tax treatment"
                Label23.Text = "Rate or Art.Exemption"
                Label24.Text = "% DETR. / Forfait"
            Case "ES"
                Frame4.Text = "Tratamiento fiscal"
                Label1.Text = "IVA no deducible"
                Label17.Text = "Tratamiento fiscal"
                Label18.Text = "Escriba Tratamiento Iva"
                Label2.Text = "Descripción"
                Label21.Text = "Tratamiento fiscal"
                Label23.Text = "Tasa"
                Label24.Text = "% DETR. / Forfait"
            Case "PO"
                Frame4.Text = "Tratamento fiscal"
                Label1.Text = "IVA não dedutível"
                Label17.Text = "Tratamento fiscal"
                Label18.Text = "Escreva Tratamento Iva"
                Label2.Text = "Descrição"
                Label21.Text = "Tratamento fiscal"
                Label23.Text = "Taxa"
                Label24.Text = "% DETR. / Forfait"
            Case "FR"
                Frame4.Text = "Traitement fiscal"
                Label1.Text = "TVA non déductible"
                Label17.Text = "Traitement fiscal"
                Label18.Text = "Type de traitement Iva"
                Label2.Text = "Description"
                Label21.Text = "Traitement fiscal"
                Label23.Text = "Taux ou Art. Exemp."
                Label24.Text = "% DETR. / Forfait"
            Case Else
                Frame4.Text = "Trattamento Iva"
                Label1.Text = "Iva Non Deducibile"
                Label17.Text = "Trattamento Iva"
                Label18.Text = "Tipo Trattamento Iva"
                Label2.Text = "Descrizione"
                Label21.Text = "Trattamento Iva"
                Label23.Text = "Aliquota o Art. L.633"
                Label24.Text = "% Detr./Forfait"
        End Select
    End Sub
End Class
