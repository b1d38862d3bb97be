' Loads one transaction from the per-workstation TempLgg table, keyed by the id in the first cell
' of the grid's current row, into form-level variables and detail controls. Site combos are filled
' before CaricaConti runs, and the account text is set only after it.
Partial Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the detail controls from the grid row's transaction in the workstation's TempLgg
    ''' table. Null fields leave the previous selection's values, except the account and the
    ''' amount, which are cleared.
    ''' </summary>
    Private Sub Visualizza()
        Dim RS As New ADODB.Recordset

        ' Stops before any query when the row count or the first cell's id fails the IsNt check.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        If IsNt(N_riga) Then Exit Sub

        sql = "Select * from TempLgg" & NomePc & " where idtransazione=" & N_riga
        ' Opens a keyset cursor (1) with pessimistic locking (2), using the shared connection cn.
        RS.Open(sql, cn, 1, 2)


        If Not IsNt(RS("IdGruppo").Value) Then C_IdGruppo = RS("IdGruppo").Value
        If Not IsNt(RS("idconto").Value) Then C_Conto = RS("idconto").Value

        ' With C_Valuta at 1001, the amount comes from eurodepositi, formatted to two decimals.
        ' When that field is not numeric, it falls back to europrelievi; for example, a null
        ' deposit and a withdrawal of 50 give 50.00.
        C_Valuta = 1001
        ' Clearing the box first lets the withdrawal fallback detect that no deposit was shown.
        Importo.Text = ""
        If C_Valuta = 1001 Then
            If IsNumeric(RS("eurodepositi").Value) Then Importo.Text = FormatNumber(RS("eurodepositi").Value, 2)
        Else
            If IsNumeric(RS("importodepositi").Value) Then Importo.Text = FormatNumber(RS("importodepositi").Value, 2)
        End If
        If IsNt(Importo.Text) Then
            If C_Valuta = 1001 Then
                If IsNumeric(RS("europrelievi").Value) Then Importo.Text = FormatNumber(RS("europrelievi").Value, 2)
            Else
                If IsNumeric(RS("importoprelievi").Value) Then Importo.Text = FormatNumber(RS("importoprelievi").Value, 2)
            End If
        End If

        If Not IsNt(RS("idprogettorendiconto").Value) Then
            Id_Progetto = RS("idprogettorendiconto").Value
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        End If

        '*** movimento di ricevuta
        If Not IsNt(RS("Description").Value) Then
            C_descrizione = RS("Description").Value
            DescrMovimento.Text = C_descrizione
        End If

        '*** SEDE AMMINISTRATIVA
        If Not IsNt(RS("idsedeamm").Value) Then
            C_SedeAmm = RS("idsedeamm").Value
            If Not IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

        '*** SEDE DI COMPETENZA
        If Not IsNt(RS("idsedecompetenza").Value) Then
            C_SedeC = RS("idsedecompetenza").Value
            If Not IsNt(C_SedeC) Then ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If

        ' Runs after the sites are set and before the account name is looked up.
        CaricaConti()

        '*** carica il conto esatto
        If Not IsNt(RS("idconto").Value) Then
            ' C_Conto is assigned again here after CaricaConti, and reset to 0 when null.
            C_Conto = RS("idconto").Value
            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            C_Conto = 0
            DCBItem.Text = ""
        End If

        ' Both dates are assigned without a null check.
        Data.Text = RS("dataTransazione").Value
        Data_report.Text = RS("DataReport").Value

        RS.Close()
    End Sub
End Class
