' Closes the import of an electronic invoice that has been loaded into the per-workstation table
' FE_Temp plus NomePc. It shows line totals and summary totals next to the document total, warns
' when the invoice is already in Partitadoppia, and copies the rows into FattureElettroniche. It
' also fills grid combo cells from hidden text columns and keeps the payment-term and contact-type
' combos in step with the IDs C_Pagamento and C_Tipo_Contatto. The methods share the sql string,
' the connection cn and the recordsets rrcd0 and rrcd1. Each recordset is closed after use so that
' another method can open it again.
Imports System.Data.OleDb
Imports ADODB
Imports System.ComponentModel

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts three sets of figures side by side for the user: the document's declared total, the
    ''' sums of the detail lines and the sums of the summary (footer) fields. It ends with a
    ''' duplicate-registration check. The text boxes are first reset to "0", so a query that fails
    ''' shows zero rather than figures left over from an earlier invoice.
    ''' </summary>
    Private Sub FineImport()

        ' Any failing statement is skipped. If the temp table cannot be read, the preset "0"
        ' values stay in place and no error or duplicate warning appears.
        On Error Resume Next


        TDettaglio.Text = "0"
        TPiede.Text = "0"
        TImpDett.Text = "0"
        TIvaDett.Text = "0"

        ' Shown with two decimals in the regional number format, so 1234.5 is displayed as
        ' 1,234.50 on an English locale.
        TFatt.Text = FormatNumber(C_ImportoTotaleDocumento, 2)


        TImpPiede.Text = "0"
        TIvaPiede.Text = "0"

        ' Aggregates over the whole temp table with no GROUP BY, so exactly one row comes back.
        ' Totale sums PrezzoTotale+QuotaIVA row by row, and a row with a Null in either field
        ' drops out of Totale only. For rows (100, 22) and (50, Null) this gives TotImp 150, TIva
        ' 22 and Totale 122.
        sql = " SELECT"
        sql = sql & vbCrLf & "Sum (F.PrezzoTotale) as TotImp"
        sql = sql & vbCrLf & ", Sum(F.QuotaIVA) as TIva"
        sql = sql & vbCrLf & ", Sum(F.PrezzoTotale+F.QuotaIVA) as Totale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        rrcd0.Open((sql), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then


            ' On an empty table the sums are Null. If formatting one of them fails, Resume Next
            ' leaves that box at its preset "0".
            TImpDett.Text = FormatNumber(rrcd0.Fields("TotImp").Value, 2)
            TIvaDett.Text = FormatNumber(rrcd0.Fields("TIva").Value, 2)
            TDettaglio.Text = FormatNumber(rrcd0.Fields("Totale").Value, 2)

        End If
        rrcd0.Close()

        ' Same shape as the detail query but over the summary columns ImponibileImporto and
        ' Imposta. The user can then check footer against detail against TFatt.
        sql = " SELECT"
        sql = sql & vbCrLf & "Sum (F.ImponibileImporto) as TotImp"
        sql = sql & vbCrLf & ", Sum(F.Imposta) as TIva"
        sql = sql & vbCrLf & ", Sum(F.ImponibileImporto+F.Imposta) as Totale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        rrcd0.Open((sql), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then


            TImpPiede.Text = FormatNumber(rrcd0.Fields("TotImp").Value, 2)
            TIvaPiede.Text = FormatNumber(rrcd0.Fields("TIva").Value, 2)
            TPiede.Text = FormatNumber(rrcd0.Fields("Totale").Value, 2)

        End If
        rrcd0.Close()



        ' A temp row counts as already registered when Partitadoppia holds a row with the same
        ' contact, invoice date and supplier invoice number.
        With rrcd1
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            '--- Controllo se esiste la fattura già registrata
            'i dati della fattura sono presenti sia nel caso di italiano
            'che nel caso di straniero. (rif iva 150-175 nostri documenti)
            sql = sql & vbCrLf & " where exists"
            sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
            sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
            sql = sql & vbCrLf & "      And datafattura = F.data"
            sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"

            .Open((sql), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Any single matching row triggers the warning. The method only informs the user; it
            ' does not stop a later save.
            If Not .EOF Then
                ' The recordset is closed in both branches because an ADO recordset cannot be
                ' opened again while it is still open.
                .Close()
                MsgBox("Fattura già registrata!!!!")
            Else
                .Close()
            End If
        End With


    End Sub

    ''' <summary>
    ''' Option10 and Option11 are cleared by hand, so the three options behave as one exclusive
    ''' group. Checked is read late-bound from the sender.
    ''' </summary>
    Private Sub Option12_Click(eventSender As Object, eventArgs As EventArgs) Handles Option12.Click
        Dim I As Integer

        If eventSender.Checked Then
            Option10.Checked = False

            Option11.Checked = False


            If IsNothing.IsNt(DataGrid3.Rows.Count) Then Exit Sub
            ' The footer is resized before the combo cells are refilled, and only when the grid
            ' reports rows.
            RidimensionaPiede()
            FillCella()
        End If
    End Sub
    ''' <summary>
    ''' Runs through every DataGrid3 row. It copies the stored text in Check1 into the Bline combo
    ''' and, when a CBadge column exists, the text in Check2 into CBadge. Rows whose account does
    ''' not use badges are flagged and cleared in the temp table. A second pass copies Check1 into
    ''' Blined on every DataGrid1 row.
    ''' </summary>
    Private Sub FillCella()
        Dim riga As DataGridViewRow
        Dim Cella As DataGridViewComboBoxCell
        Dim Valore As Double, i As Integer

        If DataGrid3 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid3.Rows.Count) Then Exit Sub

        ' Placed after the Nothing and row-count checks. A missing column name or a value the
        ' combo cannot take is skipped statement by statement, so one bad cell does not stop the
        ' rest of the rows.
        On Error Resume Next
        ' Each row is selected while it is processed and deselected afterwards, including row 0.
        ' The loop therefore leaves no row selected by itself.
        DataGrid3.Rows(0).Selected = True
        For i = 0 To (DataGrid3.RowCount - 1)

            DataGrid3.Rows(i).Selected = True

            riga = DataGrid3.Rows(i)
            If Not IsNothing.IsNt(DataGrid3.Rows(i).Cells("Check1").Value) Then
                Stringa = DataGrid3.Rows(i).Cells("Check1").Value
                Cella = DirectCast(riga.Cells("Bline"), DataGridViewComboBoxCell)
                Cella.Value = Stringa
            End If
            ' Badge handling is optional. Grids without a CBadge column only get the Bline copy.
            If DataGrid3.Columns("CBadge") IsNot Nothing Then

                Valore = 0
                If Not IsNothing.IsNt(DataGrid3.Rows(i).Cells("IdConto").Value) Then

                    Valore = DataGrid3.Rows(i).Cells("IdConto").Value
                    ' And, unlike AndAlso, evaluates F_UsaBadge even when the first test is
                    ' already false.
                    If Not IsNothing.IsNt(Valore) And Not F_UsaBadge(Valore) Then
                        ' solo se non uso il badge
                        DataGrid3.Rows(i).Cells("CBadge").Style.BackColor = Color.LightYellow
                        ' Relies on grid row i matching the temp row whose ID equals i, counting
                        ' from zero. For example, the third grid row clears badge data on ID 2.
                        sql = "Update FE_Temp" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & i
                        cn.Execute(sql)

                    End If
                End If
                If Not IsNothing.IsNt(DataGrid3.Rows(i).Cells("Check2").Value) Then
                    Stringa = DataGrid3.Rows(i).Cells("Check2").Value
                    Cella = DirectCast(riga.Cells("CBadge"), DataGridViewComboBoxCell)
                    Cella.Value = Stringa
                End If
            End If
            DataGrid3.Rows(i).Selected = False
        Next


        ' Follows the same select, copy and deselect steps as the DataGrid3 pass, but for Check1
        ' into Blined only.
        For i = 0 To (DataGrid1.Rows.Count - 1)

            DataGrid1.Rows(i).Selected = True
            If Not IsNothing.IsNt(DataGrid1.Rows(i).Cells("Check1").Value) Then
                Stringa = DataGrid1.Rows(i).Cells("Check1").Value
                Dim Cella1 = DirectCast(DataGrid1.Rows(i).Cells("Blined"), DataGridViewComboBoxCell)
                Cella1.Value = Stringa
            End If
            DataGrid1.Rows(i).Selected = False
        Next

    End Sub

    ''' <summary>
    ''' Copies Check1 into the Blined combo for DataGrid1 alone. The inner loop covers every row and
    ''' runs once for each row of the outer For Each, so with 5 rows each value is written 5 times
    ''' with the same result. There is no On Error here, so a missing column raises to the caller.
    ''' </summary>
    Private Sub FillCellaDG1()
        Dim riga As DataGridViewRow
        Dim Cella As DataGridViewComboBoxCell
        Dim Valore As Double, i As Integer

        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

        DataGrid1.Rows(0).Selected = True
        For Each riga In DataGrid1.Rows
            For i = 0 To (DataGrid1.Rows.Count - 1)

                DataGrid1.Rows(i).Selected = True
                If Not IsNothing.IsNt(DataGrid1.Rows(i).Cells("Check1").Value) Then
                    Stringa = DataGrid1.Rows(i).Cells("Check1").Value

                    Dim Cella1 = DirectCast(DataGrid1.Rows(i).Cells("Blined"), DataGridViewComboBoxCell)
                    Cella1.Value = Stringa

                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies every temp row into FattureElettroniche in a single INSERT ... SELECT, keeping the
    ''' temp Id values. The two column lists are matched by position. A new column must be added at
    ''' the same place in both lists, or values land in the wrong fields.
    ''' </summary>
    Private Sub SalvaFattura()
        On Error GoTo Errore
        sql = " INSERT INTO FattureElettroniche ("
        sql = sql & vbCrLf & "            Id"
        sql = sql & vbCrLf & "            ,IdPaese"
        sql = sql & vbCrLf & "            ,IdCodice"
        sql = sql & vbCrLf & "            ,FormatoTrasmissione"
        sql = sql & vbCrLf & "            ,CodiceDestinatario"
        sql = sql & vbCrLf & "            ,PartitaIva"
        sql = sql & vbCrLf & "            ,CodiceFiscale"
        sql = sql & vbCrLf & "            ,NomeSocietà"
        sql = sql & vbCrLf & "            ,Indirizzo"
        sql = sql & vbCrLf & "            ,CAP"
        sql = sql & vbCrLf & "            ,Città"
        sql = sql & vbCrLf & "            ,StatoOProvincia"
        sql = sql & vbCrLf & "            ,Nazione"
        sql = sql & vbCrLf & "            ,IdPaesePIVA"
        sql = sql & vbCrLf & "            ,IdParIvaC"
        sql = sql & vbCrLf & "            ,TipoDocumento"
        sql = sql & vbCrLf & "            ,ISOVal"
        sql = sql & vbCrLf & "            ,Data"
        sql = sql & vbCrLf & "            ,Numero"
        sql = sql & vbCrLf & "            ,ImportoTotaleDocumento"
        sql = sql & vbCrLf & "            ,Causale"
        sql = sql & vbCrLf & "            ,NumeroLinea"
        sql = sql & vbCrLf & "            ,Descrizione"
        sql = sql & vbCrLf & "            ,Quantita"
        sql = sql & vbCrLf & "            ,PrezzoUnitario"
        sql = sql & vbCrLf & "            ,PrezzoTotale"
        sql = sql & vbCrLf & "            ,AliquotaIVA"
        sql = sql & vbCrLf & "            ,QuotaIVA"
        sql = sql & vbCrLf & "            ,AliquotaIVAT"
        sql = sql & vbCrLf & "            ,ImponibileImporto"
        sql = sql & vbCrLf & "            ,Imposta"
        sql = sql & vbCrLf & "            ,EsigibilitaIVA"
        sql = sql & vbCrLf & "            ,RiferimentoNormativo"
        sql = sql & vbCrLf & "            ,CondizioniPagamento"
        sql = sql & vbCrLf & "            ,ModalitaPagamento"
        sql = sql & vbCrLf & "            ,DataScadenzaPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IBAN"
        sql = sql & vbCrLf & "            ,DataTransazione"
        sql = sql & vbCrLf & "            ,DataReport"
        sql = sql & vbCrLf & "            ,NumeroFatturaIva"
        sql = sql & vbCrLf & "            ,SezIva"
        sql = sql & vbCrLf & "            ,NumeroTransazione"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,IdContatto"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdProgettoRendiconto"
        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdConto"
        sql = sql & vbCrLf & "            ,IdGruppo"
        sql = sql & vbCrLf & "            ,IdContoIva"
        sql = sql & vbCrLf & "            ,IdTraiva"
        sql = sql & vbCrLf & "            ,IdSedeComp"
        sql = sql & vbCrLf & "            ,IdSedeAmm"
        sql = sql & vbCrLf & "            ,IdPagamento"
        sql = sql & vbCrLf & "            ,TipoIva"
        sql = sql & vbCrLf & "            ,QuotaDeduzione"
        sql = sql & vbCrLf & "            ,Deducibile"
        sql = sql & vbCrLf & "            , QuotaIvaDed  "
        sql = sql & vbCrLf & "            ,ImpRF"
        sql = sql & vbCrLf & "            ,RitFisc"
        sql = sql & vbCrLf & "            ,AlRitFisc"
        sql = sql & vbCrLf & "            ,CausaleRF"
        sql = sql & vbCrLf & "            ,TipoCassa"
        sql = sql & vbCrLf & "            ,AlCassa"
        sql = sql & vbCrLf & "            ,ImportoCassa"
        sql = sql & vbCrLf & "            ,ImponibileCassa"
        sql = sql & vbCrLf & "            ,AliquotaIVACassa"
        sql = sql & vbCrLf & "            ,RitCassa"
        sql = sql & vbCrLf & "            ,IdContoCassa"
        sql = sql & vbCrLf & "            ,IdContoRF "
        sql = sql & vbCrLf & "            , IdContattoBadge "
        sql = sql & vbCrLf & "            , Badge) "
        sql = sql & vbCrLf & "  SELECT"
        sql = sql & vbCrLf & "            Id"
        sql = sql & vbCrLf & "            ,IdPaese"
        sql = sql & vbCrLf & "            ,IdCodice"
        sql = sql & vbCrLf & "            ,FormatoTrasmissione"
        sql = sql & vbCrLf & "            ,CodiceDestinatario"
        sql = sql & vbCrLf & "            ,PartitaIva"
        sql = sql & vbCrLf & "            ,CodiceFiscale"
        sql = sql & vbCrLf & "            ,NomeSocietà"
        sql = sql & vbCrLf & "            ,Indirizzo"
        sql = sql & vbCrLf & "            ,CAP"
        sql = sql & vbCrLf & "            ,Città"
        sql = sql & vbCrLf & "            ,StatoOProvincia"
        sql = sql & vbCrLf & "            ,Nazione"
        sql = sql & vbCrLf & "            ,IdPaesePIVA"
        sql = sql & vbCrLf & "            ,IdParIvaC"
        sql = sql & vbCrLf & "            ,TipoDocumento"
        sql = sql & vbCrLf & "            ,ISOVal"
        sql = sql & vbCrLf & "            ,Data"
        sql = sql & vbCrLf & "            ,Numero"
        sql = sql & vbCrLf & "            ,ImportoTotaleDocumento"
        sql = sql & vbCrLf & "            ,Causale"
        sql = sql & vbCrLf & "            ,NumeroLinea"
        sql = sql & vbCrLf & "            ,Descrizione"
        sql = sql & vbCrLf & "            ,Quantita"
        sql = sql & vbCrLf & "            ,PrezzoUnitario"
        sql = sql & vbCrLf & "            ,PrezzoTotale"
        sql = sql & vbCrLf & "            ,AliquotaIVA"
        sql = sql & vbCrLf & "            ,QuotaIVA"
        sql = sql & vbCrLf & "            ,AliquotaIVAT"
        sql = sql & vbCrLf & "            ,ImponibileImporto"
        sql = sql & vbCrLf & "            ,Imposta"
        sql = sql & vbCrLf & "            ,EsigibilitaIVA"
        sql = sql & vbCrLf & "            ,RiferimentoNormativo"
        sql = sql & vbCrLf & "            ,CondizioniPagamento"
        sql = sql & vbCrLf & "            ,ModalitaPagamento"
        sql = sql & vbCrLf & "            ,DataScadenzaPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IBAN"
        sql = sql & vbCrLf & "            ,DataTransazione"
        sql = sql & vbCrLf & "            ,DataReport"
        sql = sql & vbCrLf & "            ,NumeroFatturaIva"
        sql = sql & vbCrLf & "            ,SezIva"
        sql = sql & vbCrLf & "            ,NumeroTransazione"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,IdContatto"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdProgettoRendiconto"
        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdConto"
        sql = sql & vbCrLf & "            ,IdGruppo"
        sql = sql & vbCrLf & "            ,IdContoIva"
        sql = sql & vbCrLf & "            ,IdTraiva"
        sql = sql & vbCrLf & "            ,IdSedeComp"
        sql = sql & vbCrLf & "            ,IdSedeAmm"
        sql = sql & vbCrLf & "            ,IdPagamento"
        sql = sql & vbCrLf & "            ,TipoIva"
        sql = sql & vbCrLf & "            ,QuotaDeduzione"
        sql = sql & vbCrLf & "            ,Deducibile"
        sql = sql & vbCrLf & "            ,QuotaIvaDed "
        sql = sql & vbCrLf & "            ,ImpRF"
        sql = sql & vbCrLf & "            ,RitFisc"
        sql = sql & vbCrLf & "            ,AlRitFisc"
        sql = sql & vbCrLf & "            ,CausaleRF"
        sql = sql & vbCrLf & "            ,TipoCassa"
        sql = sql & vbCrLf & "            ,AlCassa"
        sql = sql & vbCrLf & "            ,ImportoCassa"
        sql = sql & vbCrLf & "            ,ImponibileCassa"
        sql = sql & vbCrLf & "            ,AliquotaIVACassa"
        sql = sql & vbCrLf & "            ,RitCassa"
        sql = sql & vbCrLf & "            ,IdContoCassa"
        sql = sql & vbCrLf & "            ,IdContoRF "
        sql = sql & vbCrLf & "            ,IdContattoBadge "
        sql = sql & vbCrLf & "            ,Badge "
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc
        ' Rows are selected in ID order, the same ID that FillCella maps to grid row indexes.
        sql = sql & vbCrLf & " ORDER BY ID"

        cn.Execute(sql)
        Exit Sub
