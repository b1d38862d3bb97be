' Records a transfer between headquarters. The user picks a balance date, a project, an operating
' site, an optional administrative site, a currency, a bank account and, when there are bank
' charges, an expense account for them. The exchange rate is derived from the gross and net
' amounts. Enter/Tab keypresses and committed selections move focus along that sequence and
' finally enable Command1. The handlers share state through the form-level id fields, so the
' project must be chosen first: the site, currency and account lookups all read
' C_progetto_Crendiconto_C.
Partial Friend Class TransferhqToHq
    Inherits System.Windows.Forms.Form

    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents IdDataBilancio As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents Bankcharges As System.Windows.Forms.TextBox
    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents received As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Set by Formatta_data in DcProgetto_Enter and read right after it to decide whether the typed
    ''' balance date was accepted.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String
    ''' <summary>
    ''' Last computed exchange rate, gross divided by net, rounded to six decimals, or 1 when it
    ''' cannot be computed.
    ''' </summary>
    Dim xRate_C As Decimal
    ''' <summary>
    ''' Selected project id; values above 10000001 take their site from the project itself instead
    ''' of from ComboSede.
    ''' </summary>
    Dim C_progetto_Crendiconto_C As Double
    Dim C_ContoBanca_C As Double
    Dim C_SedeC As Double
    Dim C_SedeAmm As Double
    Dim C_Valuta_2_C As Double
    Dim C_Transferred, C_received, C_bank, ValoreBanca As Decimal

    ''' <summary>
    ''' Selects the whole text on entry so typing replaces the previous amount.
    ''' </summary>
    Private Sub Bankcharges_Enter(eventSender As Object, eventArgs As EventArgs) Handles Bankcharges.Enter
        Bankcharges.SelectionStart = 0
        Bankcharges.SelectionLength = Len(Bankcharges.Text)
    End Sub
    Private Sub Bankcharges_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Bankcharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' 13 is Enter and 9 is Tab; both confirm the value and move on to the received field.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True
            If IsNumeric(Bankcharges.Text) Then
                Dim pstr As String = Bankcharges.Text
                ' The text is passed through ControllaVirgola before formatting, presumably to
                ' normalise the decimal separator; non-numeric input is replaced by 0 with two
                ' decimals.
                ErrorHandling.ControllaVirgola(pstr)

                Bankcharges.Text = FormatNumber(pstr, 2)
                received.Focus()
                Exit Sub
            Else
                Bankcharges.Text = FormatNumber(0, 2)
                received.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Normalises the charges text on exit, then recomputes the exchange rate from the gross and
    ''' net amounts.
    ''' </summary>
    Private Sub Bankcharges_Leave(eventSender As Object, eventArgs As EventArgs) Handles Bankcharges.Leave

        If IsNumeric(Bankcharges.Text) Then
            Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
        Else
            ' The literal uses a comma as the decimal separator, matching the format the other
            ' branches produce.
            Bankcharges.Text = "0,00"
        End If

        ' Example: grossbirr 1500 and NetTransferred 100 give 1500 / 100 = 15, shown with six
        ' decimals; a net of 0 skips this branch to avoid dividing by zero.
        If IsNt(NetTransferred.Text) = False AndAlso IsNumeric(NetTransferred.Text) AndAlso IsNumeric(grossbirr.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
            xRate_C = CDec(Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6))
            ExchangeRate.Text = FormatNumber(xRate_C, 6)
            Exit Sub
        End If
        ' When net or gross is missing or not numeric, or net is zero, the rate falls back to 1.
        xRate_C = 1
        ExchangeRate.Text = FormatNumber(xRate_C, 6)
    End Sub
    ''' <summary>
    ''' Stores the chosen project, unlocks the two frames and routes focus according to how the
    ''' project's site is found, then reloads the project's accounts.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_progetto_Crendiconto_C = CDbl(DcProgetto.SelectedValue)
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        Frame4.Enabled = True
        Frame5.Enabled = True

        ' Example: id 10000002 reads its site from the project and skips ComboSede; id 10000001 or
        ' lower needs a site from ComboSede unless one is already set.
        If C_progetto_Crendiconto_C > 10000001 Then

            C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
            If (UsaSedeAmm() = True) Then
                ComboSedeAmm.Focus()
            Else
                DataCombo3.Focus()
            End If
        Else
            ' A site picked earlier is kept, so focus skips straight to the administrative site or
            ' currency.
            If IsNt(C_SedeC) = True Then
                ComboSede.Enabled = True
                ComboSede.Focus()
            Else
                If (UsaSedeAmm() = True) Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            End If
        End If

        ' Runs on every commit so the expense account list always matches the current project.
        Carica_Conti_C()
    End Sub
    ''' <summary>
    ''' Blocks entry to the project until the balance date parses, then checks that the date falls
    ''' within the project's allowed range.
    ''' </summary>
    Private Sub DcProgetto_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcProgetto.Enter

        If Not IsDate(IdDataBilancio.Text) Then
            IdDataBilancio.Focus()
            Exit Sub
        End If
        Val_Data = IdDataBilancio.Text

        ' The outcome is read back from valida; an invalid non-empty date sends the user back with
        ' the text selected.
        Formatta_data(Val_Data, valida)
        If valida = False And Not IsNt(Val_Data) Then
            IdDataBilancio.SelectionStart = 0
            IdDataBilancio.SelectionLength = Len(IdDataBilancio.Text)
            IdDataBilancio.Focus()
        ElseIf valida Then

            IdDataBilancio.Text = Val_Data
            DcProgetto.Focus()
        End If

        ' Without a project there is nothing to check the date against yet.
        If IsNt(C_progetto_Crendiconto_C) Then Exit Sub
        If Not IsNt(IdDataBilancio.Text) And Not IsNt(IdDataBilancio.Text) And Not IsNt(C_progetto_Crendiconto_C) Then
            ' The same date is passed as both the start and end of the range being checked.
            If Not ControllaDate(CDate(IdDataBilancio.Text), CDate(IdDataBilancio.Text), C_progetto_Crendiconto_C, Sede_Passaggio) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Keyboard version of the selection handler; unlike it, the low-id branch always enables
    ''' ComboSede, even when a site is already set.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            Frame4.Enabled = True
            Frame5.Enabled = True

            If C_progetto_Crendiconto_C > 10000001 Then

                C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
                If (UsaSedeAmm() = True) Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            Else
                ComboSede.Enabled = True
                ComboSede.Focus()
            End If

            Carica_Conti_C()
        End If

    End Sub
    ''' <summary>
    ''' F8 searches open projects whose short title contains the typed text; F9 lists every project,
    ''' closed ones included.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProgetto.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = False Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no WHERE, so the filter is attached with WHERE here.
            If InStr(1, sql, "where") = 0 Then
                sql &= vbCrLf & " where "
            Else
                sql &= vbCrLf & " and "
            End If
            sql &= vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql &= vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' Errors from here to the end of the handler are ignored, so a failed lookup leaves
            ' the combo text as it was.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            With DcProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = False Then
            sql = "Select id,titolobreve from progetti"
            sql &= vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            With DcProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If

    End Sub
    ''' <summary>
    ''' When leaving the project, shows the site's city for high ids and reloads the currency list
    ''' for the site.
    ''' </summary>
    Private Sub DcProgetto_Leave(eventSender As Object, eventArgs As EventArgs) Handles DcProgetto.Leave
        If IsNt(C_progetto_Crendiconto_C) Then Exit Sub

        TblInput = "select * from Progetti where id = " & C_progetto_Crendiconto_C
        ' With no site chosen, currencies are loaded for the global site.
        If IsNt(C_SedeC) Then C_SedeC = Id_SedeGlobale
        Dim rs As New ADODB.Recordset

        If C_progetto_Crendiconto_C > 10000001 Then

            Sede_progetto(C_progetto_Crendiconto_C)

            ' Shows the city of C_SedeC in ComboSede; the call on the line above does not assign a
            ' new value to C_SedeC.
            rs.Open("Select * from elencosedi where idsede=" & C_SedeC, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rs.EOF = False Then
                ComboSede.Text = rs.Fields("Città").Value
            End If

            rs.Close()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
        ' Project 10000001 always uses the global site's currencies, replacing the list just
        ' loaded.
        If C_progetto_Crendiconto_C = 10000001 Then
            CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
        End If
        On Error Resume Next
        ' Re-selects the previously stored currency by its description, ignoring a failed lookup.
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Stores the bank account; with no bank charges the expense account is skipped and Command1 is
    ''' enabled directly.
    ''' </summary>
    Private Sub DCBanca1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If DCBanca1.SelectedValue Is Nothing Then Exit Sub
        C_ContoBanca_C = CDbl(DCBanca1.SelectedValue)
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)

        If IsNt(Bankcharges.Text) Then
            Command1.Enabled = True
            Command1.Focus()
        Else
            If Not IsNt(Bankcharges.Text) Then DcSpese.Focus()
        End If
    End Sub
    Private Sub DCBanca1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCBanca1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True
            ' Enter/Tab does nothing until a bank account has been committed.
            If IsNt(C_ContoBanca_C) Then Exit Sub

            If IsNt(Bankcharges.Text) Then
                Command1.Enabled = True
                Command1.Focus()
            Else
                If Not IsNt(Bankcharges.Text) Then DcSpese.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The expense account is only needed for bank charges; committing one enables Command1.
    ''' </summary>
    Private Sub DcSpese_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcSpese.SelectionChangeCommitted

        If DcSpese.SelectedValue Is Nothing Then Exit Sub

        C_ContoSpese_C = CDbl(DcSpese.SelectedValue)
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)

        ' The displayed text is replaced by the account name and report code read from conti by id.
        If Not IsNt(C_ContoSpese_C) Then
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
        End If

        If Not IsNt(C_ContoSpese_C) Then

            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Skips the expense account field when no bank charges were entered.
    ''' </summary>
    Private Sub DcSpese_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcSpese.Enter
        If IsNt(Bankcharges.Text) Then
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub
    Private Sub DcSpese_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcSpese.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True

            ' A failed account-name lookup is ignored, and the button is still enabled.
            On Error Resume Next
            If Not IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
                Command1.Enabled = True
                Command1.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Shift+B lists the project's accounts as report code then name, Shift+F as name then report
    ''' code, and Shift+R reloads the default list; any error ends the handler silently.
    ''' </summary>
    Private Sub DcSpese_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcSpese.KeyUp

        On Error GoTo DcSpese_KeyUp_Error

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            ' Excludes accounts whose report code ends in .0 or .00.
            Stringa = " and not (ContoReport like '%.0') " & " and not (ContoReport like '%.00')"

            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " contoreport + ' ' + NomeConto as NomeConto,"
            TblInput = TblInput & " contoreport,"

            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"

            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            ' Without a project, the query has no WHERE clause, so every account is listed and the
            ' report-code exclusion is not applied.
            If Not IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  contoreport + ' ' + NomeConto "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next

        End If

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            Stringa = " and not (ContoReport like '%.0') " & " and not (ContoReport like '%.00')"

            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " NomeConto + ' ' + contoreport as NomeConto,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"

            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            If Not IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' + contoreport "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If

        ' Reloads through Carica_Conti_C and restores the current account's display text.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            Carica_Conti_C()
            If Not IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
            Exit Sub
        End If

DcSpese_KeyUp_Exit:
        Exit Sub

DcSpese_KeyUp_Error:
        GoTo DcSpese_KeyUp_Exit
    End Sub

    ''' <summary>
    ''' Stores the site; when no administrative site is set yet, it defaults to the same site, and
    ''' its city is shown in ComboSedeAmm.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeC = CDbl(ComboSede.SelectedValue)
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If

        If Not IsNt(C_SedeC) Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            If (UsaSedeAmm() = True) Then
                ComboSedeAmm.Focus()
            Else
                DataCombo3.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' For high-id projects, entering the site field fills the site from the project and moves
    ''' focus on, so the user does not pick it by hand.
    ''' </summary>
    Private Sub ComboSede_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSede.Enter
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If

            If Not IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If (UsaSedeAmm() = True) Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Confirms a site already set through the selection or Enter handlers, applying the same
    ''' administrative-site default.
    ''' </summary>
    Private Sub ComboSede_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If

            If Not IsNt(C_SedeC) Then

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If (UsaSedeAmm() = True) Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' An explicit administrative site overrides the default copied from the operating site.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        Frame4.Enabled = True
        Frame5.Enabled = True
        DataCombo3.Focus()
    End Sub
    ''' <summary>
    ''' Fills in the administrative site, defaulting to the operating site, and selects its text for
    ''' overtyping.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        ComboSedeAmm.SelectionStart = 0
        ComboSedeAmm.SelectionLength = Len(ComboSedeAmm.Text)

    End Sub
    ''' <summary>
    ''' Moves to the currency only once an administrative site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If Not IsNt(C_SedeAmm) Then

                Frame4.Enabled = True
                Frame5.Enabled = True
                DataCombo3.Focus()
            End If

        End If

    End Sub
End Class
