' Event handlers for a currency-exchange transfer form. The chosen project
' (C_progetto_Crendiconto_C) decides the competence office (C_SedeCompetenza_C) and the
' administrative office (C_SedeAmm1), and loads the expense accounts and the currency list.
' Amounts are then entered in order: the net transferred is filled from the amount in currency
' with F9 or F10, and leaving that field gives the exchange rate. The received amount is the gross
' minus bank charges. These shared variables outlive each handler, so a value is kept until a user
' choice or a default overwrites it. Enter and Tab act as "confirm and move on" in several fields,
' and the next field in that sequence depends on UsaSedeAmm().
Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shift plus a letter reloads the expense account list in another layout: B puts the report
    ''' code first, F puts the name first, and R restores the list from Carica_Conti_C. The KeyCode
    ''' values are the Keys enum codes for B (66), F (70) and R (82). Because "=" binds tighter than
    ''' "And", each test means Shift held and that exact key.
    ''' </summary>
    Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
        If eventArgs.Shift And eventArgs.KeyCode = 66 Then
            ' Excludes accounts whose report code ends in ".0" or ".00". The filter is only added
            ' inside the WHERE clause, so it has no effect when no project is set.
            ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, " '0
            TblInput = TblInput & " contoreport + ' ' + NomeConto  as NomeConto," '1
            TblInput = TblInput & " contoreport," '2
            TblInput = TblInput & " IdProgetto," '3
            TblInput = TblInput & " IdGruppoCoge," '4
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            ' With no project, the query has no WHERE clause and lists accounts of every project.
            If IsNothing.IsNt(C_progetto_Crendiconto_C) = False Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & ApriDbSede.Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY contoreport + ' ' + NomeConto  "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
        End If
        ' Same query as Shift+B with the name first. Afterwards the saved account C_ContoSpese_C
        ' is shown again, using the same name-then-code text as the list.
        If eventArgs.Shift And eventArgs.KeyCode = 70 Then
            ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, " '0
            TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto," '1
            TblInput = TblInput & " IdProgetto," '2
            TblInput = TblInput & " IdGruppoCoge," '3
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            If IsNothing.IsNt(C_progetto_Crendiconto_C) = False Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & ApriDbSede.Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next
            If IsNothing.IsNt(C_ContoSpese_C) = False Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
        End If
        ' Reloads the standard list and shows the saved account again, so the text matches the
        ' current selection.
        If eventArgs.Shift And eventArgs.KeyCode = 82 Then
            Carica_Conti_C()
            If IsNothing.IsNt(C_ContoSpese_C) = False Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the project id is above 10000001, the competence office is always taken from the
    ''' project. Otherwise it is only defaulted to Sede_Passaggio when empty. In both cases the
    ''' administrative office copies the competence office only if it has no value yet, so a user's
    ''' earlier choice is kept.
    ''' </summary>
    Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter
        ' Sede del progetto

        If IsNothing.IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
        Else
            If IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Sede_Passaggio
                If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then
                    C_SedeAmm1 = C_SedeCompetenza_C
                End If
            End If
        End If
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        ' Selects the whole text so that typing replaces it.
        With ComboSede1
            ComboSede1.Select(0, Len(ComboSede1.Text))
        End With
    End Sub

    Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede1.SelectionChangeCommitted
        ' SelectedValue can be Nothing when the list has no bound item, and the assignment below
        ' needs a value.
        If ComboSede1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza_C = ComboSede1.SelectedValue
        ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)

        If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then
            C_SedeAmm1 = C_SedeCompetenza_C
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        End If


        ' Focus goes to the administrative office only when UsaSedeAmm() says that field is used;
        ' otherwise it skips straight to the currency combo.
        If IsNothing.IsNt(C_SedeCompetenza_C) = False Then
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            If UsaSedeAmm() Then
                ComboSedeAmm1.Focus()
            Else
                DataCombo2.Focus()
            End If
        End If

    End Sub

    Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress
        ' Enter (13) or Tab (9) is swallowed and treated as confirmation. It applies the same
        ' office defaulting as a committed selection.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If
            If IsNothing.IsNt(C_SedeCompetenza_C) = False Then
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
                If UsaSedeAmm() Then
                    ComboSedeAmm1.Focus()
                Else
                    DataCombo2.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DcProgetto1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto1.SelectionChangeCommitted
        If DcProgetto1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_progetto_Crendiconto_C = DcProgetto1.SelectedValue
        DcProgetto1.Text = DcProgetto1.GetItemText(DcProgetto1.SelectedItem)

        ' Project ids above 10000001 already set their office (see DcProgetto1_Leave), so the
        ' office field is skipped. Other ids send the user to ComboSede1 first and show the saved
        ' currency again.
        If C_progetto_Crendiconto_C > 10000001 Then
            Carica_Conti_C()
            If UsaSedeAmm() Then
                ComboSedeAmm1.Focus()
            Else
                DataCombo2.Focus()
            End If
        Else
            ComboSede1.Focus()
            Carica_Conti_C()
            If IsNothing.IsNt(C_ValutaC) = False Then
                DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
        End If
    End Sub
    Private Sub DcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Enter
        ' The first entry defaults to the project of the main form, both text and id.
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto1.Text = DcProgetto.Text
            C_progetto_Crendiconto_C = C_ProgettoRendiconto
        End If
        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
        With DcProgetto1
            DcProgetto1.Select(0, Len(DcProgetto1.Text))
        End With
    End Sub

    Private Sub DcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If C_progetto_Crendiconto_C > 10000001 Then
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
        ' Nothing to derive without a project. The office and currency fields keep their values.
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then Exit Sub

        If IsNothing.IsNt(C_SedeCompetenza_C) Then
            C_SedeCompetenza_C = Sede_Passaggio
        End If

        ' A project id above 10000001 replaces the competence office with the project's office,
        ' even one chosen before.
        If C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            If IsNothing.IsNt(C_SedeAmm1) Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If
        Else
            If C_ProgettoRendiconto = 10000001 And IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Sede_Passaggio
            End If

        End If
        If IsNothing.IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = C_SedeCompetenza_C
        End If
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting


        ' Project 10000001 loads the currency list with argument 1; any other project uses
        ' C_SedeC.
        On Error Resume Next
        If C_progetto_Crendiconto_C = 10000001 Then
            CaricaCB(DataCombo2, StringaCaricaValute(1), "descrizione", "id")
        Else
            CaricaCB(DataCombo2, StringaCaricaValute(C_SedeC), "descrizione", "id")
        End If


        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The text is cleared first, so a currency from a previous project does not remain when
        ' C_ValutaC is empty.
        DataCombo2.Text = ""
        If IsNothing.IsNt(C_ValutaC) = False Then
            DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        End If
        ' An empty Then branch: only a false result sends focus back to the date field and stops.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
        Else
            Iddate.Focus()
            Exit Sub
        End If

        ' The date is checked against C_ProgettoRendiconto, not the project chosen on this form.
        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
        Else
        End If
    End Sub


    Private Sub NetTransferred_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps the modifier keys above the low 16 bits, so dividing by &H10000 gives 0
        ' only when no Shift, Ctrl or Alt is held.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            ' F9 converts with CambioUIC and F10 with Cambio. Both get the DataCombo1 currency
            ' text, the amount and the date. Currency 1001 is copied unchanged to two decimals.
            ' Currency ids below 1001, or an empty amount, leave the field as it is.
            If IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC > 1001 Then
                NetTransferred.Text = CambioUIC((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text)
            ElseIf IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC = 1001 Then
                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)
            End If
        End If

        If KeyCode = System.Windows.Forms.Keys.F10 And Shift = 0 Then
            If IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC > 1001 Then
                NetTransferred.Text = Cambio((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text)
            ElseIf IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC = 1001 Then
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
            eventArgs.Handled = True
            If IsNumeric(NetTransferred.Text) Then

                If IsNothing.IsNt(NetTransferred.Text) Then
                    NetTransferred.Focus()
                    Exit Sub
                End If

                ' The text is normalised by ControllaVirgola and formatted to two decimals before
                ' the date check. A bad date still leaves the formatted amount in place.
                ControllaVirgola(NetTransferred.Text)
                NetTransferred.Text = FormatNumber(NetTransferred.Text, 2)

                'controlla data
                If Not IsDate(Iddate.Text) Then
                    Iddate.Focus()
                    Exit Sub
                End If

                If IsNothing.IsNt(NetTransferred.Text) Then
                    NetTransferred.Focus()
                    Exit Sub
                End If

                ' The difference and exchanged-amount fields are only made editable, with a white
                ' background (OLE &HFFFFFF), once a valid net amount and date exist.
                DiffCambioCambiati.ReadOnly = False
                DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                CambiatiInforEuro.ReadOnly = False
                CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DCBanca1.Focus()

            Else
                ' A non-numeric entry is fully selected and keeps the focus until it is corrected.
                With NetTransferred
                    NetTransferred.Select(0, Len(NetTransferred.Text))
                End With
                NetTransferred.Focus()
            End If
        End If
    End Sub
    Private Sub NetTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Leave
        If IsNothing.IsNt(AmountInCurrency.Text) = False And IsNothing.IsNt(NetTransferred.Text) = False Then
            ' The rate is the amount in currency over the net transferred, rounded to six places.
            ' For example, 1,000 / 1,100 gives 0.909091. If either field is empty, the rate is
            ' shown as 1.
            ExchangeRate.Text = FormatNumber(System.Math.Round(CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text), 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(1, 6)
        End If
    End Sub

    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter
        ' Non-numeric inputs become "0,00" so that CDbl below does not fail. For example, a gross
        ' of 1.000,00 with charges of 25,00 gives a received amount of 975,00.
        If Not IsNumeric(Grossbirr.Text) Then Grossbirr.Text = "0,00"
        If Not IsNumeric(Grossbirr.Text) Then Grossbirr.Text = "0,00"
        If Not IsNumeric(Bankcharges.Text) Then Bankcharges.Text = "0,00"
        received.Text = FormatNumber(CDbl(Grossbirr.Text) - CDbl(Bankcharges.Text), 2)

        If IsNothing.IsNt(CambiatiInforEuro.Text) = False AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            ' Rate is gross over the amount exchanged, e.g. 1,500 / 1,200 = 1.250000; with no or a
            ' zero exchanged amount it falls back to 1.
            ExchangeRate_C.Text = FormatNumber(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6)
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
            eventArgs.Handled = True
            If IsNumeric(received.Text) Then
                ' A zero amount is refused and the focus stays here. Otherwise the amount is
                ' normalised, formatted and focus moves on to DcBanca2.
                If CDbl(received.Text) = 0 Then
                    received.Focus()
                    Exit Sub
                End If
                ControllaVirgola(received.Text)
                received.Text = FormatNumber(received.Text, 2)

                DcBanca2.Focus()
            Else
                With received
                    received.Select(0, Len(received.Text))
                End With
                received.Focus()
            End If
        End If
    End Sub
    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave
        ' Leaving the field always leaves a two-decimal number, with 0 for an empty entry.
        If IsNothing.IsNt(received.Text) = False Then
            received.Text = FormatNumber(received.Text, 2)
        Else
            received.Text = FormatNumber(0, 2)
        End If
    End Sub
End Class
