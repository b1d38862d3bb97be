' Handles data entry for one record on a Windows form: clearing the fields, validating and saving
' an entry, loading the conservation combo and exporting to Excel. Azzera blanks the fields and
' ids, then reloads the lookup combos so the form starts fresh. The save button checks required
' fields in a fixed order and derives the amount and its converted value. It then asks for
' confirmation and runs further checks before registering the entry and calling Salvataggio. The
' handlers share form-level state such as Id_Cespite and iii with the rest of the class.
Partial Class CespitiInserimento
    Inherits System.Windows.Forms.Form

    Private Sub Azzera()
        N_pn.Text = ""
        Id_Cespite = 0
        C_Stato = Nothing
        C_SedeAmm = Nothing
        DataInProcedura.Text = ""
        DataAcquisto.Text = ""
        DataTransazione.Text = ""
        DataInstallazione.Text = ""
        C_Progetto = Nothing
        C_Conto = Nothing
        C_Contatto = Nothing
        Marca.Text = ""
        Descrizione.Text = ""
        C_Valuta = 0
        Prezzo.Text = 0
        Quantita.Text = 0
        QuotaAmm.Text = 0
        QuotaAmmAcc.Text = 0
        Importo.Text = 0
        Euro.Text = 0
        C_ContoFondo = Nothing
        C_ContoQuota = Nothing
        C_Conservazione = Nothing
        Titolo.Text = ""
        NumeroFattura.Text = ""
        ' The combos are reloaded only after the ids are cleared, so each loader sees the blank
        ' selection.
        CaricaDcStati()
        CaricaDcFornitori()
        CaricaDcProgettiL()
        CaricaDcSedi()
        CaricaDcConservazione()
        CaricaDcValute()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        ' The checks run top to bottom and focus the first empty control, so each click reports
        ' only one missing field.
        If IsNothing.IsNt(Descrizione.Text) Then
            Descrizione.Focus()
        ElseIf IsNothing.IsNt(Titolo.Text) Then
            Titolo.Focus()
        ElseIf IsNothing.IsNt(Marca.Text) Then
            Marca.Focus()
        ElseIf IsNothing.IsNt(C_Stato) Then
            DCStato.Focus()
        ElseIf IsNothing.IsNt(C_Valuta) Then
            DCValute.Focus()
        ElseIf IsNothing.IsNt(Prezzo.Text) Then
            Prezzo.Focus()
        ElseIf IsNothing.IsNt(Quantita.Text) Then
            Quantita.Focus()
        ElseIf IsNothing.IsNt(C_Progetto) Then
            DcProgettoL.Focus()
        ElseIf IsNothing.IsNt(QuotaAmm.Text) Then
            QuotaAmm.Focus()
        ElseIf IsNothing.IsNt(C_Conto) Then
            DCBItem.Focus()
        ElseIf IsNothing.IsNt(C_ContoFondo) Then
            DcBItemFondo.Focus()
        ElseIf IsNothing.IsNt(C_ContoQuota) Then
            DcBItemQuota.Focus()
        ElseIf IsNothing.IsNt(C_Conservazione) Then
            DCConservazione.Focus()
        Else
            Dim Imp As Decimal
            ' Importo is Prezzo times Quantita, so 12.5 and 4 give 50.00.
            Imp = CDec((CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0))
            Importo.Text = FormatNumber(Imp, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            ' Currency code 1001 copies the amount unchanged, while any other currency takes its
            ' value from Cambio().
            If C_Valuta = 1001 Then
                Euro.Text = FormatNumber(Imp, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            Else
                Euro.Text = FormatNumber(Cambio(), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            End If
            If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' These checks run only after the user confirms, and a failure exits without
                ' reaching Salvataggio.
                If IsNothing.IsNt(DataTransazione.Text) Then
                    DataTransazione.Focus()
                    Exit Sub
                End If
                If Not IsDate(DataTransazione.Text) Then
                    DataTransazione.Focus()
                    Exit Sub
                End If
                If IsNothing.IsNt(C_Conto) Then
                    DcProgettoL.Focus()
                    Exit Sub
                End If
                If IsNothing.IsNt(C_Contatto) Then
                    DCContatti.Focus()
                    Exit Sub
                End If

                If IsNothing.IsNt(Euro) Then
                    Prezzo.Focus()
                    Exit Sub
                End If

                ' The transaction date must be strictly later than LaDataDef(), so an equal date
                ' is rejected.
                If CDate(DataTransazione.Text) > LaDataDef() Then
                Else
                    DataTransazione.Focus()
                    Exit Sub
                End If

                Registra_PN()
                ' N_pn shows iii as it stands after Registra_PN.
                N_pn.Text = iii
                N_Sede.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeGlobale)
            Else
                ' Declining sets iii to -1, and Salvataggio still runs afterwards.
                iii = -1
            End If
            Salvataggio()
        End If
    End Sub

    Private Sub CaricaDcConservazione()
        ' When no conservation value is selected, it defaults to ID 1 before the combo is filled.
        If IsNothing.IsNt(C_Conservazione) Then C_Conservazione = 1
        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiConservazione "
        sql = sql & vbCrLf & " ORDER BY Descrizione"
        CaricaCB(DCConservazione, sql, "Descrizione", "ID")
        On Error GoTo L0
        ' This replaces the previous handler, so a failing lookup is skipped and the combo keeps
        ' its loaded text.
        On Error Resume Next
        DCConservazione.Text = CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)
        Exit Sub
L0:
        MsgBox(Err.Description)

    End Sub

    Private Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command3.Click
        Id_Cespite = Nothing
        Azzera()
    End Sub

    Private Sub Command8_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command8.Click
        ' Without a current Id_Cespite the export does nothing.
        If IsNothing.IsNt(Id_Cespite) Then Exit Sub
        EsportaInExcel()
        ' Excel is hidden before Salva runs.
        MyXl.Application.Visible = False
        Salva()
    End Sub

End Class
