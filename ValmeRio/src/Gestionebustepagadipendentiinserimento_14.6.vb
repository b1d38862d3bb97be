' Handles data entry for the INPS, INAIL and other-fund amounts on a payroll-entry form. Entering
' a box selects its text; pressing Enter runs the value through ControllaVirgola, formats it to
' two decimals, recalculates totals and moves focus along a fixed chain. The chain runs
' InpsDipendente, InpsDatore, ImponibileInail, AlInail and, separately, InailDipendente,
' InailDatore, AltriFondiDipendente, AltriFondiDatore, DCIrpef0. Each employer share is derived as
' the total minus the employee share. Entering InpsDipendente or AltriFondiDipendente also
' rewrites percentualeprogetto in every row of Tabella_Buste through the shared recordset rrcd0
' and the module-level sql string.
Option Strict Off
Option Explicit On
Partial Friend Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form

    Public WithEvents TotaleAltriFondi As System.Windows.Forms.TextBox
    Public WithEvents AltriFondiDatore As System.Windows.Forms.TextBox
    Public WithEvents AltriFondiDipendente As System.Windows.Forms.TextBox
    Public WithEvents TotaleInail As System.Windows.Forms.TextBox
    Public WithEvents InailDipendente As System.Windows.Forms.TextBox
    Public WithEvents ImponibileInail As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Returns the detail-line state to its starting values: zero ids, the "Emol. " description
    ''' prefix and empty inputs.
    ''' </summary>
    Private Sub Azzera_dettaglio()
        Id_busta_dettaglio = 0
        Cd_conto = 0
        C_Donor = 0
        Cd_descrizione = "Emol. "
        Eurodepositi.Text = ""
        Ref_Nr.Text = ""
        DCBItem.Text = ""
        DataCombo2.Text = ""
        ' The project combo is not cleared like the others; it gets titolobreve of the progetti
        ' row whose id is C_ProgettoRendiconto, so a new detail line defaults to that project.
        DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
    End Sub
    Private Sub Gestionebustepagadipendentiinserimento_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are ignored so that resetting N_transizione and Back_Form both run even if one of
        ' them fails while the form closes.
        On Error Resume Next
        N_transizione = 0
        Back_Form()
    End Sub
    Private Sub ImponibileInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImponibileInail.Enter
        ' Prefills the taxable amount from Emolumentolordo when IsNt holds for the box, so the
        ' gross value is offered as the default; a non-numeric gross leaves the box as it is.
        If IsNt(ImponibileInail.Text) AndAlso IsNumeric(Emolumentolordo.Text) Then ImponibileInail.Text = FormatNumber(Emolumentolordo.Text, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
        With ImponibileInail
            ' Selecting all the text lets the user's first keystroke replace the whole value.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ImponibileInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImponibileInail.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Only the Enter key (code 13) is acted on; marking it handled stops it from reaching
            ' the text box as input.
            If IsNt(ImponibileInail.Text) Then ImponibileInail.Text = 0
            If IsNt(ImponibileInail.Text) Then ImponibileInail.Text = 0
            ' ImportoConVirgola is a module-level variable that is shared by every KeyPress
            ' handler here and passed to ControllaVirgola before formatting.
            ImportoConVirgola = ImponibileInail.Text
            ControllaVirgola(ImportoConVirgola)
            ImponibileInail.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            AlInail.Focus()
        End If
    End Sub
    Private Sub ImponibileInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImponibileInps.Enter
        If IsNt(ImponibileInps.Text) AndAlso IsNumeric(Emolumentolordo.Text) Then ImponibileInps.Text = FormatNumber(Emolumentolordo.Text, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
        With ImponibileInps
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ImponibileInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImponibileInps.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(ImponibileInail.Text) Then ImponibileInail.Text = 0
            If IsNt(ImponibileInps.Text) Then ImponibileInps.Text = 0
            ImportoConVirgola = ImponibileInps.Text
            ControllaVirgola(ImportoConVirgola)
            ImponibileInps.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            AlInps.Focus()
        End If
    End Sub
    Private Sub InailDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InailDatore.Enter
        With InailDatore
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub InailDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InailDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' A non-numeric entry is not rejected; it is replaced by 0 formatted with two
            ' decimals, and the totals are still recalculated.
            If IsNumeric(InailDatore.Text) = True Then
                ImportoConVirgola = InailDatore.Text
                ControllaVirgola(ImportoConVirgola)
                InailDatore.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                InailDatore.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            End If
            ' The INAIL total has to be recomputed before Totale_busta so that the pay-slip total
            ' uses the new employer share.
            Calcola_Inail_Totale_1()
            Totale_busta()
            AltriFondiDipendente.Focus()
        End If
    End Sub
    Private Sub InailDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InailDipendente.Enter
        ' Refreshes the pay-slip total on entry so that the figures the user sees match the
        ' amounts already entered.
        Totale_busta()
        With InailDipendente
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub InailDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InailDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(InailDipendente.Text) = True Then
                ImportoConVirgola = InailDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                InailDipendente.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                InailDipendente.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            End If
            Calcola_Inail_Totale()
            ' Blank boxes are set to "0,00" so the subtraction below always has numbers; this
            ' literal assumes a comma decimal separator.
            If IsNt(TotaleInail.Text) Then TotaleInail.Text = "0,00"
            If IsNt(ImponibileInail.Text) Then ImponibileInail.Text = "0,00"
            If IsNt(InailDipendente.Text) Then InailDipendente.Text = "0,00"
            ' With Option Strict Off, adding 0 converts each text to a number. For example, a
            ' total of 120,50 and an employee share of 40,25 give an employer share of 80,25.
            InailDatore.Text = Math.Round((TotaleInail.Text + 0) - (InailDipendente.Text + 0), 2)
            Totale_busta()
            InailDatore.Focus()
        End If
    End Sub

    Private Sub AltriFondiDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltriFondiDatore.Enter
        With AltriFondiDatore
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub AltriFondiDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltriFondiDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(AltriFondiDatore.Text) = True Then
                ImportoConVirgola = AltriFondiDatore.Text
                ControllaVirgola(ImportoConVirgola)
                AltriFondiDatore.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                ' Only numeric input recalculates and moves focus to DCIrpef0; anything else
                ' leaves the text and focus unchanged.
                Calcola_AltriFondi_Totale_1()

                DCIrpef0.Focus()
            End If
        End If
    End Sub
    Private Sub AltriFondiDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltriFondiDipendente.Enter
        Dim ConnessioneLocale As String
        Totale_busta()
        With AltriFondiDipendente
            .Select(0, Len(.Text))
        End With

        ' Every row of Tabella_Buste is opened on a keyset cursor with pessimistic locking, so
        ' that each row can be updated in place as the loop walks it.
        ConnessioneLocale = S_C_sql
        sql = "Select * from " & Tabella_Buste
        ' The handler is armed only from the Open onward, so errors in Totale_busta above
        ' propagate without the cleanup below.
        On Error GoTo ChiudiRecordset
        rrcd0.Open(sql, ConnessioneLocale, ADODB.CursorTypeEnum.adOpenKeyset,
          ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = True Then
        Else
            rrcd0.MoveFirst()
            Do While Not rrcd0.EOF
                If Not IsNt(Emolumentolordo.Text) Then
                    ' Gives each row its share of the gross as a percentage. For example,
                    ' eurodepositi 250 against a gross of 1000 gives 25. A non-numeric gross makes
                    ' CDbl throw, which jumps to ChiudiRecordset.
                    rrcd0.Fields("percentualeprogetto").Value = (rrcd0.Fields("eurodepositi").Value * 100) / CDbl(Emolumentolordo.Text)
                    rrcd0.Update()
                End If
                rrcd0.MoveNext()
            Loop
        End If
        rrcd0.Close()
        St_TotaleEmolumento()
        ' From here on, failures in Ridimensiona_dettaglio are ignored and do not reach the
        ' caller.
        On Error Resume Next
        Call Ridimensiona_dettaglio()
        Exit Sub
ChiudiRecordset:
        ' The error is captured before the cleanup: any pending edit is cancelled and rrcd0 is
        ' closed, so that a later Open on the shared recordset is not blocked. The error is then
        ' raised again.
        Dim ErroreRecordset As Exception = Err.GetException()
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd0.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd0.CancelUpdate()
            rrcd0.Close()
        End If
        Throw ErroreRecordset
    End Sub
    Private Sub AltriFondiDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltriFondiDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(AltriFondiDipendente.Text) = True Then
                ImportoConVirgola = AltriFondiDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                AltriFondiDipendente.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                AltriFondiDipendente.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            End If
            If IsNt(TotaleAltriFondi.Text) Then TotaleAltriFondi.Text = "0,00"
            If IsNt(AltriFondiDipendente.Text) Then AltriFondiDipendente.Text = "0,00"
            ' Other-fund employer share equals total minus employee share. For example, 50,00
            ' total and 20,00 employee gives 30,00. Unlike the INPS and INAIL handlers, no total
            ' is recalculated first.
            AltriFondiDatore.Text = Math.Round((TotaleAltriFondi.Text + 0) - (AltriFondiDipendente.Text + 0), 2)
            Totale_busta()
            AltriFondiDatore.Focus()
        End If
    End Sub
    Private Sub InpsDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InpsDatore.Enter
        With InpsDatore
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub InpsDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InpsDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' A Tab key code sends focus to QuotaInps instead of formatting the value.
        If KeyAscii = 9 Then
            QuotaInps.Focus()
        ElseIf KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Non-numeric input is left untouched and focus stays, so the chain to ImponibileInail
            ' only advances on a valid number.
            If IsNumeric(InpsDatore.Text) = True Then
                ImportoConVirgola = InpsDatore.Text
                ControllaVirgola(ImportoConVirgola)
                InpsDatore.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                Calcola_inps_Totale_1()
                ImponibileInail.Focus()
            End If
        End If
    End Sub
    Private Sub InpsDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InpsDipendente.Enter
        Dim ConnessioneLocale As String
        Totale_busta()
        With InpsDipendente
            .Select(0, Len(.Text))
        End With
        ConnessioneLocale = S_C_sql
        sql = "Select * from " & Tabella_Buste
        ' Same per-row percentage rewrite and close-and-rethrow cleanup as
        ' AltriFondiDipendente_Enter, run whenever this box gains focus.
        On Error GoTo ChiudiRecordset
        rrcd0.Open(sql, ConnessioneLocale, ADODB.CursorTypeEnum.adOpenKeyset,
         ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = True Then
        Else
            rrcd0.MoveFirst()
            Do While Not rrcd0.EOF
                If Not IsNt(Emolumentolordo.Text) Then
                    rrcd0.Fields("percentualeprogetto").Value = (rrcd0.Fields("eurodepositi").Value * 100) / CDbl(Emolumentolordo.Text)
                    rrcd0.Update()
                End If
                rrcd0.MoveNext()
            Loop
        End If

        rrcd0.Close()
        St_TotaleEmolumento()
        On Error Resume Next
        Call Ridimensiona_dettaglio()
        Exit Sub
ChiudiRecordset:
        Dim ErroreRecordset As Exception = Err.GetException()
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd0.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd0.CancelUpdate()
            rrcd0.Close()
        End If
        Throw ErroreRecordset
    End Sub
    Private Sub InpsDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InpsDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then
            InpsDipendente.Focus()
        Else
            If KeyAscii = 13 Then
                eventArgs.Handled = True
                If IsNumeric(InpsDipendente.Text) = True Then
                    ImportoConVirgola = InpsDipendente.Text
                    ControllaVirgola(ImportoConVirgola)
                    InpsDipendente.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                Else
                    InpsDipendente.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                End If
                ' The INPS total is recomputed from the new employee share before the employer
                ' share is derived from it.
                Calcola_inps_Totale()
                If IsNt(TotaleInps.Text) Then TotaleInps.Text = "0,00"
                If IsNt(ImponibileInps.Text) Then ImponibileInps.Text = "0,00"
                If IsNt(InpsDipendente.Text) Then InpsDipendente.Text = "0,00"
                ' For example, a total of 300,00 and an employee share of 92,10 leave 207,90 for
                ' InpsDatore.
                InpsDatore.Text = Math.Round((TotaleInps.Text + 0) - (InpsDipendente.Text + 0), 2)
                Totale_busta()
                InpsDatore.Focus()
            End If
            ' The key is written back unchanged, and it is suppressed only when its code is 0.
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then eventArgs.Handled = True
        End If
    End Sub
End Class
