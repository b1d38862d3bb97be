' Loads a paired transfer compensation into the form and drives its language picker.
' VisualizzaMovimento takes the transaction number in N_transizione and finds its linked group of
' up to four transaction numbers in partitadoppiacollegate. It then reads one Transfershq row for
' the S-side number and one for the C-side number, filling the amount, account, office, currency
' and project boxes and the C_ variables from them. When a lookup finds nothing, it closes the
' form or stops early. The language combo is refilled on entry, and when Enter or Tab is pressed
' with a choice, it is hidden before the form is translated.
Imports ADODB

Partial Friend Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs N_transizione and Sede_Passaggio set before it runs, and closes the form when there is
    ''' no transaction number. The amount and transaction boxes start at 0, so a null field leaves 0
    ''' rather than the previous record's value.
    ''' </summary>
    Private Sub VisualizzaMovimento()
        If IsNt(N_transizione) Then Me.Close() : Exit Sub
        Bankcharges.Text = 0
        grossbirr.Text = 0
        NetTransferred.Text = 0
        CambiatiInforEuro.Text = 0
        DiffCambioCambiati.Text = 0
        received.Text = 0
        AmountInCurrency.Text = 0
        Dim rs As New Recordset
        Numerotransazione_S.Text = 0
        NumeroTransazioneGcS.Text = 0
        Numerotransazione_C.Text = 0
        NumeroTransazioneGcC.Text = 0
        With rrcd1
            ' The given number may be any of the four linked numbers, so all four columns are
            ' matched, and only the first matching row is used.
            sql = "select * from partitadoppiacollegate where idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " or numerotransazione1 = " & N_transizione
            sql = sql & vbCrLf & " or numerotransazione2 = " & N_transizione
            sql = sql & vbCrLf & " or numerotransazione3 = " & N_transizione
            sql = sql & vbCrLf & " )"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' Columns map in order: numerotransazione to the S box, 1 to its Gc box, 2 to the
                ' C box and 3 to its Gc box; a null column leaves 0.
                If Not IsNt(.Fields("numerotransazione").Value) Then Numerotransazione_S.Text = .Fields("numerotransazione").Value
                If Not IsNt(.Fields("NumeroTransazione1").Value) Then NumeroTransazioneGcS.Text = .Fields("NumeroTransazione1").Value
                If Not IsNt(.Fields("NumeroTransazione2").Value) Then Numerotransazione_C.Text = .Fields("NumeroTransazione2").Value
                If Not IsNt(.Fields("NumeroTransazione3").Value) Then NumeroTransazioneGcC.Text = .Fields("NumeroTransazione3").Value
            Else
                ' With no link row there is no paired movement to show, so the recordset is
                ' released and the form closes.
                .Close()
                Me.Close()
                Exit Sub
            End If
            .Close()
        End With
        ' When IsNt treats a Gc number as empty, the plain S or C number stands in for it; the
        ' same fallback is repeated at the end.
        If IsNt(NumeroTransazioneGcS.Text) Then NumeroTransazioneGcS.Text = Numerotransazione_S.Text
        If IsNt(NumeroTransazioneGcC.Text) Then NumeroTransazioneGcC.Text = Numerotransazione_C.Text
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = "Select * from Transfershq "
        ' Val turns a non-numeric box into 0, so the query still runs and simply finds no row.
        sql = sql & vbCrLf & " where numerotransazione=" & CStr(Val(Numerotransazione_S.Text)) & " and idsede1 = " & Sede_Passaggio
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            MsgBox("Registrazione non trovata!!!")
            rs.Close()
            ' Both labels sit at the end of the method, so this jump leaves with the fields as
            ' filled so far.
            GoTo ResetAll
        End If
        If Not IsNt(rs.Fields("Iddate").Value) Then
            Iddate.Text = rs.Fields("Iddate").Value
        End If
        If Not IsNt(rs.Fields("NetTransferred").Value) Then
            ' S-side amounts are negated for display, so a stored -250 shows as 250.00.
            NetTransferred.Text = FormatNumber(rs.Fields("NetTransferred").Value * (-1), 2)
        End If
        If Not IsNt(rs.Fields("grossbirr").Value) Then
            AmountInCurrency.Text = FormatNumber(rs.Fields("grossbirr").Value * (-1), 2)
        End If
        If Not IsNt(rs.Fields("Received").Value) Then
            received.Text = FormatNumber(rs.Fields("Received").Value * (-1), 2)
        End If
        If Not IsNt(rs.Fields("ExchangeRate").Value) Then
            ' The rate keeps six decimals, unlike the two used for amounts.
            ExchangeRate.Text = FormatNumber(rs.Fields("ExchangeRate").Value, 6)
        End If
        If Not IsNt(rs.Fields("numerotransazione").Value) Then
            Numerotransazione_S.Text = rs.Fields("numerotransazione").Value
        Else
            Numerotransazione_S.Text = 0
        End If
        If Not IsNt(rs.Fields("IdSedeAmm").Value) Then
            C_SedeAmm = rs.Fields("IdSedeAmm").Value
        End If
        If Not IsNt(rs.Fields("idprogetto").Value) Then
            C_ProgettoRendiconto = rs.Fields("idprogetto").Value
            ' A null project leaves DcProgetto untouched but sets the project ID to 0.
            DcProgetto.Text = StampaRicevuta.F_TitoloBreve(C_ProgettoRendiconto)
        Else
            C_ProgettoRendiconto = 0
        End If
        C_Contatto = 0
        If Not IsNt(rs.Fields("IdProgettoAdmin").Value) Then C_Contatto = rs.Fields("IdProgettoAdmin").Value
        If Not IsNt(rs.Fields("IDContoBanca").Value) Then C_contobanca = rs.Fields("IDContoBanca").Value
        If Not IsNt(rs.Fields("idsede").Value) Then C_SedeC = rs.Fields("idsede").Value
        If Not IsNt(rs.Fields("ValutaCaricata").Value) Then C_ValutaSC = rs.Fields("ValutaCaricata").Value Else C_ValutaSC = 0
        ' Boxes show the text looked up by ID; for accounts, this is the name and report code
        ' joined by a space.
        DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        If Not IsNt(C_SedeAmm) Then
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        If Not IsNt(C_SedeC) Then
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If
        If Not IsNt(rs.Fields("IdProgettoAdmin").Value) Then
            C_Contatto = rs.Fields("IdProgettoAdmin").Value
        End If
        If Not IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If
        rs.Close()
        ' The C-side row uses the same office filter, and its amounts keep their stored sign.
        rs.Open("Select * from Transfershq where numerotransazione=" & CStr(Val(Numerotransazione_C.Text)) & " and idsede1 = " & CStr(Sede_Passaggio), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            rs.Close()
            ' Without a C row the method stops here, so the check box, account reloads and
            ' description below are not refreshed.
            GoTo NoMoving
        End If
        If Not IsNt(rs.Fields("idprogetto").Value) Then
            C_progetto_Crendiconto_C = rs.Fields("idprogetto").Value
            DcProgetto1.Text = StampaRicevuta.F_TitoloBreve(C_progetto_Crendiconto_C)
        Else
            C_progetto_Crendiconto_C = 0
        End If
        If Not IsNt(rs.Fields("idsede").Value) Then C_SedeCompetenza_C = rs.Fields("idsede").Value
        If Not IsNt(rs.Fields("IdSedeAmm").Value) Then C_SedeAmm1 = rs.Fields("IdSedeAmm").Value Else C_SedeAmm1 = 0
        If Not IsNt(rs.Fields("ValutaCaricata").Value) Then C_ValutaC = rs.Fields("ValutaCaricata").Value Else C_ValutaC = 0
        If Not IsNt(rs.Fields("NetTransferred").Value) Then
            CambiatiInforEuro.Text = FormatNumber(rs.Fields("NetTransferred").Value, 2)
        End If
        If Not IsNt(rs.Fields("NetTransferred").Value) Then
            ' received is written three times in this block, and all three are overwritten by the
            ' gross-minus-charges value below.
            received.Text = FormatNumber(rs.Fields("NetTransferred").Value, 2)
        End If
        If Not IsNt(rs.Fields("grossbirr").Value) Then
            grossbirr.Text = FormatNumber(rs.Fields("grossbirr").Value, 2)
        End If
        If Not IsNt(rs.Fields("Received").Value) Then
            received.Text = FormatNumber(rs.Fields("Received").Value, 2)
        End If
        If Not IsNt(rs.Fields("numerotransazione").Value) Then
            Numerotransazione_C.Text = rs.Fields("numerotransazione").Value
        Else
            Numerotransazione_C.Text = 0
        End If
        If Not IsNt(rs.Fields("bankcharges").Value) Then
            Bankcharges.Text = FormatNumber(rs.Fields("bankcharges").Value, 2)
        End If
        If Not IsNt(rs.Fields("DCambio").Value) Then
            DiffCambioCambiati.Text = FormatNumber(rs.Fields("DCambio").Value, 2)
        End If
        If Not IsNt(rs.Fields("IDContoSpese").Value) Then C_ContoSpese_C = rs.Fields("IDContoSpese").Value
        ' The reset makes C_Contatto end with the C row's IdProgettoAdmin, replacing the S row's
        ' value.
        C_Contatto = 0
        If Not IsNt(rs.Fields("IdProgettoAdmin").Value) Then
            C_Contatto = rs.Fields("IdProgettoAdmin").Value
        End If
        If Not IsNt(rs.Fields("IDContoBanca").Value) Then C_ContoBanca_C = rs.Fields("IDContoBanca").Value
        If Not IsNt(rs.Fields("IDContoDC").Value) Then C_ContoDiffC = rs.Fields("IDContoDC").Value
        If Not IsNt(rs.Fields("NumeroTransazioneDC").Value) Then Numerotransazione_D.Text = rs.Fields("NumeroTransazioneDC").Value
        ' Adding 0 forces numeric conversion of the box texts: gross 500.00 and charges 12.50 give
        ' 487.5, without the two-decimal formatting used elsewhere.
        received.Text = grossbirr.Text + 0 - (Bankcharges.Text + 0)
        DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        DcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)
        DcDCambio.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
        If Not IsNt(C_SedeAmm1) Then
            ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        End If
        If Not IsNt(C_SedeCompetenza_C) Then
            ComboSede1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        End If
        If Not IsNt(C_ValutaC) Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
        End If
        rs.Close()
        ' The box is ticked when F_Spuntato reports true for either the C or the S transaction
        ' number.
        Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        If Controlla_primanota.F_Spuntato(CDbl(Numerotransazione_C.Text), Sede_Passaggio) Or
           Controlla_primanota.F_Spuntato(CDbl(Numerotransazione_S.Text), Sede_Passaggio) Then
            Check2.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        Call Carica_Conti()
        Call Carica_Conti_C()
        ' The account texts are set again after Carica_Conti and Carica_Conti_C run, so the shown
        ' accounts follow the stored IDs after those calls.
        DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        DcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)
        DcDCambio.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
        ' The C bank box is filled only when the C row gave a bank account.
        If Not IsNt(C_ContoBanca_C) Then DcBanca2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
        sql = "Select * from partitadoppia "
        ' The description comes from the first double-entry line of the S transaction, in
        ' idtransazione order.
        sql = sql & vbCrLf & " where numerotransazione=" & CStr(Val(Numerotransazione_S.Text)) & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " Order by idtransazione "
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("Description").Value) Then Descrizione.Text = .Fields("Description").Value
            End If
            .Close()
        End With
        If IsNt(NumeroTransazioneGcS.Text) Then NumeroTransazioneGcS.Text = Numerotransazione_S.Text
        If IsNt(NumeroTransazioneGcC.Text) Then NumeroTransazioneGcC.Text = Numerotransazione_C.Text
' Shared exit point for the early jumps above.
NoMoving:
ResetAll:
    End Sub

    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        ' Errors in this handler are skipped over instead of raised.
        On Error Resume Next
        With ComboLingua
            ' The list is rebuilt on each entry, so it holds exactly these three codes without
            ' duplicates.
            With .Items
                .Clear()
                .Add("EN")
                .Add("ES")
                .Add("IT")
            End With
            ' The current language from F_Lingua is shown and fully selected, so typing replaces
            ' it.
            .Text = F_Lingua("")
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Return and Keys.Tab equal ASCII 13 and 9, so the typed character code can be
        ' compared with them directly.
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            If ComboLingua.Text <> "" Then
                ' The combo hides itself before translating; an empty choice leaves it visible and
                ' the form untranslated.
                ComboLingua.Visible = False
                Call TraduciFormTransfersHQCompensazioniCorr()
            End If
        End If
        ' The key is passed back unchanged and is marked handled only for a zero code.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
