' Moves focus through the transfer form. Enter or Tab goes from received to DcBanca2, then to
' DcSpese (tied to Bankcharges), DcDCambio (tied to DiffCambioCambiati) and Command1, and an
' account step is skipped when IsNt holds for its amount box. Chosen accounts and sites are kept
' in the shared fields C_ContoSpese_C, C_ContoDiffC, C_SedeCompetenza_C and C_SedeAmm1, and later
' handlers test these to decide where focus goes next. Entering received recomputes it and the
' exchange rate from the amount boxes. Shift shortcuts on DcSpese reload its account list in
' different orders.
Partial Friend Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When IsNt holds for Bankcharges, leaving DcBanca2 goes to DcSpese. DcSpese_Enter then checks
    ''' the same condition and passes focus on to DcDCambio, so the charge account step is skipped.
    ''' </summary>
    Private Sub DCBanca2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca2.Leave

        If IsNt(Bankcharges.Text) Then

            DcSpese.Focus()

        End If

    End Sub

    Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress

        ' Codes 13 and 9 are Enter and Tab, the two keys used throughout the form to advance.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            DcSpese.Focus()
        End If

    End Sub

    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then Exit Sub
        C_ContoSpese_C = DcSpese.SelectedValue
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)

        ' VB Or evaluates both sides. Focus moves on once an account is stored, or when there are
        ' no charges to assign one to.
        If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then

            DcDCambio.Focus()

        End If

    End Sub

    Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter

        If IsNt(Bankcharges.Text) Then

            ' Command1 is enabled here because skipping the charge account may leave only the
            ' exchange-difference step before confirming.
            Command1.Enabled = True

            DcDCambio.Focus()

        End If

        ' This runs even after focus has been sent away. It selects all the text so that typing
        ' replaces the current entry.
        DcSpese.Select(0, Len(DcSpese.Text))
    End Sub

    Private Sub DcDCambio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDCambio.Enter
        With DcDCambio

            DcDCambio.Select(0, Len(DcDCambio.Text))
        End With
    End Sub

    Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted

        If DcDCambio.SelectedValue Is Nothing Then Exit Sub
        C_ContoDiffC = DcDCambio.SelectedValue
        DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)

        ' The same rule as for DcSpese: advance when an account is stored or DiffCambioCambiati
        ' needs none.
        If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then

            Command1.Enabled = True
            Command1.Focus()

        End If

    End Sub

    Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            ' From here on, a runtime error in this handler is skipped and execution continues
            ' with the next line.
            On Error Resume Next

            If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then

                Command1.Enabled = True
                Command1.Focus()
            End If

        End If

    End Sub

    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next

            If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then
                ' DcDCambio is enabled first because Focus does nothing on a disabled control.
                DcDCambio.Enabled = True
                DcDCambio.Focus()

            End If

        End If

    End Sub

    Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp

        ' Shift+B reloads the list labelled report code first. Shift+F labels it name first.
        ' Shift+R reloads through Carica_Conti_C.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then

            ' Stringa drops accounts whose ContoReport ends in .0 or .00. It sits inside the WHERE
            ' parentheses, so it only applies when a project is set.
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

            If Not IsNt(C_progetto_Crendiconto_C) Then
                TblInput = TblInput & " WHERE "
                ' For example, project 10000005 gives WHERE (conti.idprogetto = 10000005 and not
                ' (ContoReport like '%.0') and not (ContoReport like '%.00')).
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  contoreport + ' ' +  NomeConto "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next

        End If

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then

            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
            TblInput = TblInput & " contoreport,"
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
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next

            If Not IsNt(C_ContoSpese_C) Then

                ' After the reload the stored account is shown again, using the same
                ' name-then-code text as the new list items.
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

            End If

        End If

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then

            Carica_Conti_C()
            If Not IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If

        End If

    End Sub

    Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter

        ' Only project ids above 10000001 take the competence site from Sede_progetto. For
        ' example, 10000002 does, while 10000001 falls to the Sede_Passaggio branch.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            ' The administrative site is filled from the competence site only when it is still
            ' IsNt, so an earlier choice survives.
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

            End If

        Else
            If IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Sede_Passaggio
                If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                    C_SedeAmm1 = C_SedeCompetenza_C
                End If

            End If

        End If
        ' Both combo texts are reloaded from elencosedi whichever branch ran, so they match the
        ' stored ids.
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)

        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        With ComboSede1

            ComboSede1.Select(0, Len(ComboSede1.Text))
        End With

    End Sub

    Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede1.SelectionChangeCommitted

        If ComboSede1.SelectedValue Is Nothing Then Exit Sub
        ' Keeps C_SedeCompetenza_C in step with the committed selection before the admin-site
        ' default is applied.
        C_SedeCompetenza_C = ComboSede1.SelectedValue
        ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)
        If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
            C_SedeAmm1 = C_SedeCompetenza_C
        End If
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

        If Not IsNt(C_SedeCompetenza_C) Then

            ' UsaSedeAmm decides whether the admin-site combo is a stop in the sequence or is
            ' skipped for DataCombo2.
            If UsaSedeAmm Then

                ComboSedeAmm1.Focus()

            Else
                DataCombo2.Focus()

            End If

        End If

    End Sub

    Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Repeats the commit logic for keyboard users, so pressing Enter or Tab without
            ' choosing from the list still copies the site.
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If

            If Not IsNt(C_SedeCompetenza_C) Then
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

                If UsaSedeAmm Then

                    ComboSedeAmm1.Focus()

                Else
                    DataCombo2.Focus()

                End If

            End If

        End If

    End Sub

    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter

        If Not IsNumeric(grossbirr.Text) Then grossbirr.Text = "0,00"

        If Not IsNumeric(grossbirr.Text) Then grossbirr.Text = "0,00"
        ' Non-numeric gross or charges count as zero so that CDbl below does not fail.
        If Not IsNumeric(Bankcharges.Text) Then Bankcharges.Text = "0,00"
        ' For example, gross 1000 minus charges 25 gives received 975 with two decimals.
        received.Text = FormatNumber(CDbl(grossbirr.Text) - CDbl(Bankcharges.Text), 2)

        If IsNumeric(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then

            ' The rate is gross over the euro amount to six decimals. For example, 1000 / 20 gives
            ' 50.000000. The zero test prevents division by zero.
            ExchangeRate_C.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6)

        Else
            ' With no usable converted euro amount entered, the rate defaults to 1.
            ExchangeRate_C.Text = FormatNumber(1, 6)

        End If
        With received
            received.Select(0, Len(received.Text))
        End With
    End Sub

    Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNumeric(received.Text) Then

                ' A zero amount keeps focus here, so the user cannot advance past an empty
                ' transfer.
                If CDbl(received.Text) = 0 Then

                    received.Focus()
                Else
                    Dim TestoRicevuto As String = received.Text
                    ControllaVirgola(TestoRicevuto)

                    ' The box is rebuilt from TestoRicevuto, the string handed to
                    ' ControllaVirgola, not read again from received.
                    received.Text = FormatNumber(TestoRicevuto, 2)

                    DcBanca2.Focus()

                End If

            Else
                With received
                    received.Select(0, Len(received.Text))
                End With
                received.Focus()
            End If
        End If

        ' KeyChar is written back from KeyAscii. A zero KeyAscii marks the key handled, so it
        ' never reaches the text box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leave fires however focus departs, so a mouse move also gets the formatting that KeyPress
    ''' applies only on Enter or Tab.
    ''' </summary>
    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave

        ' On leaving, the amount is always shown with two decimals. An empty or non-numeric box becomes 0.
        If IsNumeric(received.Text) Then
            received.Text = FormatNumber(received.Text, 2)
        Else
            received.Text = FormatNumber(0, 2)
        End If

    End Sub

End Class
