' Shows the payslip rows held in a per-workstation temporary table in the DGBustaPaga grid and
' lets the user edit some of them. BPNRidimensiona builds and runs the query, binds the result,
' calls BPNFormattaDatagrid for colours and read-only flags, and then sets widths, headers and
' formats by column position. Because of this, the SELECT order decides every numeric column index
' used in both methods. The grid handlers keep shared state that a later BPNRidimensiona call
' reads back to restore the view: PosDgv1 and PosStart1 hold the row and scroll position, C_riga
' and C_Conto the selected transaction and account, and SalvaValore a cell's value before editing.
Imports System.Data.SqlClient
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The double-click handler ticks this box only for rows with Ordine 9 and clears it for every
    ''' other row it accepts.
    ''' </summary>
    Public WithEvents CheckFC As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Receives the Description of an Ordine 9 row when that row is double-clicked.
    ''' </summary>
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows the name of the creditor (contact) of an Ordine 9 row chosen by double-click.
    ''' </summary>
    Public WithEvents DcCreditore As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Reloads the grid from the temporary table and lays it out again. It is also called after a
    ''' "Definito" click, and at the end it scrolls back to the saved PosStart1 position.
    ''' </summary>
    Private Sub BPNRidimensiona()

        ' Until the switch further down, any error jumps to Err_Ridimensiona, which shows a
        ' message box.
        On Error GoTo Err_Ridimensiona


        sql = sql + vbCrLf & " ,TempLggBusta" & NomePc & ".Ordine"

        ' This assignment starts the query text, so anything appended to sql before it is
        ' discarded. The order of the columns below fixes the indices 0 to 33 used for widths,
        ' headers, formats and read-only flags. Inserting a column shifts all of them.
        sql = " SELECT"
        sql = sql + vbCrLf & "  B.DataFattura"
        sql = sql + vbCrLf & " , B.DataReport"
        sql = sql + vbCrLf & " , CD.ContoReport"
        sql = sql + vbCrLf & " , CD.NomeConto"
        sql = sql + vbCrLf & " , GC.BudgetItem"
        sql = sql + vbCrLf & " , GC.Dettagli"
        sql = sql + vbCrLf & " , B.QuotaOng"

        sql = sql + vbCrLf & " , B.Description"
        sql = sql + vbCrLf & " , B.Ref_Nr"
        sql = sql + vbCrLf & " , V.Descrizione AS Val"
        sql = sql + vbCrLf & " , B.ImportoDepositi AS Dare"
        sql = sql + vbCrLf & " , B.ImportoPrelievi AS Avere"
        sql = sql + vbCrLf & " , B.PercOneri"

        sql = sql + vbCrLf & " , B.Dare AS TotD"
        sql = sql + vbCrLf & " , B.Avere AS TotA"
        sql = sql + vbCrLf & " , B.Differenza"
        sql = sql + vbCrLf & " , B.NrRes"
        sql = sql + vbCrLf & " , B.Quantita"
        sql = sql + vbCrLf & " , B.NrPr"
        ' The second join on conti supplies the counterpart account, which appears as indices 19
        ' and 20 under the header "C/Partita".
        sql = sql + vbCrLf & " , CA.ContoReport AS C_Partita"
        sql = sql + vbCrLf & " , CA.NomeConto"
        ' The 13 columns from IdProg to idTransazione become indices 21 to 33. They are hidden
        ' later, but the handlers still read Ordine, idConto, idContatto and idTransazione from
        ' them by name.
        sql = sql + vbCrLf & " , B.IdProg"
        sql = sql + vbCrLf & " , B.IdTipoR"
        sql = sql + vbCrLf & " , B.Ordine"
        sql = sql + vbCrLf & " , B.IDConto"
        sql = sql + vbCrLf & " , B.IdProgetto"
        sql = sql + vbCrLf & " , B.IDContatto"
        sql = sql + vbCrLf & " , B.IdProgettoRendiconto"
        sql = sql + vbCrLf & " , B.IdValuta"
        sql = sql + vbCrLf & " , B.idGruppo"
        sql = sql + vbCrLf & " , B.IdSedeCompetenza"
        sql = sql + vbCrLf & " , B.idSedeAmm"
        sql = sql + vbCrLf & " , B.idPagamento"
        sql = sql + vbCrLf & " , B.idTransazione"

        ' The table name ends with NomePc, so the query reads the temporary table that belongs to
        ' that value.
        sql = sql + vbCrLf & " FROM    TempLggBusta" & NomePc & " B "

        ' Left joins keep every payslip row even when it has no matching account, group or
        ' currency. The joined columns are then null.
        sql = sql + vbCrLf & " LEFT JOIN conti AS CD ON B.IDConto = CD.IdConto "
        sql = sql + vbCrLf & " LEFT JOIN conti AS CA ON B.IDContoCp = CA.IdConto "
        sql = sql + vbCrLf & " LEFT JOIN GruppiCoge AS GC ON B.idGruppo = GC.IdGruppo "
        sql = sql + vbCrLf & " LEFT JOIN valute AS V ON B.IdValuta = V.Id"

        ' Rows are grouped by Ordine, and IdProg and IdTipoR keep a stable order inside each
        ' group.
        sql = sql + vbCrLf & " ORDER BY "
        sql = sql + vbCrLf & " B.Ordine"
        sql = sql + vbCrLf & " , B.IdProg"
        sql = sql + vbCrLf & " , B.IdTipoR"

        Apri_Cs2()
        Dim dt As New DataTable
        Dim bndsrc_DATA As BindingSource

        Command02 = cs2.CreateCommand()
        Command02.CommandText = sql

        ' The final query text is also kept in StringaExportDGBustaPaga.
        StringaExportDGBustaPaga = Command02.CommandText

        '------------------------------------------------------------------
        dt.Clear()
        ' DataTable.Load reads the whole result into memory, so the grid stays filled after
        ' Cs_close closes the connection.
        dt.Load(Command02.ExecuteReader())
        Command02.Dispose()

        DGBustaPaga.InitializeLifetimeService()
        bndsrc_DATA = New BindingSource(dt, Nothing)

        '------------------------------------------------------------------
        DGBustaPaga.ReadOnly = False

        '------------------------------------------------------------------
        DGBustaPaga.DataSource = bndsrc_DATA

        Dim column As DataGridViewColumn
        If DGBustaPaga.DataSource IsNot Nothing Then
            For Each column In DGBustaPaga.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)
            Next
        End If

        ' Rows added from now on use the 19-pixel template height.
        DGBustaPaga.RowTemplate.Height = 19

        Cs_close(cs2, Command02)
        DGBustaPaga.Refresh()

        ' Must run after binding, because it addresses columns by index.
        BPNFormattaDatagrid()

        ' From here on, errors are skipped without any message. For example, a missing index such
        ' as Columns(20) does not stop the rest of the layout.
        On Error Resume Next

        '------------------------------------------------------------------
        For i = 0 To DGBustaPaga.Columns.Count - 1
        Next i

        ' Widths go by SELECT position. For example, index 7 is Description at 250 pixels and
        ' index 20 is the counterpart account name at 150.
        DGBustaPaga.Columns(0).Width = 70
        DGBustaPaga.Columns(1).Width = 70
        DGBustaPaga.Columns(2).Width = 70
        DGBustaPaga.Columns(3).Width = 180
        DGBustaPaga.Columns(4).Width = 70
        DGBustaPaga.Columns(5).Width = 180
        DGBustaPaga.Columns(6).Width = 50
        DGBustaPaga.Columns(7).Width = 250
        DGBustaPaga.Columns(8).Width = 100
        DGBustaPaga.Columns(9).Width = 50
        DGBustaPaga.Columns(16).Width = 70
        DGBustaPaga.Columns(17).Width = 70
        DGBustaPaga.Columns(18).Width = 70
        DGBustaPaga.Columns(19).Width = 70
        DGBustaPaga.Columns(20).Width = 150

        '-----------

        For i = 21 To DGBustaPaga.Columns.Count - 1
            ' Hides the id columns, from IdProg at index 21 up to the last column.
            DGBustaPaga.Columns(i).Visible = False
        Next i

        ' Hides TotD, TotA and Differenza (indices 13 to 15). They still get headers and formats
        ' below.
        For i = 13 To 15
            DGBustaPaga.Columns(i).Visible = False
        Next i

        DGBustaPaga.Columns(0).HeaderText = "DataBusta"
        DGBustaPaga.Columns(1).HeaderText = "Data Report"
        DGBustaPaga.Columns(2).HeaderText = "Debito"
        DGBustaPaga.Columns(3).HeaderText = "Debito"
        DGBustaPaga.Columns(4).HeaderText = "PdC"
        DGBustaPaga.Columns(5).HeaderText = "PdC Bilancio CEE"
        DGBustaPaga.Columns(6).HeaderText = "Quota Ong"
        DGBustaPaga.Columns(7).HeaderText = "Descrizione"
        DGBustaPaga.Columns(8).HeaderText = "Ref. Nr."
        DGBustaPaga.Columns(9).HeaderText = "Val."
        DGBustaPaga.Columns(10).HeaderText = "Dare"
        DGBustaPaga.Columns(11).HeaderText = "Avere"
        DGBustaPaga.Columns(12).HeaderText = "Per.Oneri"
        DGBustaPaga.Columns(13).HeaderText = "Tot.Dare"
        DGBustaPaga.Columns(14).HeaderText = "Tot.Avere"
        DGBustaPaga.Columns(15).HeaderText = "Diff."
        DGBustaPaga.Columns(16).HeaderText = "Nr Ris"
        DGBustaPaga.Columns(17).HeaderText = "Quantità"
        DGBustaPaga.Columns(18).HeaderText = "Nr.Pr."
        DGBustaPaga.Columns(19).HeaderText = "C/Partita"
        DGBustaPaga.Columns(20).HeaderText = "C/Partita"
        '_______________________________________________________________________

        For i = 10 To 11
            ' For Dare and Avere, the "#,##0.00" format uses the current culture's separators. The
            ' value 1234.5 shows as 1,234.50 in an English culture and as 1.234,50 in an Italian
            ' one.
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 90
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        '_______________________________________________________________________
        For i = 12 To 12
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 50
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        '_______________________________________________________________________
        For i = 13 To 13
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 50
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        '_______________________________________________________________________
        For i = 14 To 15
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 90
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        '_______________________________________________________________________
        For i = 16 To 18
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        '_______________________________________________________________________

        DGBustaPaga.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' When V_vellalor is True, NrRes and Quantita are hidden by name, whatever their position.
        If V_vellalor = True Then
            DGBustaPaga.Columns("NrRes").Visible = False
            DGBustaPaga.Columns("Quantita").Visible = False
        End If

        On Error Resume Next

        ' Scrolls back to the first visible row saved by DoubleClick or CellBeginEdit and clears
        ' the selection of the top, first and saved rows.
        If IsNt(PosDgv1) = False Then
            DGBustaPaga.FirstDisplayedScrollingRowIndex = PosStart1
            DGBustaPaga.Rows(DGBustaPaga.FirstDisplayedScrollingRowIndex).Selected = False
            DGBustaPaga.Rows(0).Selected = False
            DGBustaPaga.Rows(PosDgv1).Selected = False
        End If

        Exit Sub

