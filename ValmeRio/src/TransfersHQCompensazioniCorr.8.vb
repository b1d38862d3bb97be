' Drives part of a transfer entry form: it checks and formats the amounts, derives the exchange
' rate and exchange difference, validates the date, fills the account lists and writes the record
' to Transfershq. The amount handlers share state only through the form's text boxes. Each Enter,
' Leave or key event recomputes DiffCambioCambiati as NetTransferred minus CambiatiInforEuro, or
' minus grossbirr on Leave when C_ValutaC is 1001. The account pickers store their chosen ids in
' shared fields (C_ContoBanca_C, C_ContoSpese_C, C_ContoDiffC and the idgruppo fields), which
' Salvataggio_C later copies into the row. Focus moves from bank to expense to exchange-difference
' account and then to Command1, and the expense step is skipped when no bank charges are entered.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Blank amount boxes are set to a formatted zero so later arithmetic on their text does not
    ''' fail, and with C_ValutaC 1001 the converted amount simply mirrors grossbirr.
    ''' </summary>
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(0, 2)
        If IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(0, 2)
        If IsNt(DiffCambioCambiati.Text) Then DiffCambioCambiati.Text = FormatNumber(0, 2)
        If IsNt(grossbirr.Text) Then grossbirr.Text = FormatNumber(0, 2)
        If C_ValutaC = 1001 Then
            CambiatiInforEuro.Text = grossbirr.Text
        End If

        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter (13) or Tab (9) a zero amount keeps the focus here and a non-numeric one is
        ' selected for retyping. A valid one is normalised and formatted before focus moves on to
        ' CambiatiInforEuro.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then
                If CDbl(grossbirr.Text) = 0 Then
                    grossbirr.Focus()
                Else
                    Dim cVar As String = grossbirr.Text
                    ' controllavirgola receives cVar, and the value formatted afterwards is taken
                    ' from that variable, so any change it makes must come back through cVar.
                    controllavirgola(cVar)
                    grossbirr.Text = FormatNumber(cVar, 2)


                    ' Adding 0 makes Option Strict Off convert each text box to a number before
                    ' the subtraction; for example, net 100,00 and converted 98,50 give 1,50.
                    DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                    CambiatiInforEuro.Focus()
                End If
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With
                grossbirr.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
        ' With On Error Resume Next a failing conversion skips only that statement, so the
        ' remaining fields are still defaulted and formatted.
        On Error Resume Next
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(0, 2)
        If IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(0, 2)
        If IsNt(DiffCambioCambiati.Text) Then DiffCambioCambiati.Text = FormatNumber(0, 2)
        DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
        ' A non-numeric gross amount is reset to the literal "0,00", which uses a comma as the
        ' decimal separator.
        If Not IsNumeric(grossbirr.Text) Then
            grossbirr.Text = "0,00"
        Else
            grossbirr.Text = FormatNumber(grossbirr.Text, 2)
        End If

        If Not IsNumeric(NetTransferred.Text) Then
            NetTransferred.Text = "0,00"
        End If

        If Not IsNt(NetTransferred.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
            ' The rate is gross over net, rounded to 6 places: grossbirr 5500 over NetTransferred
            ' 100 gives 55,000000. An empty or zero net amount gives a rate of 1.
            xRate_C = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        Else
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If
        ' The difference is recomputed once the amounts have been normalised. When C_ValutaC is
        ' 1001 grossbirr takes the place of CambiatiInforEuro, so net 100,00 and gross 97,00 give
        ' 3,00.
        DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
        If C_ValutaC = 1001 Then
            DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (grossbirr.Text + 0), 2)
        End If

    End Sub


    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Formatta_data works on the shared Val_Data and leaves its verdict in valida. An invalid,
        ' non-empty date is selected for retyping; otherwise the formatted text is written back
        ' and checked by ControllaDate.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Me.Iddate.Text) Then

                Val_Data = Iddate.Text
                Formatta_data(Val_Data, valida)
                If Not valida And Not IsNt(Val_Data) Then
                    With Iddate
                        .Select(0, Len(.Text))
                    End With
                Else
                    If valida Then
                        Me.Iddate.Text = Val_Data
                    End If
                    ' ControllaDate receives the same date as both bounds, together with 10000001
                    ' and the current Sede_Passaggio. A rejection shows S_WrongDate and keeps
                    ' focus on the date, and an acceptance moves focus to DcProgetto.
                    If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) Then
                        MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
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
    ''' Looks up the Transfershq row by transaction number and Sede_Passaggio, adding a new row when
    ''' none matches. It fills the fields from the form and the shared account fields, then stores
    ''' the row twice so the composed id can use IdAutonumber.
    ''' </summary>
    Private Sub Salvataggio_C()

        Dim adoAutonumber As Recordset
        adoAutonumber = New ADODB.Recordset


        ' An empty transaction number becomes "= NULL", which matches no row under standard SQL
        ' null comparison, so that case leads to AddNew. Otherwise the number passes through CDbl
        ' and CStr, so only a numeric value reaches the query text.
        TblInput = "Select * from Transfershq where numerotransazione =" & If(Len(Trim(Numerotransazione_C.Text)) = 0, "NULL", CStr(CDbl(Numerotransazione_C.Text))) & " and idsede1 = " & Sede_Passaggio
        ' A keyset cursor with pessimistic locking lets the fetched or added row be edited and
        ' updated in place.
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = True Then
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Sede_Passaggio
        End If

        With rrcd1
            ' From here a field that cannot take its value stops the save, the pending changes are
            ' cancelled and the error goes back to Command1_Click, which shows it.
            On Error GoTo ErrSalva
            .Fields("Iddate").Value = Iddate.Text
            ' grossTransferred takes the NetTransferred box, NetTransferred takes
            ' CambiatiInforEuro, and Transfercharges is fixed at 0.
            .Fields("grossTransferred").Value = NetTransferred.Text + 0
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = CambiatiInforEuro.Text + 0
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = bankcharges.Text
            .Fields("Received").Value = received.Text
            ' The rate is rounded again to six places from the displayed text, the same precision
            ' Grossbirr_Leave uses.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate_C.Text), 6)


            If Not IsNt(Numerotransazione_C.Text) Then .Fields("numerotransazione").Value = Numerotransazione_C.Text
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("IDContoBanca").Value = C_ContoBanca_C
            .Fields("IDContoSpese").Value = C_ContoSpese_C
            .Fields("IDContoDC").Value = C_ContoDiffC
            .Fields("DCambio").Value = DiffCambioCambiati.Text
            .Fields("NumeroTransazioneDC").Value = Numerotransazione_D.Text
            .Fields("Valuta").Value = C_ValutaSC
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaC
            .Fields("idsede").Value = C_SedeCompetenza_C
            .Fields("idgruppo1").Value = C_idgruppo1_C
            .Fields("idgruppo2").Value = C_idgruppo2_C
            .Fields("idgruppo3").Value = C_idgruppo3_C
            .Fields("IdSede1").Value = Sede_Passaggio
            ' When C_SedeAmm1 is empty it is set to C_SedeCompetenza_C and keeps that value after
            ' the save. The same value is written to both IdSedeAmm and IdDestinazione.
            If IsNt(C_SedeAmm1) Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("IdProgettoAdmin").Value = C_Contatto
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm1


        End With
        ' The first Update stores the row so that IdAutonumber can be read back. The id is then
        ' IdSede1 times 10000000 plus that number, so site 3 with autonumber 45 gives 30000045,
        ' which the second Update saves.
        rrcd1.Update()
        rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()

        Close_rrcd()
        Exit Sub
