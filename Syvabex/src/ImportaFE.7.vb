' Loads two grids on the import form from a per-workstation table, FE_Temp followed by NomePc.
' RidimensionaIntestazione fills DataGrid2 with document and supplier data, then calls
' RidimensionaIntestazioneB, which fills DataGrid4 with payment data. Both queries keep only rows
' whose NomeSocietà is not null, bind through a BindingSource, add auto-filter headers, then set
' widths, captions and colours. In DataGrid4 only the Causale column can be edited. CellBeginEdit
' stores the old value in the shared fields SalvaValore and PosDgv1, and CellEndEdit either puts
' that value back or writes the new text to the table through an ADODB recordset on cn.
Imports ADODB
Imports System.ComponentModel
Imports System.Math

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the imported document headers into DataGrid2 through connection cs2, formats the grid,
    ''' and finishes by chaining to RidimensionaIntestazioneB, so one call refreshes both grids.
    ''' </summary>
    Sub RidimensionaIntestazione()

        On Error GoTo Errore__

        sql = " Select "
        sql &= vbCrLf & " F.Id"
        sql &= vbCrLf & " , F.FormatoTrasmissione"
        sql &= vbCrLf & " , FETD1.Descrizione"
        sql &= vbCrLf & " , F.TipoDocumento"
        sql &= vbCrLf & " , FETD.Descrizione"
        sql &= vbCrLf & " , F.Data"
        sql &= vbCrLf & " , DataTransazione"
        sql &= vbCrLf & " , DataReport"
        sql &= vbCrLf & " , IdPaese"
        sql &= vbCrLf & " , IdCodice"
        sql &= vbCrLf & " , F.NomeSocietà"
        ' The contact linked through IdContatto supplies a second company name, shown as Check1
        ' beside the imported supplier name so the two can be compared. Because of the LEFT JOIN,
        ' it is empty when no contact matches.
        sql &= vbCrLf & " , C.NomeSocietà As Check1"
        sql &= vbCrLf & " , F.Indirizzo"
        sql &= vbCrLf & " , F.CAP"
        sql &= vbCrLf & " , F.Città"
        sql &= vbCrLf & " , F.StatoOProvincia"
        sql &= vbCrLf & " , F.Nazione"
        sql &= vbCrLf & " , F.PartitaIva"
        sql &= vbCrLf & " , F.CodiceFiscale"

        ' NomePc is appended to the table name so each workstation reads its own temporary import
        ' table.
        sql &= vbCrLf & " FROM FE_Temp" & NomePc & " As F"

        sql &= vbCrLf & " LEFT Join Valute V On V.id = F.IdValuta"
        sql &= vbCrLf & " Left Join Contatti C On C.IdContatto = F.IdContatto"
        sql &= vbCrLf & " Left Join PROGETTI P On P.Id = F.IdProgettoRendiconto"
        sql &= vbCrLf & " Left Join FE_TipoDoc FETD On FETD.Codice = F.TipoDocumento"
        sql &= vbCrLf & " Left Join FE_FormatoTrasmissione FETD1 On FETD1.Codice = F.FormatoTrasmissione"
        sql &= vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql &= vbCrLf & " ORDER BY ID"

        Apri_Cs2()
        Dim MyDataTable As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = sql

        MyDataTable.Clear()
        ' Load reads the whole result into the DataTable, so cs2 can be closed further down while
        ' the grid keeps its rows.
        MyDataTable.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim MySource As New BindingSource(MyDataTable, Nothing)
        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = MySource

        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Header cells are replaced only after DataSource is set, because the bound
                ' columns exist only from that point. Each new cell wraps the old one and gives
                ' the column a filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If


        DataGrid2.RowTemplate.Height = 19
        cs2.Close()


        DataGrid2.Refresh()

        ' Runs before the widths and captions so the colours and read-only flags cover every bound
        ' column.
        FormattaIntestazione(DataGrid2)

        ' From here on, errors are skipped silently instead of jumping to Errore__. A column
        ' setting that fails therefore does not stop the later ones or the call to
        ' RidimensionaIntestazioneB.
        On Error Resume Next

        DataGrid2.Columns(0).Visible = False
        ' Indexes follow the SELECT order: 1 and 2 are the transmission format and its
        ' description, 3 and 4 the document type and its description, and 5 to 7 the three dates,
        ' which are hidden.
        DataGrid2.Columns(1).Width = 45     'Formato 
        DataGrid2.Columns(2).Width = 120     'Descrizione Formato
        DataGrid2.Columns(3).Width = 40     'Codice 
        DataGrid2.Columns(4).Width = 100
        DataGrid2.Columns(5).Visible = False
        DataGrid2.Columns(6).Visible = False
        DataGrid2.Columns(7).Visible = False
        DataGrid2.Columns(8).Width = 30
        DataGrid2.Columns(9).Width = 100
        ' Column 10 is the supplier name from the import and column 11 is the matched contact name
        ' (Check1). Both get the same width so they line up for comparison.
        DataGrid2.Columns(10).Width = 180     'Fornitore
        DataGrid2.Columns(11).Width = 180
        DataGrid2.Columns(12).Width = 150
        DataGrid2.Columns(13).Width = 40
        DataGrid2.Columns(14).Width = 90
        DataGrid2.Columns(15).Width = 40
        DataGrid2.Columns(16).Width = 40
        DataGrid2.Columns(17).Width = 80
        DataGrid2.Columns(18).Width = 80

        On Error Resume Next

        DataGrid2.Columns(1).HeaderText = "Formato"   'Formato 
        DataGrid2.Columns(2).HeaderText = "Formato"   'Formato 
        DataGrid2.Columns(3).HeaderText = "Tipo D"   ' Codice 
        DataGrid2.Columns(4).HeaderText = "Tipo Documento"
        DataGrid2.Columns(5).HeaderText = "Data Fatt."
        DataGrid2.Columns(6).HeaderText = "Data Reg"
        DataGrid2.Columns(7).HeaderText = "Data Report"
        DataGrid2.Columns(8).HeaderText = "Id"
        DataGrid2.Columns(9).HeaderText = "Id Emittente"
        DataGrid2.Columns(10).HeaderText = "Nome Fornitore"
        DataGrid2.Columns(11).HeaderText = "Check1"
        DataGrid2.Columns(15).HeaderText = "Prov"
        DataGrid2.Columns(16).HeaderText = "Stato"
        DataGrid2.Columns(17).HeaderText = "P.Iva emitt."
        DataGrid2.Columns(18).HeaderText = "Cod. Fisc. Emitt."
        DataGrid2.Columns(19).HeaderText = "Paese"
        DataGrid2.Columns(20).HeaderText = "P.Iva Cliente"
        DataGrid2.Columns(21).HeaderText = "Val"
        DataGrid2.Columns(22).HeaderText = "Causale"
        DataGrid2.Columns(232).HeaderText = "Check2"
        DataGrid2.Columns(24).HeaderText = "Nr. Fatt."
        DataGrid2.Columns(25).HeaderText = "Totale Fatt."
        DataGrid2.Columns(26).HeaderText = "Progetto"

        ' Gives the totals column thousands separators and two decimals, so 1234.5 shows as
        ' 1,234.50, with the separators of the current culture.
        For i = 25 To 25
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        RidimensionaIntestazioneB()

        Exit Sub
