' Drives a form that records a transfer between a project and a fixed counterpart project,
' converting an amount between currencies. The Load handler fills the project, office, account and
' currency combos, applies default offices and closes the form when either of its two required
' accounts is missing. Key and focus handlers then move the user from field to field with Enter,
' and entering DiffCambioCambiati derives the exchange rate and exchange difference from the
' amounts typed so far. The handlers share state through the C_ fields (currencies, offices,
' project, contact), which Load initialises and the currency key handler updates.
Partial Friend Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    Private Sub DataCombo1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)

        ' Tab keeps focus on DataCombo1 itself instead of letting it move on.
        If KeyAscii = 9 Then
            DataCombo1.Focus()
        End If


        If KeyAscii = 13 Then
            ' Enter commits the chosen currency: when C_ValutaSC holds a value it is copied to
            ' C_ValutaC, both combos show that currency's description from the valute table, and
            ' focus goes to AmountInCurrency; otherwise nothing happens.
            If Not IsNothing.IsNt(C_ValutaSC) Then
                C_ValutaC = C_ValutaSC

                If Not IsNothing.IsNt(C_ValutaC) Then DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)

                If Not IsNothing.IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)

                AmountInCurrency.Focus()

            Else
            End If
        Else
        End If
    End Sub


    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter

        With DataCombo2
            ' Selecting the whole text on entry means the next keystroke replaces the previous
            ' value.
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    Private Sub Description_Enter(eventSender As Object, eventArgs As EventArgs) Handles Description.Enter
        With Description
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Description_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Description.KeyPress
        Dim e As KeyPressEventArgs = eventArgs
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            ' Enter moves on to ComboSede1 only once a description has been typed.
            If Not IsNothing.IsNt(Description.Text) Then ComboSede1.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub DiffCambioCambiati_Enter(eventSender As Object, eventArgs As EventArgs) Handles DiffCambioCambiati.Enter

        ' Each guard sends focus back to the first missing input, so the calculation below only
        ' runs when a currency other than the "Seleziona" placeholder and a gross amount are
        ' present.
        If IsNothing.IsNt(DataCombo2.Text) Then
            DataCombo2.Focus()
        Else

            If DataCombo2.Text = "Seleziona" Then
                DataCombo2.Focus()
            Else
                If IsNothing.IsNt(grossbirr.Text) Then
                    grossbirr.Focus()
                Else
                    If IsNothing.IsNt(CambiatiInforEuro.Text) Then
                        ' With no euro amount the rate falls back to 1 rather than dividing by an
                        ' empty value.
                        ExchangeRate.Text = FormatNumber(1, 6)
                    Else
                        ' The rate is the gross amount divided by the euro amount, rounded to six
                        ' places, e.g. 1000 / 30 gives 33.333333.
                        ExchangeRate.Text = FormatNumber(System.Math.Round(CDbl(grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6), 6)
                    End If

                    If IsNothing.IsNt(NetTransferred.Text) Then
                        ' Defaulting the net amount to the euro amount makes the difference below
                        ' come out as 0.
                        NetTransferred.Text = CambiatiInforEuro.Text
                    End If

                    If Not IsNothing.IsNt(NetTransferred.Text) AndAlso Not IsNothing.IsNt(CambiatiInforEuro.Text) Then
                        ' The difference is net minus euro amount, e.g. 30.50 - 30 gives 0.50,
                        ' formatted to two decimals.
                        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0.0# - (CDbl(CambiatiInforEuro.Text) + 0.0#), 2)
                    Else
                        DiffCambioCambiati.Text = FormatNumber(0, 2)
                    End If

                    With DiffCambioCambiati
                        .Select(0, Len(.Text))
                    End With

                End If
            End If
        End If
    End Sub




    Private Sub DiffCambioCambiati_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DiffCambioCambiati.KeyPress
        Dim e As KeyPressEventArgs = eventArgs
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        ' Enter or Tab reformats a numeric value to two decimals after passing a copy through
        ' ErrorHandling.ControllaVirgola, then always moves focus to Bankcharges.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(DiffCambioCambiati.Text) Then
                If IsNothing.IsNt(DiffCambioCambiati.Text) Then
                    DiffCambioCambiati.Text = FormatNumber(0, 2)
                Else
                    Dim temp As String = DiffCambioCambiati.Text
                    ErrorHandling.ControllaVirgola(temp)
                    DiffCambioCambiati.Text = FormatNumber(temp, 2)
                End If
            End If

            Bankcharges.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    Private Sub TransfersProjToOngCor_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        ' From here on, a runtime error in Load skips to the next statement instead of stopping,
        ' so a failed lookup or conversion leaves that control or field unchanged.
        On Error Resume Next
        Carica_Conti()

        ' Only projects whose chiuso flag is 0 or null are listed, ordered by short title and
        ' keyed by id.
        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        On Error Resume Next
        Carica_Conti()

        ' Combo7 and Combo4 show the names of the two accounts returned by
        ' Funzioni_leggi_conto_fornitori; the same two values are checked again below.
        Combo7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", Funzioni_leggi_conto_fornitori.F_ProgettiDebiti_V_Ong)
        Combo4.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", Funzioni_leggi_conto_fornitori.F_ProgettiCreditiOng)

        ' With a current project set, it becomes the reporting project and both currency fields
        ' take DataCombo1's text as a number; without one, project, office and currencies are
        ' reset to 0.
        If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then
            C_ProgettoRendiconto = VariabiliComuni.Id_Progetto
            C_ValutaSC = CDbl(DataCombo1.Text)
            C_ValutaC = CDbl(DataCombo1.Text)
            Visualizza_G()
        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_ValutaSC = 0
            C_ValutaC = 0
        End If

        On Error Resume Next
        ComboLingua.Visible = False
        ' ComboLingua stays hidden but carries the client language before the form's captions are
        ' translated.
        ComboLingua.Text = ModuleTraduzioni.Id_LinguaClient
        TraduciFormTransfersProjToOngCor()


        ' The credits account is checked before the debits account; if either call yields nothing,
        ' the warning is shown and the form closes without loading the rest.
        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ProgettiCreditiOng) Then
            MsgBox(ModuleTraduzioni.S_WarnAccNgosCredits)
            Me.Close()
        Else

            If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ProgettiDebiti_V_Ong) Then
                MsgBox(ModuleTraduzioni.S_WarnAccDebitsToNgo)
                Me.Close()
            Else

                C_progetto_Crendiconto_C = 10000001

                Combo51.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
                Carica_Conti_C()

                ' The fallbacks run in this order because the administrative office defaults to
                ' the competence office, which itself defaults to VariabiliComuni.Sede_Passaggio.
                If IsNothing.IsNt(C_SedeCompetenza_C) Then C_SedeCompetenza_C = VariabiliComuni.Sede_Passaggio
                If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
                ComboSede1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
                ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)

                With Combo51
                    .Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
                End With


                CaricaAdcSedi()

                ' Both administrative-office combos and their labels are shown only when
                ' Funzioni.UsaSedeAmm() returns true.
                If Funzioni.UsaSedeAmm() Then
                    ComboSedeAmm.Visible = True
                    Label10.Visible = True
                Else
                    ComboSedeAmm.Visible = False
                    Label10.Visible = False
                End If

                If Funzioni.UsaSedeAmm() Then
                    ComboSedeAmm1.Visible = True
                    Label11.Visible = True
                Else
                    ComboSedeAmm1.Visible = False
                    Label11.Visible = False
                End If

                C_Contatto = 0

                ' All four office combos list every row of elencosedi, sorted by city and keyed by
                ' idsede.
                CaricaValoriControlli.CaricaCB(ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")
                CaricaValoriControlli.CaricaCB(ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")
                CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
                CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

                On Error Resume Next
                On Error Resume Next
                On Error Resume Next
                On Error Resume Next

                If Funzioni.UsaSedeAmm() Then
                    ComboSedeAmm.Visible = True
                    ComboSedeAmm1.Visible = True
                End If


                ' The query restricts DcDCambio to the four exchange-difference accounts, showing
                ' each name joined with its contoreport and joining gruppicoge for the budget
                ' item.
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

                TblInput = TblInput & " WHERE  "
                TblInput = TblInput & " ("
                TblInput = TblInput & " conti.idconto = " & CStr(Id_contoDiffCambioA)
                TblInput = TblInput & " or "
                TblInput = TblInput & " conti.idconto = " & CStr(Id_contoDiffCambioP)
                TblInput = TblInput & " or "
                TblInput = TblInput & " conti.idconto = " & CStr(Id_contoSpravvRischiCambioA)
                TblInput = TblInput & " or "
                TblInput = TblInput & " conti.idconto = " & CStr(Id_contoSpravvRischiCambioP)
                TblInput = TblInput & " )"
                TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

                CaricaValoriControlli.CaricaCB(DcDCambio, TblInput, "NomeConto", "idconto")
                On Error Resume Next
                ' The placeholder is shown first; the lookup below replaces it with the city of
                ' C_SedeC.
                ComboSede.Text = "Seleziona"

                'SEDE DI TRASFERIMENTO Effettuato in ComboSede
                If Not IsNothing.IsNt(C_SedeCompetenza) Then
                    C_SedeC = C_SedeCompetenza
                End If

                ' When no administrative office is set but a transfer office is, the transfer
                ' office is used for both.
                If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)

                'INVISIBILI perche' NON RENDICONTABILI NEL PROGETTO
                DataCombo4.Visible = False
                Label27.Visible = False


                C_Contatto = 0

                ' DataCombo2 is filled with currencies from ValutaIdeale.StringaCaricaValute(1),
                ' showing the description and keyed by id.
                CaricaValoriControlli.CaricaCB(DataCombo2, ValutaIdeale.StringaCaricaValute(1), "descrizione", "id")
                On Error Resume Next
                ' The current movement is displayed before focus goes to the date field, where
                ' entry starts.
                VisualizzaMovimento()

                Iddate.Focus()

            End If

        End If

    End Sub

End Class
