' Two grid handlers for a supplier payments form. When a cell in the CVS grid finishes editing,
' the handler checks the value against rules for that column and writes it to the
' FornitoriPreparaPagamentiManServer row whose IdNum matches the grid row. When a value is
' rejected, it writes SalvaValore back into the cell to undo the edit. VisualizzaDGridRow copies
' the current DataGrid1 row into the detail controls and resolves stored ids into descriptions
' with CaricaValore. Both handlers share the form-level state PosStart*, PosDgv*, N_riga and
' SalvaValore.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports ADODB
Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    Private Sub DataGridCVS_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCVS.CellEndEdit
        If DataGridCVS Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridCVS.Rows.Count) Then Exit Sub
        PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
        PosDgvCvs = DataGridCVS.CurrentRow.Index
        ' The row's idnum is the key used in every WHERE clause below, so a row without one cannot
        ' be saved.
        If IsNothing.IsNt(DataGridCVS.Rows(PosDgvCvs).Cells("idnum").Value) Then Exit Sub
        N_riga = DataGridCVS.Rows(PosDgvCvs).Cells("idnum").Value
        Dim Name As String = DataGridCVS.Columns(e.ColumnIndex).Name
        Dim e_column As Integer = e.ColumnIndex
        Dim valore As String = ""
        ' A DBNull cell is left as an empty string, because assigning DBNull to a String would
        ' throw.
        If Not IsDBNull(DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value) Then
            valore = DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value
        End If
        ' An empty value is never written: the previous value is restored, SalvaValore is cleared
        ' and the handler exits.
        If IsNothing.IsNt(valore) Then
            DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' From here on, any runtime error, including database failures, jumps to ErrAgg1, which
        ' restores the cell.
        On Error GoTo ErrAgg1
        Dim Nc As Double
        ' Numeric text goes through a Double and back to a string to normalise it, so "007" is
        ' stored as "7". BancaCVS is excluded so that a bank code such as "03069" keeps its
        ' leading zero.
        If IsNumeric(valore) And Name <> "BancaCVS" Then
            Nc = valore
            valore = Nc
        End If
        If Name = "NumCVS" Then

            ' Length is checked after normalisation, so an entry like "000123" becomes "123" and
            ' passes the five-character limit.
            If Len(valore) > 5 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 5")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Name = "BancaCVS" Then

            If Len(valore) > 5 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 5, è l'ABI della banca")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Name = "CausCVS" Then

            If Len(valore) > 5 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 5")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Name = "IndDechiarazione" Then

            If Len(valore) > 1 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 1")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            Else
                ' Like with no wildcard characters acts as a whole-string comparison, so only the
                ' single letters S, D, N or Y get past this check.
                If Not valore Like "S" And Not valore Like "D" And Not valore Like "N" And Not valore Like "Y" Then
                    MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Scegliere S, D,Y,N oppure blank")
                    DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
            End If
        End If
        If Name = "TipoResa" Then

            If Len(valore) > 1 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 1")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            Else
                ' Only C or F is accepted, matching the two options named in the message.
                If Not valore Like "C" And Not valore Like "F" Then
                    MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Scegliere C per C.I.F. oppure F per F.O.B.")
                    DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
            End If
        End If
        If Name = "PaeseBen" Then

            If Len(valore) > 3 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 3")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            Else
                ' The country code must exist in the stati table. The reusable recordset rrcd0 is
                ' opened and then closed on both branches.
                Dim rs As Recordset
                rs = rrcd0
                ' Single quotes are doubled so the typed code stays inside the SQL string literal.
                sql = "select  IdNazionaleStato From stati where  IdNazionaleStato  = '" & Replace(valore, "'", "''") & "'"
                rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rs.EOF Then
                    rs.Close()
                    MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Codice ISO dello Stato errato")
                    DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                Else
                    rs.Close()
                    rs = Nothing
                End If
            End If
        End If
        If Name = "TipoDocS" Then

            If Len(valore) > 3 Then
                MsgBox(ModuleTraduzioni.S_WrongValue & vbNewLine & "Lunghezza massima 3")
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        ' Date columns follow their own path: they are formatted, written with a direct UPDATE,
        ' and the handler exits. This means the general recordset write and RidimensionaCsv
        ' further down do not run for dates.
        If Name = "DataDocCVS" Or Name = "DataDogana" Then
            ' The raw cell is checked again here because the DBNull case above left valore empty.
            If IsDBNull(DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value) Then
                DataGridCVS.Rows(PosDgvCvs).Cells(Name).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            Dim ok As Boolean

            ' Formatta_data may rewrite Val_Data and reports through ok whether the text could be
            ' read as a date.
            Val_Data = valore
            Formatta_data(Val_Data, ok)
            ' A date that cannot be read and is not empty is rejected. The old value is restored,
            ' the grid position is recaptured and N_riga is reset to 0.
            If ok = False And Not IsNothing.IsNt(Val_Data) Then

                DataGridCVS.Rows(PosDgvCvs).Cells(e_column).Value = SalvaValore
                PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
                PosDgvCvs = 0
                PosDgvCvs = DataGridCVS.CurrentRow.Index
                SalvaValore = ""
                N_riga = 0
                Exit Sub
            Else
                sql = "Update FornitoriPreparaPagamentiManServer Set "
                ' StringaData turns the formatted date into the SQL literal placed after the
                ' column name.
                sql = sql & vbNewLine & Name & " = " & StringaData(Val_Data)
                sql = sql & vbNewLine & "where IdNum = " & N_riga
                cn.Execute(sql)
                SalvaValore = ""
                valore = 0
                N_riga = 0
                Exit Sub
            End If
        End If
        If Name = "ImpScaricoCVS" Or Name = "SpeseCif" Then
            Dim rs4 As Recordset
            rs4 = rrcd1
            ' The grid column name is used directly as the table column name, so the two must
            ' match.
            sql = "Select  " & Name & " from FornitoriPreparaPagamentiManServer"
            sql = sql & vbNewLine & " where  IdNum=" & DataGridCVS.Rows(PosDgvCvs).Cells("IdNum").Value
            rs4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rs4.Fields(0).Value = valore
            rs4.Update()
            rs4.Close()
            rs4 = Nothing
        End If
        ' General save: a keyset recordset selects only the edited column for this IdNum, so
        ' Fields(0) is that column. The value is assigned and then Update writes it back.
        Dim rs1 As Recordset
        rs1 = rrcd1
        sql = "Select  " & Name & " from FornitoriPreparaPagamentiManServer"
        sql = sql & vbNewLine & " where  IdNum=" & DataGridCVS.Rows(PosDgvCvs).Cells("IdNum").Value
        rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        rs1.Fields(0).Value = valore
        rs1.Update()
        rs1.Close()
        rs1 = Nothing
        ' The grid is resized only after a successful general save.
        RidimensionaCsv()
        valore = ""
        SalvaValore = ""
        Exit Sub

