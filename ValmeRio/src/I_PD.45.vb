' Handles keyboard-driven entry on a transfer form where Enter or Tab, or a committed combo
' choice, moves focus along a chain of fields: administrative office, currency, gross amount, bank
' account, then the command button. Each combo choice is stored in a shared PD_ variable, and the
' combo text is rebuilt from it through CaricaValore lookups. Function keys reload the bank and
' expense account combos with different queries. The command click checks those stored values and
' the text boxes in a fixed order, then runs the posting routines. It records a linking row in
' partitadoppiaCollegate and resets the form.
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form
    ' The line break between the clauses of the account queries that the F8/F9 keys build.
    Const ControlloACapo As String = vbCrLf

    ''' <summary>
    ''' Stores the chosen office, then reloads the currency combo and restores the currency held in
    ''' PD_Val. It also unlocks the euro amount box so it is the next field filled.
    ''' </summary>
    Private Sub AVCComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ACVComboSedeAmm.SelectionChangeCommitted
        ' SelectedValue is Nothing when the commit leaves no bound item selected, so nothing is
        ' stored and focus stays put.
        If ACVComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        PD_SedeAmm = ACVComboSedeAmm.SelectedValue
        ACVComboSedeAmm.Text = ACVComboSedeAmm.GetItemText(ACVComboSedeAmm.SelectedItem)
        sql = StringaDcValute()
        CaricaCB(ACVDcValuta, sql, "descrizione", "id")
        ACVDcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)
        AVCAmountInEuro.Enabled = True
        AVCAmountInEuro.ReadOnly = False
        AVCAmountInEuro.Focus()
    End Sub

    Private Sub AVCComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVComboSedeAmm.Enter
        ' Only shows the office name when one is already stored; otherwise the typed text is kept
        ' and fully selected for overwriting.
        If IsNt(PD_SedeAmm) = False Then
            ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        End If
        ACVComboSedeAmm.Select(0, Len(ACVComboSedeAmm.Text))
    End Sub

    Private Sub AVCComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVComboSedeAmm.KeyPress
        ' Character codes 13 and 9 are Enter and Tab. Marking them handled stops the default beep
        ' or focus jump, so the code below decides where focus goes.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Unlike the selection handler, this does not read SelectedValue. It reuses whatever
            ' office PD_SedeAmm already holds, which may be none.
            If IsNt(PD_SedeAmm) = False Then
                ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If
            sql = StringaDcValute()
            CaricaCB(ACVDcValuta, sql, "descrizione", "id")
            ACVDcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)
            AVCAmountInEuro.Enabled = True
            AVCAmountInEuro.ReadOnly = False
            AVCAmountInEuro.Focus()
        End If
    End Sub

    Private Sub ACVDcValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVDcValuta.Enter
        With ACVDcValuta
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub ACVDcValuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ACVDcValuta.SelectionChangeCommitted
        If ACVDcValuta.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' PD_Val is the currency the command click later requires. Choosing one sends focus
        ' straight to the gross amount.
        PD_Val = ACVDcValuta.SelectedValue
        ACVDcValuta.Text = ACVDcValuta.GetItemText(ACVDcValuta.SelectedItem)
        ACVGrossbirr.Focus()
    End Sub
    Private Sub ACVDcValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVDcValuta.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab with no currency stored leaves focus here, so the user cannot skip past
            ' the currency by keyboard.
            If IsNt(PD_Val) = False Then
                ACVGrossbirr.Focus()
            End If
        End If
    End Sub

    Private Sub ACVDcContatto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ACVDcContatto.SelectionChangeCommitted
        If ACVDcContatto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Storing the contact enables the currency combo, which is otherwise left to other
        ' handlers to enable.
        PD_Contatto = ACVDcContatto.SelectedValue
        ACVDcContatto.Text = ACVDcContatto.GetItemText(ACVDcContatto.SelectedItem)
        ACVDcValuta.Enabled = True
        ACVDcValuta.Focus()
    End Sub

    Private Sub ACVDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVDcContatto.Enter
        ' When an expense account is already chosen, the contact field is passed over and focus
        ' jumps to the currency combo.
        If IsNt(PD_ContoSpese) = False Then
            ACVDcValuta.Enabled = True
            ACVDcValuta.Focus()
        Else
            On Error Resume Next
            With ACVDcContatto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub ACVDcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVDcContatto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            ' Errors from enabling or focusing are ignored, so the key is consumed even if the
            ' move fails.
            On Error Resume Next
            ACVDcValuta.Enabled = True
            ACVDcValuta.Focus()
        End If
    End Sub


    Private Sub AVCGrossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVGrossbirr.Enter
        With ACVGrossbirr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub AVCGrossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ACVGrossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            ' Non-numeric text is reselected in place. A value equal to zero keeps focus here,
            ' because the text is compared numerically under Option Strict Off.
            If IsNumeric(ACVGrossbirr.Text) = True Then
                Dim Riga As String
                If ACVGrossbirr.Text = 0 Then
                    ACVGrossbirr.Focus()
                Else
                    Riga = ACVGrossbirr.Text
                    ControllaVirgola(Riga)
                    ' FormatNumber rounds to two decimals. For example, 1234.5 is shown as
                    ' 1,234.50 under a US-style culture before focus moves to the bank account
                    ' combo.
                    ACVGrossbirr.Text = FormatNumber(Riga, 2)
                    ACVDcBanca2.Focus()
                End If
            Else
                With ACVGrossbirr
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub


    Private Sub AVCIddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVIddate.Enter
        ' An empty date box is filled with today's date when entered.
        If IsNt(ACVIddate.Text) = True Then
            ACVIddate.Text = Today
        End If
        With ACVIddate
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub AVCIddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ACVIddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(ACVIddate.Text) = True Then
                Exit Sub
            End If
            Val_Data = ACVIddate.Text
            ' Formatta_data sets valida. A non-empty result that failed validation keeps the caret
            ' in the box; a valid one replaces the typed text.
            Formatta_data(Val_Data, valida)
            If valida = False And IsNt(Val_Data) = False Then
                With ACVIddate
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            If valida = True Then
                ACVIddate.Text = Val_Data
            End If
            ' The same date is passed as both bounds, so one day is checked against the global
            ' office. Only a passing date enables and focuses the project combo.
            If ControllaDate(CDate(ACVIddate.Text), CDate(ACVIddate.Text), 10000001, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                ACVIddate.Focus()
            Else
                ACVDcProgetto.Enabled = True
                ACVDcProgetto.Focus()
            End If
        End If
    End Sub

    Private Sub AVCDCBanca2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ACVDcBanca2.SelectionChangeCommitted
        If ACVDcBanca2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Choosing a bank account enables the command button; PD_ContoCp is the account the click
        ' later insists on.
        PD_ContoCp = ACVDcBanca2.SelectedValue
        ACVDcBanca2.Text = ACVDcBanca2.GetItemText(ACVDcBanca2.SelectedItem)
        ACVCommand1.Enabled = True
        ACVCommand1.Focus()
    End Sub

    Private Sub AVCDCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVDcBanca2.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab reaches the button even when no account was chosen; the click itself
            ' checks PD_ContoCp.
            ACVCommand1.Enabled = True
            ACVCommand1.Focus()
        End If
    End Sub

    Private Sub ACVDcBanca2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACVDcBanca2.KeyUp
        ' e.Shift = 0 means the key was released without Shift held. F7 loads the list from
        ' StringaBancaHq(1) and then restores the stored account's name.
        If e.KeyCode = Windows.Forms.Keys.F7 And e.Shift = 0 Then
            sql = StringaBancaHq(1)
            CaricaCB(ACVDcBanca2, sql, "NomeConto", "idconto")
            On Error Resume Next
            If IsNt(PD_ContoCp) = False Then
                ACVDcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
            End If
        End If

        If e.KeyCode = Windows.Forms.Keys.F8 And e.Shift = 0 Then

            ' F8 filters by a fixed master and group pattern and matches the typed text against
            ' the account name, the report code, or both joined by a space. The display column is
            ' that joined text, ordered the same way.
            sql = "select "
            sql += ControlloACapo & " conti.IdConto, "
            sql += ControlloACapo & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql += ControlloACapo & " from conti "
            sql += ControlloACapo & " where "
            sql += ControlloACapo & " IdMastro = 3 and IdGruppi like 'C.IV.%1' "
            sql += ControlloACapo & " and (nomeconto like '%" & Controlla_Likestringa(ACVDcBanca2.Text) & "%' "
            sql += ControlloACapo & " or Contoreport like '%" & Controlla_Likestringa(ACVDcBanca2.Text) & "%' "
            sql += ControlloACapo & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(ACVDcBanca2.Text) & "%') "
            sql += ControlloACapo & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
            CaricaCB2(ACVDcBanca2, sql, "nomeconto", "idconto")
            On Error Resume Next
            If IsNt(PD_ContoCp) = False Then
                ACVDcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
            End If
        End If
        If e.KeyCode = Windows.Forms.Keys.F9 And e.Shift = 0 Then
            sql = "select "
            sql += ControlloACapo & " conti.IdConto, "
            sql += ControlloACapo & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql += ControlloACapo & " from conti "
            sql += ControlloACapo & " where "
            sql += ControlloACapo & "( "
            sql += ControlloACapo & StringaFinCashItalia() & ")  "
            sql += ControlloACapo & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
            ' The F9 list is loaded from StringaBancaLoco(0, 1).
            sql = StringaBancaLoco(0, 1)
            CaricaCB(ACVDcBanca2, sql, "NomeConto", "idconto")
            On Error Resume Next
            If IsNt(PD_ContoCp) = False Then
                ACVDcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
            End If
        End If
    End Sub

    Private Sub AVCDcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ACVDcSpese.SelectionChangeCommitted
        If ACVDcSpese.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' A chosen expense account enables the currency combo and sends focus there.
        PD_ContoSpese = ACVDcSpese.SelectedValue
        ACVDcSpese.Text = ACVDcSpese.GetItemText(ACVDcSpese.SelectedItem)
        If IsNt(PD_ContoSpese) = False Then
            ACVDcValuta.Enabled = True
            ACVDcValuta.Focus()
        End If
    End Sub

    Private Sub AVCDcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVDcSpese.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            If IsNt(PD_ContoSpese) = False Then
                ACVDcValuta.Enabled = True
                ACVDcValuta.Focus()
            End If
        End If
    End Sub

    Private Sub AVCDcSpese_KeyUp(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACVDcSpese.KeyUp
        ' F6 and F7 list the accounts of the selected project, PD_ProgR, with report code first or
        ' name first respectively. Nothing is loaded when no project is chosen.
        If e.KeyCode = Windows.Forms.Keys.F6 And e.Shift = 0 Then

            If IsNt(PD_ProgR) = False Then

                TblInput = "select "
                TblInput += " IdConto, "
                TblInput += " contoreport +' ' +NomeConto as NomeConto"
                TblInput += " FROM conti "
                TblInput += " WHERE "
                TblInput += " (conti.idprogetto = " & PD_ProgR & ")"
                TblInput += " ORDER BY  contoreport +' ' +NomeConto "
                CaricaCB(ACVDcSpese, TblInput, "NomeConto", "idconto")

            End If

        End If
        If e.KeyCode = Windows.Forms.Keys.F7 And e.Shift = 0 Then

            If IsNt(PD_ProgR) = False Then

                TblInput = "select "
                TblInput += " IdConto, "
                TblInput += " NomeConto + ' ' +contoreport as NomeConto"
                TblInput += " FROM conti "
                TblInput += " WHERE "
                TblInput += " (conti.idprogetto = " & PD_ProgR & ")"
                TblInput += " ORDER BY  NomeConto + ' ' +contoreport "
                CaricaCB(ACVDcSpese, TblInput, "NomeConto", "idconto")

            End If

        End If
        If e.KeyCode = Windows.Forms.Keys.F8 And e.Shift = 0 Then

            If IsNt(PD_ProgR) = False Then

                TblInput = "select "
                TblInput += " IdConto, "
                TblInput += " NomeConto + ' ' +contoreport as NomeConto"
                TblInput += " FROM conti "
                TblInput += " WHERE "
                TblInput += " (conti.idprogetto = " & PD_ProgR & ")"
                ' Single quotes in the typed text are doubled so they stay inside the SQL string
                ' literals of the LIKE patterns.
                TblInput += " AND (NomeConto Like '%" & Replace(ACVDcSpese.Text, "'", "''") & "%' OR contoreport Like '%" & Replace(ACVDcSpese.Text, "'", "''") & "%')"
                TblInput += " ORDER BY  NomeConto + ' ' +contoreport "
                CaricaCB(ACVDcSpese, TblInput, "NomeConto", "idconto")

            End If
            On Error Resume Next

        End If
        If e.KeyCode = Windows.Forms.Keys.F9 And e.Shift = 0 Then
            ' F9 delegates the expense list to AVCCarica_Conti_C.
            AVCCarica_Conti_C()

        End If

        ' This runs after every key release, not only F6 to F9. While an expense account is
        ' stored, the box text is set back to that account's name and report code.
        If IsNt(PD_ContoSpese) = False Then
            ACVDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpese)
        End If

    End Sub

    Private Sub AVCCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVCommand1.Click
        ' Until the On Error GoTo further down, a runtime error does not stop this method. The
        ' failing statement is skipped and the following checks still run.
        On Error Resume Next
        If IsNt(F_ContoTransfers) = True Then
            MsgBox(S_WarnAccTransfers, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If IsDate(ACVIddate.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            ACVIddate.Focus()
            Exit Sub
        End If
        If IsNt(PD_ProgR) = True Then
            ACVDcProgetto.Focus()
            Exit Sub
        End If
        If IsNumeric(ACVGrossbirr.Text) = False Or IsNt(ACVGrossbirr.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            ACVGrossbirr.Focus()
            Exit Sub
        End If

        ' Both amount boxes must be numeric and non-empty before the net amount can be derived.
        If IsNumeric(AVCAmountInEuro.Text) = False Or IsNt(AVCAmountInEuro.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            AVCAmountInEuro.Focus()
            Exit Sub
        End If
        If IsNt(AVCAmountInEuro.Text) = False Then
            ' Adding 0 converts the text to a number under Option Strict Off. The net amount
            ' starts equal to the euro amount.
            ACVNettoCambiato.Text = FormatNumber((AVCAmountInEuro.Text + 0), 2)
        End If
        If IsNt(ACVBankcharges.Text) = False Then
            ACVNettoCambiato.Text = ""
            ' With bank charges present, the net is the euro amount minus the charges. For
            ' example, 1000 and 12.5 give 987.50.
            ACVNettoCambiato.Text = FormatNumber((AVCAmountInEuro.Text + 0) - (ACVBankcharges.Text + 0), 2)
        End If
        If IsNumeric(ACVNettoCambiato.Text) = False Or IsNt(ACVNettoCambiato.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            AVCAmountInEuro.Focus()
            Exit Sub
        End If
        ' PD_Conto and PD_ContoCp must both be set. Focus goes to the combo still lacking an
        ' account, with no message.
        If IsNt(PD_Conto) = True Then
            AVCDCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(PD_ContoCp) = True Then
            ACVDcBanca2.Focus()
            Exit Sub
        End If
        ' Unlike the date box's own check, this one uses the chosen project, so a date accepted on
        ' entry can still be refused here.
        If ControllaDate(CDate(ACVIddate.Text), CDate(ACVIddate.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            ACVIddate.Focus()
            Exit Sub
        End If

        ' Charges need an expense account to post to; with no charges, the expense account may
        ' stay empty.
        If IsNt(ACVBankcharges.Text) = False And IsNt(PD_ContoSpese) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            ACVDcSpese.Focus()
            Exit Sub
        End If
        If IsNt(PD_Val) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If IsNt(PD_SedeAmm) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' The form is disabled before the final check, so the early exit below must enable it
        ' again.
        Me.Enabled = False
        ' PD_ValCr must hold a number before anything is posted; otherwise the user is sent back
        ' to the currency combo.
        If IsNumeric(PD_ValCr) = False Then
            MsgBox(S_SelCurr, MsgBoxStyle.OkOnly)
            Me.Enabled = True
            ACVDcValuta.Focus()
            Exit Sub

        End If

        On Error GoTo Err_form
        ' The posting routines run in this order, AVCAggiorna_Lgg, then AVCAggiorna_Lgg_C, then
        ' AVCSalvataggio_C. The form is disabled again between the first and the second.
        AVCAggiorna_Lgg()

        Me.Enabled = False
        AVCAggiorna_Lgg_C()
        AVCSalvataggio_C()
        Close_rrcd()
        With rrcd1
            ' The select is used to open an updatable keyset recordset on the table with
            ' pessimistic locking for AddNew; the rows it matches are not read.
            sql = "select * from partitadoppiaCollegate where numerotransazione = 0"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("Form").Value = "TransfersAcquistoValuta"
            ' All four transaction number fields start at 0. Only the first two are replaced, by
            ' the numbers in the _S and _C text boxes when those are non-empty.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            If IsNt(ACVNumerotransazione_S.Text) = False Then .Fields("numerotransazione").Value = ACVNumerotransazione_S.Text
            If IsNt(ACVNumerotransazione_C.Text) = False Then .Fields("NumeroTransazione1").Value = ACVNumerotransazione_C.Text

            .Update()
            .Close()
        End With

        ' From the posting steps on, an error shows its message and resumes at L0. The form is then re-enabled
        ' and reset whether or not the steps above succeeded.
        On Error GoTo Err_form
L0:
        ' Refreshes the last-number label, clears the fields through AVCAzzera, shows the tab page
        ' and returns focus to the date for the next entry.
        LastNrPn.Text = F_lastPn()
        AVCAzzera()
        ViewTabPage17()
        ACVIddate.Focus()
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Exit Sub
' Shows the error text and resumes at L0, so a failed save still ends with a reset and a
' re-enabled form.
Err_form:
        Me.Enabled = True
        MsgBox(Err.Description)
        Resume L0
    End Sub

End Class
