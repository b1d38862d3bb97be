' Handles the entry and saving of a currency transfer, with its amounts, date, exchange rate and
' accounts. Enter or Tab in each field checks the value and moves focus along a fixed path:
' Grossbirr to CambiatiInforEuro, Iddate to DcProgetto, then DcBanca2, DcSpese, DcDCambio and
' finally Command1. Leaving Grossbirr works out the exchange rate and the exchange difference from
' the amount boxes. The combo handlers store the chosen account ids and their linked group ids in
' shared variables. Salvataggio_C then writes those variables and the text boxes into one
' Transfershq row, keyed by transaction number and Sede_Passaggio. Carica_Conti_C and
' Carica_Conti_C_spese fill the account combos through the shared TblInput query string.
Option Explicit On
Partial Friend Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Bank account combo filled by Carica_Conti_C; its committed selection sets C_ContoBanca_C and
    ''' C_idgruppo2_C.
    ''' </summary>
    Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Final button in the focus chain; it is enabled only once the expense or exchange-difference
    ''' step lets the user through.
    ''' </summary>
    Public WithEvents Command1 As System.Windows.Forms.Button


    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Grossbirr.KeyPress
		' Codes 13 and 9 are Enter and Tab; setting Handled stops the key being processed any
		' further.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(Grossbirr.Text) Then
                ' A zero amount is refused by keeping focus here; any other number is formatted to
                ' two decimals and the difference is refreshed.
                If CDbl(Grossbirr.Text) = 0 Then
                    Grossbirr.Focus()
                Else
                    Dim Grossbirr_Renamed As String = Grossbirr.Text
                    ErrorHandling.ControllaVirgola(Grossbirr_Renamed)
                    Grossbirr.Text = FormatNumber(Grossbirr_Renamed, 2)
                    ' Difference is NetTransferred minus CambiatiInforEuro, e.g. 1050,00 - 1000,00
                    ' gives 50,00.
                    DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                    CambiatiInforEuro.Focus()
                End If
            Else
                With Grossbirr
                    ' Non-numeric text is fully selected, so the next keystroke replaces it.
                    .Select(0, Len(.Text))
                End With
                Grossbirr.Focus()
            End If
        End If
	End Sub

    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Leave
        ' From here on, any failing statement (for example CDbl on text that is not a number) is
        ' skipped and the next one runs, so a box can keep its old text.
        On Error Resume Next
        ' Empty boxes are set to zero first, so the CDbl calls below have a number to read.
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(0, 2)
        If IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(0, 2)
        If IsNt(DiffCambioCambiati.Text) Then DiffCambioCambiati.Text = FormatNumber(0, 2)

        ' Computed before Grossbirr is normalised, then computed again once the rate is known.
        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
        If Not IsNumeric(Grossbirr.Text) Then
            ' The literal uses a comma as the decimal separator, the same as the values
            ' FormatNumber produces elsewhere in the form.
            Grossbirr.Text = "0,00"
        Else
            Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            NetTransferred.Text = "0,00"
        End If
        ' The nonzero check keeps the division away from a zero divisor.
        If Not IsNt(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            ' The rate is Grossbirr divided by CambiatiInforEuro, rounded to 6 places. For
            ' example, 55000,00 / 1000,00 gives 55,000000. An empty or zero CambiatiInforEuro
            ' gives a rate of 1.
            xRate_C = CDec(System.Math.Round(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6))
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        Else
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If
        ' Recomputed so the final difference matches the normalised boxes; the branch below can
        ' still override it.
        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
        ' When C_ValutaC is 1001, Grossbirr takes the place of CambiatiInforEuro, e.g.
        ' NetTransferred 1050,00 and Grossbirr 1000,00 give 50,00.
        If C_ValutaC = 1001 Then
            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(Grossbirr.Text) + 0), 2)
        End If
    End Sub

    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        ' Selecting all the text on entry lets a new date be typed straight over the old one.
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' An empty date leaves focus where it is and skips all checks.
            If IsNt(Iddate.Text) Then Exit Sub
            Val_Data = Iddate.Text
            ' The code relies on Formatta_data setting valida and, when valida is true, leaving
            ' the reformatted date in Val_Data.
            Formatta_data(Val_Data, valida)
            ' An invalid, non-empty date is selected for retyping and focus stays on the box.
            If valida = False And Not IsNt(Val_Data) Then
                With Iddate
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            Else
                If valida Then Iddate.Text = Val_Data
            End If
            ' The same date is passed as both bounds, together with 10000001 and Sede_Passaggio; a
            ' False result shows S_WrongDate and keeps focus on the date.
            If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddate.Focus()
                Exit Sub
            End If
            DcProgetto.Focus()
        End If
	End Sub

    ''' <summary>
    ''' Inserts or updates the Transfershq row that matches the transaction number and
    ''' Sede_Passaggio, then derives its id from the site and the autonumber.
    ''' </summary>
    Private Sub Salvataggio_C()
        Dim rsP1 As ADODB.Recordset

        rsP1 = New ADODB.Recordset

        ' Without a numeric transaction number nothing is saved; the number is joined straight
        ' into the SQL below.
        If Not IsNumeric(Numerotransazione_C.Text) Then Exit Sub

        TblInput = "Select * from Transfershq where numerotransazione =" & Numerotransazione_C.Text _
            & " and idsede1 = " & Sede_Passaggio
        ' A keyset cursor with pessimistic locking lets the shared rrcd1 recordset add or edit the
        ' row; Close_rrcd releases it at the end.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' No match adds a new row stamped with Sede_Passaggio; a match is overwritten in place.
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Sede_Passaggio
        End If

        With rrcd1
            ' Stays active to the end of the procedure, so a field that fails to convert is
            ' skipped while the others, both Updates and the id are still written.
            On Error Resume Next

            .Fields("Iddate").Value = Iddate.Text
            ' Stored grossTransferred takes the NetTransferred box and stored NetTransferred takes
            ' CambiatiInforEuro, the same two values whose difference goes into DCambio.
            .Fields("grossTransferred").Value = CDbl(NetTransferred.Text) + 0
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = CDbl(CambiatiInforEuro.Text) + 0
            .Fields("grossbirr").Value = Grossbirr.Text
            .Fields("bankcharges").Value = Bankcharges.Text
            .Fields("Received").Value = received.Text
            ' Rounded to six places, the same precision the rate box shows.
            .Fields("ExchangeRate").Value = System.Math.Round(CDbl(ExchangeRate_C.Text), 6)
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
            ' An empty C_SedeAmm1 falls back to C_SedeCompetenza_C; the shared variable keeps that
            ' value after this call.
            If IsNt(C_SedeAmm1) Then
                C_SedeAmm1 = C_SedeCompetenza_C
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("IdProgettoAdmin").Value = C_Contatto
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm1
        End With
        ' The first Update stores the row, and the id line relies on IdAutonumber being filled by
        ' then.
        rrcd1.Update()

        ' The id joins site and autonumber, e.g. IdSede1 3 and IdAutonumber 42 give 30000042; the
        ' second Update saves it.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()

        Close_rrcd()
    End Sub

    Private Sub Carica_Conti_C()
        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
        ' Leaves out accounts whose ContoReport ends in ".0" or ".00".
        Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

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

        TblInput = TblInput & Stringa
        ' Accounts that appear in TipoAnagrafica are left out of the bank list.
        TblInput = TblInput & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = Conti.IdConto)"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        ' The combo shows the combined name and report code and carries idconto as its value.
        CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        On Error Resume Next
        ' The combo texts of previously chosen accounts are restored from their stored ids.
        If Not IsNt(C_ContoBanca_C) Then DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
        If Not IsNt(C_contobanca) Then DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)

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

        ' Like without wildcards compares the whole lowercased name; one company name uses a
        ' budget item prefix, and all others use idmastro 4.
        If Not LCase(Nome_Azienda) Like "emergency" Then
            TblInput = TblInput & " (conti.idmastro = 4 "
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
        End If

        ' Every account in the first group belongs to project 10000001, with report codes ending
        ' ".0" left out and idmastro capped at 4.
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and not conti.idmastro>4)"

        ' A second OR group is added only for projects above 10000001, with the accounts of that
        ' project minus the four ids returned by the Id_conto helpers.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then 'C_progetto_Crendiconto_C Not local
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
        If Not IsNt(C_ContoSpese_C) Then
            With DcSpese
                .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Refills only the expense combo with the same rules as Carica_Conti_C but without the four
    ''' excluded ids, ordered by budget item first.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()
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
            TblInput = TblInput & " (conti.idmastro = 4"
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)"

        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then 'C_progetto_Crendiconto_C Not local
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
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


    Private Sub DCBanca2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted
        If DcBanca2.SelectedValue Is Nothing Then Exit Sub
        ' Stores the chosen account id, and Conto_Collegato gives the group id saved later as
        ' idgruppo2.
        C_ContoBanca_C = CDbl(DcBanca2.SelectedValue)
        DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
        C_idgruppo2_C = Conto_Collegato(C_ContoBanca_C)
        DcSpese.Focus()
    End Sub

    Private Sub DCBanca2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca2.Leave
        ' With no bank charges entered, leaving the bank combo goes straight to the expense combo.
        If IsNt(Bankcharges.Text) Then DcSpese.Focus()
    End Sub


    Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            DcSpese.Focus()
        End If
    End Sub
    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then Exit Sub


        C_ContoSpese_C = CDbl(DcSpese.SelectedValue)
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
        ' Linked group of the expense account, saved later as idgruppo1.
        C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)
        ' Focus moves on once an expense account id is held, or when there are no bank charges.
        If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then DcDCambio.Focus()


    End Sub


    Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
        ' With no bank charges the expense step is skipped: Command1 is enabled and focus jumps to
        ' the exchange-difference combo.
        If IsNt(Bankcharges.Text) Then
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


    Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted

        If DcDCambio.SelectedValue Is Nothing Then Exit Sub
        C_ContoDiffC = CDbl(DcDCambio.SelectedValue)
        DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)
        ' Command1 is enabled once an exchange-difference account is held, or when the difference
        ' box is empty.
        If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub

    Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            ' Same rule as the committed selection, applied on Enter or Tab.
            If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub

    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            On Error Resume Next
            ' Recomputed from the current C_ContoSpese_C, so Enter or Tab refreshes the group even
            ' without a committed selection.
            C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)
            If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then
                ' The exchange-difference combo is enabled before focus moves to it.
                DcDCambio.Enabled = True
                DcDCambio.Focus()
            End If
        End If
    End Sub

End Class
