' Event handlers for a Windows Forms transfer screen that reload the expense-account combo, settle
' the competence and administrative office, and derive the received amount and exchange rate. The
' handlers share form-level values: C_progetto_Crendiconto_C picks the project, C_SedeCompetenza_C
' and C_SedeAmm1 hold the two offices, and C_ContoSpese_C holds the chosen account. The
' administrative office is copied from the competence office only while it is still empty, so a
' value the user picked is kept. Enter or Tab moves focus forward, to the administrative office or
' DataCombo2 and from the received field to DcBanca2.
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Three Shift shortcuts reload the account list: Shift+B shows code then name, Shift+F shows
    ''' name then code, and Shift+R rebuilds it through Carica_Conti_C.
    ''' </summary>
    Private Sub DcSpese_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcSpese.KeyUp

        If eventArgs.Shift And eventArgs.KeyCode = Keys.B Then
            ' This condition drops accounts whose ContoReport ends in ".0" or ".00". It is added
            ' only inside the project WHERE clause, so with no project set the query has no WHERE
            ' and every account is listed.
            ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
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
                ' The project id and the exclusion condition sit in one parenthesised group,
                ' giving for example "(conti.idprogetto = 42 and not (ContoReport like '%.0')
                ' ...)".
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & ApriDbSede.Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  contoreport + ' ' + NomeConto  "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
        End If
        If eventArgs.Shift And eventArgs.KeyCode = Keys.F Then
            ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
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
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & ApriDbSede.Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
            ' After the reload, the combo text for the already chosen account is rebuilt in the
            ' same name-then-code form used by this query.
            If Not IsNothing.IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
        End If
        If eventArgs.Shift And eventArgs.KeyCode = Keys.R Then
            Carica_Conti_C()
            If Not IsNothing.IsNt(C_ContoSpese_C) Then
                DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End If
        End If

    End Sub
    Private Sub ComboSede1_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSede1.Enter
        ' A project id above 10000001 takes its office from the project. Otherwise the global
        ' office is used, and only when no competence office is set yet.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            ' The administrative office is filled from the project office only when it is empty,
            ' and its city is shown at once.
            If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then C_SedeAmm1 = C_SedeCompetenza_C : ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        Else
            If IsNothing.IsNt(C_SedeCompetenza_C) Then
                C_SedeCompetenza_C = Id_SedeGlobale
                If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then C_SedeAmm1 = C_SedeCompetenza_C
            End If
        End If

        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        With ComboSede1
            ' The whole city text is selected so that typing replaces it.
            .Select(0, Len(ComboSede1.Text))
        End With
    End Sub

    Private Sub ComboSede1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede1.SelectionChangeCommitted
        ' When nothing is selected, the stored office values are left as they were.
        If ComboSede1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza_C = ComboSede1.SelectedValue
        ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)
        If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then C_SedeAmm1 = C_SedeCompetenza_C
        If Not IsNothing.IsNt(C_SedeCompetenza_C) Then

            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

            ' UsaSedeAmm decides whether the user goes on to the administrative office or skips
            ' ahead to DataCombo2.
            If UsaSedeAmm() Then
                ComboSedeAmm1.Focus()
            Else
                DataCombo2.Focus()
            End If
        End If

    End Sub

    Private Sub ComboSede1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboSede1.KeyPress
        ' Enter (13) or Tab (9) is swallowed and runs the same office copying and focus move as a
        ' committed selection, without reading SelectedValue.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then C_SedeAmm1 = C_SedeCompetenza_C
            If Not IsNothing.IsNt(C_SedeCompetenza_C) Then

                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

                If UsaSedeAmm() Then
                    ComboSedeAmm1.Focus()
                Else
                    DataCombo2.Focus()
                End If
            End If

        End If
    End Sub

    Private Sub Received_Enter(eventSender As Object, eventArgs As EventArgs) Handles received.Enter


        ' Empty or non-numeric inputs are reset to zero, so the arithmetic below always gets
        ' numbers.
        If Not IsNumeric(grossbirr.Text) Then grossbirr.Text = "0,00"
        If Not IsNumeric(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = "0,00"
        If Not IsNumeric(Bankcharges.Text) Then Bankcharges.Text = "0,00"

        ' The received amount is gross minus bank charges: 1000 gross with 25 in charges gives 975
        ' with two decimals.
        received.Text = FormatNumber(grossbirr.Text - Bankcharges.Text, 2)

        ' The exchange rate is gross divided by the converted amount, to six decimals: 1000 / 40
        ' gives 25.000000. A zero converted amount falls back to a rate of 1 rather than dividing
        ' by zero.
        If Not IsNothing.IsNt(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            ExchangeRate_C.Text = FormatNumber(grossbirr.Text / CambiatiInforEuro.Text, 6)
        Else

            ExchangeRate_C.Text = FormatNumber(1, 6)
        End If

        With received
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Received_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(received.Text) Then
                ' A zero amount keeps focus here. A nonzero amount is passed to ControllaVirgola
                ' in StringApp, that string is formatted, and focus moves to DcBanca2.
                If received.Text = 0 Then
                    received.Focus()
                Else
                    Dim StringApp As String = received.Text
                    ControllaVirgola(StringApp)

                    received.Text = FormatNumber(StringApp, 2)
                    DcBanca2.Focus()
                End If
            Else
                ' Non-numeric text is fully selected and focus stays, so the user must correct it
                ' before moving on.
                With received
                    .Select(0, Len(.Text))
                End With
                received.Focus()
            End If
        End If
    End Sub

    Private Sub Received_Leave(eventSender As Object, eventArgs As EventArgs) Handles received.Leave

        ' Leaving the field empty or with text that is not a number stores 0,00, so the field
        ' always holds a formatted number.
        If Not IsNothing.IsNt(received.Text) AndAlso IsNumeric(received.Text) Then
            received.Text = FormatNumber(received.Text, 2)
        Else

            received.Text = FormatNumber(0, 2)
        End If
    End Sub
End Class
