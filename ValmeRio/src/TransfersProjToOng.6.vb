' Handles data entry for a transfer from a project: the values typed into the amount fields
' produce a euro amount, a difference and two exchange rates, and the project, site and bank
' combos fill shared form state. On Enter (13) or Tab (9) most fields check and format their value
' and then move focus on, so the usual path is AmountInCurrency, then NetTransferred, DCBanca1 and
' Description, and separately grossbirr, CambiatiInforEuro, Bankcharges and received. Check1
' decides whether CambiatiInforEuro and DiffCambioCambiati can be edited, and whether the euro
' amount comes from CambiUtilizza.Cambio or is copied from NetTransferred. The combo handlers read
' and write C_ProgettoRendiconto, C_SedeC, C_SedeAmm, C_ValutaC and C_ValutaSC, and most of them
' end by calling Visualizza.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    Private Sub CambiatiInforEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CambiatiInforEuro.Enter
        ' DataCombo2 must hold a real choice, neither IsNt nor the "Seleziona" placeholder, before
        ' the euro amount can be worked out; otherwise focus goes back to it.
        If IsNt(DataCombo2.Text) Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If DataCombo2.Text = "Seleziona" Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(grossbirr.Text) Then
            grossbirr.Focus()
        Else
            ' From here on a failed conversion, such as non-numeric text in grossbirr, skips only
            ' the failing statement, so the fields can keep their old values.
            On Error Resume Next

            ' When Check1 is checked, the euro amount is CambiUtilizza.Cambio applied to the
            ' DataCombo2 text, the gross amount and the date, rounded to 2 decimals. When it is
            ' not checked, the net amount is copied with 2 decimals.
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                CambiatiInforEuro.Text = CType(System.Math.Round(CambiUtilizza.Cambio(DataCombo2.Text, CDbl(grossbirr.Text), Iddate.Text), 2), String)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
            End If

            ' The difference is net minus euro amount. For example, a net of 800 and a euro amount
            ' of 790 give 10.00.
            DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)

            With CambiatiInforEuro
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub CambiatiInforEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CambiatiInforEuro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Only Enter or Tab triggers the check. Handled = True stops the key from also reaching
        ' the text box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(CambiatiInforEuro.Text) Then
                If IsNt(CambiatiInforEuro.Text) Then
                    CambiatiInforEuro.Focus()
                Else
                    ControllaVirgola(CambiatiInforEuro.Text)
                    CambiatiInforEuro.Text = FormatNumber(CambiatiInforEuro.Text, 2)

                    ' A valid date in Iddate is required before the difference and the rate are
                    ' recomputed. Without one, focus moves to Iddate and both values stay as they
                    ' were.
                    If Not IsDate(Iddate.Text) Then
                        Iddate.Focus()
                        Exit Sub
                    End If

                    If IsNt(CambiatiInforEuro.Text) Then
                        Iddate.Focus()
                        Exit Sub
                    End If

                    ' CORREZIONE 15/12/2019
                    ' CORREZIONE INDICAZIONI DI CALCOLO DIFFERENZA NON SI DEVE PIU FARE rateOk-rateNok
                    ' MA SEMPLICEMENTE IL RIENTRO DELLA VALUTA E GIA IN EURO.
                    DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)

                    ' CORREZIONE 15/12/2019 PER CORREGGERE ERRORE NEL TAUSO CAMBIO
                    If Not IsNt(CambiatiInforEuro.Text) Then
                        ' The header rate here is gross divided by euro, stored unrounded.
                        ' Bankcharges_Leave recomputes it rounded to 6 decimals once focus leaves
                        ' Bankcharges.
                        ExchangeRate_C.Text = CStr((CDbl(grossbirr.Text) + 0) / (CDbl(CambiatiInforEuro.Text) + 0))
                    Else
                        ExchangeRate_C.Text = FormatNumber(1, 6)
                    End If
                    Bankcharges.Focus()
                End If
            Else
                With CambiatiInforEuro
                    .Select(0, Len(.Text))
                End With
                CambiatiInforEuro.Focus()
            End If
        End If
    End Sub
    Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
        With AmountInCurrency
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub AmountInCurrency_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInCurrency.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Non-numeric input selects the whole text and keeps focus, so the user can retype it.
            If IsNumeric(AmountInCurrency.Text) Then
                If IsNt(AmountInCurrency.Text) Then
                    AmountInCurrency.Focus()
                    Exit Sub
                End If
                ControllaVirgola(AmountInCurrency.Text)
                AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text, 2)
                ' Which calculation runs after formatting depends on Check1: Calcola_Lifo when
                ' checked, Calcola_Tasso otherwise.
                If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    Calcola_Lifo()
                Else
                    Calcola_Tasso()
                End If
                If Not IsDate(Iddate.Text) Then
                    Iddate.Focus()
                    Exit Sub
                End If

                If IsNt(AmountInCurrency.Text) Then
                    AmountInCurrency.Focus()
                    Exit Sub
                End If
                'Se Check1= quadretino spuntato
                If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    DiffCambioCambiati.ReadOnly = False
                    DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle((&HFFFFFF))
                    CambiatiInforEuro.ReadOnly = False
                    CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle((&HFFFFFF))
                Else
                    CambiatiInforEuro.ReadOnly = True
                    CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle((&HC0FFFF))
                    DiffCambioCambiati.ReadOnly = True
                    DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle((&HC0FFFF))
                End If
                NetTransferred.Focus()
            Else
                With AmountInCurrency
                    .Select(0, Len(.Text))
                End With
                AmountInCurrency.Focus()
            End If
        End If
    End Sub
    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        With NetTransferred
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(NetTransferred.Text) Then
                ' A zero net amount keeps focus here, so the user cannot move on to the bank until
                ' the amount is non-zero.
                If CDbl(NetTransferred.Text) = 0 Then
                    NetTransferred.Focus()
                Else
                    ControllaVirgola(NetTransferred.Text)
                    NetTransferred.Text = FormatNumber(NetTransferred.Text, 2)
                    DCBanca1.Focus()
                End If
            Else
                With NetTransferred
                    .Select(0, Len(.Text))
                End With
                NetTransferred.Focus()
            End If
        End If
    End Sub
    Private Sub NetTransferred_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier bits of KeyData sit above &H10000, so this integer division leaves 0 only
        ' when no Shift, Ctrl or Alt is held. For example, Shift+F9 gives &H10078 \ &H10000 = 1.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'transazione diretta in euro (doppio-zero) se le valute sono diverse da 1001
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            If Not IsNt(AmountInCurrency.Text) And C_ValutaSC > 1001 Then
                NetTransferred.Text = CambiUtilizza.CambioUIC(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text)
            Else
                If Not IsNt(AmountInCurrency.Text) And C_ValutaSC = 1001 Then
                    NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)
                End If
            End If
        End If
        If KeyCode = System.Windows.Forms.Keys.F10 And Shift = 0 Then
            If Not IsNt(AmountInCurrency.Text) And C_ValutaSC > 1001 Then
                NetTransferred.Text = CambiUtilizza.Cambio(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text)
            Else
                If Not IsNt(AmountInCurrency.Text) And C_ValutaSC = 1001 Then
                    NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)
                End If
            End If
        End If
    End Sub
    Private Sub NetTransferred_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetTransferred.Leave
        On Error Resume Next
        Dim Ratex As Double

        If Not IsNt(AmountInCurrency.Text) And Not IsNt(NetTransferred.Text) Then
            ' The rate is currency per net unit. For example, 1000 / 800 = 1.25, shown as
            ' 1.250000. If the division or a conversion fails, On Error Resume Next leaves
            ' ExchangeRate unchanged.
            Ratex = CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text)
            ExchangeRate.Text = FormatNumber(System.Math.Round(Ratex, 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(0, 6)
        End If
    End Sub
    Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
        With Bankcharges
            .Select(0, Len(.Text))
        End With
        Bankcharges.Focus()
    End Sub
    Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Non-numeric bank charges are replaced with zero rather than blocking, so focus
            ' always moves on to received.
            If IsNumeric(Bankcharges.Text) Then
                ControllaVirgola(Bankcharges.Text)
                Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
                received.Focus()
            Else
                Bankcharges.Text = FormatNumber(0, 2)
                received.Focus()
            End If
        End If
    End Sub
    Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Leave
        If IsNumeric(Bankcharges.Text) Then
            Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
        Else
            ' This fallback is a fixed text that uses a comma as the decimal separator, not the
            ' result of FormatNumber.
            Bankcharges.Text = "0,00"
        End If
        'ExchangeRate_C di testata
        If Not IsNt(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            xRate_C = System.Math.Round(CDbl(CDbl(grossbirr.Text)) / CDbl(CDbl(CambiatiInforEuro.Text)), 6)
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        Else
            ' With no or a zero euro amount the header rate falls back to 1 rather than dividing.
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If
    End Sub
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        ' Checking the box makes the euro amount and the difference editable. Any other state is
        ' forced back to Unchecked and locks both fields again.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle((&HFFFFFF))
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle((&HFFFFFF))
            grossbirr.Focus()
        Else
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            CambiatiInforEuro.ReadOnly = True
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle((&HC0FFFF))
            DiffCambioCambiati.ReadOnly = True
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle((&HC0FFFF))
            On Error Resume Next
            grossbirr.Focus()
            grossbirr.Focus()
        End If

    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        ' The selection is ignored when SelectedValue is Nothing, so C_ProgettoRendiconto keeps
        ' its previous value.
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next

        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        ' Only project code 10000001 leaves ComboSede open with a white background and focuses it.
        ' For other projects it gets the locked colour and focus skips ahead, to ComboSedeAmm when
        ' it is visible, otherwise to DataCombo1.
        If C_ProgettoRendiconto = 10000001 Then
            ComboSede.BackColor = ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        End If
    End Sub
    Private Sub DcProgetto_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Enter

        'prima controllo la data e lo stato progetto e la propietà dell'utente rispetto al progetto
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
        Else
            ' The project can only be chosen after Iddate holds a valid date that ControllaDate
            ' accepts for the current project and Sede_Passaggio. A rejected date shows the
            ' S_WrongDate message and returns focus to Iddate.
            If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus()
            Else
                ' C_SedeC is reset on each entry, so the site is derived again when the user
                ' leaves the project combo.
                C_SedeC = 0
                With DcProgetto
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub

    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' Enter is consumed even when no project is set, but focus only moves to ComboSede
            ' when IsNt is false for C_ProgettoRendiconto.
            If IsNt(C_ProgettoRendiconto) Then Exit Sub
            On Error Resume Next

            ComboSede.Focus()
        End If
    End Sub

    Private Sub DcProgetto_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'F8=Filtro progetti
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' The base query has no where clause, so the filter is always joined with " where ".
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            ' The typed text, after passing through Controlla_Likestringa, is wrapped in %
            ' wildcards. Typing "acqua" gives titolobreve like '%acqua%'. Projects with chiuso
            ' other than 0 or null are left out.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            'Non capisce perchè a volte va in errore nella pagina del database e va in crash
            On Error Resume Next
            ' After the list is reloaded, the text is set back to the title of the current project
            ' id. A failing lookup leaves the text as it was.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
            'F9=Lista progetti
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            ' F9 reloads every project, closed ones included, ordered by short title.
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            'Non capisce perchè a volte va in errore nella pagina del database e va in crash
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub DcProgetto_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Leave


        'Memorizza il progetto precedentemente inserito
        If Not IsNt(C_ProgettoRendiconto) Then
            ' This applies the same lock rule as Check1_Click in one assignment per property:
            ' read-only unless Check1 is checked.
            DiffCambioCambiati.ReadOnly = (Check1.CheckState <> System.Windows.Forms.CheckState.Checked)
            DiffCambioCambiati.BackColor = ColorTranslator.FromOle(If(DiffCambioCambiati.ReadOnly, &HC0FFFF, &HFFFFFF))
            CambiatiInforEuro.ReadOnly = (Check1.CheckState <> System.Windows.Forms.CheckState.Checked)
            CambiatiInforEuro.BackColor = ColorTranslator.FromOle(If(CambiatiInforEuro.ReadOnly, &HC0FFFF, &HFFFFFF))

            If IsNt(C_sede_1) Then C_sede_1 = Id_SedeGlobale
            'sedeprogetto
            If Me.C_ProgettoRendiconto > 10000001 Then
                Me.C_SedeC = Sede_progetto((Me.C_ProgettoRendiconto))
            ElseIf Me.C_ProgettoRendiconto = 10000001 And IsNt(Me.C_SedeC) Then
                Me.C_SedeC = Id_SedeGlobale
            End If
            ' C_SedeAmm defaults to C_SedeC when it has no value of its own.
            If IsNt(Me.C_SedeAmm) Then
                Me.C_SedeAmm = C_SedeC
            End If

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' The AppStarting cursor is shown while the text lookups run. Because On Error Resume
            ' Next is in effect, a failing lookup does not skip the reset to the default cursor.
            Cursor = System.Windows.Forms.Cursors.AppStarting
            On Error Resume Next

            If Not IsNt(C_ValutaC) Then
                DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If

            If Not IsNt(C_ValutaSC) Then
                DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            End If

            ' Riporta bacgraund a colore originale
            On Error Resume Next
            ComboSede.BackColor = ColorTranslator.FromOle(&HC0FFFF)
            cursor = System.Windows.Forms.Cursors.Default
        End If

        ' Visualizza runs on every leave, even when no project is set.
        Visualizza()

    End Sub

    Private Sub DCBanca1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBanca1.SelectionChangeCommitted

        If DCBanca1.SelectedValue Is Nothing Then Exit Sub
        ' The bank account id is taken from the selected value, and focus moves straight on to
        ' Description.
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        Description.Focus()


    End Sub
    Private Sub DCBanca1_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DCBanca1.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab is swallowed, but the user stays on the bank combo until C_contobanca
            ' is set.
            If IsNt(C_contobanca) Then Exit Sub
            Description.Focus()
        End If

    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' For projects coded above 10000001 the site is recomputed from the project on entry, and
        ' focus jumps on without letting the site be edited. UsaSedeAmm decides whether focus
        ' lands on ComboSedeAmm or DataCombo1.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            'sedeprogetto
            Me.C_SedeC = Sede_progetto((Me.C_ProgettoRendiconto))
            If IsNt(Me.C_SedeAmm) And Not IsNt(Me.C_SedeC) Then
                Me.C_SedeAmm = C_SedeC
            End If
            If Not IsNt(Me.C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        Else
            ' In the other cases both sites get their defaults, the global site and then C_SedeC,
            ' and their city names are shown, while focus stays here so a site can be picked.
            If IsNt(C_SedeC) Then C_SedeC = Id_SedeGlobale
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        If Not IsNt(C_SedeC) Then
            ' Moving focus raises ComboSede.Leave, which already calls Visualizza. The call after
            ' this block runs it again.
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        End If
        Visualizza()

    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab does nothing more until a site is set. After that it applies the same
            ' default and focus rules as a committed selection.
            If IsNt(C_SedeC) Then Exit Sub
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            If Not IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo1.Focus()
                End If
                Visualizza()
            End If
        End If
    End Sub
    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        ' Here Shift is a Boolean, so comparing it with 0 means F4 without Shift opens
        ' VisualizzaFiltra.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then
            VisualizzaFiltra()
        End If

    End Sub

    Private Sub ComboSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Leave
        ' Every exit from the site combo refreshes the view through Visualizza, whether or not the
        ' site changed.
        Visualizza()
    End Sub

End Class