' Reached only for errors raised before the switch to Resume Next. The message is shown, then
' execution continues at the next statement, so formatting and the second grid still run.
Errore__:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' The parameter is typed Object, so every member access is late-bound. The grid is made
    ''' writable but every column read-only, which leaves DataGrid2 display-only.
    ''' </summary>
    Private Sub FormattaIntestazione(ByVal DataGrid2 As Object)

        On Error Resume Next
        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            .ReadOnly = False
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With


    End Sub
    ''' <summary>
    ''' Fills DataGrid4 with the payment details of the same imported rows, using the same
    ''' NomeSocietà filter. There is no ORDER BY, so the row order is whatever the database returns.
    ''' </summary>
    Sub RidimensionaIntestazioneB()

        On Error GoTo Errore__

        sql = " SELECT"
        sql &= vbCrLf & " F.Id"
        sql &= vbCrLf & " , F.IdPaesePIVA"
        sql &= vbCrLf & " , F.IdParIvaC"
        sql &= vbCrLf & " , F.Data"
        sql &= vbCrLf & " , F.DataTransazione"
        sql &= vbCrLf & " , F.DataReport"
        sql &= vbCrLf & " , F.Numero"
        sql &= vbCrLf & " , F.Causale"
        sql &= vbCrLf & " , F.CondizioniPagamento"
        sql &= vbCrLf & " , FMT.Descrizione As CondPagamento"
        sql &= vbCrLf & " , F.ModalitaPagamento"
        sql &= vbCrLf & " , FMD.Descrizione"
        sql &= vbCrLf & " , F.DataScadenzaPagamento"
        sql &= vbCrLf & " , F.ImportoPagamento"
        sql &= vbCrLf & " , F.IBAN"
        sql &= vbCrLf & " FROM   FE_Temp" & NomePc & " As F "
        ' Both lookups are LEFT JOINs, so a payment code with no match still returns its row, with
        ' an empty description.
        sql &= vbCrLf & " LEFT JOIN FE_ModoPagamento As FMD On F.ModalitaPagamento = FMD.CODICE "
        sql &= vbCrLf & " LEFT JOIN FE_TipoPagamento As FMT On F.CondizioniPagamento = FMT.CODICE"
        sql &= vbCrLf & " WHERE Not F.NomeSocietà Is NULL"

        Apri_Cs2()
        Dim MyDataTable As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = sql

        MyDataTable.Clear()
        MyDataTable.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid4.InitializeLifetimeService()
        Dim MySource As New BindingSource(MyDataTable, Nothing)
        DataGrid4.ReadOnly = False

        DataGrid4.DataSource = MySource

        If DataGrid4.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid4.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If


        DataGrid4.RowTemplate.Height = 19
        cs2.Close()


        DataGrid4.Refresh()

        FormattaIntestazioneB(DataGrid4)

        On Error Resume Next

        ' Column 0 is the hidden Id. CellBeginEdit and CellEndEdit read it by the name id to find
        ' the table row.
        DataGrid4.Columns(0).Visible = False
        DataGrid4.Columns(1).Width = 50
        DataGrid4.Columns(2).Width = 80
        DataGrid4.Columns(3).Width = 70
        DataGrid4.Columns(4).Width = 70
        DataGrid4.Columns(5).Width = 70
        DataGrid4.Columns(6).Width = 70
        DataGrid4.Columns(7).Width = 295
        DataGrid4.Columns(8).Width = 50
        DataGrid4.Columns(9).Width = 90
        DataGrid4.Columns(10).Width = 50
        DataGrid4.Columns(11).Width = 90
        DataGrid4.Columns(12).Width = 70
        DataGrid4.Columns(13).Width = 90
        DataGrid4.Columns(14).Width = 170

        DataGrid4.Columns(0).HeaderText = ""
        DataGrid4.Columns(1).HeaderText = "Stato C."
        DataGrid4.Columns(2).HeaderText = "P.IVA Cliente"
        DataGrid4.Columns(3).HeaderText = "Data Fatt."
        DataGrid4.Columns(4).HeaderText = "Data Reg."
        DataGrid4.Columns(5).HeaderText = "Data Report"
        DataGrid4.Columns(6).HeaderText = "Num. Fattura"
        DataGrid4.Columns(7).HeaderText = "Descrizione operazione"
        DataGrid4.Columns(8).HeaderText = "C.Pag."
        DataGrid4.Columns(9).HeaderText = "Condiz. Pagamento"
        DataGrid4.Columns(10).HeaderText = "Mod."
        DataGrid4.Columns(11).HeaderText = "Modalità Pag."
        DataGrid4.Columns(12).HeaderText = "Scad. Pagamento"
        DataGrid4.Columns(13).HeaderText = "Importo Debito"
        DataGrid4.Columns(14).HeaderText = "IBAN"

        ' Column 13 holds ImportoPagamento and gets the same numeric format and right alignment as
        ' the totals in DataGrid2.
        For i = 13 To 13
            DataGrid4.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid4.Columns(i).Width = 90
            DataGrid4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        Exit Sub