' Runtime errors after the On Error line land here. The user sees a generic message, the cell is
' reset by column index, and the row key is cleared.
ErrAgg1:
        MsgBox(ModuleTraduzioni.S_WrongValue)
        DataGridCVS.Rows(PosDgvCvs).Cells(e_column).Value = SalvaValore
        SalvaValore = ""
        N_riga = 0

    End Sub
    ''' <summary>
    ''' Fills the detail panel from the current DataGrid1 row. It records the scroll and row
    ''' position, keeps the ids in the C_ fields, and shows their descriptions from lookup tables.
    ''' </summary>
    Private Sub VisualizzaDGridRow()
        ' Errors from resetting the cursor or checking the row count are ignored until the handler
        ' below is installed.
        On Error Resume Next
        Me.Cursor = Cursors.Default
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Later errors show their description and Resume Next continues with the following
        ' statement. A single unreadable cell, such as a DBNull assigned to a Text property,
        ' therefore skips only that field and the rest of the panel is still filled.
        On Error GoTo errore
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' Without an IdNum the row is treated as empty and no controls are updated.
        If IsNothing.IsNt(DataGrid1.Rows(PosDgv1).Cells("IdNum").Value) Then Exit Sub
        N_riga = DataGrid1.Rows(PosDgv1).Cells("IdNum").Value


        TextBox2.Text = DataGrid1.Rows(PosDgv1).Cells("DataPresentazione").Value
        C_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdFornitore").Value
        DcContatti.Text = CaricaValore("Contatti", "Nomesocietà + ' ' +Badge", "IdContatto", C_Fornitore)
        C_banca = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idBanca").Value
        C_progR = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettoRendiconto").Value
        C_ValutaB = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
        ' The account currency description is looked up only when an id is present; otherwise the
        ' box is cleared.
        If IsNothing.IsNt(C_ValutaB) = False Then
            Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_ValutaB)
        Else
            Valuta.Text = ""
        End If
        C_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValutaOr").Value
        C_Stato = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value
        C_sedeCom = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
        C_ContoRF = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContoRF").Value
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContoD").Value
        C_contoF = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContoF").Value
        DcProgetto.Text = CaricaValore("Progetti", "Titolobreve", "id", C_progR)
        DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)
        DataCombo2.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        ComboSede.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_sedeCom)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        DcBitemRF.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoRF)
        DCBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_banca)
        ' The registry type falls back to 0 when there is no supplier or the lookup gives nothing.
        ' The tipoanagrafica lookup below then always receives a value.
        If IsNothing.IsNt(C_Fornitore) = False Then
            C_tipo_contatto = F_IdTipoAnagrafica(C_Fornitore)
        Else
            C_tipo_contatto = 0
        End If
        If IsNothing.IsNt(C_tipo_contatto) = True Then
            C_tipo_contatto = 0
        End If

        DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)

        DcContatti.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Fornitore)
        Badge.Text = CaricaValore("contatti", " badge", "idcontatto", C_Fornitore)
        NumeroFattura.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroFattura").Value
        DataFattura.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataFattura").Value
        Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value
        RitenutaFiscale.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ImportoRitenuta").Value
        Importo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ImportoPagamento").Value
        NomeSocietà.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Creditore").Value
        Indirizzo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Indirizzo").Value
        DataCombo1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Città").Value
        statooprovincia.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("StatoOProvincia").Value
        Cap.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("CAP").Value
        ' The bank coordinates are kept in fields as well as shown, so the bank display that
        ' follows can use them.
        C_Abi = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ABI").Value
        C_Cab = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cab").Value
        C_Ccorrente = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("CCorrente").Value
        CCorrente.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("CCorrente").Value
        C_Cin = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cin").Value
        IBAN.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Iban").Value
        SWIFT.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SWIFT").Value
        Banca.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Banca").Value
        Intestatario.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Intestatario").Value
        Codice_fiscale.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Codicefiscale").Value
        p_iva.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("PartitaIva").Value
        ' Runs only after all fields and C_ values for the row have been loaded.
        VisualizzaBanca()
        Exit Sub

' Shows the error and resumes at the statement after the one that failed.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