' Shows the database error and writes the failing statement out through SalvaInTxtComando. Resume
' Next then continues after cn.Execute, which is Exit Sub, so nothing is retried.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' The &amp;HC0FFFF back colour is the lock marker set by DataTipoAnagr_Enter for contacts
    ''' already in Partitadoppia. While it is set, a selection does not change C_Tipo_Contatto.
    ''' </summary>
    Private Sub DataTipoAnagr_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataTipoAnagr.SelectionChangeCommitted

        If DataTipoAnagr.BackColor = ColorTranslator.FromOle(&HC0FFFF) Then
            Exit Sub
        End If

        If DataTipoAnagr.SelectedValue Is Nothing Then Exit Sub
        ' The chosen ID is stored first. The displayed text is then reloaded from the
        ' tipoanagrafica table by that ID, and this lookup replaces the item text set just before.
        C_Tipo_Contatto = DataTipoAnagr.SelectedValue
        DataTipoAnagr.Text = DataTipoAnagr.GetItemText(DataTipoAnagr.SelectedItem)



        DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)

        Command9.Focus()
    End Sub

    ''' <summary>
    ''' Shows the description for the current type ID. When a contact is set and already has
    ''' Partitadoppia rows, the combo is locked by colour and disabled so its type cannot change.
    ''' Otherwise the normal colour is restored and the combo enabled.
    ''' </summary>
    Private Sub DataTipoAnagr_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataTipoAnagr.Enter


        'carica tipo anagrafe

        DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)

        If Not IsNothing.IsNt(C_Contatto) Then
            ' C_Contatto is placed straight into the SQL text, so it must hold a numeric contact
            ' ID.
            TblInput = "select * from partitadoppia where idcontatto = " & C_Contatto
            rrcd1.Open((TblInput), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd1.EOF Then

                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)

                ' This colour is the one DataTipoAnagr_SelectionChangeCommitted tests to ignore
                ' changes.
                DataTipoAnagr.BackColor = ColorTranslator.FromOle(&HC0FFFF)
                DataTipoAnagr.Enabled = False

                rrcd1.Close()
                Command9.Focus()
                ' Leaves before the select-all step below, since the locked combo does not take
                ' typing.
                Exit Sub


            Else

                ' Borrows DataPagamto's back colour to return to the normal look.
                DataTipoAnagr.BackColor = DataPagamto.BackColor

                DataTipoAnagr.Enabled = True
                rrcd1.Close()
            End If

        End If
        With DataTipoAnagr
            ' Selects the whole text so that typing replaces it.
            DataTipoAnagr.Select(0, Len(DataTipoAnagr.Text))
        End With

    End Sub

    Private Sub DataTipoAnagr_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataTipoAnagr.KeyPress

        ' Enter (13) or Tab (9) confirms the entry. The text is reset to the description of the
        ' stored ID and focus moves to Command9. With no type chosen yet, focus stays put.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_Tipo_Contatto) Then
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                Command9.Focus()
            End If


        End If
    End Sub

    Private Sub DataPagamto_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataPagamto.Enter

        ' An empty payment ID is set to 0 before the description lookup.
        If IsNothing.IsNt(C_Pagamento) Then C_Pagamento = 0
        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)


        With DataPagamto
            DataPagamto.Select(0, Len(DataPagamto.Text))
        End With
    End Sub

    Private Sub DataPagamto_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataPagamto.KeyPress
        ' Enter or Tab moves on along the chain DataPagamto, DataTipoAnagr, Command9.
        ' DataTipoAnagr is skipped when a contact type is already set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_Pagamento) Then
                DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
                If Not IsNothing.IsNt(C_Tipo_Contatto) Then
                    DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                    Command9.Focus()
                Else
                    DataTipoAnagr.Focus()
                End If
            End If


        End If
    End Sub

    'NPW2013 AGOSTO
    Private Sub DataPagamto_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataPagamto.KeyUp

        ' F3 without Shift opens the CondizioniPagamento form through LoadForm. Shift = 0 holds
        ' when Shift is not pressed, because False compares equal to 0.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            ' Ripeti is set before the load, and the cursor shows AppStarting while the form
            ' loads.
            Ripeti = True
            Me.Cursor = Cursors.AppStarting
            LoadForm("CondizioniPagamento", True)
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub DataPagamto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataPagamto.SelectionChangeCommitted
        If DataPagamto.SelectedValue Is Nothing Then Exit Sub
        ' Stores the selected payment ID and shows its item text, then continues to the
        ' contact-type combo.
        C_Pagamento = DataPagamto.SelectedValue
        DataPagamto.Text = DataPagamto.GetItemText(DataPagamto.SelectedItem)


        DataTipoAnagr.Focus()

    End Sub

    Private Sub TabPage2_Enter(sender As Object, e As EventArgs) Handles TabPage2.Enter
        ' The anagrafica view is rebuilt each time the tab is entered, so it reflects values
        ' changed on the other page.
        VisualizzaAnagrafica()
    End Sub
End Class
