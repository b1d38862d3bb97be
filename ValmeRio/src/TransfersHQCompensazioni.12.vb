' Code-behind for a transfer and compensation form: it loads the expense-account list, derives the
' competence and administrative sites from the chosen project, reloads the currency list, and
' turns typed amounts into formatted figures and exchange rates. The handlers share form-level
' state, chiefly C_progetto_Crendiconto_C, C_SedeCompetenza_C and C_SedeAmm1, so a project chosen
' in DcProgetto1 drives the site defaults filled later by the site combos. Enter handlers select
' the whole field text, and Enter or Tab key presses validate the field and move focus on to the
' next control.
Option Strict Off
Option Explicit On
Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
' Any error raised before the Resume Next lines below jumps to the label at the end, so the
' handler ends silently.
On Error GoTo Lbl_ErrorHandler
        ' Shift+B lists accounts as code then name, ordered by code; Shift+F below uses name then
        ' code; Shift+R reloads through Carica_Conti_C.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            ' Stringa drops accounts whose ContoReport ends in ".0" or ".00". It is added inside
            ' the project filter, so with no project set there is no WHERE clause and those
            ' accounts stay listed.
            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " contoreport + ' ' + NomeConto  as NomeConto,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            If Not IsNothing.IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                ' The project id is concatenated straight into the SQL text, closing the
                ' parenthesis after the Stringa exclusions.
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  contoreport + ' ' + NomeConto  "

            ' The query is passed to CaricaCB with the column names NomeConto and idconto.
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            ' From here on an error no longer jumps to the label; execution goes on with the next
            ' statement.
            On Error Resume Next
        End If

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            If Not IsNothing.IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
            ' After the reload the chosen expense account, if one is stored, is shown again with
            ' the same name-then-code label the list now uses.
            If Not IsNothing.IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
        End If
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            Carica_Conti_C()
            If Not IsNothing.IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
        End If
