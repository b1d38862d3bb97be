' Lets the user pick the employee, currency and budget-item filter for a payslip kept in the
' per-computer table TempLggBusta plus NomePc, and shows the payslip totals. Each choice is kept
' in a module-level value (C_Contatto, C_Valuta, C_Conto, C_riga) and written into that table with
' UPDATE statements run on cn. Choosing an employee stamps the contact on the IdTipoR = 0 rows,
' rebuilds NomeDip, reloads the item list through BPNCaricaDcBitem and moves focus on to the
' project. BPNVisualizza sets C_riga and C_Conto from the grid's current row. BPNCalcola_balance
' sums the table, shows the totals and then calls BPNControllaProgetto and BPNCalcolaPrezzo in
' that order.
Partial Friend Class BustePagaHQCorr
	Inherits System.Windows.Forms.Form

    Private Sub BPNDipendente_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles BPNDipendente.KeyUp
        ' Each F key without Shift loads a different contact list. F7 loads all contacts, F8
        ' filters by the typed text, F9 keeps four IdTipoAnagrafica values and F3 opens the
        ' anagrafica form. After reloading, each list branch puts the text of the current
        ' C_Contatto back, because CaricaCB2 replaces the combo contents.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F7 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            ' If CaricaValore fails, the handler goes on and the combo keeps whatever text
            ' CaricaCB2 left in it.
            On Error Resume Next
            BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The same cleaned text is matched against the name, the badge and the combined
            ' display string, and a contact matching any one of them is listed.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(BPNDipendente.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(BPNDipendente.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(BPNDipendente.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & "WHERE IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Id_Fornitore = 0
            Call LoadForm("anagrafica", True)
            Me.Hide()
        End If
    End Sub

    Private Sub BPNDipendente_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles BPNDipendente.SelectionChangeCommitted
        If BPNDipendente.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        ' The previous contact is kept so that Cancel can restore it.
        Dim ContattoPrec As Object = C_Contatto
        C_Contatto = CDbl(BPNDipendente.SelectedValue)
        C_TipoAnagraficaNew = F_IdTipoAnagrafica(C_Contatto)
        ' A contact whose IdTipoAnagrafica differs from C_TipoAnagrafica changes the payslip
        ' structure, so the user must confirm. On Cancel, C_Contatto, C_TipoAnagraficaNew and the
        ' combo text go back to the previous contact. C_TipoAnagrafica itself is never updated
        ' here.
        If Not C_TipoAnagrafica = C_TipoAnagraficaNew Then
            If MsgBox("E' cambiata la struttura della busta paga!!!!", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                C_Contatto = ContattoPrec
                C_TipoAnagraficaNew = F_IdTipoAnagrafica(C_Contatto)
                BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
                Exit Sub
            End If
        End If
        BPNDipendente.Text = BPNDipendente.GetItemText(BPNDipendente.SelectedItem)

        ' Only rows with IdTipoR = 0 receive the new contact. The other rows keep their own
        ' IdContatto.
        cn.Execute("update TempLggBusta" & NomePc & " set IdContatto = " & C_Contatto & " WHERE IdTipoR =0")

        ' NomeDip uses NomeSocietà without the badge, then the payslip date, and is cut to 55
        ' characters. A 50-character name plus a space and a 10-character date gives 61
        ' characters, so only the first 4 characters of the date survive.
        NomeDip = CaricaValore("Contatti", "NomeSocietà", "IdContatto", C_Contatto)
        NomeDip = Apostrofo(NomeDip)
        NomeDip = NomeDip & " " & BPNDataBusta.Text
        NomeDip = Trim(Strings.Left(NomeDip, 55))
        Call BPNCaricaDcBitem()
        Call BPNDcProgetto.Focus()
    End Sub

    Private Sub BPNDipendente_Enter(eventSender As Object, eventArgs As EventArgs) Handles BPNDipendente.Enter
        On Error Resume Next
        ' When F_UsaBadge holds for C_Conto, the list is not reloaded and only the text is
        ' selected.
        If F_UsaBadge(C_Conto) = True Then
            BPNDipendente.Select(0, Len(BPNDipendente.Text))
            GoTo Uscita
        End If
        If Not IsNt(C_Conto) Then

            sql = "SELECT  " & _
                  "IdContatto, " & _
                  "NomeSocietà + ' ' + Badge as nomesocietà " & _
                "From contatti"
            ' The F_IdTipo result is appended straight after "From contatti" with no separator, so
            ' it forms the rest of the query before the ORDER BY.
            sql = sql & F_IdTipo(C_Conto)
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next

            Call CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            If Not IsNt(C_Contatto) Then
                BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
            End If
            Variabile_passaggio = C_Conto
        End If
Uscita:
        With BPNDipendente
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub BPNDipendente_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles BPNDipendente.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            On Error Resume Next
            ' Enter turns an unset C_Conto into 0 before focus moves on to the project.
            If IsNt(C_Conto) Then
                C_Conto = 0
            End If
            Call BPNDcProgetto.Focus()
        End If
    End Sub

    Private Sub BPNDcValuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles BPNDcValuta.SelectionChangeCommitted
        If BPNDcValuta.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error GoTo L0
L0:
        C_Valuta = CDbl(BPNDcValuta.SelectedValue)
        BPNDcValuta.Text = BPNDcValuta.GetItemText(BPNDcValuta.SelectedItem)

        ' The UPDATE has no WHERE, so every row of this computer's table gets the chosen currency.
        cn.Execute("update TempLggBusta" & NomePc & " set idValuta = " & C_Valuta)
    End Sub
    Private Sub BPNDcValuta_Enter(eventSender As Object, eventArgs As EventArgs) Handles BPNDcValuta.Enter
        ' The office and currency set-up runs only for a set C_ProgettoRendiconto greater than
        ' 10000001. Otherwise only the cursor is reset.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            Cursor = System.Windows.Forms.Cursors.Default
            On Error Resume Next
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ' The project's office becomes both the competence office and the office used for the
            ' currency.
            C_IdentificaSedePerValuta = Sede_progetto(C_ProgettoRendiconto)
            If Not IsNt(C_SedeCompetenza) Then

                ' C_SedeAmm defaults to the competence office only when it is still unset.
                If IsNt(C_SedeAmm) Then
                    C_SedeAmm = C_SedeCompetenza
                End If
            End If
            BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            BPNComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
            With BPNDcValuta
                .Select(0, Len(.Text))
            End With
        End If
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub BPNDcValuta_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles BPNDcValuta.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' Enter writes the currency to every row only when C_Valuta is set and numeric.
            ' Otherwise it does nothing.
            If IsNt(C_Valuta) Or Not IsNumeric(C_Valuta) Then
                Exit Sub
            End If
            cn.Execute("update TempLggBusta" & NomePc & " set idValuta = " & C_Valuta)

        End If
    End Sub

    ''' <summary>
    ''' The three options act as one exclusive group handled by hand. Unchecking the other two fires
    ''' their handlers with Checked False, which do nothing, so BPNCaricaDcBitem runs once per
    ''' change.
    ''' </summary>
    Private Sub BPNOption10_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles BPNOption10.CheckedChanged
        If BPNOption10.Checked = True Then
            BPNOption11.Checked = False
            BPNOption12.Checked = False
            Call BPNCaricaDcBitem()
        End If

    End Sub
    Private Sub BPNOption11_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles BPNOption11.CheckedChanged
        If BPNOption11.Checked = True Then
            BPNOption10.Checked = False
            BPNOption12.Checked = False
            Call BPNCaricaDcBitem()
        End If

    End Sub
    Private Sub BPNOption12_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles BPNOption12.CheckedChanged

        If BPNOption12.Checked = True Then
            BPNOption10.Checked = False
            BPNOption11.Checked = False
            Call BPNCaricaDcBitem()
        End If

    End Sub
    Private Sub BPNVisualizza_Valuta()
        If Not IsNt(C_Valuta) Then

            BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Else
            ' With no currency chosen, the first non-null idValuta found in the table is used. If
            ' the table has none, reading the field fails, C_Valuta keeps its old value and the
            ' description is looked up with it.
            TblInput = "Select idValuta from TempLggBusta" & NomePc & " where not idValuta is null group by idValuta"
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            C_Valuta = rrcd0("IdValuta").Value
            rrcd0.Close()
            BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        End If
    End Sub
    Private Sub BPNVisualizza()
        Dim rds0 As ADODB.Recordset
        ' Only Ordine = 1 rows can be loaded. The C_riga set below is the row id that the delete
        ' handler later looks up.
        If Not DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 1 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento !!!")
            Exit Sub
        End If
        C_riga = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idtransazione").Value
        If IsNt(C_riga) Then Exit Sub
        rds0 = New ADODB.Recordset
        rds0.Open("Select * from TempLggBusta" & NomePc & " where idtransazione=" & C_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' IdConto and IdContatto are copied into C_Conto and C_Creditore only when IsNt does not
        ' hold for them, so unset fields keep the previous selection.
        If Not IsNt((rds0("idconto").Value)) Then
            C_Conto = rds0("idconto").Value
            BPNDCBItem.Text = CaricaValore("conti", "contoreport + ' ' +nomeconto ", "idconto", C_Conto)
        End If
        If Not IsNt((rds0("idcontatto").Value)) Then
            C_Creditore = rds0("idcontatto").Value
            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
        End If
        rds0.Close()
    End Sub
    Private Sub BPNCalcola_balance()
        Dim SommaDiPrelievi As Double
        Dim rds0 As ADODB.Recordset
        Dim impoFondo As Double
        rds0 = New ADODB.Recordset
        rds0.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi FROM TempLggBusta" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        BPNAvere.Text = "0,00"
        BPNDare.Text = "0,00"

        ' SUM returns NULL on an empty table, and that case shows 0,00.
        If Not IsDBNull(rds0(0).Value) Then
            BPNDare.Text = FormatNumber(rds0(0).Value, 2)
        Else
            BPNDare.Text = "0,00"
        End If
        ' The totals are read back from the formatted text, so Totale uses amounts rounded to 2
        ' decimals. For example, deposits of 1000.456 and withdrawals of 200.1 show as 1000.46 and
        ' 200.10, and the balance shown is 800.36.
        impoFondo = CDbl(BPNDare.Text) + 0

        If Not IsDBNull(rds0(1).Value) Then
            BPNAvere.Text = FormatNumber(rds0(1).Value, 2)
        Else
            BPNAvere.Text = "0,00"
        End If
        SommaDiPrelievi = CDbl(BPNAvere.Text) + 0
        Totale = (impoFondo) - (SommaDiPrelievi)

        BPNSaldo.Text = FormatNumber(Totale, 2)
        rds0.Close()

        ' The project check and the price calculation run only after Totale and the three text
        ' boxes have been refreshed.
        Call BPNControllaProgetto()
        Call BPNCalcolaPrezzo()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
