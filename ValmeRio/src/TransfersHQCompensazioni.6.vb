' Drives data entry on a Windows Forms form that records a transfer and its compensation: amount,
' bank charges, exchange rate, project, site and administrative site. Enter or Tab in each field
' formats the number to two decimals and moves focus along a fixed path: amount to NetTransferred,
' bank charges to received, bank to Descrizione, and project to site, then to the administrative
' site or the currency combo. Form-level variables carry the choices between handlers:
' C_ProgettoRendiconto, C_SedeC, C_SedeAmm and the account ids are set by selection and leave
' handlers and read by later ones, so the project must be settled before the site handlers can
' derive a site from it. Function keys add shortcuts: F8 and F9 reload the project lists, F10
' converts the gross amount, and F4 opens a filtered view.
Option Strict Off
Option Explicit On
Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The WithEvents declarations let the Handles clauses below bind to these controls; received
	''' is the field that gets focus after bank charges are confirmed.
	''' </summary>
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents received As System.Windows.Forms.TextBox
	Public WithEvents DcProgetto1 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Runs only on Enter (Keys.Return) or Tab (9); any other key passes through unchanged.
    ''' </summary>
    Private Sub AmountInCurrency_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles AmountInCurrency.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
            ' A non-numeric amount falls to the Else branch, which selects the whole text and
            ' keeps focus here, so the user cannot move on until the amount parses.
            If IsNumeric((AmountInCurrency.Text)) Then
                ' When IsNothing.IsNt returns True for the amount text, focus stays on the amount
                ' and no rate is computed.
                If IsNothing.IsNt(AmountInCurrency.Text) Then
                    AmountInCurrency.Focus()
                Else
                    ' The text is passed through ControllaVirgola and then FormatNumber, which
                    ' writes it back with two decimals, e.g. 1500 becomes 1,500.00 or 1.500,00
                    ' depending on the current culture.
                    Dim testoImporto As String = AmountInCurrency.Text
                    ErrorHandling.ControllaVirgola(testoImporto)
                    AmountInCurrency.Text = FormatNumber(testoImporto, 2)
                    ' A rate can only be computed with a valid date, so an invalid Iddate sends
                    ' focus there and skips the calculation.
                    If Not IsDate(Iddate.Text) Then
                        Iddate.Focus()
                    Else
                        ' Check1 picks the calculation: when checked, Calcola_Lifo runs; otherwise
                        ' Calcola_Tasso runs.
                        If (Check1.CheckState = System.Windows.Forms.CheckState.Checked) Then
                            Calcola_Lifo()
                        Else
                            Calcola_Tasso()
                        End If

                        ' The amount is checked again after the calculation, because focus moves
                        ' on to NetTransferred only if IsNothing.IsNt still returns False for it.
                        If IsNothing.IsNt(AmountInCurrency.Text) Then
                            AmountInCurrency.Focus()
                        Else
                            NetTransferred.Focus()
                        End If
                    End If
                End If

            Else
                With AmountInCurrency
                    Call .Select(0, Len(.Text))
                End With
                AmountInCurrency.Focus()

            End If

        End If
        ' The key is handed back as received; Handled is set only when the code is 0, which
        ' suppresses it.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry means the first keystroke replaces the old charges rather
    ''' than adding to them.
    ''' </summary>
    Private Sub Bankcharges_Enter(eventSender As Object, eventArgs As EventArgs) Handles Bankcharges.Enter
        With Bankcharges
            Call .Select(0, Len(.Text))
        End With
        Bankcharges.Focus()
    End Sub

    Private Sub Bankcharges_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Bankcharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter or Tab, numeric charges are reformatted to two decimals, and anything else is
        ' reset to 0 formatted the same way; either way focus moves to received.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Bankcharges.Text) Then
                Dim testoSpese As String = Bankcharges.Text
                ErrorHandling.ControllaVirgola(testoSpese)
                Bankcharges.Text = FormatNumber(testoSpese, 2)
                received.Focus()
            Else
                Bankcharges.Text = FormatNumber(0, 2)
                received.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Normalises the charges again on leaving, so a value typed without Enter is still formatted;
    ''' non-numeric input becomes the literal "0,00" with a comma separator.
    ''' </summary>
    Private Sub Bankcharges_Leave(eventSender As Object, eventArgs As EventArgs) Handles Bankcharges.Leave
        If IsNumeric(Bankcharges.Text) Then
            Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
        Else
            Bankcharges.Text = "0,00"
        End If

        ' The rate is recomputed on every leave of this field, whatever changed, so ExchangeRate_C
        ' and xRate_C always follow the current gross and converted amounts.
        If IsNumeric(CambiatiInforEuro.Text) And IsNumeric(Grossbirr.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            ' Rate is gross over converted, rounded to 6 places: 1000 / 25 gives 40.000000. Both
            ' fields must hold numbers here, and a zero converted amount gives the rate 1.
            xRate_C = Math.Round(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6)
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        Else
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If

    End Sub

    Private Sub CambiatiInforEuro_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles CambiatiInforEuro.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps the modifier flags above the low 16 bits, so dividing by &H10000 leaves 0
        ' only when no Shift, Ctrl or Alt is held; Shift+F10 gives 1 and is ignored.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Under On Error Resume Next, a field that fails to parse makes its statement be skipped,
        ' and the old text stays in place.
        On Error Resume Next
        If KeyCode = System.Windows.Forms.Keys.F10 And Shift = 0 Then
            ' F10 fills the converted amount by calling CambiUtilizza.Cambio with the currency
            ' text, the gross amount and the date, then sets the difference to net minus
            ' converted, e.g. 1000 - 980 = 20.00.
            CambiatiInforEuro.Text = FormatNumber(CambiUtilizza.Cambio((DataCombo2.Text), CDbl(Grossbirr.Text) + 0, Iddate.Text), 2)
            DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
        End If
    End Sub

    Private Sub Check1_Click(eventSender As Object, eventArgs As EventArgs) Handles Check1.Click
        ' Checked turns the three amount fields white; unchecked gives them the &HC0FFFF tint.
        ' ReadOnly is False in both branches, so the fields stay editable either way and only the
        ' colour changes.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            NetTransferred.ReadOnly = False
            NetTransferred.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DcProgetto.Focus()

        Else
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            NetTransferred.ReadOnly = False
            NetTransferred.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            On Error Resume Next
            DcProgetto.Focus()
        End If


    End Sub

    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Return
        End If
        ' The chosen project id is stored in C_ProgettoRendiconto, which the leave, site and date
        ' handlers read later.
        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        ' C_progetto_Crendiconto_C takes the project only when IsNothing.IsNt returns True for it,
        ' so a value it already holds is kept.
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            C_progetto_Crendiconto_C = C_ProgettoRendiconto
        End If

        DiffCambioCambiati.ReadOnly = False
        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        CambiatiInforEuro.ReadOnly = False
        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)

        ' Project ids above 10000001 take their site from Sede_progetto, the site combo gets the
        ' &HC0FFFF tint, and focus skips past it; other ids use Id_SedeGlobale and leave the site
        ' combo white for the user to choose.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            ' The administrative site defaults to the project's site only when IsNothing.IsNt
            ' returns True for it, so an administrative site chosen earlier survives a project
            ' change.
            If IsNothing.IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeC
            End If

            If Not IsNothing.IsNt(C_SedeC) Then
                If (IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC)) Then
                    C_SedeAmm = C_SedeC
                End If
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            ' When UsaSedeAmm returns True, ComboSedeAmm is shown and takes focus; otherwise entry
            ' jumps to the currency combo DataCombo1.
            If UsaSedeAmm() Then
                ComboSedeAmm.Visible = True
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        Else
            C_SedeC = Id_SedeGlobale
            If Not IsNothing.IsNt(C_SedeC) Then
                If (IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC)) Then
                    C_SedeAmm = C_SedeC
                End If
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        End If
    End Sub

    Private Sub DcProgetto_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcProgetto.Enter
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Return
        End If
        ' The date is passed as both bounds of ControllaDate together with the current project and
        ' global site; a False result shows S_WrongDate and sends the user back to the date before
        ' any project can be picked.
        If (ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False) Then
            MsgBox(S_WrongDate, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle))
            Iddate.Focus()
            Return
        End If
        ' C_SedeC is cleared to 0 on each entry, so the leave and selection handlers that follow
        ' work it out again for the chosen project.
        C_SedeC = 0
        With DcProgetto
            Call .Select(0, Len(DcProgetto.Text))
        End With

    End Sub

    Private Sub DcProgetto_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcProgetto.KeyPress
        If (Asc((e.KeyChar)) = 13) Then

            ' Enter with no project (IsNothing.IsNt returns True) leaves focus here.
            If IsNothing.IsNt(C_ProgettoRendiconto) Then
                Return
            End If
            On Error Resume Next
            ComboSede.Focus()
        End If
    End Sub

    Private Sub DcProgetto_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProgetto.KeyUp
        ' F8 reloads both project combos with the same query: only projects whose short title
        ' contains the typed text and that are not closed (chiuso 0 or null). The typed text goes
        ' through Controlla_Likestringa before it is put inside the LIKE pattern.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            Call CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next

            ' Reloading replaces the list, so the combo text is set back to the title of the
            ' project already held in C_ProgettoRendiconto.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                Call .Select(0, Len(.Text))
            End With
        End If
        ' F9 reloads both combos with every project, closed ones included, in title order.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            Call CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next

            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                Call .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub DcProgetto_Leave(eventSender As Object, eventArgs As EventArgs) Handles DcProgetto.Leave
        ' All the setup below runs only when a project is set; Visualizza and the focus choice at
        ' the end run on every leave.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then


            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            If IsNothing.IsNt(C_sede_1) Then
                C_sede_1 = Id_SedeGlobale
            End If

            ' Picks the site: ids above 10000001 use Sede_progetto; exactly 10000001 uses
            ' Id_SedeGlobale, but only when IsNothing.IsNt returns True for C_SedeC, so a site the
            ' user already chose is kept.
            If C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            ElseIf C_ProgettoRendiconto = 10000001 And IsNothing.IsNt(C_SedeC) Then
                C_SedeC = Id_SedeGlobale
            End If
            If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ' The transfer and compensation account ids are refreshed here; C_idgruppo3 is the
            ' account linked to the transfer account, and Combo4 shows that account's name joined
            ' to its report code.
            C_ContoTransfers = F_ContoTransfers()

            C_ContoCompensazioni = F_ContoCompensazioni()
            C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
            Combo4.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoTransfers)

            ' The AppStarting cursor shows while DataCombo1 is reloaded with the currencies for
            ' the chosen site; the stored currency ids are then shown again by their descriptions.
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Call CaricaCB(DataCombo1, StringaCaricaValute(C_SedeC), "descrizione", "id")
            ' From here to the end of the procedure, errors are skipped, so a failed lookup leaves
            ' the combo text unchanged and the cursor still gets reset.
            On Error Resume Next
            If Not IsNothing.IsNt(C_ValutaC) Then
                DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
            If Not IsNothing.IsNt(C_ValutaSC) Then
                DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            End If
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Call Visualizza()

        ' Project 10000001 returns the user to a white, editable site combo; any other project
        ' tints it and moves on to the administrative site when it is visible, or else to
        ' DataCombo1.
        If C_ProgettoRendiconto = 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If

        End If
    End Sub

    Private Sub DCBanca1_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCBanca1.Enter
        With DCBanca1
            Call .Select(0, Len(DCBanca1.Text))
        End With
    End Sub

    Private Sub DCBanca1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If (DCBanca1.SelectedValue Is Nothing) Then Return
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)

        ' Choosing a bank stores its account and the account linked to it, C_idgruppo2, before
        ' focus moves on to Descrizione.
        C_idgruppo2 = Conto_Collegato(C_contobanca)
        Descrizione.Focus()
    End Sub

    Private Sub DCBanca1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCBanca1.KeyPress
        If (Asc((e.KeyChar)) = 13 Or Asc((e.KeyChar)) = 9) Then
            ' Enter or Tab with no bank account (IsNothing.IsNt returns True) keeps focus on the
            ' bank combo.
            If IsNothing.IsNt(C_contobanca) Then Return
            Descrizione.Focus()
        End If
    End Sub

    Private Sub ComboSede_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSede.Enter
        ' For projects above 10000001, the site comes from the project, and entering the combo
        ' passes focus straight on, so the user cannot pick a different site here.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then

            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) = True Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not IsNothing.IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
            End If
        Else
            ' Otherwise the global site fills in only when IsNothing.IsNt returns True for
            ' C_SedeC, so a site the user already chose is kept and both combos are refreshed.
            If IsNothing.IsNt(C_SedeC) Then
                C_SedeC = Id_SedeGlobale
                If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                    C_SedeAmm = C_SedeC
                End If
            End If

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Return
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ' The administrative site follows the chosen site only when IsNothing.IsNt returns True
        ' for it, and Visualizza then refreshes the view for the new site.
        If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) = True Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        If Not IsNothing.IsNt(C_SedeC) Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
        End If
        Visualizza()
    End Sub

    Private Sub ComboSede_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboSede.KeyPress
        If (Asc((e.KeyChar)) = 13 Or Asc((e.KeyChar)) = 9) Then
            ' Enter or Tab repeats the selection logic, but Visualizza runs only when
            ' IsNothing.IsNt returns False for C_SedeC.
            If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) = True Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not IsNothing.IsNt(C_SedeC) Then

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
                Visualizza()
            End If

        End If
    End Sub

    Private Sub ComboSede_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles ComboSede.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then
            VisualizzaFiltra()
        End If
    End Sub

    ''' <summary>
    ''' Visualizza also runs on leave, so the view updates even when the site was set without a
    ''' committed selection.
    ''' </summary>
    Private Sub ComboSede_Leave(eventSender As Object, eventArgs As EventArgs) Handles ComboSede.Leave
        Call Visualizza()
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Return
        ' Changing the administrative site refreshes the view and then moves on to the currency
        ' combo.
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        Visualizza()
        DataCombo1.Focus()
    End Sub

    Private Sub ComboSedeAmm_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSedeAmm.Enter
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub
End Class
