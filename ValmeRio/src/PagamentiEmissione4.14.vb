' Manages the bank summary grid (DataGrid2) and the payment grid (DataGrid1) of a form that
' prepares manual payment rows in FornitoriPreparaPagamentiManServer. Editing a DataGrid2 cell
' writes the value back with an UPDATE keyed on IdBanca and then rebuilds the grids through
' Ridimensiona and RidimensioBanche. Double-clicking a bank row resets the entry fields with
' Azzera and makes that bank the filter for totals and for the Z key. VisualizzaDGridRow copies
' the selected DataGrid1 row into the entry fields and the shared C_ variables, and
' SalvaAnagrafica writes bank details back to BancheSedi. The handlers share PosStart2/PosDgv2,
' the sql string, the cn connection, the rrcd1 recordset and SalvaValore, which is written back
' into a cell whenever an edit is rejected.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Management
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the edited cell to every payment row with the same IdBanca. The grid column name is
    ''' used directly as the SQL column name, so grid and table columns must match.
    ''' </summary>
    Private Sub Datagrid2_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Rows without an IdBanca are ignored, because the UPDATE would have no key.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value) Then Exit Sub
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        Dim Vettore As String
        Dim X As Boolean
        Dim Valore As String
        Dim CampoDiRicerca As String
        Dim N_campo As Integer
        Dim Val_ric As Double


        Vettore = DataGrid2.Columns(e.ColumnIndex).Name
        N_campo = e.ColumnIndex



        ' Edits to Emetti are not written here. Only SalvaValore is cleared.
        If Vettore = "Emetti" Then
            SalvaValore = ""
            Exit Sub
        End If

        Valore = ""
        ' A DBNull cell leaves Valore empty, so a cleared cell is caught by the empty check below.
        If IsDBNull(DataGrid2.Rows(PosDgv2).Cells(Vettore).Value) = False Then

            Valore = DataGrid2.Rows(PosDgv2).Cells(Vettore).Value
        End If
        If IsDBNull(DataGrid2.Rows(PosDgv2).Cells(Vettore).Value) = False Then Valore = DataGrid2.Rows(PosDgv2).Cells(Vettore).Value


        ' An empty value is never saved. The cell gets SalvaValore back instead.
        If IsNt(Valore) Then
            DataGrid2.Rows(PosDgv2).Cells(Vettore).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        CampoDiRicerca = "IdBanca"

        On Error GoTo errore

        ' Numbers in non-string columns are re-rendered in the invariant culture so the SQL
        ' literal uses a dot. For example, "1234,5" under an Italian culture becomes 1234.5 and
        ' then "1234.5".
        If IsNumeric(Valore) And DataGrid2.Columns(N_campo).ValueType IsNot GetType(String) Then
            Val_ric = CDbl(Valore)
            Valore = Val_ric.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If


        ' Numeric values go unquoted, and the method exits so the date and text branches below do
        ' not run.
        If IsNumeric(Valore) And DataGrid2.Columns(N_campo).ValueType IsNot GetType(String) Then
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET " & Vettore & "=" & Valore
            sql = sql & vbCrLf & " where  " & CampoDiRicerca & "=" & DataGrid2.Rows(PosDgv2).Cells(CampoDiRicerca).Value
            cn.Execute(sql)
            SalvaValore = ""
            Valore = 0
            Exit Sub
        End If

        ' Formatta_data reports through X. When X is False and an earlier value exists, the cell
        ' is restored and nothing is written.
        If Vettore = "DataPresentazione" Then
            If IsNt(Valore) Then
                DataGrid2.Rows(PosDgv2).Cells(Vettore).Value = SalvaValore
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                SalvaValore = ""
                N_riga = 0
                RidimensioBanche()
                Exit Sub
            End If
            Val_Data = Valore
            Formatta_data(Val_Data, X)
            If X = False And IsNt(SalvaValore) = False Then
                DataGrid2.Rows(PosDgv2).Cells(N_campo).Value = SalvaValore
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                SalvaValore = ""
                N_riga = 0
                RidimensioBanche()
                Exit Sub
            End If
            If Vettore = "DataPresentazione" Then

                sql = "Update FornitoriPreparaPagamentiManServer Set "
                sql = sql & vbCrLf & " DataPresentazione = " & StringaData(Val_Data)
                sql = sql & vbCrLf & " where  " & CampoDiRicerca & "=" & DataGrid2.Rows(PosDgv2).Cells(CampoDiRicerca).Value
                ' The condition on the old date limits the change to this bank's rows that still
                ' carry the previous presentation date.
                sql = sql & vbCrLf & " AND  " & "DataPresentazione" & "=" & StringaData(SalvaValore)
                cn.Execute(sql)
            End If
            SalvaValore = ""
            Valore = 0
            N_riga = 0
            RidimensioBanche()
            Exit Sub
        End If


        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.DataPresentazione  "

        ' Other columns are written as quoted text with single quotes doubled. For example, O'Neil
        ' is saved as 'O''Neil'.
        If Not Vettore = "MioIBAN" Then

            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET " & Vettore & "='" & Replace(Valore, "'", "''") & "'"
            sql = sql & vbCrLf & " where  " & CampoDiRicerca & "=" & DataGrid2.Rows(PosDgv2).Cells(CampoDiRicerca).Value
            cn.Execute(sql)

            Ridimensiona()
            RidimensioBanche()
            Exit Sub
        End If

        ' Line breaks are removed from the IBAN before saving. When VerificaIban accepts it, the
        ' non-empty P_Abi, P_Cab, P_CCorr and P_Cin values replace the cleared MIO fields, and
        ' these are passed to AggiornaDistinte together with the bank id.
        If Vettore = "MioIBAN" Then
            Valore = Replace(Valore, vbCrLf, "")
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET " & Vettore & "='" & Replace(Valore, "'", "''") & "'"
            sql = sql & vbCrLf & " where  " & CampoDiRicerca & "=" & DataGrid2.Rows(PosDgv2).Cells(CampoDiRicerca).Value
            cn.Execute(sql)
            Dim Xi As Double
            If VerificaIban(Valore) Then
                Xi = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
                MIOCcorrente = ""
                MioCab = ""
                MIOAbi = ""
                MIOCin = ""
                MIOCcorrente = ""
                MIOCin = ""
                If Not IsNt(P_Abi) Then MIOAbi = P_Abi
                If Not IsNt(P_Cab) Then MioCab = P_Cab
                If Not IsNt(P_CCorr) Then MIOCcorrente = P_CCorr
                If Not IsNt(P_Cin) Then MIOCin = P_Cin


                AggiornaDistinte(Xi, Valore, MIOAbi, MioCab, MIOCin, MIOCcorrente)
            End If
            Ridimensiona()
            RidimensioBanche()
            Exit Sub
        End If

        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index
        Valore = ""
        SalvaValore = ""
        Exit Sub
