' Loads one linked currency-exchange transfer into this form for display and editing. It takes
' N_transizione and finds the partitadoppiacollegate row, for the current office, whose four
' transaction-number columns include it. It then reads the source (S) row and the counterpart (C)
' row of Transfershq, fills amount boxes and combo captions, and sets the form-level ids (C_...)
' before Carica_Conti and Carica_Conti_C run. The link lookup must come first, because both
' Transfershq queries use the numbers it fills in.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum


Partial Friend Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Most data comes from the counterpart row, so when that row is missing only the source
    ''' fields, captions and ids get filled.
    ''' </summary>
    Private Sub VisualizzaMovimento()
        Dim rs_Temp As ADODB.Recordset

        ' If IsNt(N_transizione) holds, the form closes; Exit Sub stops the queries from running
        ' against a closing form.
        If IsNt(N_transizione) Then Me.Close() : Exit Sub


        ' Each amount box starts at 0, so a null field in the rows read below shows 0 rather than
        ' a value left from an earlier load.
        Bankcharges.Text = 0
        Grossbirr.Text = 0
        NetTransferred.Text = 0
        CambiatiInforEuro.Text = 0
        DiffCambioCambiati.Text = 0
        received.Text = 0
        AmountInCurrency.Text = 0
        ExchangeRate.Text = 0
        ExchangeRate_C.Text = 0
        rs_Temp = New ADODB.Recordset
        Numerotransazione_S.Text = 0
        NumeroTransazioneGcS.Text = 0
        Numerotransazione_C.Text = 0
        NumeroTransazioneGcC.Text = 0
        Dim rstemp4 As Recordset

        ' The rrcd1 recordset object is reused here rather than created, and it is closed and
        ' released before the Transfershq queries.
        rstemp4 = rrcd1
        ' One link row ties together the source number, its GC number (NumeroTransazione1), the
        ' counterpart number (NumeroTransazione2) and its GC number (NumeroTransazione3),
        ' whichever of them N_transizione matches.
        sql = "select * from partitadoppiacollegate where idsede = " & Sede_Passaggio
        sql = sql & vbNewLine & " and ("
        sql = sql & vbNewLine & " numerotransazione = " & N_transizione
        sql = sql & vbNewLine & " or numerotransazione1 = " & N_transizione
        sql = sql & vbNewLine & " or numerotransazione2 = " & N_transizione
        sql = sql & vbNewLine & " or numerotransazione3 = " & N_transizione
        sql = sql & vbNewLine & " )"
        rstemp4.Open(sql, cn, adOpenKeyset, adLockPessimistic)

        If Not rstemp4.EOF = True Then
            If Not IsNt(rstemp4.Fields("numerotransazione").Value) Then
                Numerotransazione_S.Text = rstemp4.Fields("numerotransazione").Value
            End If
            If Not IsNt(rstemp4.Fields("NumeroTransazione1").Value) Then
                NumeroTransazioneGcS.Text = rstemp4.Fields("NumeroTransazione1").Value
            End If
            If Not IsNt(rstemp4.Fields("NumeroTransazione2").Value) Then
                Numerotransazione_C.Text = rstemp4.Fields("NumeroTransazione2").Value
            End If
            If Not IsNt(rstemp4.Fields("NumeroTransazione3").Value) Then
                NumeroTransazioneGcC.Text = rstemp4.Fields("NumeroTransazione3").Value
            End If
        Else

            ' With no link row there is nothing to show, so the form closes.
            rstemp4.Close()
            Me.Close()
            Exit Sub
        End If
        rstemp4.Close()
        rstemp4 = Nothing
        ' When IsNt reports a GC box empty, it takes the matching main transaction number instead.
        If IsNt(NumeroTransazioneGcS.Text) Then NumeroTransazioneGcS.Text = Numerotransazione_S.Text
        If IsNt(NumeroTransazioneGcC.Text) Then NumeroTransazioneGcC.Text = Numerotransazione_C.Text
        Me.Cursor = Cursors.AppStarting
        sql = "Select * from Transfershq "
        ' CDbl turns the text into a number for the query; a null link field leaves it at 0, so
        ' the query then looks for transaction 0.
        sql = sql & vbNewLine & " where numerotransazione=" & CDbl(Numerotransazione_S.Text) & " and idsede1 = " & Sede_Passaggio
        rs_Temp.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        ' A missing source row only shows a message and stops; the form stays open with the zeroed
        ' boxes.
        If rs_Temp.EOF = True Then
            MsgBox("Registrazione non trovata!!!")
            rs_Temp.Close()
            Exit Sub
        ElseIf Not IsNt(rs_Temp.Fields("Iddate").Value) Then
            Iddate.Text = rs_Temp.Fields("Iddate").Value
        End If
        ' Source-side amounts are negated before display, e.g. a stored NetTransferred of -500
        ' shows as 500.00; ExchangeRate keeps six decimals.
        If Not IsNt(rs_Temp.Fields("NetTransferred").Value) Then NetTransferred.Text = FormatNumber(rs_Temp.Fields("NetTransferred").Value * -1, 2)
        If Not IsNt(rs_Temp.Fields("grossbirr").Value) Then AmountInCurrency.Text = FormatNumber(rs_Temp.Fields("grossbirr").Value * -1, 2)
        If Not IsNt(rs_Temp.Fields("Received").Value) Then received.Text = FormatNumber(rs_Temp.Fields("Received").Value * -1, 2)
        If Not IsNt(rs_Temp.Fields("ExchangeRate").Value) Then ExchangeRate.Text = FormatNumber(rs_Temp.Fields("ExchangeRate").Value, 6)


        If Not IsNt(rs_Temp.Fields("numerotransazione").Value) Then
            Numerotransazione_S.Text = rs_Temp.Fields("numerotransazione").Value
        Else

            Numerotransazione_S.Text = 0
        End If
        ' For a null field, C_SedeAmm, C_contobanca and C_SedeC keep their earlier values, while
        ' idprogetto and ValutaCaricata reset their ids to 0.
        If Not IsNt(rs_Temp.Fields("IdSedeAmm").Value) Then C_SedeAmm = rs_Temp.Fields("IdSedeAmm").Value
        If Not IsNt(rs_Temp.Fields("idprogetto").Value) Then
            C_ProgettoRendiconto = rs_Temp.Fields("idprogetto").Value
            DcProgetto.Text = StampaRicevuta.F_TitoloBreve(C_ProgettoRendiconto)
        Else

            C_ProgettoRendiconto = 0
        End If
        C_Contatto = 0
        If Not IsNt(rs_Temp.Fields("IdProgettoAdmin").Value) Then C_Contatto = rs_Temp.Fields("IdProgettoAdmin").Value
        If Not IsNt(rs_Temp.Fields("IDContoBanca").Value) Then C_contobanca = rs_Temp.Fields("IDContoBanca").Value
        If Not IsNt(rs_Temp.Fields("idsede").Value) Then C_SedeC = rs_Temp.Fields("idsede").Value
        If Not IsNt(rs_Temp.Fields("ValutaCaricata").Value) Then C_ValutaSC = rs_Temp.Fields("ValutaCaricata").Value Else C_ValutaSC = 0
        ' CaricaValore is passed a table, a display expression, a key column and an id, and its
        ' result becomes the combo caption.
        DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        If Not IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If Not IsNt(C_SedeC) Then ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)


        If Not IsNt(rs_Temp.Fields("IdProgettoAdmin").Value) Then C_Contatto = rs_Temp.Fields("IdProgettoAdmin").Value

        If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        rs_Temp.Close()
        ' The counterpart row is read from the same office by the number taken from the link row.
        rs_Temp.Open("Select * from Transfershq where numerotransazione=" & CDbl(Numerotransazione_C.Text) & " and idsede1 = " & Sede_Passaggio, cn, adOpenKeyset, adLockPessimistic)
        If rs_Temp.EOF = True Then
            rs_Temp.Close()
        Else
            If Not IsNt(rs_Temp.Fields("idprogetto").Value) Then
                C_progetto_Crendiconto_C = rs_Temp.Fields("idprogetto").Value
                DcProgetto1.Text = StampaRicevuta.F_TitoloBreve(C_progetto_Crendiconto_C)
            Else

                C_progetto_Crendiconto_C = 0
            End If
            If Not IsNt(rs_Temp.Fields("idsede").Value) Then C_SedeCompetenza_C = rs_Temp.Fields("idsede").Value
            If Not IsNt(rs_Temp.Fields("IdSedeAmm").Value) Then C_SedeAmm1 = rs_Temp.Fields("IdSedeAmm").Value Else C_SedeAmm1 = 0
            If Not IsNt(rs_Temp.Fields("ValutaCaricata").Value) Then C_ValutaC = rs_Temp.Fields("ValutaCaricata").Value Else C_ValutaC = 0
            ' Counterpart amounts are shown with their stored sign, not negated like the source
            ' side.
            If Not IsNt(rs_Temp.Fields("NetTransferred").Value) Then CambiatiInforEuro.Text = FormatNumber(rs_Temp.Fields("NetTransferred").Value, 2)
            If Not IsNt(rs_Temp.Fields("NetTransferred").Value) Then received.Text = FormatNumber(rs_Temp.Fields("NetTransferred").Value, 2)
            If Not IsNt(rs_Temp.Fields("grossbirr").Value) Then Grossbirr.Text = FormatNumber(rs_Temp.Fields("grossbirr").Value, 2)
            ' received is written from NetTransferred and then Received here, but both are
            ' replaced further down by gross minus bank charges.
            If Not IsNt(rs_Temp.Fields("Received").Value) Then received.Text = FormatNumber(rs_Temp.Fields("Received").Value, 2)


            If Not IsNt(rs_Temp.Fields("numerotransazione").Value) Then
                Numerotransazione_C.Text = rs_Temp.Fields("numerotransazione").Value
            Else

                Numerotransazione_C.Text = 0
            End If
            If Not IsNt(rs_Temp.Fields("bankcharges").Value) Then Bankcharges.Text = FormatNumber(rs_Temp.Fields("bankcharges").Value, 2)
            If Not IsNt(rs_Temp.Fields("DCambio").Value) Then DiffCambioCambiati.Text = FormatNumber(rs_Temp.Fields("DCambio").Value, 2)
            If Not IsNt(rs_Temp.Fields("IDContoSpese").Value) Then C_ContoSpese_C = rs_Temp.Fields("IDContoSpese").Value
            C_Contatto = 0
            If Not IsNt(rs_Temp.Fields("IdProgettoAdmin").Value) Then C_Contatto = rs_Temp.Fields("IdProgettoAdmin").Value
            If Not IsNt(rs_Temp.Fields("IDContoBanca").Value) Then C_ContoBanca_C = rs_Temp.Fields("IDContoBanca").Value
            If Not IsNt(rs_Temp.Fields("IDContoDC").Value) Then C_ContoDiffC = rs_Temp.Fields("IDContoDC").Value
            If Not IsNt(rs_Temp.Fields("NumeroTransazioneDC").Value) Then Numerotransazione_D.Text = rs_Temp.Fields("NumeroTransazioneDC").Value

            ' The + 0 makes each box's text take part as a number; e.g. Grossbirr 1000 and
            ' Bankcharges 15 give received 985.
            received.Text = Grossbirr.Text + 0 - (Bankcharges.Text + 0)
            ' The counterpart rate is gross over the amount changed, e.g. 1000 / 20 gives
            ' 50.000000; when IsNt holds for CambiatiInforEuro the rate falls back to 1.
            If Not IsNt(CambiatiInforEuro.Text) Then
                ExchangeRate_C.Text = FormatNumber(Grossbirr.Text / CambiatiInforEuro.Text, 6)
            Else

                ExchangeRate_C.Text = FormatNumber(1, 6)
            End If
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)
            DcDCambio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
            If Not IsNt(C_SedeAmm1) Then ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            If Not IsNt(C_SedeCompetenza_C) Then ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)

            If Not IsNt(C_ValutaC) Then DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)

            rs_Temp.Close()


            ' The box is cleared first so that a tick from an earlier load does not carry over.
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked


            ' The box is ticked when F_Spuntato returns True for either the counterpart or the
            ' source number.
            If Controlla_primanota.F_Spuntato(Numerotransazione_C.Text, Sede_Passaggio) = True Or Controlla_primanota.F_Spuntato(Numerotransazione_S.Text, Sede_Passaggio) = True Then Check2.CheckState = System.Windows.Forms.CheckState.Checked

            Carica_Conti()
            Carica_Conti_C()
            ' The account captions are set again after Carica_Conti and Carica_Conti_C, so they
            ' match the loaded ids once those calls have run.
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)
            DcDCambio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
            If Not IsNt(C_ContoBanca_C) Then DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)

            ' The description comes from the first partitadoppia row of the source transaction,
            ' ordered by idtransazione; with no rows Descrizione is left as it was.
            sql = "Select * from partitadoppia "
            sql = sql & vbNewLine & " where numerotransazione=" & CDbl(Numerotransazione_S.Text) & " and idsede = " & Sede_Passaggio
            sql = sql & vbNewLine & " Order by idtransazione "
            Dim rstemp2 As Recordset

            rstemp2 = rrcd1

            rstemp2.Open(sql, cn, adOpenKeyset, adLockPessimistic)
            If rstemp2.EOF = True Then

            Else
                If Not IsNt(rstemp2.Fields("Description").Value) Then Descrizione.Text = rstemp2.Fields("Description").Value
            End If
            rstemp2.Close()
            rstemp2 = Nothing

            ' The GC fallback runs again, now that the counterpart number may have been replaced
            ' by the value stored in Transfershq.
            If IsNt(NumeroTransazioneGcS.Text) Then NumeroTransazioneGcS.Text = Numerotransazione_S.Text
            If IsNt(NumeroTransazioneGcC.Text) Then NumeroTransazioneGcC.Text = Numerotransazione_C.Text
            ' Importo_cambiato and Parziale_Euro_Cambiato are seeded from the displayed source
            ' amounts only when IsNt reports them empty, so values already set are kept.
            If IsNt(Importo_cambiato) Then Importo_cambiato = AmountInCurrency.Text + 0

            If IsNt(Parziale_Euro_Cambiato) Then Parziale_Euro_Cambiato = NetTransferred.Text + 0
        End If
    End Sub
End Class