Err_Ridimensiona:
        ' Every error is shown and then resumes at the next statement, so this sub never raises to its caller.
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Gives each column a colour and an edit flag by position. White marks the editable columns 8,
    ''' 10, 11 and 16 to 18: Ref_Nr, Dare, Avere, NrRes, Quantita and NrPr. These are the same
    ''' columns the click handler opens for editing, so all three lists must change together.
    ''' </summary>
    Private Sub BPNFormattaDatagrid()

        On Error Resume Next

        With DGBustaPaga
            '_______________________________________________________________________
            ' BackColor=LightYellow
            For i = 0 To .ColumnCount - 1
                ' Every column is set to light yellow first, and the loops below turn the editable
                ' ones white.
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            '_______________________________________________________________________
            For i = 8 To 8
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 10 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 16 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            '_______________________________________________________________________
        End With
        '_______________________________________________________________________

        DGBustaPaga.ReadOnly = False

        '-------------------- 

        With DGBustaPaga
            ' Dates, accounts, budget item, details, Quota Ong and Description (indices 0 to 7)
            ' cannot be edited.
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next

            For i = 2 To 7
                .Columns(i).ReadOnly = True
            Next

            For i = 8 To 8
                .Columns(i).ReadOnly = False
            Next

            For i = 9 To 9
                .Columns(i).ReadOnly = True
            Next

            For i = 10 To 11
                .Columns(i).ReadOnly = False
            Next

            ' Percentage, totals and difference (indices 12 to 15) stay read-only.
            For i = 12 To 15
                .Columns(i).ReadOnly = True
            Next

            For i = 16 To 18
                .Columns(i).ReadOnly = False
            Next

            ' Hides nothing, but locks the id columns from index 21 onward.
            For i = 21 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With

    End Sub

    ''' <summary>
    ''' A single click on an editable column opens the cell editor at once. A click on "Definito"
    ''' goes through ControllaCheckCell and then reloads the grid.
    ''' </summary>
    Private Sub DGBustaPaga_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGBustaPaga.CellMouseClick

        On Error Resume Next

        Dim NomeColonna As String


        If DGBustaPaga Is Nothing Then Exit Sub
        If IsNt(DGBustaPaga.Rows.Count) = True Then Exit Sub

        ' The choice of action uses the column name, not its index, so it does not depend on the
        ' SELECT order.
        NomeColonna = DGBustaPaga.Columns.Item(e.ColumnIndex).Name

        If NomeColonna = "Description" Then
        End If

        If NomeColonna = "Ref_Nr" Then
            ' BeginEdit(True) enters edit mode and selects the whole cell content, so typing
            ' replaces the old value.
            DGBustaPaga.BeginEdit(True)
        End If

        '_________________________________________________________
        If NomeColonna = "Dare" Then
            sql = sql + vbCrLf & " , B.ImportoDepositi AS Dare"
            DGBustaPaga.BeginEdit(True)
        End If

        '_________________________________________________________
        If NomeColonna = "Avere" Then
            sql = sql + vbCrLf & " , B.ImportoPrelievi AS Avere"
            DGBustaPaga.BeginEdit(True)
        End If

        '_________________________________________________________
        If NomeColonna = "NrRes" Then
            DGBustaPaga.BeginEdit(True)
        End If
        '_________________________________________________________
        If NomeColonna = "Quantita" Then
            DGBustaPaga.BeginEdit(True)
        End If
        '_________________________________________________________
        If NomeColonna = "NrPr" Then
            DGBustaPaga.BeginEdit(True)
        End If
        '_________________________________________________________
        If NomeColonna = "Definito" Then
            Dim Riga As Integer
            Riga = ControllaCheckCell(DGBustaPaga, e.ColumnIndex)
            On Error Resume Next
            BPNRidimensiona()
        End If
        '_________________________________________________________

    End Sub

    ''' <summary>
    ''' Loads the clicked row into the edit controls. It first saves the row index and scroll
    ''' position so BPNRidimensiona can restore the view.
    ''' </summary>
    Private Sub DGBustaPaga_DoubleClick(sender As Object, e As EventArgs) Handles DGBustaPaga.DoubleClick

        PosDgv1 = 0
        If DGBustaPaga.CurrentRow Is Nothing Then Exit Sub
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex

        PosDgv1 = DGBustaPaga.CurrentRow.Index

        C_riga = 0

        ' Only rows with Ordine 1 or 9 can be edited. The message says that only the emolument
        ' budget lines and the non-standard rows may be changed.
        If DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value <> 1 And DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value <> 9 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento e le righe non standard !!!")
            Exit Sub
        End If

        ' A row without a transaction id cannot be linked back for editing, so it is ignored.
        If IsNt(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) = True Then
            Exit Sub
        End If

        ' The box is cleared first, so an Ordine 1 row never keeps the tick left by a previous
        ' Ordine 9 row.
        CheckFC.CheckState = CheckState.Unchecked
        If DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 9 Then
            CheckFC.CheckState = CheckState.Checked
            Descrizione.Text = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Description").Value
            C_Creditore = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idContatto").Value
            ' The creditor combo shows the text CaricaValore returns for this contact id from
            ' contatti, built from NomeSocietà and Badge.
            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
        End If
        ' C_riga holds the transaction id of the row being edited. It stays 0 when the checks
        ' above exit early.
        C_riga = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value

        BPNCaricaDcBitem()

        ' The account of the row becomes C_Conto, and its name and report code are shown in
        ' BPNDCBItem, which then gets the focus.
        C_Conto = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idConto").Value
        BPNDCBItem.Text = CaricaValore("Conti", "Nomeconto+' ' +ContoReport", "IdConto", C_Conto)

        BPNDCBItem.Focus()
    End Sub

    ''' <summary>
    ''' Runs before any cell editor opens. It saves the row and scroll position for the next reload
    ''' and keeps the cell's current value for later comparison.
    ''' </summary>
    Private Sub DGBustaPaga_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DGBustaPaga.CellBeginEdit

        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex

        PosDgv1 = DGBustaPaga.CurrentRow.Index

        '_________________________________________________________
        If IsNt(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) = True Then
            Exit Sub
        End If

        Dim NomeColonna As String = DGBustaPaga.Columns.Item(e.ColumnIndex).Name

        On Error Resume Next


        ' SalvaValore gets the cell value before the edit. For rows without idTransazione, the
        ' early exit above leaves it holding the value from an earlier edit.
        SalvaValore = DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value

    End Sub

End Class