' Unlike the first loader, no message is shown here: every error is ignored and execution moves to
' the next statement.
Errore__:
        Resume Next
    End Sub
    ''' <summary>
    ''' Sets the grid's ReadOnly to False before setting column flags, because a read-only grid
    ''' makes every column read-only. Only column 7 (Causale) stays editable and is shown on white.
    ''' Column 13 is grey and every other column is light yellow.
    ''' </summary>
    Private Sub FormattaIntestazioneB(ByVal DataGrid4 As Object)
        Dim Colonna As Object

        On Error Resume Next
        With DataGrid4
            For i = 0 To .ColumnCount - 1
                Colonna = .Columns(i)
                Colonna.DefaultCellStyle.BackColor = Color.LightYellow
            Next
            'Intestazione
            'sfondo bianco

            For i = 7 To 7
                Colonna = .Columns(i)
                Colonna.DefaultCellStyle.BackColor = Color.White
            Next

            'Importo Debito
            For i = 13 To 13
                Colonna = .Columns(i)
                Colonna.DefaultCellStyle.BackColor = Color.LightGray
            Next

            .ReadOnly = False
            'None
            For i = 0 To 6
                Colonna = .Columns(i)
                Colonna.ReadOnly = True
            Next
            'Causale
            For i = 7 To 7
                Colonna = .Columns(i)
                Colonna.ReadOnly = False
            Next
            'none
            For i = 8 To .ColumnCount - 1
                Colonna = .Columns(i)
                Colonna.ReadOnly = True
            Next

        End With
    End Sub


    ''' <summary>
    ''' A single click on a Causale cell starts editing straight away. BeginEdit(True) selects the
    ''' existing text, so typing replaces it.
    ''' </summary>
    Private Sub DataGrid4_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid4.CellMouseClick
        Dim NomeCampo As String

        On Error Resume Next

        'Posizionamento cursore dove clicco
        If DataGrid4 Is Nothing Then Exit Sub
        If IsNt(DataGrid4.Rows.Count) Then Exit Sub

        NomeCampo = DataGrid4.Columns(e.ColumnIndex).Name
        If NomeCampo = "Causale" Then
            DataGrid4.BeginEdit(True)
            Exit Sub
        End If
    End Sub


    Private Sub DataGrid4_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid4.CellBeginEdit
        Dim CampoLetto As String

        ' Stores the scroll position and the current row index in shared fields that CellEndEdit
        ' reuses.
        PosStart1 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid4.CurrentRow.Index
        PosStart1 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid4.CurrentRow.Index
        If IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("id").Value) Then
            Exit Sub
        End If

        CampoLetto = DataGrid4.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' SalvaValore holds the value from before the edit. CellEndEdit uses it to undo changes it
        ' does not accept.
        SalvaValore = DataGrid4.Rows(PosDgv1).Cells(CampoLetto).Value
    End Sub

    Private Sub DataGrid4_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid4.CellEndEdit
        Dim CampoLetto As String, I As Integer

        If (DataGrid4 Is Nothing) Then Return
        If IsNt(DataGrid4.Rows.Count) Then Return
        If IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("id").Value) Then Return
        PosDgv1 = DataGrid4.CurrentRow.Index
        CampoLetto = DataGrid4.Columns(e.ColumnIndex).Name
        I = e.ColumnIndex

        ' Like with no wildcard characters acts as an exact name match. Any column other than
        ' Causale gets its saved value back, and nothing is written.
        If Not CampoLetto Like "Causale" Then
            DataGrid4.Rows(PosDgv1).Cells(CampoLetto).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' When the user clears the whole cell, the value becomes DBNull. The previous description
        ' is then restored and the table keeps its old text.
        If IsDBNull(DataGrid4.Rows(PosDgv1).Cells(CampoLetto).Value) Then
            DataGrid4.Rows(PosDgv1).Cells(CampoLetto).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        If CampoLetto = "Causale" Then
            ' Reuses the shared recordset rrcd1. It is opened as a keyset with pessimistic locking
            ' so the single selected field can be changed and saved in place.
            Dim rr As Recordset = rrcd1
            sql = "Select  " & CampoLetto & " FROM FE_Temp" & NomePc
            ' The id comes from the hidden id column of the edited row, so the SELECT targets
            ' exactly that one row of the workstation's table.
            sql &= vbCrLf & " where  id=" & DataGrid4.Rows(PosDgv1).Cells("id").Value
            Try
                rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rr.Fields(0).Value = DataGrid4.Rows(PosDgv1).Cells(CampoLetto).Value
                rr.Update()
            Finally
                ' Runs whether or not Update succeeded. A pending edit is cancelled first, then
                ' the recordset is closed so rrcd1 can be opened again on the next edit.
                If (rr.State And ObjectStateEnum.adStateOpen) <> 0 Then
                    If rr.EditMode <> EditModeEnum.adEditNone Then rr.CancelUpdate()
                    rr.Close()
                End If
            End Try
            rr = Nothing
        End If

        ' Clears the saved value so the next edit starts from its own value, set in CellBeginEdit.
        SalvaValore = ""

    End Sub

    Private Sub DataGrid4_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid4.DataError
        Dim AA As String

        AA = e.ToString
        ' Stops the grid from raising its default error dialog when a cell value cannot be
        ' displayed or parsed.
        e.ThrowException = False

    End Sub
    Private Sub DataGrid4_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid4.KeyUp

        On Error Resume Next

        If DataGrid4 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = Windows.Forms.Keys.F12 Then

            ' F12 sets both the template height and the height of every existing row back to 19,
            ' matching the value set when the grid was loaded.
            DataGrid4.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid4.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

    End Sub
End Class
