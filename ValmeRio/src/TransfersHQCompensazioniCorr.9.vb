' Drives the data entry of one transfer compensation form, moving focus from project to office,
' currency, amounts, bank and expense account as the user confirms each field with Enter or Tab.
' The shared form-level values C_progetto_Crendiconto_C, C_SedeCompetenza_C, C_SedeAmm1 and
' C_ContoSpese_C are set by one handler and read by the next, so the order in which the fields are
' visited matters. Project values above 10000001 take their office from Sede_progetto, while lower
' ones fall back to Sede_Passaggio. Amount fields are reformatted to two decimals on confirm or
' exit, and the two exchange-rate boxes are recomputed from them with six decimals.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach to these controls; received and
    ''' ExchangeRate_C are filled by the Received_Enter handler.
    ''' </summary>
    Public WithEvents ExchangeRate_C As System.Windows.Forms.TextBox
    Public WithEvents received As System.Windows.Forms.TextBox
    Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox

    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
        ' Key codes 13 and 9 are Enter and Tab, the confirm keys used by every KeyPress handler
        ' here.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            On Error Resume Next
            ' Refreshes C_idgruppo1_C from the chosen expense account before moving on, so later
            ' steps see the group linked to that account.
            C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)
            ' DcDCambio is unlocked when an expense account is set, or when Bankcharges is empty;
            ' with charges present and no account, focus stays here.
            If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then
                DcDCambio.Enabled = True
                DcDCambio.Focus()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Shift+B, Shift+F and Shift+R reload the expense account list in three ways: labels led by
    ''' the account code, labels led by the name, or the standard list from Carica_Conti_C.
    ''' </summary>
    Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
        If (eventArgs.Shift) And (eventArgs.KeyCode = Keys.B) Then
            ' Excludes accounts whose ContoReport ends in .0 or .00; it is spliced inside the
            ' WHERE parentheses, so it only applies when a project is set.
            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " contoreport + ' ' + NomeConto  as NomeConto,"
            TblInput = TblInput & " contoreport,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            ' Without a project, no WHERE clause is added and every account joined to gruppicoge
            ' is listed.
            If Not IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"

            End If


            TblInput = TblInput & " ORDER BY contoreport + ' ' + NomeConto  "


            ' The combo shows the NomeConto alias built above and returns idconto as its value, so
            ' the label order changes while the selected id stays the same.
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next

        End If
        If (eventArgs.Shift) And (eventArgs.KeyCode = Keys.F) Then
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
            If Not IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"

            End If


            ' After this reload the text of the current account is restored in name-then-code
            ' form, matching the new labels; the Shift+B branch does not restore it.
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
            If Not IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

            End If
        End If
        If (eventArgs.Shift) And (eventArgs.KeyCode = Keys.R) Then

            Carica_Conti_C()

            If Not IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

            End If
        End If

    End Sub

    Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter
        ' Projects above 10000001 take their C_SedeCompetenza_C from the project itself, and
        ' C_SedeAmm1 copies it only if still empty, so a value the user already chose is kept.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
        Else
            ' For other projects Sede_Passaggio is only a default, used when no C_SedeCompetenza_C
            ' has been set.
            If IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Sede_Passaggio

                If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                    C_SedeAmm1 = C_SedeCompetenza_C

                End If
            End If
        End If
        ' Both combos are refilled from the shared values on every entry, so they show what the
        ' variables hold even if the text was edited earlier.
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        With ComboSede1
            ComboSede1.Select(0, Len(ComboSede1.Text))
        End With
    End Sub
    Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede1.SelectionChangeCommitted
        If ComboSede1.SelectedValue Is Nothing Then Exit Sub

        ' The committed item's value becomes the new C_SedeCompetenza_C; the displayed text is
        ' copied from the item so it matches the value.
        C_SedeCompetenza_C = CDbl(ComboSede1.SelectedValue)
        ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)

        If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
            C_SedeAmm1 = C_SedeCompetenza_C
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

        End If

        If Not IsNt(C_SedeCompetenza_C) Then
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

            ' UsaSedeAmm decides whether the administrative office combo is part of the path; if
            ' not, focus skips straight to the currency combo DataCombo2.
            If Not UsaSedeAmm() Then
                DataCombo2.Focus()

            Else
                ComboSedeAmm1.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as SelectionChangeCommitted, but triggered by Enter or Tab on whatever value is
    ''' already set, without reading SelectedValue.
    ''' </summary>
    Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

            End If
            If Not IsNt(C_SedeCompetenza_C) Then
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

                If Not UsaSedeAmm() Then
                    DataCombo2.Focus()

                Else
                    ComboSedeAmm1.Focus()
                End If
            End If

        End If

    End Sub
    Private Sub DcProgetto1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto1.SelectionChangeCommitted

        If DcProgetto1.SelectedValue Is Nothing Then Exit Sub

        C_progetto_Crendiconto_C = CDbl(DcProgetto1.SelectedValue)
        DcProgetto1.Text = DcProgetto1.GetItemText(DcProgetto1.SelectedItem)

        ' For projects above 10000001 the office comes from the project, so ComboSede1 is skipped
        ' and the handler exits before the currency text is refreshed.
        If C_progetto_Crendiconto_C > 10000001 Then
            Carica_Conti_C()
            If UsaSedeAmm() Then
                ComboSedeAmm1.Focus()
            Else
                DataCombo2.Focus()
            End If
            Exit Sub
        Else
            ComboSede1.Focus()


        End If
        Carica_Conti_C()

        If Not IsNt(C_ValutaC) Then
            DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        End If
    End Sub
    Private Sub DcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Enter
        ' On first entry the project is seeded from C_ProgettoRendiconto and the text from
        ' DcProgetto, then both are normalised by the lookup below.
        If IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto1.Text = DcProgetto.Text
            C_progetto_Crendiconto_C = C_ProgettoRendiconto
        End If

        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)

        With DcProgetto1
            DcProgetto1.Select(0, Len(DcProgetto1.Text))
        End With
    End Sub
    Private Sub DcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto1.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            ' Focus is moved before Carica_Conti_C runs here, the reverse of the
            ' SelectionChangeCommitted handler; the outcome for the account list is the same in
            ' both branches.
            If (C_progetto_Crendiconto_C > 10000001) Then
                If UsaSedeAmm() Then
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

        ' Nothing is derived until a project is chosen; the steps below fill both office values,
        ' reload currencies and validate the date, in that order.
        If IsNt(C_progetto_Crendiconto_C) Then Exit Sub

        If IsNt(C_SedeCompetenza_C) Then
            C_SedeCompetenza_C = Sede_Passaggio
        End If

        If C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            If IsNt(C_SedeAmm1) Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If
        Else

            ' This branch checks C_ProgettoRendiconto, not the project just chosen in DcProgetto1.
            If C_ProgettoRendiconto = 10000001 And IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Sede_Passaggio

            End If
        End If

        If IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = C_SedeCompetenza_C
        End If

        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

        Me.Cursor = Windows.Forms.Cursors.AppStarting

        ' On Error Resume Next stays in force for the rest of this procedure, so a failing load or
        ' date conversion continues with the next statement instead of raising.
        On Error Resume Next

        CaricaCB(DataCombo2, StringaCaricaValute(C_SedeC), "descrizione", "id")
        ' For project 10000001 the currency list is loaded a second time with
        ' StringaCaricaValute(1), replacing the list built from C_SedeC.
        If C_progetto_Crendiconto_C = 10000001 Then CaricaCB(DataCombo2, StringaCaricaValute(1), "descrizione", "id")
        On Error Resume Next


        Me.Cursor = Windows.Forms.Cursors.Default

        ' The text is cleared first so a currency that is not in the reloaded list does not remain
        ' displayed.
        DataCombo2.Text = ""
        If Not IsNt(C_ValutaC) Then
            DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        End If

        ' A false result from DataDefinitivaLeggi sends the user back to the date without a
        ' message; DataDefinitivaProgetto failing also shows S_WrongDate.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
        Else
            Iddate.Focus()
            Exit Sub
        End If

        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If


    End Sub
    Private Sub NetTransferred_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 leaves only the modifier bits, so Shift = 0 means no Shift,
        ' Ctrl or Alt is held.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Code 120 is F9 and fills the amount from CambioUIC; code 121 (F10) below uses Cambio
        ' instead. Both require C_ValutaSC above 1001, while 1001 copies the amount unchanged.
        If KeyCode = 120 And Shift = 0 Then
            If Not (IsNt(AmountInCurrency.Text)) And C_ValutaSC > 1001 Then
                NetTransferred.Text = CambioUIC((DataCombo1.Text), (AmountInCurrency.Text), Iddate.Text)
            ElseIf Not (IsNt(AmountInCurrency.Text)) And C_ValutaSC = 1001 Then
                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)
            End If

        End If

        'Aiuta per l'introduzione del cambio (quello al tasso di cambio del BOT)

        If KeyCode = 121 And Shift = 0 Then
            If Not (IsNt(AmountInCurrency.Text)) And C_ValutaSC > 1001 Then
                NetTransferred.Text = Cambio((DataCombo1.Text), (AmountInCurrency.Text), Iddate.Text)
            ElseIf Not (IsNt(AmountInCurrency.Text)) And C_ValutaSC = 1001 Then
                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)
            End If

        End If

    End Sub
    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        With NetTransferred
            NetTransferred.Select(0, Len(NetTransferred.Text))
        End With
    End Sub
    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Non-numeric text keeps focus with everything selected; numeric text is passed
            ' through ControllaVirgola and shown with two decimals.
            If (IsNumeric(NetTransferred.Text)) Then
                If IsNt(NetTransferred.Text) Then
                    NetTransferred.Focus()
                Else
                    Dim stringavaloreeuro1d As String
                    stringavaloreeuro1d = NetTransferred.Text
                    Call ControllaVirgola(stringavaloreeuro1d)
                    NetTransferred.Text = FormatNumber(stringavaloreeuro1d, 2)

                    If Not (IsDate(Iddate.Text)) Then
                        Iddate.Focus()
                    Else
                        If IsNt(NetTransferred.Text) Then
                            NetTransferred.Focus()
                        Else


                            ' Once a valid net amount is confirmed, DiffCambioCambiati and
                            ' CambiatiInforEuro become editable and get a white background
                            ' (&HFFFFFF).
                            DiffCambioCambiati.ReadOnly = False
                            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                            CambiatiInforEuro.ReadOnly = False
                            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)

                            If Not (IsNt(AmountInCurrency.Text)) And Not (IsNt(NetTransferred.Text)) Then
                                ' The rate is the foreign amount per unit of net amount, rounded
                                ' to six places: for example 1000 / 800 gives 1.25, shown as
                                ' 1.250000.
                                ExchangeRate.Text = FormatNumber(System.Math.Round(AmountInCurrency.Text / NetTransferred.Text, 6), 6)
                            Else
                                ExchangeRate.Text = FormatNumber(0, 6)

                            End If
                            DCBanca1.Focus()
                        End If
                    End If
                End If
            Else
                With NetTransferred
                    NetTransferred.Select(0, Len(NetTransferred.Text))
                End With
                NetTransferred.Focus()
            End If
        End If
        ' KeyChar is written back unchanged; Handled is set only if KeyAscii were zero.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    Private Sub NetTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Leave

        ' Unlike the KeyPress path, leaving the field also recomputes the rate but shows 0 with
        ' six decimals when either amount is empty or not numeric.
        If Not (IsNt(AmountInCurrency.Text)) And Not (IsNt(NetTransferred.Text)) And IsNumeric(AmountInCurrency.Text) And IsNumeric(NetTransferred.Text) Then
            ExchangeRate.Text = FormatNumber(System.Math.Round(AmountInCurrency.Text / NetTransferred.Text, 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(0, 6)

        End If
    End Sub

    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter
        If Not (IsNumeric(grossbirr.Text)) Then
            grossbirr.Text = "0,00"
        End If

        If Not (IsNumeric(grossbirr.Text)) Then
            grossbirr.Text = "0,00"
        End If

        If Not (IsNumeric(Bankcharges.Text)) Then
            Bankcharges.Text = "0,00"
        End If

        ' The received amount is gross minus charges, e.g. 26000 - 150 = 25850, shown with two
        ' decimals; the checks above put 0,00 into either field that is not numeric before
        ' subtracting.
        received.Text = FormatNumber(grossbirr.Text - Bankcharges.Text, 2)

        ' AndAlso keeps CDbl from being reached when CambiatiInforEuro is empty.
        If Not (IsNt(CambiatiInforEuro.Text)) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            Dim ValoreCambio As Double
            ' This rate divides the gross amount by the exchanged amount, e.g. 26000 / 1000 gives
            ' 26.000000. An empty or zero exchanged amount shows a rate of 1.
            ValoreCambio = grossbirr.Text / CambiatiInforEuro.Text
            ExchangeRate_C.Text = FormatNumber(ValoreCambio, 6)
        Else
            ExchangeRate_C.Text = FormatNumber(1, 6)
        End If

        With received
            received.Select(0, Len(received.Text))
        End With
    End Sub
    Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If (IsNumeric(received.Text)) Then
                ' A received amount of zero keeps focus here; any other number is passed through
                ' ControllaVirgola, shown with two decimals, and focus moves to DcBanca2.
                If (received.Text) = 0 Then
                    received.Focus()
                Else
                    Dim stringavalorereceived As String
                    stringavalorereceived = received.Text
                    Call ControllaVirgola(stringavalorereceived)
                    received.Text = FormatNumber(stringavalorereceived, 2)
                    DcBanca2.Focus()
                End If
            Else
                ' Non-numeric input is selected in full so the next keystroke replaces it.
                With received
                    received.Select(0, Len(received.Text))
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
        If Not (IsNt(received.Text)) And IsNumeric(received.Text) Then
            ' The field always leaves with a two-decimal number, and empty or non-numeric becomes 0.
            received.Text = FormatNumber(received.Text, 2)
        Else
            received.Text = FormatNumber(0, 2)
        End If
    End Sub

End Class