ErrSalva:
        ' Number and description are copied before CancelUpdate and Close_rrcd run, since those
        ' calls could reset Err, and are then raised again for the caller.
        Dim nErrSalva As Integer = Err.Number
        Dim sErrSalva As String = Err.Description
        ' Only a row still in edit or add mode is cancelled, so an error raised after an Update
        ' leaves the stored data as it is.
        If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        Err.Raise(nErrSalva, , sErrSalva)
    End Sub

    ''' <summary>
    ''' Fills DcBanca2 with bank accounts and DcSpese with expense accounts, then shows the names of
    ''' accounts chosen earlier.
    ''' </summary>
    Private Sub Carica_Conti_C()

        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)


        ' The bank query appends this filter, which drops accounts whose ContoReport ends in .0 or
        ' .00.
        ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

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
        TblInput = TblInput & StringaIdGruppoCogeBanca("conti")
        TblInput = TblInput & ") "

        TblInput = TblInput & ApriDbSede.Stringa

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' CaricaCB shows NomeConto (the name plus the report code) and keeps idconto as the value
        ' that the SelectionChangeCommitted handlers read.
        CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")

        ' From here on errors are skipped, so a stored id that no longer resolves does not stop
        ' the expense list from loading.
        On Error Resume Next
        On Error Resume Next
        If Not IsNt(C_ContoBanca_C) Then
            DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
        End If

        ' DCBanca1 is filled from C_contobanca, which is a separate field from C_ContoBanca_C.
        If Not IsNt(C_contobanca) Then
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        End If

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
        ' Like with no wildcard acts as an exact match on the lowercased company name, so only
        ' that exact name switches the base filter from idmastro 4 to budget items starting with
        ' 050.030.
        If Not LCase(Nome_Azienda) Like "emergency" Then
            TblInput = TblInput & " (conti.idmastro = 4 "  'spese operative di base
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'" 'spese di struttura di base
        End If
        ' The first group also requires project 10000001, a ContoReport not ending in .0 and an
        ' idmastro not above 4.
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and not conti.idmastro>4)" ' spese operative di sviluppo

        ' For a project above 10000001 a second group is ORed in; project 10000005, for example,
        ' adds "(conti.idprogetto = 10000005 ...)". It covers that project's own accounts, minus
        ' the four ids returned by the Id_conto functions.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and not conti.idconto = " & Id_contoDiffCambioA()
            TblInput = TblInput & " and not "
            TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
            TblInput = TblInput & " and not  "
            TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()
            TblInput = TblInput & " and not  "
            TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()
            TblInput = TblInput & " and not conti.idmastro>4)" ' spese operative di sviluppo

        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then
            With DcSpese
                .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End With
        End If

    End Sub
    ''' <summary>
    ''' Reloads only DcSpese with the same two-group filter as Carica_Conti_C, but without excluding
    ''' the four Id_conto accounts, and orders by budgetitem before the name.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()
        'spese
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
        TblInput = TblInput & " WHERE  "
        If Not LCase(Nome_Azienda) Like "emergency" Then
            TblInput = TblInput & " (conti.idmastro = 4"  'spese operative di base
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'" 'spese di struttura di base
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)" ' spese operative di sviluppo

        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)" ' spese operative di sviluppo
        End If
        TblInput = TblInput & " ORDER BY  budgetitem, NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then
            With DcSpese
                .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End With
        End If

    End Sub


    ''' <summary>
    ''' Stores the chosen bank id for IDContoBanca, and its linked group in C_idgruppo2_C for
    ''' idgruppo2. A null selection changes nothing.
    ''' </summary>
    Private Sub DCBanca2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted
        If DcBanca2.SelectedValue Is Nothing Then
            Exit Sub
        End If


        C_ContoBanca_C = DcBanca2.SelectedValue
        DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
        C_idgruppo2_C = Conto_Collegato(C_ContoBanca_C)
        DcSpese.Focus()
    End Sub

    Private Sub DCBanca2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca2.Leave
        ' With no bank charges entered, focus goes straight to DcSpese, whose Enter handler then
        ' skips on to DcDCambio.
        If IsNt(Bankcharges.Text) Then
            DcSpese.Focus()
        End If
    End Sub

    Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            DcSpese.Focus()
        End If
    End Sub

    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The chosen expense id and its linked group feed IDContoSpese and idgruppo1. Focus moves
        ' to DcDCambio when an account is set or no charges are entered.
        C_ContoSpese_C = DcSpese.SelectedValue
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
        C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)


        If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then
            DcDCambio.Focus()
        End If

    End Sub

    Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
        ' Without bank charges no expense account is needed, so Command1 is enabled and focus
        ' jumps to DcDCambio.
        If IsNt(Bankcharges.Text) Then
            Command1.Enabled = True
            DcDCambio.Focus()
        End If

        DcSpese.Select(0, Len(DcSpese.Text))
    End Sub

    Private Sub DcDCambio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDCambio.Enter
        With DcDCambio
            .Select(0, Len(DcDCambio.Text))

        End With
    End Sub

    Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted
        If DcDCambio.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The chosen id becomes IDContoDC. Once it is set, or when there is no exchange
        ' difference, Command1 is enabled and focused.
        C_ContoDiffC = DcDCambio.SelectedValue
        DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)

        If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub

    Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress
        ' Enter or Tab applies the same rule as a committed selection, so the keyboard path can
        ' reach Command1 without picking from the list.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then
                Command1.Enabled = True
                Command1.Focus()
                Exit Sub
            End If

        End If
    End Sub
End Class
