' Event handlers for a currency-exchange transfer form, driving data entry from one field to the
' next: each control's Enter, KeyPress or Leave handler fills in defaults, reloads dependent lists
' and moves focus onward. The chosen project decides the competence seat and the administrative
' seat, the account list in DcSpese and the currency list in DataCombo2. The amount fields derive
' each other: NetTransferred can be filled with F9 or F10 and yields ExchangeRate on leave, and
' received is gross minus bank charges. The handlers share form-level fields such as
' C_progetto_Crendiconto_C, C_SedeCompetenza_C, C_SedeAmm1 and C_ValutaC, and the administrative
' seat copies the competence seat only while it is still unset.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shift+B and Shift+F rebuild the DcSpese account list with different label order and sort,
    ''' and Shift+R reloads it through Carica_Conti_C; the project filter is added only when
    ''' IsNothing.IsNt returns False for the project.
    ''' </summary>
    Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp

        ' The Boolean And means both Shift and B must be pressed; the label is ContoReport
        ' followed by the account name, so the list sorts by report code.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            ' Stringa keeps out report codes ending in .0 or .00, and it is appended inside the
            ' project condition, so it only applies when a WHERE clause is built.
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

            If IsNothing.IsNt((C_progetto_Crendiconto_C)) = False Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"


            End If

            TblInput = TblInput & " ORDER BY  contoreport + ' ' + NomeConto  "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next

        End If

        ' Same query as Shift+B but with the name first, so the list sorts alphabetically by
        ' account name; the current expense account is then shown again in the same name-first
        ' format.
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

            If IsNothing.IsNt((C_progetto_Crendiconto_C)) = False Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & Stringa & ")"


            End If

            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
            If IsNothing.IsNt(C_ContoSpese_C) = False Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If

        ' Reloads the standard account list, then shows the current expense account text again if
        ' one is set.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            Carica_Conti_C()
            If IsNothing.IsNt(C_ContoSpese_C) = False Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If


    End Sub


    ''' <summary>
    ''' On entry, works out the competence seat: project ids above 10000001 take it from
    ''' Sede_progetto, otherwise an unset seat falls back to Id_SedeGlobale; either way the
    ''' administrative seat is filled only if it is still unset.
    ''' </summary>
    Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter

        If IsNothing.IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then

            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)

            If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then

                C_SedeAmm1 = C_SedeCompetenza_C

                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

            End If

        Else

            If IsNothing.IsNt(C_SedeCompetenza_C) Then

                C_SedeCompetenza_C = Id_SedeGlobale

                If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then

                    C_SedeAmm1 = C_SedeCompetenza_C

                End If
            End If

        End If

        ' Both seat combos are refreshed from the ids, so the displayed city always matches the
        ' current field values even when nothing above changed.
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

        With ComboSede1
            ComboSede1.Select(0, Len(ComboSede1.Text))
        End With

    End Sub

	''' <summary>
	''' Stores the picked seat id, copies it to the administrative seat if that is still unset, then
	''' jumps to ComboSedeAmm1 or to the currency combo depending on UsaSedeAmm.
	''' </summary>
	Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede1.SelectionChangeCommitted

		With ComboSede1
			If .SelectedValue Is Nothing Then
            Else
                C_SedeCompetenza_C = .SelectedValue
				' Sets the text from the selected item so the visible label matches the committed
				' value.
				ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)

                If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then

                    C_SedeAmm1 = C_SedeCompetenza_C

                    ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

                End If
                If IsNothing.IsNt(C_SedeCompetenza_C) = False Then

                    ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

                    With ComboSedeAmm1

                        If UsaSedeAmm() Then
                            ComboSedeAmm1.Focus()
                        Else
                            DataCombo2.Focus()

                        End If

                    End With
                End If
			End If
		End With

	End Sub

	''' <summary>
	''' Enter (13) or Tab (9) applies the same seat propagation and focus jump as a committed
	''' selection, for users who type instead of picking.
	''' </summary>
	Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNothing.IsNt(C_SedeAmm1) And IsNothing.IsNt(C_SedeCompetenza_C) = False Then

                C_SedeAmm1 = C_SedeCompetenza_C

                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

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

	''' <summary>
	''' Committing a project reloads the accounts for it; projects above 10000001 go straight to the
	''' administrative seat or currency, others go to ComboSede1 first so a seat can be chosen.
	''' </summary>
	Private Sub DcProgetto1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto1.SelectionChangeCommitted

		With DcProgetto1
            If .SelectedValue Is Nothing Then Exit Sub
            C_progetto_Crendiconto_C = .SelectedValue
            .Text = .GetItemText(.SelectedItem)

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


            End If

        End With

	End Sub
	''' <summary>
	''' When no project is set yet, it defaults to C_ProgettoRendiconto, then the short title is
	''' loaded and selected for overtyping.
	''' </summary>
	Private Sub DcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Enter
		If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
			DcProgetto1.Text = DcProgetto.Text
            C_progetto_Crendiconto_C = C_ProgettoRendiconto

        End If
		DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
        With DcProgetto1
            .Select(0, Len(DcProgetto1.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab repeats the focus routing of a committed selection and reloads the accounts,
    ''' covering keyboard entry without a list pick.
    ''' </summary>
    Private Sub DcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto1.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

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
    ''' <summary>
    ''' Leaving the project field settles the seats, reloads the currency list, restores the saved
    ''' currency, publishes the project to Id_Progetto and finally checks the operation date; it
    ''' does nothing while no project is set.
    ''' </summary>
    Private Sub DcProgetto1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Leave

        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then Exit Sub

        If IsNothing.IsNt(C_SedeCompetenza_C) Then C_SedeCompetenza_C = Id_SedeGlobale

        ' Projects above 10000001 always overwrite the competence seat with the project's own
        ' seat, even if the user already chose one.
        If C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
            If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C

        ElseIf (C_ProgettoRendiconto = 10000001) And IsNothing.IsNt(C_SedeCompetenza_C) Then
            C_SedeCompetenza_C = Id_SedeGlobale
        End If
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        '
        'stringa controvalori Per Caricamento Valute Sede Principale
        '
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Project 10000001 loads currencies for seat 1, any other project uses C_SedeC.
        If C_progetto_Crendiconto_C = 10000001 Then
            CaricaCB(DataCombo2, StringaCaricaValute((1)), "descrizione", "id")

        Else
            CaricaCB(DataCombo2, StringaCaricaValute(C_SedeC), "descrizione", "id")

        End If
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
			
			' The text is cleared first so a currency from an earlier project does not remain when
			' C_ValutaC is unset; in that case C_ValutaC becomes 0.
			DataCombo2.Text =""

		If IsNothing.IsNt(C_ValutaC) = False Then 
			DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
		Else
			C_ValutaC = 0
		End If
        Id_Progetto = C_progetto_Crendiconto_C
        '
        '---DataDefinitiva
        If Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(Iddate.Text)) = True Then

        Else

            Iddate.Focus()
            Exit Sub
        End If
        '---Verifico validità data filtrando per progetto, importante la data operazione NON la data di rendiconto
        If Funzioni_datadefinitiva.DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then  'Se false la data che passo è prima del limite se superata bisogna uscire dalla routine
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

    End Sub

    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter

        With NetTransferred
            NetTransferred.Select(0, Len(NetTransferred.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab validates the net amount: non-numeric text is selected for retyping; valid text
    ''' is formatted to two decimals and, if the date is valid, unlocks the two exchange fields and
    ''' moves on to DCBanca1.
    ''' </summary>
    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNumeric((NetTransferred.Text)) Then
                If IsNothing.IsNt(NetTransferred.Text) Then
                    NetTransferred.Focus()

                Else
                    Dim stringa As String
                    stringa = NetTransferred.Text
                    ' ControllaVirgola gets the text before FormatNumber, so the decimal separator
                    ' is handled before formatting; for example 1234,5 is expected to show as
                    ' 1.234,50.
                    ControllaVirgola(stringa)
                    NetTransferred.Text = FormatNumber(stringa, 2)

                    'Check if the date is good
                    If IsDate(Iddate.Text) = False Then
                        Iddate.Focus()
                    Else
                        If IsNothing.IsNt(NetTransferred.Text) Then
                            NetTransferred.Focus()

                        Else
                            DiffCambioCambiati.ReadOnly = False
                            ' &HFFFFFF as an OLE colour is white, the normal editable background
                            ' that matches ReadOnly being cleared.
                            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                            CambiatiInforEuro.ReadOnly = False
                            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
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

        eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        End Sub

    Private Sub NetTransferred_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier keys occupy the bits from &H10000 upward in KeyData, so the integer division
        ' leaves 0 only with no modifier: F9 alone gives 120 \ 65536 = 0, while Shift+F9 gives
        ' (65536+120) \ 65536 = 1.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Plain F9 (code 120) fills the net amount through CambioUIC from the currency in
        ' DataCombo1, the amount and the date; currency 1001 copies the amount with two decimals
        ' instead of converting.
        If KeyCode = 120 And Shift = 0 Then

            If IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC > 1001 Then

                NetTransferred.Text = CambioUIC((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text)


            ElseIf IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC = 1001 Then

                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)

            End If

        End If

        ' Plain F10 (code 121) does the same but through Cambio, giving a second way to convert
        ' the same amount.
        If KeyCode = 121 And Shift = 0 Then
            If IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC > 1001 Then
                NetTransferred.Text = Cambio((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text)
            ElseIf IsNothing.IsNt(AmountInCurrency.Text) = False And C_ValutaSC = 1001 Then

                NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)

            End If

        End If

    End Sub

    Private Sub NetTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Leave
        ' The rate is the currency amount divided by the net amount, rounded to six decimals: 1500
        ' over 1000 gives 1,500000; a missing, non-numeric or zero net amount sets the rate to 1
        ' rather than dividing.
        If IsNothing.IsNt(AmountInCurrency.Text) = False And IsNothing.IsNt(NetTransferred.Text) = False AndAlso IsNumeric(AmountInCurrency.Text) AndAlso IsNumeric(NetTransferred.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
            ExchangeRate.Text = _
        FormatNumber(Math.Round(CDbl((AmountInCurrency.Text)) / CDbl((NetTransferred.Text)), 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(1, 6)
        End If
    End Sub

    ''' <summary>
    ''' On entry, missing gross or charges count as 0,00, received becomes gross minus charges
    ''' (1000,00 minus 15,00 gives 985,00), and ExchangeRate_C is gross divided by
    ''' CambiatiInforEuro.
    ''' </summary>
    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter

        If IsNumeric(grossbirr.Text) = False Then grossbirr.Text = "0,00"
        If IsNumeric(grossbirr.Text) = False Then grossbirr.Text = "0,00"
        If IsNumeric(Bankcharges.Text) = False Then Bankcharges.Text = "0,00"

        received.Text = FormatNumber(CDbl(grossbirr.Text) - CDbl(Bankcharges.Text), 2)

        If IsNothing.IsNt(CambiatiInforEuro.Text) = False AndAlso IsNumeric(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            ' With gross 5000 and CambiatiInforEuro 100 the rate is 50,000000; zero or invalid
            ' CambiatiInforEuro gives 1 so no division by zero happens.
            ExchangeRate_C.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6)
        Else
            ExchangeRate_C.Text = FormatNumber(1, 6)
        End If


        With received
            received.Select(0, Len(received.Text))
        End With

    End Sub


    ''' <summary>
    ''' Enter or Tab accepts only a nonzero number: zero keeps focus here, non-numeric text is
    ''' selected for retyping, and a valid value is formatted and moves focus to DcBanca2.
    ''' </summary>
    Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(received.Text) Then
                If CDbl(received.Text) = 0.0# Then
                    received.Focus()
                Else
                    Dim stringa As String
                    stringa = received.Text
                    ControllaVirgola(stringa)
                    received.Text = FormatNumber(stringa, 2)
                    DcBanca2.Focus()
                End If

            Else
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

    ''' <summary>
    ''' On leave, the field always ends with a two-decimal number: valid text is formatted again,
    ''' and empty or non-numeric text becomes 0,00.
    ''' </summary>
    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave


        If IsNothing.IsNt(received.Text) = False AndAlso IsNumeric(received.Text) Then

            received.Text = FormatNumber(received.Text, 2)

        Else

            received.Text = FormatNumber(0, 2)
        End If


    End Sub

End Class
