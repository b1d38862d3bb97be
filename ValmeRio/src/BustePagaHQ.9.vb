' Event handlers and helpers of the pay slip form that let the user pick a creditor contact,
' switch among three option buttons, and show or reset the fields of a pay slip line. Every query
' works on the per-computer table TempLggBusta plus NomePc through the shared connection cn, and
' reuses the shared sql string. Handlers pass state through shared ids: C_riga marks the current
' grid row, C_Conto and C_Creditore the account and contact, and C_Valuta the currency. Picking a
' creditor writes both ids into the current row before AggiornaBLines refreshes the lines.
' BPNCalcola_balance totals the whole table into the Dare, Avere and Saldo boxes.
Imports ADODB
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' F8 reloads the contact list filtered by the typed text, matched anywhere in the company
    ''' name, the badge, or both joined by a space. F9 reloads every contact, and F3 opens the
    ''' anagrafica form and hides this one. Each key acts only while Shift is not held.
    ''' </summary>
    Private Sub DcCreditore_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcCreditore.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcCreditore.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcCreditore.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcCreditore.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcCreditore, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            ' The box then shows the label of the contact already held in C_Creditore, not the
            ' typed filter. A failing lookup is skipped by On Error Resume Next.
            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcCreditore, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            ' Ripeti and a zeroed Id_Fornitore are set before the anagrafica form is loaded.
            Ripeti = True
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Hide()
            Exit Sub
        End If
    End Sub
    Private Sub DcCreditore_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcCreditore.SelectionChangeCommitted
        If DcCreditore.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        ' C_Creditore is cleared first, so with CheckFC unchecked the selection is ignored and the
        ' creditor stays 0.
        C_Creditore = 0
        If CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
            C_Creditore = DcCreditore.SelectedValue
            DcCreditore.Text = DcCreditore.GetItemText(DcCreditore.SelectedItem)
            ' The account comes from the chosen contact, so picking a creditor also changes
            ' C_Conto and the budget item label.
            C_Conto = F_IdContoContatti(C_Creditore)
            BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            ' The row is written only when a grid row is current and F_UsaContatto accepts the
            ' account; otherwise only the form fields change. Both ids go to that single row, then
            ' AggiornaBLines refreshes the lines.
            If IsNt(C_riga) = False Then
                If F_UsaContatto(C_Conto) Then
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                    sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
                    cn.Execute(sql)
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdContatto = " & C_Creditore
                    sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
                    cn.Execute(sql)
                    AggiornaBLines()
                    Descrizione.Focus()
                End If
            End If
            Descrizione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' With CheckFC checked, the box does one of two things. It only selects its text when
    ''' F_UsaBadge accepts C_Conto; otherwise it first reloads the contacts allowed for that
    ''' account. With CheckFC unchecked, the creditor is cleared and focus jumps on to Button2.
    ''' </summary>
    Private Sub DcCreditore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCreditore.Enter
        On Error Resume Next
        If CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
            If F_UsaBadge(C_Conto) Then
                DcCreditore.Select(0, Len(DcCreditore.Text))
            Else
                If IsNt(C_Conto) = False Then
                    sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                    ' The text from F_IdTipo is appended straight after the table name, with no
                    ' space or WHERE added here.
                    sql = sql & F_IdTipo(C_Conto)
                    sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                    On Error Resume Next
                    CaricaCB2(DcCreditore, sql, "nomesocietà", "idcontatto")
                    If IsNt(C_Creditore) = False Then
                        DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
                    End If
                End If
                With DcCreditore
                    DcCreditore.Select(0, Len(DcCreditore.Text))
                End With
            End If
        Else
            C_Creditore = 0
            Button2.Focus()
        End If
    End Sub

    Private Sub DcCreditore_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCreditore.KeyPress
        ' Enter (character 13) is marked handled and focus moves to Descrizione; a DBNull creditor
        ' becomes 0 first.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            On Error Resume Next
            If IsDBNull(C_Creditore) Then
                C_Creditore = 0
            End If
            Descrizione.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The three options act as one group: checking one unchecks the other two and reloads the
    ''' budget item list. Unchecking fires their own handlers with Checked False, so the list is
    ''' reloaded once per click.
    ''' </summary>
    Private Sub BPNOption10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNOption10.CheckedChanged
        If BPNOption10.Checked = True Then
            BPNOption11.Checked = False
            BPNOption12.Checked = False
            BPNCaricaDcBitem()
        End If
    End Sub

    Private Sub BPNOption11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNOption11.CheckedChanged
        If BPNOption11.Checked = True Then
            BPNOption10.Checked = False
            BPNOption12.Checked = False
            BPNCaricaDcBitem()
        End If
    End Sub

    Private Sub BPNOption12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNOption12.CheckedChanged
        If BPNOption12.Checked = True Then
            BPNOption10.Checked = False
            BPNOption11.Checked = False
            BPNCaricaDcBitem()
        End If
    End Sub

    Private Sub BPNVisualizza_Valuta()

        ' A currency already chosen wins; otherwise the currency is read from the temp rows.
        If IsNt(C_Valuta) = False Then
            Me.BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Exit Sub
        End If
        TblInput = "Select idValuta from TempLggBusta" & NomePc & " where not idValuta is null group by idValuta"
        ' The grouped query yields one row per distinct currency, and only the first is used. On
        ' an empty result, reading the field fails, the error is skipped, and C_Valuta keeps its
        ' previous value.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        C_Valuta = rrcd0.Fields("IdValuta").Value
        rrcd0.Close()
        BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub

    Private Sub BPNVisualizza()
        'Visualizzazione della riga della busta paga sul DataGrid
        Dim Rns As Recordset
        ' Only rows whose Ordine is 1 can be edited. Any other row shows a message and leaves
        ' C_riga unchanged.
        If Not DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 1 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento !!!")
            Exit Sub
        End If
        C_riga = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idtransazione").Value
        If IsNt(C_riga) = True Then
            'riga vuota
            Exit Sub
        End If
        Rns = New Recordset
        Rns.Open("Select * from TempLggBusta" & NomePc & " where idtransazione=" & C_riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A null account or contact in the row leaves the previous C_Conto or C_Creditore, and its
        ' label, unchanged.
        If IsNt(Rns.Fields("idconto").Value) = False Then
            C_Conto = Rns.Fields("idconto").Value
            Me.BPNDCBItem.Text = CaricaValore("conti", "contoreport + ' ' +nomeconto ", "idconto", C_Conto)
        End If
        If IsNt(Rns.Fields("idcontatto").Value) = False Then
            C_Creditore = Rns.Fields("idcontatto").Value
            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
        End If
        Rns.Close()

    End Sub

    ''' <summary>
    ''' Resets the budget line fields: amounts go back to "0,00", the ids to 0, and each label is
    ''' reloaded for id 0. If a lookup raises, On Error Resume Next leaves the text set before it,
    ''' such as "Seleziona".
    ''' </summary>
    Private Sub BPNAzzera()
        On Error Resume Next
        BPNDCBItem.Text = "Seleziona"
        BPNDare.Text = "0,00"
        BPNAvere.Text = "0,00"
        BPNSaldo.Text = "0,00"
        BPNSaldo1.Text = "0,00"
        BPNS_budget.Text = "0,00"
        C_Conto = 0
        C_Contatto = 0
        C_ProgettoRendiconto = 0
        C_SedeAmm = 0
        C_SedeCompetenza = 0
        N_Badge = ""
        BPNComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        BPNDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        BPNDCBItem.Text = CaricaValore("conti", "contoreport + ' ' +nomeconto ", "idconto", C_Conto)
        BPNDipendente.Text = ""
        Cursor = System.Windows.Forms.Cursors.Default
        BPNLabel5.Text = "Percipiente"
    End Sub

    Private Sub BPNCalcola_balance()

        On Error GoTo Errore
        'Problema dell'imputazione al Dare e all'Avere
        Dim Dare_bal, Avere_bal As Double
        Dim Rs As Recordset
        Rs = New Recordset
        ' The sums run over every row of the temp table, not just the current one.
        Rs.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi FROM TempLggBusta" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        BPNAvere.Text = "0,00"
        BPNDare.Text = "0,00"
        'Incasso totale dell'anno
        If IsDBNull(Rs.Fields(0).Value) = False Then
            BPNDare.Text = FormatNumber(Rs.Fields(0).Value, 2, TriState.False)
        Else
            BPNDare.Text = "0,00"
        End If
        ' Amounts are read back from the formatted text, so they are rounded to two decimals
        ' before the difference. For example, deposits 1200 and withdrawals 450,5 give a Saldo of
        ' 749,50.
        Dare_bal = CDbl(BPNDare.Text) + 0
        'Spesa totale dell'anno
        If IsDBNull(Rs.Fields(1).Value) = False Then
            BPNAvere.Text = FormatNumber(Rs.Fields(1).Value, 2, TriState.False)
        Else
            BPNAvere.Text = "0,00"
        End If
        Avere_bal = CDbl(BPNAvere.Text) + 0
        Totale = Dare_bal - Avere_bal
        BPNSaldo.Text = FormatNumber(Totale, 2, TriState.False)
        Rs.Close()
        ' The project check and the price calculation run only after the balance is shown.
        BPNControllaProgetto()
        BPNCalcolaPrezzo()
        Exit Sub
' The handler shows the error and saves the text held in the shared sql, which this method does
' not set. Resume Next then continues after the failing statement, so the later steps still run.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
End Class
