' Event handlers for a transfer-entry form that check and format the typed values, load combo
' boxes from the database and move focus from field to field. The user goes from the balance date
' to the project, then to the office or currency, the bank account, the contact and the expense
' account, and ends on Command1. The handlers share form-level state: the selected project,
' office, bank account, contact and expense account ids, plus the TblInput and sql query strings.
' Later handlers read the ids that earlier handlers stored, so the selection order matters, and
' Carica_Conti_C reloads accounts from the current project id.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms


Partial Friend Class TransfersInviaPR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selecting the whole text on entry means the first keystroke replaces the old amount instead
    ''' of adding to it.
    ''' </summary>
    Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
        With Bankcharges
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Character codes 13 and 9 are Enter and Tab. Both confirm the amount, and Handled stops
        ' the key from reaching the text box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(Bankcharges.Text) Then

                Dim importoValore As String = Bankcharges.Text

                ' ControllaVirgola receives a copy of the text, and the value formatted on the
                ' next line is whatever importoValore holds after that call.
                ControllaVirgola(importoValore)

                Bankcharges.Text = FormatNumber(importoValore, 2)
                received.Focus()
            Else
                ' Text that is not numeric is replaced by zero formatted with two decimals, and
                ' focus still moves on to received.
                Bankcharges.Text = FormatNumber(0, 2)
                received.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every exit from the charges field, so the exchange rate is recalculated here even
    ''' though the rate does not use the charges value.
    ''' </summary>
    Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Leave
        If IsNumeric(Bankcharges.Text) Then
            Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
        Else
            Bankcharges.text = "0,00"
        End If

        if IsNt(NetTransferred.Text) = FALSE then
            ' The rate is gross divided by net, rounded to six decimals. For example, gross 1234
            ' and net 1000 give 1.234, shown as 1.234000.
            XRate_C = Math.Round(cdbl(grossbirr.text) / cdbl(nettransferred.text), 6)
            ExchangeRate.Text = FormatNumber(XRate_C, 6)
        Else
            ' When IsNt is true for the net amount, the rate falls back to 1 and no division is
            ' done.
            XRate_C = 1
            ExchangeRate.Text = FormatNumber(XRate_C, 6)
        End If
    End Sub


    ''' <summary>
    ''' Stores the committed project id and then routes focus. Carica_Conti_C runs last because it
    ''' reads the project id set here.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
        Else
            C_progetto_Crendiconto_C = CDbl(DcProgetto.SelectedValue)
            DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

            Frame4.Enabled = True
            Frame5.Enabled = True
            ' Projects with ids above 10000001 take their office from the project record, and the
            ' city text is looked up from elencosedi.
            If C_progetto_Crendiconto_C > 10000001 Then
                C_SedeC = (Sede_progetto(C_progetto_Crendiconto_C))
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                ' UsaSedeAmm decides whether the administrative office combo or the currency combo
                ' DataCombo3 receives focus next.
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If

            Else 'sede speciale progetto generico
                ' When no office is stored yet, ComboSede is unlocked so the user can pick one by
                ' hand.
                If IsNt(C_SedeC) = True Then
                    ComboSede.Enabled = True
                    ComboSede.Focus()
                Else

                    If UsaSedeAmm() Then
                        ComboSedeAmm.Focus()
                    Else
                        DataCombo3.Focus()
                    End If
                End If
            End If

            Carica_Conti_C()
        End If
    End Sub

    ''' <summary>
    ''' Entering the project combo first requires a valid balance date. Without one, focus is sent
    ''' back to IdDataBilancio.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If Not IsDate(IdDataBilancio.Text) Then
            IdDataBilancio.Focus()
            Exit Sub
        Else
            Val_Data = IdDataBilancio.Text
            ' Formatta_data works on Val_Data and sets valida, and both are read back right after
            ' the call. A valid result is written into the date box.
            Formatta_data(Val_Data, valida)
            If valida = False And IsNt(Val_Data) = False Then
                With IdDataBilancio
                    .Select(0, Len(.Text))
                End With
                IdDataBilancio.Focus()
            Else
                If valida = True Then
                    IdDataBilancio.Text = Val_Data
                    DcProgetto.Focus()
                End If
            End If
            ' With no project chosen yet, the date is not checked against a project.
            If IsNt(C_progetto_Crendiconto_C) Then
                Exit Sub
            End If
            If IsNt(IdDataBilancio.Text) = False And IsNt(IdDataBilancio.Text) = False And IsNt(C_progetto_Crendiconto_C) = False Then
                Dim var As Date = cdate(IdDataBilancio.Text)
                Dim D_Bilancio As Date = cdate(IdDataBilancio.Text)
                ' ControllaDate receives the balance date twice, together with the project and
                ' Sede_Passaggio. A false result shows S_WrongDate and stops here.
                If ControllaDate(var, D_Bilancio, C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                    Exit Sub
                Else

                End If
            Else

            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab gives the same focus routing as a committed selection, but uses the project id
    ''' already stored and does not reload the office.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'premuto invio
            e.Handled = True

            Frame4.Enabled = True
            Frame5.Enabled = True
            If C_progetto_Crendiconto_C > 10000001 Then
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            Else
                If IsNt(C_SedeC) = True Then
                    ComboSede.Enabled = True
                    ComboSede.Focus()
                Else
                    If UsaSedeAmm() Then
                        ComboSedeAmm.Focus()
                    Else
                        DataCombo3.Focus()
                    End If
                End If
            End If
            Carica_Conti_C()

        End If
    End Sub


    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        ' Shift = 0 means Shift is not held. F8 filters open projects by the typed text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The query was just built without a where clause, so this test always fails and the
            ' jump to label 0 adds " where ". The " and " line is therefore skipped.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo 0

            End If
            sql = sql & vbCrLf & " and "
0:          sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' After the list is reloaded, the combo text is restored from the stored project id.
            ' Errors from that lookup are ignored.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 lists every project, closed ones included, sorted by short title.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub


    ''' <summary>
    ''' On leaving the project combo, the office is worked out and the currency list loaded. Nothing
    ''' happens when no project id is stored.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

        If IsNt(C_progetto_Crendiconto_C) Then
            Exit Sub
        End If
        TblInput = "select * from Progetti where id = "
        TblInput = TblInput & C_progetto_Crendiconto_C
        ' Without an office, the global office id becomes the default, so StringaCaricaValute
        ' below always receives a value.
        If IsNt(C_SedeC) Then 'variare così la sede non dipende dal progetto
            C_SedeC = Id_SedeGlobale
        End If
        Dim rstestsede As New ADODB.Recordset
        If C_progetto_Crendiconto_C > 10000001 Then
            rstestsede.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rstestsede.MoveFirst()
            ' Walks the rows to the one whose id matches the project. Its idsede then becomes the
            ' current office, and that office's city fills ComboSede.
            Do While rstestsede.EOF = False
                If rstestsede.Fields("id").Value = C_progetto_Crendiconto_C Then

                    Exit Do
                Else
                    rstestsede.MoveNext()
                End If
            Loop
            C_SedeC = rstestsede.Fields("idsede").Value
            rstestsede.Close()
            rstestsede.Open("Select * from elencosedi where idsede=" & C_SedeC, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rstestsede.EOF = False Then ComboSede.Text = rstestsede.Fields("Città").Value
            rstestsede.Close()
        End If
        CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
        ' For the project id exactly 10000001, the currency list is loaded a second time from the
        ' global office, replacing the list loaded just above.
        If C_progetto_Crendiconto_C = 10000001 Then
            CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
        End If
        ' The currency text is restored from C_Valuta_2_C after the list is reloaded.
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Stores the chosen bank account. When F_UsaContatto is true for that account, a contact is
    ''' asked for next.
    ''' </summary>
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If DCBanca1.SelectedValue Is Nothing Then
        Else
            C_ContoBanca_C = CDbl(DCBanca1.SelectedValue)
            DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
            If F_UsaContatto(C_ContoBanca_C) = True Then
                DcDonor.Focus()
                Exit Sub
            Else
                ' When IsNt is true for the bank charges, the expense account is skipped and the
                ' confirm button is enabled. Otherwise focus moves to DcSpese.
                If IsNt(Bankcharges.Text) = True Then
                    Command1.Enabled = True
                    Command1.Focus()
                Else
                    If IsNt(Bankcharges.Text) = False Then
                        DcSpese.Focus()

                    End If
                End If
            End If
        End If
    End Sub


    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'premuto invio
            e.Handled = True

            ' Uses the account id stored by an earlier selection. Pressing Enter with none stored
            ' does nothing.
            If IsNt(C_ContoBanca_C) Then
                Exit Sub
            End If
            If F_UsaContatto(C_ContoBanca_C) = True Then
                DcDonor.Focus()
                Exit Sub
            Else
                If IsNt(Bankcharges.Text) = True Then
                    Command1.Enabled = True
                    Command1.Focus()
                Else
                    If IsNt(Bankcharges.Text) = False Then
                        DcSpese.Focus()

                    End If
                End If
            End If
        End If
    End Sub

    Private Sub DcDonor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDonor.SelectionChangeCommitted
        If DcDonor.SelectedValue Is Nothing Then
        Else
            ' Errors from here on are ignored, so a failed conversion leaves C_contatto at its
            ' previous value.
            On Error Resume Next
            C_contatto = CDbl(DcDonor.SelectedValue)
            DcDonor.Text = DcDonor.GetItemText(DcDonor.SelectedItem)
            If IsNt(Bankcharges.Text) Then
                Command1.Enabled = True
                Command1.Focus()
            Else

                If IsNt(Bankcharges.Text) = False Then
                    DcSpese.Focus()
                End If
            End If
        End If
    End Sub


    Private Sub DcDonor_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDonor.Enter
        With DcDonor
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub DcDonor_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDonor.KeyPress
        ' Only Enter is handled here, not Tab. The badge for the stored contact is refreshed
        ' before focus moves on.
        If Asc(e.KeyChar) = 13 Then 'premuto invio
            On Error Resume Next
            e.Handled = True
            If IsNt(C_contatto) = False Then
                N_Badge = F_Badge(C_contatto)
                If IsNt(Bankcharges.Text) Then
                    Command1.Enabled = True
                    Command1.Focus()
                Else

                    If IsNt(Bankcharges.Text) = False Then
                        DcSpese.Focus()
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' On leaving the contact combo, the bank account and the display texts are settled. Nothing
    ''' happens when no contact id is stored.
    ''' </summary>
    Private Sub DcDonor_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcDonor.Leave
        If IsNt(C_contatto) Then
            Exit Sub
        End If
        ' A database-null account id becomes 0 before IsNt and F_UsaBadge are applied to it.
        If IsdBnull(C_ContoBanca_C) Then
            C_ContoBanca_C = 0
        End If

        If IsNt(C_ContoBanca_C) = False Then
            ' For badge accounts, the contact's badge and the two combo texts are refreshed from
            ' the database.
            If F_UsaBadge(C_ContoBanca_C) = True Then
                If IsNt(C_contatto) = False Then
                    N_Badge = ""
                    N_Badge = F_Badge(C_contatto)
                    DcDonor.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_contatto)
                    DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
                    On Error Resume Next
                End If

            Else
                ' Accounts that do not use badges jump into the Else block below. There F_UsaBadge
                ' is false again, so the default-account query runs.
                GoTo acapo
            End If
        Else
acapo:
            ' This point is reached either with no bank account stored or through the jump above.
            If F_UsaBadge(C_ContoBanca_C) = False Then

                TblInput = "SELECT "
                TblInput = TblInput & vbCrLf & "tipoanagrafica.IdTipoAnagrafica"
                TblInput = TblInput & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
                TblInput = TblInput & vbCrLf & ",  tipoanagrafica.IDConto"
                TblInput = TblInput & vbCrLf & ",  tipoanagrafica.idconto1"
                TblInput = TblInput & vbCrLf & ",  contatti.IdContatto  "
                TblInput = TblInput & vbCrLf & " FROM contatti "
                TblInput = TblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
                ' The query joins the contact to its tipoanagrafica record to read that type's
                ' IDConto.
                TblInput = TblInput & vbCrLf & " where idcontatto = " & C_contatto

                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd21.EOF() = False Then
                    ' The IDConto of the contact's type replaces the current bank account. The
                    ' shared rrcd21 recordset is closed on both branches, so later calls can open
                    ' it again.
                    C_ContoBanca_C = (rrcd21.Fields("idconto").Value)
                    rrcd21.Close() ' il conto banca associato di default
                    If IsNt(C_ContoBanca_C) = False Then DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
                    DcDonor.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_contatto)
                Else
                    rrcd21.Close()
                End If

            Else

                ' Reached only when IsNt is true for the account and F_UsaBadge is true for it.
                ' Both texts are reloaded without changing any ids.
                DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
                DcDonor.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_contatto)

            End If

        End If

    End Sub


    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then

        Else
            ' Once an expense account is committed, the confirm button is enabled and focused.
            C_ContoSpese_C = CDbl(DcSpese.SelectedValue)
            DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)

            If IsNt(C_ContoSpese_C) = False Then
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub

    Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
        ' When IsNt is true for the bank charges, no expense account is needed, so entering the
        ' combo passes focus straight to Command1.
        If IsNt(Bankcharges.Text) Then
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub


    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'premuto invio
            e.Handled = True

            On Error Resume Next
            ' Pressing Enter or Tab with no expense account stored leaves focus where it is.
            If IsNt(C_ContoSpese_C) Then
                Exit Sub
            End If
            If IsNt(C_ContoSpese_C) = False Then
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub


    Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
        ' Comparisons bind tighter than And, so this tests Shift held together with B. Shift+B
        ' lists accounts as code then name, sorted by code.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            ' The extra conditions drop accounts whose ContoReport ends in ".0" or ".00". They
            ' apply only inside the project filter below.
            stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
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

            ' With no project stored, the WHERE clause is left out and every joined account is
            ' listed.
            If IsNt(C_progetto_Crendiconto_C) = False Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  contoreport + ' ' + NomeConto "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
        End If

        ' Shift+F lists the same accounts labelled name then code and sorted by name, then
        ' restores the text of the selected expense account.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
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
            If IsNt(C_progetto_Crendiconto_C) = False Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & stringa & ")"

            End If
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' + contoreport "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
            If IsNt(C_ContoSpese_C) = False Then
                With DcSpese
                    .Text = CaricaValore("conti", "NomeConto", "idconto", C_ContoSpese_C)
                End With
            End If
        End If
        ' Shift+R rebuilds the list through Carica_Conti_C and then restores the selected
        ' account's text.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            Carica_Conti_C()
            If IsNt(C_ContoSpese_C) = False Then
                With DcSpese
                    .Text = CaricaValore("conti", "NomeConto", "idconto", C_ContoSpese_C)
                End With
            End If
        End If
    End Sub
End Class
