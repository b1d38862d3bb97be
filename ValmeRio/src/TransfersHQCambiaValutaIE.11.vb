' Records a currency exchange transfer: from a date, a local amount and chosen accounts, the form
' works out the converted amount, the exchange rate and the exchange difference, then inserts one
' row into Transfershq. Combo handlers copy each chosen account into shared variables
' (C_ContoBanca_C, C_ContoSpese_C, C_ContoDiffC and the group ids), and Salva_Carica reads those
' variables when it fills the record. Focus moves from date to project, bank, expense and
' exchange-difference accounts. The expense account is skipped when bank charges are empty, and
' Command1 is enabled at the expense or difference step. Carica_Conti_C and Carica_Conti_C_spese
' fill the account lists and reselect the accounts already stored.
Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
        ' With Resume Next, a failed conversion skips only its own line. For example, a
        ' non-numeric grossbirr makes the Cambio call fail, so Cambiato keeps its default 0 and
        ' the converted amount shows 0,00.
        On Error Resume Next

        ' Empty amount fields are set to 0,00 first so that the "+ 0" arithmetic below has numbers
        ' to work on.
        If IsNothing.IsNt(NetTransferred.Text) Then

            NetTransferred.Text = FormatNumber(0, 2)

        End If

        If IsNothing.IsNt(CambiatiInforEuro.Text) Then

            CambiatiInforEuro.Text = FormatNumber(0, 2)

        End If

        If IsNothing.IsNt(DiffCambioCambiati.Text) Then

            DiffCambioCambiati.Text = FormatNumber(0, 2)

        End If
        Dim Cambiato As Double
        ' The amount is converted using the currency shown in DataCombo2 and the rate for the date
        ' in Iddate. This happens before grossbirr is reformatted, so it uses the raw text the
        ' user typed.
        Cambiato = CambiUtilizza.Cambio((DataCombo2.Text), grossbirr.Text + 0, Iddate.Text)
        CambiatiInforEuro.Text = FormatNumber(Cambiato, 2)
        ' The exchange difference is the amount entered as transferred minus the converted amount.
        ' For example, 100,00 minus 98,50 gives 1,50.
        DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)

        ' The amount is normalized to two decimals, or reset to "0,00" when it is not numeric. The
        ' rate below divides by this normalized text.
        If Not IsNumeric(grossbirr.Text) Then

            grossbirr.Text = "0,00"

        Else

            grossbirr.Text = FormatNumber(grossbirr.Text, 2)

        End If

        If Not IsNothing.IsNt(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then

            ' The rate is the local amount per unit of converted amount, rounded to 6 places. For
            ' example, grossbirr 5500,00 over CambiatiInforEuro 100,00 gives 55,000000. If the
            ' converted amount is zero, the Else branch sets the rate to 1.
            xRate_C = CDec(Math.Round(grossbirr.Text / CambiatiInforEuro.Text, 6))

            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)

        Else
            xRate_C = CDec(1)

            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)


        End If

        ' The difference is recomputed after the rate step so the field shows the value from the
        ' final converted amount.
        DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)

        ' When the loaded currency code is 1001, the difference is taken against the raw local
        ' amount instead of the converted one.
        If C_ValutaC = 1001 Then

            DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (grossbirr.Text + 0), 2)

        End If

    End Sub

    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter


        With Iddate

            ' Selecting the whole date makes the next keystroke replace it rather than append to
            ' it.
            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Only Enter or Tab (ASCII 9) triggers validation. Any other key passes through unchanged.
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then

            If IsNothing.IsNt(Iddate.Text) Then
                Exit Sub
            End If

            Val_Data = Iddate.Text

            ' Formatta_data rewrites the shared Val_Data and sets the shared valida flag, which
            ' the next two checks read.
            Formatta_data(Val_Data, valida)

            ' An invalid, non-empty date is reselected and focus stays here, so the user can
            ' retype it.
            If Not valida And Not IsNothing.IsNt(Val_Data) Then

                With Iddate

                    .Select(0, Len(.Text))

                End With

                Exit Sub

            End If

            If valida Then

                Iddate.Text = Val_Data

            End If

            ' The date is checked as both the start and the end of a range for project 10000001
            ' and the current site. Focus moves to the project combo only if the check passes.
            If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Id_SedeGlobale) Then

                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                Iddate.Focus()

            Else

                DcProgetto.Focus()

            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        ' The key is suppressed only when KeyAscii is 0. Otherwise the original character is kept.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Salva_Carica()

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset

        TblInput = "Select * from Transfershq "

        ' rrcd1 is the shared recordset, opened here with a keyset cursor and pessimistic locking
        ' so that AddNew and Update can be used. Close_rrcd releases it after the save.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()
        rrcd1.Fields("IdSede1").Value = Id_SedeGlobale

        With rrcd1

            ' Resume Next lets a field that fails to convert be skipped while the remaining fields
            ' are still assigned.
            On Error Resume Next
            .Fields("Iddate").Value = Iddate.Text
            ' The transferred amount goes to grossTransferred, and the converted amount goes to
            ' the NetTransferred column.
            .Fields("grossTransferred").Value = NetTransferred.Text + 0
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = CambiatiInforEuro.Text + 0
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = Bankcharges.Text
            .Fields("Received").Value = received.Text

            .Fields("ExchangeRate").Value = CDbl(Math.Round(CDbl(ExchangeRate_C.Text), 6))

            ' The transaction number is written only when one was entered, so an empty box leaves
            ' the column as the insert default.
            If Not IsNothing.IsNt(Numerotransazione_C.Text) Then

                .Fields("numerotransazione").Value = Numerotransazione_C.Text

            End If

            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("IDContoBanca").Value = C_ContoBanca_C
            .Fields("IDContoSpese").Value = C_ContoSpese_C
            .Fields("IDContoDC").Value = C_ContoDiffC
            .Fields("DCambio").Value = DiffCambioCambiati.Text
            .Fields("NumeroTransazioneDC").Value = Numerotransazione_DC.Text
            .Fields("Valuta").Value = C_ValutaSC
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaC
            .Fields("idsede").Value = C_SedeCompetenza_C
            .Fields("idgruppo1").Value = C_idgruppo1_C
            .Fields("idgruppo2").Value = C_idgruppo2_C
            .Fields("idgruppo3").Value = C_idgruppo3_C
            ' The shared C_SedeAmm1 itself is overwritten with the competence site when empty, so
            ' the fallback stays in place after this save. It fills both IdSedeAmm and
            ' IdDestinazione.
            If IsNothing.IsNt(C_SedeAmm1) Then

                C_SedeAmm1 = C_SedeCompetenza_C

            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm1
            .Fields("IdProgettoAdmin").Value = C_Contatto

        End With

        ' Error trapping is restored before Update, so a failed insert raises instead of being
        ' silently ignored.
        On Error GoTo 0
        rrcd1.Update()
        Close_rrcd()

        ' The record key is built after the insert from the autonumber. For example, idsede1 3
        ' with IdAutonumber 45 gives ID 30000045. Only rows whose ID is still null are touched.
        cn.Execute("Update Transfershq set ID = idsede1 * 10000000  + IdAutonumber  where id is null")

    End Sub

    Private Sub Carica_Conti_C()

        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)

        ' This suffix leaves out accounts whose report code ends in ".0" or ".00".
        Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.contoreport,"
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
        TblInput = TblInput & Stringa
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' The same bank account query fills both bank combos.
        CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")

        CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        On Error Resume Next

        ' Each combo is preset to the name and report code of the account id already stored, if
        ' there is one.
        If Not IsNothing.IsNt(C_contobanca) Then

            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)

        End If
        If Not IsNothing.IsNt(C_ContoBanca_C) Then

            DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)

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

        ' LCase with a pattern that has no wildcards matches only the exact name "emergency". That
        ' company picks expense accounts by budget item prefix 050.030, and every other company
        ' uses idmastro 4.
        If Not LCase(Nome_Azienda) Like "emergency" Then

            TblInput = TblInput & " (conti.idmastro = 4 "

        Else

            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"

        End If

        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and not conti.idmastro>4)"

        ' When a project above 10000001 is set, its own accounts are added with OR. The four
        ' exchange-difference and exchange-risk accounts are left out of that list.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then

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
            TblInput = TblInput & " and not conti.idmastro>4)"

        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")


        On Error Resume Next

        If Not IsNothing.IsNt(C_ContoSpese_C) Then

            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If

    End Sub

    ''' <summary>
    ''' This fills the same DcSpese list as Carica_Conti_C but differs in three ways. The project
    ''' branch filters on idchiave instead of contoreport, it does not exclude the exchange
    ''' accounts, and the results are ordered by budget item first.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()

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

        If Not LCase(Nome_Azienda) Like "emergency" Then

            TblInput = TblInput & " (conti.idmastro = 4"

        Else

            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"

        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"

        TblInput = TblInput & " and  not conti.idmastro>4)"

        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then

            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.idchiave  like '%.0'"

            TblInput = TblInput & " and  not conti.idmastro>4)"

        End If

        TblInput = TblInput & " ORDER BY  budgetitem, NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        If Not IsNothing.IsNt(C_ContoSpese_C) Then

            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If

    End Sub

    Private Sub DCBanca2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted

        If DcBanca2.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The selected id is kept in the shared variable that Salva_Carica writes to IDContoBanca.
        ' The linked group goes to idgruppo2.
        C_ContoBanca_C = DcBanca2.SelectedValue

        DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)

        C_idgruppo2_C = Conto_Collegato(C_ContoBanca_C)

        DcSpese.Focus()
    End Sub

    Private Sub DCBanca2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca2.Leave

        ' With no bank charges, focus jumps to DcSpese, and DcSpese_Enter then passes it on to the
        ' difference account.
        If IsNothing.IsNt(Bankcharges.Text) Then

            DcSpese.Focus()

        End If

    End Sub

    Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress

        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = 9 Then

            DcSpese.Focus()

        End If

    End Sub

    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted

        If DcSpese.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ContoSpese_C = DcSpese.SelectedValue


        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)

        ' The linked group of the expense account is stored for idgruppo1 in the saved record.
        C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)

        If Not IsNothing.IsNt(C_ContoSpese_C) Or IsNothing.IsNt(Bankcharges.Text) Then

            DcDCambio.Focus()

        End If

    End Sub

    Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter

        ' When there are no bank charges, the expense account is skipped: Command1 is enabled and
        ' focus moves to the difference account.
        If IsNothing.IsNt(Bankcharges.Text) Then

            Command1.Enabled = True
            DcDCambio.Focus()

        End If

        DcSpese.Select(0, Len(DcSpese.Text))

    End Sub
    Private Sub DcDCambio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDCambio.Enter

        With DcDCambio

            DcDCambio.Select(0, Len(DcDCambio.Text))

        End With

    End Sub

    Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted

        If DcDCambio.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' C_ContoDiffC is saved as IDContoDC. Command1 is enabled once an account is chosen or
        ' there is no difference to post.
        C_ContoDiffC = DcDCambio.SelectedValue

        DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)

        If Not IsNothing.IsNt(C_ContoDiffC) Or IsNothing.IsNt(DiffCambioCambiati.Text) Then

            Command1.Enabled = True
            Command1.Focus()

        End If
    End Sub

    Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress

        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = 9 Then

            On Error Resume Next

            If Not IsNothing.IsNt(C_ContoDiffC) Or IsNothing.IsNt(DiffCambioCambiati.Text) Then

                Command1.Enabled = True

                Command1.Focus()

            End If

        End If

    End Sub

    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress

        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = 9 Then

            On Error Resume Next

            ' The group is reread from the last committed expense selection, because typing alone
            ' does not change C_ContoSpese_C.
            C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)

            If Not IsNothing.IsNt(C_ContoSpese_C) Or IsNothing.IsNt(Bankcharges.Text) Then

                DcDCambio.Enabled = True
                DcDCambio.Focus()

            End If

        End If

    End Sub

End Class
