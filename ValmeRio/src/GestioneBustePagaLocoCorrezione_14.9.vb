' Partial form code that copies a selected payment row from DataGrid2 and a detail record from
' rrcd0 into the edit controls, resets those controls for a new entry, and keeps three option
' buttons mutually exclusive. Both display routines gather ids into form-level variables first,
' then turn negative amounts in the amount boxes into positive ones, and finally set combo text
' from those ids through CaricaValoriControlli.CaricaValore. The option handlers and
' Visualizza_dettaglio both call CaricaDcBitem, so the DCBItem list follows the chosen option.
Imports Util = Microsoft.VisualBasic
Partial Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    Private Sub Visualizza_Pagamento()
        On Error Resume Next
        ' Leaves without touching any control when IsNothing.IsNt returns True for the grid's row
        ' count.
        If IsNothing.IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        ' PosDgv2 is zeroed first because under Resume Next a failed read of CurrentRow would skip
        ' the next assignment and keep the previous row's index.
        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index
        Id_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
        ' Reset so a row without idsedelocale does not inherit the site of the previously shown
        ' payment.
        Sede_Passaggio_Pagamento = 0


        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value) = False) Then
            C_contoCp = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        End If
        ' The administrative site falls back to C_SedeAmm when the row has none, so the lookup on
        ' ComboSedeAmm below always gets a key.
        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdSedeAmm").Value) = False) Then
            C_SedeAmmPag = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdSedeAmm").Value
        Else
            C_SedeAmmPag = C_SedeAmm
        End If

        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value) = False) Then
            Acconti.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value, 2)
        End If

        ' Runs after the europrelievi block, so when both cells hold values, importoprelievi is
        ' the one shown in Acconti.
        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value) = False) Then
            Acconti.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value, 2)
        End If

        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value) = False) Then
            DataPagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value
        End If
        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("datareport").Value) = False) Then
            DataReportPag.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("datareport").Value
        End If


        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value) = False) Then
            N_Pagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value
        End If
        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedelocale").Value) = False) Then
            Sede_Passaggio_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedelocale").Value
        End If
        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value) = False) Then
            DescrizionePagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
        End If

        If (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value) = False) Then

            C_valutaPagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value
            DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_valutaPagamento)

        End If
        On Error Resume Next
        ' Each box holding a negative number is shown as its absolute value with two decimals,
        ' e.g. "-12,5" becomes "12,50"; text that is not numeric raises an error, which Resume
        ' Next skips, leaving the box unchanged.
        If IrpefLorda.Text < 0 Then IrpefLorda.Text = FormatNumber((IrpefLorda.Text + 0) * -1, 2)
        If eurodepositi.Text < 0 Then eurodepositi.Text = FormatNumber((eurodepositi.Text + 0) * -1, 2)
        If Oneri0.Text < 0 Then Oneri0.Text = FormatNumber((Oneri0.Text + 0) * -1, 2)
        If Oneri1.Text < 0 Then Oneri1.Text = FormatNumber((Oneri1.Text + 0) * -1, 2)
        If Oneri2.Text < 0 Then Oneri2.Text = FormatNumber((Oneri2.Text + 0) * -1, 2)
        If Oneri3.Text < 0 Then Oneri3.Text = FormatNumber((Oneri3.Text + 0) * -1, 2)
        If Oneri4.Text < 0 Then Oneri4.Text = FormatNumber((Oneri4.Text + 0) * -1, 2)

        If OneriOng0.Text < 0 Then OneriOng0.Text = FormatNumber((OneriOng0.Text + 0) * -1, 2)
        If OneriOng1.Text < 0 Then OneriOng1.Text = FormatNumber((OneriOng1.Text + 0) * -1, 2)
        If OneriOng2.Text < 0 Then OneriOng2.Text = FormatNumber((OneriOng2.Text + 0) * -1, 2)
        If OneriOng3.Text < 0 Then OneriOng3.Text = FormatNumber((OneriOng3.Text + 0) * -1, 2)
        If OneriOng4.Text < 0 Then OneriOng4.Text = FormatNumber((OneriOng4.Text + 0) * -1, 2)

        If Acconti.Text < 0 Then Acconti.Text = FormatNumber((Acconti.Text + 0) * -1, 2)

        ' The combos are set only after every id has been read. The currency lookup is repeated
        ' here, so DataCombo3 is also set from the last C_valutaPagamento when the row has no
        ' IdValuta.
        DcContoCp.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmmPag)
        DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_valutaPagamento)
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DcContoCp.Focus()
    End Sub

    Private Sub Visualizza_dettaglio()

        On Error Resume Next
        ' Replaces the Resume Next set on the line above. Errors from here on show their message
        ' and then continue with the next statement.
        On Error GoTo errori
        Id_busta_dettaglio = rrcd0.Fields("id").Value
        If (IsNothing.IsNt(rrcd0.Fields("idprogetto").Value) = False) Then
            Cd_Progetto = rrcd0.Fields("idprogetto").Value
        End If
        If IsNothing.IsNt(Cd_Progetto) Or Not (rrcd0.Fields("idprogetto").Value = 10000001) Then
            Cd_Progetto = rrcd0.Fields("idprogetto").Value
        End If

        ' Cd_conto becomes 0 for an empty account, so the DCBItem lookup below runs with key 0 and
        ' not with a stale value.
        If (IsNothing.IsNt(rrcd0.Fields("idconto").Value) = False) Then
            Cd_conto = rrcd0.Fields("idconto").Value
        Else
            Cd_conto = 0
        End If

        If (IsNothing.IsNt(rrcd0.Fields("percentualeprogetto").Value) = False) Then
            percentualeprogetto = rrcd0.Fields("percentualeprogetto").Value
        End If

        If (IsNothing.IsNt(rrcd0.Fields("eurodepositi").Value) = False) Then
            eurodepositi.Text = FormatNumber(CDbl(rrcd0.Fields("eurodepositi").Value), 2)
        End If

        ' Read after eurodepositi, so importodepositi takes precedence when both fields are
        ' filled.
        If (IsNothing.IsNt(rrcd0.Fields("importodepositi").Value) = False) Then
            eurodepositi.Text = FormatNumber(CDbl(rrcd0.Fields("importodepositi").Value), 2)
        End If

        If (IsNothing.IsNt(rrcd0.Fields("Description").Value) = False) Then
            CampoDes.Text = rrcd0.Fields("Description").Value
        End If

        If (IsNothing.IsNt(rrcd0.Fields("Ref_nr").Value) = False) Then
            Ref_nr.Text = rrcd0.Fields("Ref_nr").Value
        End If

        ' Zeroed before the read, so a record without IdProgettoAdmin leaves C_Fornitore at 0.
        C_Fornitore = 0
        If (IsNothing.IsNt(rrcd0.Fields("IdProgettoAdmin").Value) = False) Then
            C_Fornitore = rrcd0.Fields("IdProgettoAdmin").Value
        End If

        Cd_Progetto = rrcd0.Fields("idprogetto").Value
        ' From here on, errors are skipped silently again, and the errori handler no longer runs
        ' for the sign fixes or the lookups.
        On Error Resume Next
        If IrpefLorda.Text < 0 Then IrpefLorda.Text = FormatNumber((IrpefLorda.Text + 0) * -1, 2)
        If eurodepositi.Text < 0 Then eurodepositi.Text = FormatNumber((eurodepositi.Text + 0) * -1, 2)
        If Oneri0.Text < 0 Then Oneri0.Text = FormatNumber((Oneri0.Text + 0) * -1, 2)
        If Oneri1.Text < 0 Then Oneri1.Text = FormatNumber((Oneri1.Text + 0) * -1, 2)
        If Oneri2.Text < 0 Then Oneri2.Text = FormatNumber((Oneri2.Text + 0) * -1, 2)
        If Oneri3.Text < 0 Then Oneri3.Text = FormatNumber((Oneri3.Text + 0) * -1, 2)
        If Oneri4.Text < 0 Then Oneri4.Text = FormatNumber((Oneri4.Text + 0) * -1, 2)

        If OneriOng0.Text < 0 Then OneriOng0.Text = FormatNumber((OneriOng0.Text + 0) * -1, 2)
        If OneriOng1.Text < 0 Then OneriOng1.Text = FormatNumber((OneriOng1.Text + 0) * -1, 2)
        If OneriOng2.Text < 0 Then OneriOng2.Text = FormatNumber((OneriOng2.Text + 0) * -1, 2)
        If OneriOng3.Text < 0 Then OneriOng3.Text = FormatNumber((OneriOng3.Text + 0) * -1, 2)
        If OneriOng4.Text < 0 Then OneriOng4.Text = FormatNumber((OneriOng4.Text + 0) * -1, 2)
        If Acconti.Text < 0 Then Acconti.Text = FormatNumber((Acconti.Text + 0) * -1, 2)

        ' The item list is reloaded before DCBItem.Text is set from Cd_conto.
        CaricaDcBitem()
        DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)

        Exit Sub
' Shows the error text and resumes at the statement after the one that failed, so the routine
' continues instead of stopping.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Empties only the amount and the date. The ids and the other fields keep their values.
    ''' </summary>
    Private Sub Prepara_inserimento()

        Acconti.Text = ""
        DataPagamento.Text = ""

    End Sub

    ''' <summary>
    ''' Clears the payment fields and sets Id_Pagamento to 0, so the form no longer points at an
    ''' existing payment. It also clears Errore_Dati and re-enables Command1.
    ''' </summary>
    Private Sub Azzera()
        Errore_Dati = False
        Acconti.Text = "0,00"
        N_Pagamento.Text = ""

        DataPagamento.Text = ""
        DataReportPag.Text = ""
        Id_Pagamento = 0
        Command1.Enabled = True
        DcContoCp.Focus()

    End Sub

    Private Sub Option10_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles Option10.CheckedChanged


        ' Only the button being checked acts. It unchecks the other two, and their own handlers do
        ' nothing because they are then unchecked.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If

    End Sub

    Private Sub Option11_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles Option11.CheckedChanged


        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If

    End Sub

    Private Sub Option12_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles Option12.CheckedChanged


        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If

    End Sub

End Class