Exit Sub
Lbl_ErrorHandler:
    End Sub

    Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter
        ' Only project ids above 10000001 derive their competence site from Sede_progetto; any
        ' other case falls back to Id_SedeGlobale when no site is set.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001.0# Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            ' The administrative site is only defaulted to the competence site when it is still
            ' empty, so a site already chosen is kept.
            If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
        Else
            If IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Id_SedeGlobale
                If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then
                    C_SedeAmm1 = C_SedeCompetenza_C
                End If
            End If
        End If
        ' Both combos are redisplayed from the stored ids by looking up the città column of
        ' elencosedi.
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        With ComboSede1
            .Select(0, Len(ComboSede1.Text))
        End With
    End Sub

    Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede1.SelectionChangeCommitted
        If ComboSede1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The stored competence site comes from the selected value, and the visible text is reset
        ' to the item's display text.
        C_SedeCompetenza_C = ComboSede1.SelectedValue
        ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)

        If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then
            C_SedeAmm1 = C_SedeCompetenza_C
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        End If

        ' Focus moves to the administrative-site combo only when UsaSedeAmm() returns True;
        ' otherwise it skips straight to the currency combo DataCombo2.
        If Not IsNothing.IsNt(C_SedeCompetenza_C) Then
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            If UsaSedeAmm() = True Then
                ComboSedeAmm1.Focus()
            Else
                DataCombo2.Focus()
            End If
        End If
    End Sub

    Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) applies the same defaulting and focus move as a committed
        ' selection, using whatever competence site is already stored.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
            If Not IsNothing.IsNt(C_SedeCompetenza_C) Then
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm1.Focus()
                Else
                    DataCombo2.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DcProgetto1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto1.SelectionChangeCommitted
        If DcProgetto1.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_progetto_Crendiconto_C = DcProgetto1.SelectedValue
        DcProgetto1.Text = DcProgetto1.GetItemText(DcProgetto1.SelectedItem)

        ' Both branches reload the accounts for the new project. Above 10000001 the site comes
        ' from the project, so focus moves past the site combo; otherwise the user is sent to
        ' ComboSede1 to pick it.
        If C_progetto_Crendiconto_C > 10000001.0# Then
            Carica_Conti_C()
            If UsaSedeAmm() = True Then
                ComboSedeAmm1.Focus()
            Else
                DataCombo2.Focus()
            End If
        Else
            ComboSede1.Focus()
            Carica_Conti_C()
        End If
    End Sub

    Private Sub DcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Enter
        ' With no project yet, the field starts from DcProgetto and C_ProgettoRendiconto, then
        ' shows the stored project's titolobreve.
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto1.Text = DcProgetto.Text
            C_progetto_Crendiconto_C = C_ProgettoRendiconto
        End If

        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
        With DcProgetto1
            .Select(0, Len(DcProgetto1.Text))
        End With
    End Sub

    Private Sub DcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter or Tab the accounts are reloaded and focus goes on by the same 10000001 rule as
        ' a committed selection.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If C_progetto_Crendiconto_C > 10000001.0# Then
                If UsaSedeAmm() = True Then
                    ComboSedeAmm1.Focus()
                Else
                    DataCombo2.Focus()
                End If

                Carica_Conti_C()
            Else
                ComboSede1.Focus()
                Carica_Conti_C()
            End If
        End If
    End Sub

    Private Sub DcProgetto1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Leave
        ' Nothing is derived while no project is set.
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            Exit Sub
        End If

        If IsNothing.IsNt(C_SedeCompetenza_C) Then
            C_SedeCompetenza_C = Id_SedeGlobale
        End If
        ' Above 10000001 the project's own site replaces whatever competence site was there,
        ' including the Id_SedeGlobale default just set.
        If C_progetto_Crendiconto_C > 10000001.0# Then

            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)

            If IsNothing.IsNt(C_SedeAmm1) Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If
        Else

            If C_ProgettoRendiconto = 10000001.0# And IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Id_SedeGlobale
            End If
        End If
        ' The administrative site follows the competence site only while it is empty.
        If IsNothing.IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = C_SedeCompetenza_C
        End If

        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

        ' The AppStarting cursor is shown while the currency list loads and reset to Default
        ' afterwards.
        Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The currency list is built from C_SedeC; for project 10000001 exactly it is loaded again
        ' from StringaCaricaValute(1), replacing the first load.
        CaricaCB(DataCombo2, StringaCaricaValute(C_SedeC), "descrizione", "id")
        If C_progetto_Crendiconto_C = 10000001.0# Then
            CaricaCB(DataCombo2, StringaCaricaValute(1), "descrizione", "id")
        End If
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        ' The currency choice is cleared and C_ValutaC reset to 0, so a currency has to be picked
        ' again for the new project.
        DataCombo2.Text = ""

        C_ValutaC = 0

        Id_Progetto = C_progetto_Crendiconto_C

        ' The date in Iddate is checked first with DataDefinitivaLeggi and then against
        ' C_ProgettoRendiconto. If the second check returns False, S_WrongDate is shown and focus
        ' returns to the date field.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) = True Then

            If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddate.Focus()
                Exit Sub
            Else

            End If
        Else

            ' When DataDefinitivaLeggi returns False, focus also goes back to the date field.
            Iddate.Focus()
        End If
    End Sub

    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        With NetTransferred
            .Select(0, Len(NetTransferred.Text))
        End With
    End Sub

    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter or Tab a numeric amount is normalized by ControllaVirgola and formatted to two
        ' decimals. If the date is not valid the date field gets focus; otherwise the two exchange
        ' fields are made editable and focus moves to DCBanca1.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(NetTransferred.Text) = True Then
                If IsNothing.IsNt(NetTransferred.Text) Then
                    NetTransferred.Focus()
                Else
                    Dim Testo As String = NetTransferred.Text
                    ControllaVirgola(Testo)
                    NetTransferred.Text = FormatNumber(Testo, 2)
                    If IsDate(Iddate.Text) = False Then
                        Iddate.Focus()
                    Else
                        If IsNothing.IsNt(NetTransferred.Text) Then
                            NetTransferred.Focus()

                        Else

                            DiffCambioCambiati.ReadOnly = False
                            ' &HFFFFFF is the OLE color for white, matching the field's editable
                            ' state.
                            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)

                            CambiatiInforEuro.ReadOnly = False
                            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                            DCBanca1.Focus()
                        End If
                    End If
                End If
            Else
                ' A non-numeric entry stays in the field with its text selected so it can be
                ' retyped.
                With NetTransferred
                    .Select(0, Len(NetTransferred.Text))
                End With
                NetTransferred.Focus()
            End If
        End If
        ' KeyAscii is not changed in this handler, so the typed character is passed through
        ' unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub NetTransferred_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier keys sit in KeyData above bit 16, so Shift is 0 only when no Shift, Ctrl or Alt
        ' is held. For example, Shift+F9 gives 0x10078 \ 0x10000 = 1, and the F9 branch is
        ' skipped.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            ' F9 converts AmountInCurrency with CambioUIC and F10 with Cambio, both using the
            ' currency text in DataCombo1 and the date in Iddate. When C_ValutaSC is exactly 1001
            ' the amount is copied as is; below 1001 nothing changes.
            If Not IsNothing.IsNt(AmountInCurrency.Text) And C_ValutaSC > 1001.0# Then
                NetTransferred.Text = CambioUIC((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text)
            ElseIf Not IsNothing.IsNt(AmountInCurrency.Text) And C_ValutaSC = 1001.0# Then
                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)

            End If
        End If
        If KeyCode = System.Windows.Forms.Keys.F10 And Shift = 0 Then
            If Not IsNothing.IsNt(AmountInCurrency.Text) And C_ValutaSC > 1001.0# Then
                NetTransferred.Text = Cambio((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text)
            ElseIf Not IsNothing.IsNt(AmountInCurrency.Text) And C_ValutaSC = 1001.0# Then
                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)

            End If
        End If
    End Sub

    Private Sub NetTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Leave
        If Not IsNothing.IsNt(AmountInCurrency.Text) And Not IsNothing.IsNt(NetTransferred.Text) And IsNumeric(AmountInCurrency.Text) And IsNumeric(NetTransferred.Text) Then
            ' The rate is the currency amount per net amount, rounded to six places. For example,
            ' 1000 / 800 gives 1.250000; missing or non-numeric inputs leave it at 1.
            ExchangeRate.Text = FormatNumber(System.Math.Round(CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text), 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(1, 6)

        End If

    End Sub

    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter
        ' Blank or non-numeric gross and charge fields are set to "0,00" first, so the subtraction
        ' below always has numbers.
        If IsNumeric(Grossbirr.Text) = False Then
            Grossbirr.Text = "0,00"
        End If
        If IsNumeric(Grossbirr.Text) = False Then
            Grossbirr.Text = "0,00"
        End If
        If IsNumeric(Bankcharges.Text) = False Then
            Bankcharges.Text = "0,00"
        End If
        ' The received amount is gross minus bank charges. For example, 1000,00 - 15,50 gives
        ' 984,50.
        received.Text = FormatNumber(CDbl(Grossbirr.Text) - CDbl(Bankcharges.Text), 2)

        If Not IsNothing.IsNt(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            ' The rate is gross per exchanged amount. For example, 5500 / 100 gives 55.000000.
            ' With nothing or zero exchanged it stays at 1.
            ExchangeRate_C.Text = FormatNumber(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6)
        Else
            ExchangeRate_C.Text = FormatNumber(1, 6)

        End If

        With received
            .Select(0, Len(received.Text))
        End With
    End Sub

    Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter or Tab a zero amount keeps focus here; any other number is normalized,
        ' formatted to two decimals and focus moves to DcBanca2.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(received.Text) = True Then
                If CDbl(received.Text) = 0 Then
                    received.Focus()
                Else
                    Dim Testo As String = received.Text
                    ControllaVirgola(Testo)
                    received.Text = FormatNumber(Testo, 2)
                    DcBanca2.Focus()
                End If

            Else

                ' A non-numeric entry is selected in full and the field keeps focus.
                With received
                    .Select(0, Len(received.Text))
                End With

                received.Focus()
            End If
        End If


        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave
        ' Leaving the field always leaves a 2-place number, and a blank or non-numeric entry becomes 0.
        If Not IsNothing.IsNt(received.Text) And IsNumeric(received.Text) Then
            received.Text = FormatNumber(received.Text, 2)
        Else
            received.Text = FormatNumber(0, 2)
        End If
    End Sub
End Class