' On error the message is shown and SalvaValore is written back into the cell by column index.
errore:
        MsgBox(Err.Description)
        DataGrid2.Rows(PosDgv2).Cells(N_campo).Value = SalvaValore
        SalvaValore = ""
        N_riga = 0
    End Sub

    ''' <summary>
    ''' Errors are skipped, so a missing column or current row only skips the statement that failed.
    ''' </summary>
    Private Sub Datagrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        On Error Resume Next

        Cursor = Cursors.Default

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index


        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value) Then Exit Sub

        ' Azzera clears the entry fields and sets N_riga to 0, so the next save inserts a row. It
        ' also runs its table-wide Sepa and Estero updates.
        Azzera()

        C_banca = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value
        VisualizzaBanca()
        On Error Resume Next
        ' C_BancaFiltra drives the per-bank total in CalcolaTotali and the bank selected by the Z
        ' key.
        C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value

        ' The bank row's presentation date prefills the date box that Salvataggio uses for new
        ' rows.
        TextBox2.Text = DataGrid2.Rows(PosDgv2).Cells("DataPresentazione").Value
        CalcolaTotali()
        Ridimensiona()
        DCBanca.Focus()
    End Sub

    ''' <summary>
    ''' F12 resets all row heights to 19. Z clears emetti on every row and then sets it for the
    ''' filtered bank only. X clears emetti on every row.
    ''' </summary>
    Private Sub Datagrid2_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        If e.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
            On Error Resume Next
            If e.KeyCode = Keys.Z Then
                sql = "update FornitoriPreparaPagamentiManServer set emetti = 0 "
                EseguiSqlComm(sql)
                ' With no bank filter, every row stays at emetti = 0 and the grid is not
                ' refreshed.
                If IsNt(C_BancaFiltra) = True Then Exit Sub

                sql = "update FornitoriPreparaPagamentiManServer set emetti = 1 "
                sql = sql & vbCrLf & "where idBanca =" & C_BancaFiltra
                EseguiSqlComm(sql)
                On Error Resume Next
                Ridimensiona()
            End If
            If e.KeyCode = Keys.X Then
                sql = "update FornitoriPreparaPagamentiManServer set emetti = 0 "
                EseguiSqlComm(sql)
                Ridimensiona()
                On Error Resume Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected DataGrid1 row into the entry fields. Errors show a message and resume at
    ''' the next statement, so one missing column skips only that field.
    ''' </summary>
    Private Sub VisualizzaDGridRow()
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Cursor = Cursors.Hand
        On Error GoTo errore
        Dim X As Boolean
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNt(DataGrid1.Rows(PosDgv1).Cells("IdNum").Value) Then Exit Sub
        ' A non-zero N_riga makes Salvataggio update this row instead of inserting a new one.
        N_riga = DataGrid1.Rows(PosDgv1).Cells("IdNum").Value

        TextBox2.Text = DataGrid1.Rows(PosDgv1).Cells("DataPresentazione").Value
        C_Fornitore = 0
        C_banca = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idBanca").Value
        C_progR = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettoRendiconto").Value

        C_ValutaB = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
        If IsNt(C_ValutaB) = False Then Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_ValutaB)

        C_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValutaOr").Value
        If IsNt(C_Valuta) = False Then DcValute.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)


        C_Stato = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value
        DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        C_sedeCom = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value

        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContoF").Value

        DcProgetto.Text = CaricaValore("Progetti", "Titolobreve", "id", C_progR)
        DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)
        ComboSede.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_sedeCom)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        DCBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_banca)

        Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value
        Importo.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ImportoPagamento").Value, 2)
        ImportoVal.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ImportoPagamentoVal").Value, 2)
        C_Abi = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ABI").Value
        C_Cab = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cab").Value
        C_Ccorrente = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("CCorrente").Value
        DCCorr.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("CCorrente").Value
        C_Cin = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cin").Value
        Intestatario.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Intestatario").Value
        Citta.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Città").Value
        DIban.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Iban").Value

        DSwift.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SWIFT").Value

        NomeBD.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Banca").Value


        VisualizzaBanca()
        ' The flags are read in order. Sepa sets euro and clears Estero, PagInEuro only sets euro,
        ' and Estero overrides Sepa. A flag that is False leaves the earlier P_ value and checkbox
        ' unchanged.
        X = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Sepa").Value
        If X = True Then
            P_Sepa = True
            P_euro = True
            P_Estero = False
            CheckEuro.CheckState = CheckState.Checked
            CheckSepa.CheckState = CheckState.Checked
            CheckEstero.CheckState = CheckState.Unchecked
        End If
        X = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("PagInEuro").Value
        If X = True Then
            P_euro = True
            CheckEuro.CheckState = CheckState.Checked
        End If
        X = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Estero").Value
        If X = True Then
            P_Sepa = False
            P_Estero = True
            CheckSepa.CheckState = CheckState.Unchecked
            CheckEstero.CheckState = CheckState.Checked
        End If

        Cursor = Cursors.Hand
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Updates the BancheSedi row for C_Conto under a pessimistic lock. If no row matches, nothing
    ''' is written.
    ''' </summary>
    Private Sub SalvaAnagrafica()


        On Error GoTo errore
        If IsNt(C_Conto) Then Exit Sub


        sql = "Select * from BancheSedi "
        sql = sql & vbCrLf & "where IdConto =" & C_Conto
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        If rrcd1.EOF = False Then
            ' The name is cut to its first 100 characters.
            rrcd1.Fields("nomeconto").Value = Mid(NomeBD.Text, 1, 100)
            rrcd1.Fields("idsede").Value = C_sedeCom
            If IsNt(DIban.Text) = False Then
                ' Only an accepted IBAN refreshes ABI, CAB and CIN from the P_ values. The IBAN
                ' text itself is saved either way.
                If VerificaIban(DIban.Text) Then

                    Dim PI As String = DIban.Text
                    C_Cin = P_Cin
                    If Not IsNt(P_Abi) Then C_Abi = P_Abi
                    If Not IsNt(P_Cab) Then C_Cab = P_Cab
                    ' Both statements after Then belong to the If, so DCCorr changes only when
                    ' P_CCorr has a value.
                    If Not IsNt(P_CCorr) Then C_Ccorrente = P_CCorr : DCCorr.Text = P_CCorr

                    If IsNt(C_Abi) = False Then rrcd1.Fields("Abi").Value = C_Abi
                    If IsNt(C_Cab) = False Then rrcd1.Fields("Cab").Value = C_Cab
                    rrcd1.Fields("Cin").Value = C_Cin
                End If
                rrcd1.Fields("IBAN").Value = DIban.Text
                If IsNt(C_Ccorrente) = False Then rrcd1.Fields("ccorrente").Value = DCCorr.Text
            End If
            If IsNt(DSwift.Text) = False Then rrcd1.Fields("SWIFT").Value = DSwift.Text
            ' From here on, field errors are skipped silently instead of being reported.
            On Error Resume Next
            If IsNt(Intestatario.Text) = False Then rrcd1.Fields("Intestatario").Value = Intestatario.Text
            If IsNt(Citta.Text) = False Then rrcd1.Fields("Citta").Value = Citta.Text
            rrcd1.Fields("IdStato").Value = C_Stato
            If IsNt(C_Stato) = False Then

                rrcd1.Fields("IdStato").Value = C_Stato
                ' Stato receives the ISOIban code that Stati holds for the selected state.
                rrcd1.Fields("Stato").Value = CaricaValore("Stati", "ISOIban", "idStato", C_Stato)
            End If
            rrcd1.Update()
        End If
        ' rrcd1 is closed here so that Salvataggio and later calls can open it again.
        rrcd1.Close()
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Class
