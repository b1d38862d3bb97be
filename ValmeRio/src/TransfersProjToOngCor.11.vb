' Windows form logic for recording a transfer whose local-currency amount is entered in grossbirr.
' The key-press and leave handlers on grossbirr fill the converted amount (CambiatiInforEuro), the
' exchange difference (DiffCambioCambiati) and the exchange rate (ExchangeRate_C). The date box is
' checked against ControllaDate before focus moves to the project combo. Carica_Conti_C fills the
' bank and expense combos, and the bank combo's selection handler stores the chosen account in
' C_ContoBanca_C. Salvataggio_C then reads these controls and the shared C_ variables into one
' Transfershq row, so the computing handlers must run before it.
Partial Friend Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter or Tab confirms the amount. A non-numeric entry is fully selected and keeps focus, and
    ''' a zero amount also keeps focus. Otherwise the amount is normalised and the dependent fields
    ''' are recomputed.
    ''' </summary>
    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Return is 13; the literal 9 is the Tab character, so both keys commit the value.
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then

                If CDbl(grossbirr.Text) = 0 Then
                    grossbirr.Focus()

                Else
                    ' ControllaVirgola receives a copy of the text, so the normalised separator is
                    ' applied before FormatNumber rounds the value to two decimals.
                    Dim xx As String = grossbirr.Text
                    ControllaVirgola(xx)

                    grossbirr.Text = FormatNumber(xx, 2)


                    ' With Check1 checked, the converted amount and the difference become editable
                    ' and are filled from a currency conversion. When unchecked, both are locked
                    ' and the converted amount simply mirrors NetTransferred.
                    If Check1.CheckState = 1 Then
                        DiffCambioCambiati.ReadOnly = False
                        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        CambiatiInforEuro.ReadOnly = False
                        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        CambiatiInforEuro.Focus()
                        ' CambiUtilizza.Cambio converts the gross amount using the currency shown
                        ' in DataCombo2 and the value date in Iddate, and the result is rounded to
                        ' two decimals.
                        CambiatiInforEuro.Text = FormatNumber(CambiUtilizza.Cambio(DataCombo2.Text, CDbl(grossbirr.Text) + 0, Iddate.Text), 2)
                        ' The difference is net transferred minus the converted amount; for
                        ' example, 1,000.00 minus 985.50 gives 14.50. Adding 0 to the text makes
                        ' VB convert it numerically.
                        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text + 0) - CDbl(CambiatiInforEuro.Text + 0), 2)
                        Bankcharges.Focus()

                    Else

                        ' The read-only fields take a different OLE background colour so the user
                        ' can see they are computed.
                        CambiatiInforEuro.ReadOnly = True
                        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        DiffCambioCambiati.ReadOnly = True
                        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                        ' Because CambiatiInforEuro was just copied from NetTransferred, this
                        ' difference is always 0.00 on this path.
                        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text + 0) - CDbl(CambiatiInforEuro.Text + 0), 2)
                        ' For the currency code 1001 the difference is instead taken against the
                        ' gross amount itself; for example, net 1,000.00 minus gross 990.00 gives
                        ' 10.00.
                        If C_ValutaC = 1001 Then
                            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text + 0) - CDbl(grossbirr.Text + 0), 2)

                        End If
                        Bankcharges.Focus()

                    End If
                End If
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With
                grossbirr.Focus()
            End If
        End If
        ' KeyAscii is never changed above, so the key character is written back as it was and
        ' Handled stays false.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever focus leaves grossbirr. It blanks-to-zero the dependent fields, recomputes the
    ''' converted amount and difference, and derives the exchange rate. Runtime errors are skipped
    ''' line by line.
    ''' </summary>
    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
        On Error Resume Next
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(0, 2)
        If IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(0, 2)
        If IsNt(DiffCambioCambiati.Text) Then DiffCambioCambiati.Text = FormatNumber(0, 2)
        ' This overwrites any value computed through the Check1 path in the key-press handler with
        ' NetTransferred.
        CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text + 0) - CDbl(CambiatiInforEuro.Text + 0), 2)
        If Not IsNumeric(grossbirr.Text) Then
            ' The literal "0,00" uses a comma as the decimal separator, unlike the FormatNumber
            ' calls, which follow the current culture.
            grossbirr.Text = "0,00"
        Else
            grossbirr.Text = FormatNumber(grossbirr.Text, 2)
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            NetTransferred.Text = "0,00"
        End If

        If Not IsNt(NetTransferred.Text) Then
            ' The rate is gross divided by net, rounded to six places; for example, gross
            ' 15,000.00 over net 500.00 gives 30.000000. It is kept in xRate_C and also shown
            ' formatted.
            xRate_C = CDec(Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6))
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        Else
            ' When net is blank the rate falls back to 1 so that ExchangeRate_C always holds a
            ' number for the save.
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If

        ' The difference is recomputed after the rate, using the same currency-1001 rule as the
        ' key-press handler.
        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text + 0) - CDbl(CambiatiInforEuro.Text + 0), 2)
        If C_ValutaC = 1001 Then
            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text + 0) - CDbl(grossbirr.Text + 0), 2)
        End If

    End Sub

    ''' <summary>
    ''' Selecting the whole date on entry lets typing replace it at once.
    ''' </summary>
    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab a blank date is left alone. Otherwise Formatta_data normalises Val_Data and
    ''' sets valida.
    ''' </summary>
    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
            If IsNt(Iddate.Text) Then

            Else
                Val_Data = Iddate.Text
                Formatta_data(Val_Data, valida)
                ' An invalid non-empty date is selected for retyping and focus stays here.
                If valida = False And Not IsNt(Val_Data) Then

                    With Iddate
                        .Select(0, Len(.Text))
                    End With
                Else
                    ' Only a validated date is written back; a blank Val_Data with valida false
                    ' falls through to the range check with the typed text.
                    If valida = True Then
                        Iddate.Text = Val_Data
                    End If
                    ' The same date is passed as both bounds together with project 10000001 and
                    ' Sede_Passaggio. A false result shows S_WrongDate and keeps focus; otherwise
                    ' the cursor moves to DcProgetto.
                    If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        Iddate.Focus()
                    Else
                        DcProgetto.Focus()
                    End If
                End If

            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Writes one transfer into Transfershq through rrcd1 with pessimistic locking. Errors are
    ''' skipped by On Error Resume Next, so a failed open or update does not stop the routine.
    ''' </summary>
    Private Sub Salvataggio_C()

        On Error Resume Next
        Dim rrcd As New ADODB.Recordset

        ' Without an existing Id_Transferhq, the row is looked up by transaction number and
        ' office, and a new one is added if none matches.
        If IsNt(Id_Transferhq) Then

            sql = "Select * from Transfershq  "
            ' A non-numeric transaction number becomes "= NULL", which matches no row under
            ' standard SQL comparison, so a new record is always added in that case.
            sql = sql & vbCrLf & " where (numerotransazione=" & If(IsNumeric(Numerotransazione_C.Text), Numerotransazione_C.Text, "NULL") & " )  "
            sql = sql & vbCrLf & " and idsede1 = " & Sede_Passaggio

            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()


            End If
            rrcd1.Fields("IdSede1").Value = Sede_Passaggio
        Else
            ' With an existing Id_Transferhq, that exact row is reopened for editing.
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            rrcd1.MoveFirst()

        End If
        With rrcd1
            .Fields("Iddate").Value = Iddate.Text
            ' The columns are shifted: grossTransferred receives NetTransferred, and
            ' NetTransferred receives the converted amount from CambiatiInforEuro.
            .Fields("grossTransferred").Value = NetTransferred.Text + 0
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = CambiatiInforEuro.Text + 0
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = Bankcharges.Text
            .Fields("Received").Value = received.Text

            ' ExchangeRate_C is always filled by the grossbirr leave handler, so this conversion
            ' depends on that handler having run.
            .Fields("ExchangeRate").Value = CDbl(ExchangeRate_C.Text)

            ' The transaction number is only written when present, so an edited row keeps its
            ' stored number if the box is blank.
            If Not IsNt(Numerotransazione_C.Text) Then .Fields("numerotransazione").Value = Numerotransazione_C.Text

            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("IDContoBanca").Value = C_ContoBanca_C
            .Fields("IDContoSpese").Value = C_ContoSpese_C

            .Fields("IDContoDC").Value = C_ContoDiffC
            .Fields("DCambio").Value = DiffCambioCambiati.Text

            .Fields("NumeroTransazioneDC").Value = Numerotransazione_D.Text


            ' The other-currency fields are reset to neutral values: a rate of 1 and zero amounts.
            .Fields("Valuta").Value = C_ValutaSC  'Valuta in euro
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaC  'Valuta Caricata
            .Fields("idsede").Value = C_SedeCompetenza_C
            .Fields("idsede1").Value = Sede_Passaggio
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            ' When no administrative office is set, it defaults to the competence office, and this
            ' also updates the shared C_SedeAmm1.
            If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
            .Fields("IdSedeAmm").Value = C_SedeAmm1  'sede amm.vo




            .Fields("IdProgettoAdmin").Value = C_Contatto  'conto di contatto
            .Fields("idorigine").Value = C_SedeOrigine
            .Fields("IdDestinazione").Value = C_SedeDestino
        End With

        ' The first Update makes IdAutonumber available, and the second stores the composite id
        ' built from it.
        rrcd1.Update()
        ' The id is the office times 10,000,000 plus the autonumber; for example, office 3 and
        ' autonumber 42 give 30000042.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value

        rrcd1.Update()
        Close_rrcd()

    End Sub

    ''' <summary>
    ''' Resolves the bank and cash accounts through IdgruppoLeggiCash, then fills DcBanca2 with
    ''' possible destination accounts and DcSpese with expense accounts. Each combo shows the
    ''' account already held in the shared variables.
    ''' </summary>
    Private Sub Carica_Conti_C()
        Dim C_xy As Double
        Dim K As Long

        'carica sia il conto banca sia il conto cassa
        IdgruppoLeggiCash(C_xy, C_ContoBanca_C, K, K, K, K, (0))
        ' C_xy carries each result into the next IdgruppoLeggiCash call, chaining bank to cash and
        ' back.
        C_xy = C_ContoBanca_C
        IdgruppoLeggiCash(C_xy, C_ContoCassaloco_C, K, K, K, K, (0))

        C_xy = C_ContoCassaloco_C
        IdgruppoLeggiCash(C_ContoCassaloco_C, C_xy, K, K, K, K, (0))
        ' This filter drops report codes ending in .0 or .00 and is appended to the
        ' destination-account query below.
        apriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"


        'Carica i Conti destinazione di trasferimento
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' Destination accounts are those in mastro 3 under group C.IV, plus each special account
        ' whose id function returns a value.
        TblInput = TblInput & " (conti.idmastro = 3 and conti.idgruppi like 'C.IV%')"
        If Not IsNt(F_ProgettiCreditiOng) Then TblInput = TblInput & " or conti.idconto = " & F_ProgettiCreditiOng()
        If Not IsNt(F_ProgettiDebiti_V_Ong) Then TblInput = TblInput & " or conti.idconto = " & F_ProgettiDebiti_V_Ong()
        If Not IsNt(F_IdContoTransitorio) Then TblInput = TblInput & " or conti.idconto = " & F_IdContoTransitorio()
        If Not IsNt(F_IdContoTransitorioE) Then TblInput = TblInput & " or conti.idconto = " & F_IdContoTransitorioE()
        TblInput = TblInput & ") "
        TblInput = TblInput & apriDbSede.Stringa
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' CaricaCB binds NomeConto as display text and idconto as value, which the selection
        ' handler later reads back.
        CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If Not IsNt(C_ContoBanca_C) Then DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)

        'Carica i Conti di Spesa in CB  ***********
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
        ' Without wildcards, Like compares the lowercased company name with the literal as a
        ' whole. That name switches the expense filter from mastro 4 to budget items starting
        ' 050.030.
        If LCase(Nome_Azienda) Like "emergency" = False Then
            TblInput = TblInput & " (conti.idmastro = 4 "
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"

        End If


        ' The first group limits expenses to project 10000001 and excludes .0 report codes and any
        ' mastro above 4.
        TblInput = TblInput & " and conti.idprogetto = 10000001"  ' progetto fittizio
        TblInput = TblInput & " and not conti.contoreport like '%.0'"

        TblInput = TblInput & " and not conti.idmastro>4)"
        ' For a real project (id above 10000001) its own accounts are added as an alternative
        ' group.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then

            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C '30/11/2000   ctrip mese.e.figli (ho escluto anche la differenza cambio
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            ' The four exchange-difference and exchange-risk accounts are excluded from the
            ' project group.
            TblInput = TblInput & " and not conti.idconto = " & Id_contoDiffCambioA()
            TblInput = TblInput & " and not "
            TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
            TblInput = TblInput & " and not  "
            TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()
            TblInput = TblInput & " and not  "
            TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()

            TblInput = TblInput & " and not conti.idmastro>4)"
        End If
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)


    End Sub


    ''' <summary>
    ''' Refills only DcSpese with the same expense filter as Carica_Conti_C. It differs in keeping
    ''' the exchange-difference accounts and sorting by budget item first.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()
        'Carica i Conti di Spesa in CB  ***********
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
        If LCase(Nome_Azienda) Like "emergency" = False Then
            TblInput = TblInput & " (conti.idmastro = 4"
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"  ' progetto fittizio
        TblInput = TblInput & " and not conti.contoreport like '%.0'"

        TblInput = TblInput & " and  not conti.idmastro>4)"
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C '30/11/2000   ctrip mese.e.figli (ho escluto anche la differenza cambio
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
        End If
        ' Sorting on budgetitem before the name groups the accounts by budget line in the combo.
        TblInput = TblInput & " ORDER BY  budgetitem, NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)


    End Sub

    ''' <summary>
    ''' A committed selection stores the chosen account id in C_ContoBanca_C, which Salvataggio_C
    ''' writes as IDContoBanca.
    ''' </summary>
    Private Sub DCBanca2_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted

        If DcBanca2.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_ContoBanca_C = CDbl(DcBanca2.SelectedValue) ' il conto lo prendo direttamente dal caricamento, porche'

            'su questo conto possono esistere più registrazioni
            DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
            ' Focus then moves on to the expense account combo.
            DcSpese.Focus()
        End If


    End Sub


End Class
