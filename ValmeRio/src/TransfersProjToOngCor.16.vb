' Shows one linked money transfer between a project account and the central accounts, and sets the
' form's language. VisualizzaMovimento first finds the row in partitadoppiacollegate that links
' the opened transaction N_transizione to its S, C and D transactions. It then reads the
' partitadoppia rows of each transaction for site Sede_Passaggio, fills the amount boxes and the
' account, site, currency and contact labels, and works out the received amount and the exchange
' rate. It relies on shared fields (sql, cn, Sede_Passaggio, N_transizione and the C_* fields),
' which must be set before it runs. The ComboLingua handlers fill the language list and call
' TraduciFormTransfersProjToOngCor when a language is chosen.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Friend Class TransfersProjToOngCor
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Any missing linked row or missing project row closes the form instead of showing a partial
	''' transfer.
	''' </summary>
	Private Sub VisualizzaMovimento()
        Dim rs As ADODB.Recordset

		' With no transaction number there is nothing to look up, so the form closes at once.
		If IsNothing.IsNt(N_transizione) Then
			Close()
			Exit Sub
		End If

		' Every amount and transaction number starts at 0, so a ledger row that is not found shows
		' 0 and later queries use number 0 instead of a value left over from before.
		Bankcharges.Text = 0
		grossbirr.Text = 0
		NetTransferred.Text = 0
		CambiatiInforEuro.Text = 0
		DiffCambioCambiati.Text = 0
		received.Text = 0
		AmountInCurrency.Text = 0
		Numerotransazione_S.Text = 0
		Numerotransazione_C.Text = 0
		Numerotransazione_D.Text = 0
		'Carica il quadro delle transazioni collegate
		Dim rr1 As ADODB.Recordset
		rr1 = rrcd1
        ' The link row is matched on any of its four transaction columns, so the form opens the
        ' same group whichever member was chosen; only the first matching row is read, and
        ' numerotransazione3 is matched but not shown.
        sql = "select * from partitadoppiacollegate where idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " numerotransazione = " & N_transizione
        sql = sql & vbCrLf & " or numerotransazione1 = " & N_transizione
        sql = sql & vbCrLf & " or numerotransazione2 = " & N_transizione
        sql = sql & vbCrLf & " or numerotransazione3 = " & N_transizione
        sql = sql & vbCrLf & " )"
        rr1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rr1.EOF Then
            ' The mapping is not in column order: NumeroTransazione1 becomes the D number and
            ' NumeroTransazione2 becomes the C number.
            If Not IsNothing.IsNt(rr1.Fields("numerotransazione").Value) Then
                Numerotransazione_S.Text = rr1.Fields("numerotransazione").Value
            End If
            If Not IsNothing.IsNt(rr1.Fields("NumeroTransazione1").Value) Then
                Numerotransazione_D.Text = rr1.Fields("NumeroTransazione1").Value
            End If
            If Not IsNothing.IsNt(rr1.Fields("NumeroTransazione2").Value) Then
                Numerotransazione_C.Text = rr1.Fields("NumeroTransazione2").Value
            End If
        Else
            rr1.Close()
            Close()
            Exit Sub
        End If
        rr1.Close()
        rr1 = Nothing
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' This reads the S transaction's row on the F_ProgettiDebiti_V_Ong account; without it the
        ' form closes below.
        sql = "Select * from partitadoppia  where numerotransazione=" & Numerotransazione_S.Text & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and idconto = " & F_ProgettiDebiti_V_Ong()
        rs = New ADODB.Recordset
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            rs.Close()
            Close()
            Exit Sub
        Else
            Iddate.Text = rs.Fields("dataTransazione").Value
            Description.Text = rs.Fields("Description").Value
            C_ValutaSC = rs.Fields("IdValuta").Value
            ' An IdValuta above 1001 takes the amount from the importo columns, and 1001 or below
            ' takes it from the euro columns; NetTransferred always uses the euro columns, as
            ' deposits minus withdrawals.
            If C_ValutaSC > 1001 Then
                AmountInCurrency.Text = rs.Fields("importodepositi").Value - rs.Fields("importoprelievi").Value
            Else
                AmountInCurrency.Text = rs.Fields("eurodepositi").Value - rs.Fields("europrelievi").Value
            End If
            NetTransferred.Text = rs.Fields("eurodepositi").Value - rs.Fields("europrelievi").Value
            C_ProgettoRendiconto = rs.Fields("idprogettorendiconto").Value
            C_SedeC = rs.Fields("IdSedeCompetenza").Value
            C_SedeAmm = rs.Fields("IdSedeAmm").Value
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            If Not IsNothing.IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not IsNothing.IsNt(C_SedeC) Then
                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If
            If Not IsNothing.IsNt(rs.Fields("IdProgettoAdmin").Value) Then
                C_Contatto = rs.Fields("IdProgettoAdmin").Value
            End If
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo4.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                ' Once a contact is shown, later runtime errors skip to the next statement until
                ' the On Error GoTo fine handler below takes over.
                On Error Resume Next
            End If
            If Not IsNothing.IsNt(C_ValutaSC) Then
                DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            End If
            rs.Close()
            '''  Legge Riga Cassa
            sql = "Select * from partitadoppia  where numerotransazione=" & Numerotransazione_S.Text & " and idsede = " & Sede_Passaggio
            ' The cash row is the first row of S that is not on the project, transfers or invii
            ' accounts; if there is none, the bank account stays 0.
            sql = sql & vbCrLf & " and not idconto = " & F_ProgettiDebiti_V_Ong()
            sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " and not idconto = " & F_ContoInvii()
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            C_contobanca = 0
            If Not rs.EOF Then
                C_contobanca = rs.Fields("idconto").Value
            End If
            DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
            rs.Close()
            ' Legge Sede Origine e Destinazione_
            On Error GoTo fine
            C_SedeOrigine = 0
            C_SedeDestino = 0
            ''' se Cambia Divisa Euro dove si cambiano le Birr in Euro
            ''' se Cambia Divisa Dollari come dove si cambiano le Euro in Dollari
            sql = "Select * from partitadoppia where numerotransazione=" & Numerotransazione_C.Text & " and idsede = " & Sede_Passaggio
            ' C's row on F_ProgettiCreditiOng holds the gross amount as withdrawals minus
            ' deposits, the reverse sign of the S side; it also supplies the C-side project, site
            ' and currency.
            sql = sql & vbCrLf & " and idconto = " & F_ProgettiCreditiOng()
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
            If Not rs.EOF Then
                C_ValutaC = rs.Fields("IdValuta").Value
                ' Here any currency other than 1001 uses the importo columns, while the charges
                ' step below uses the importo columns only above 1001.
                If C_ValutaC <> 1001 Then
                    grossbirr.Text = rs.Fields("importoprelievi").Value - rs.Fields("importodepositi").Value
                Else
                    grossbirr.Text = rs.Fields("europrelievi").Value - rs.Fields("eurodepositi").Value
                End If
                C_progetto_Crendiconto_C = rs.Fields("idprogettorendiconto").Value
                C_SedeCompetenza_C = rs.Fields("IdSedeCompetenza").Value
                C_SedeAmm1 = rs.Fields("IdSedeAmm").Value
            End If
            rs.Close()
            ''' Legge Riga Banca C
            sql = "Select * from partitadoppia  "
            sql = sql & vbCrLf & " inner join conti on conti.idconto=partitadoppia.idconto"
            sql = sql & vbCrLf & " where numerotransazione=" & Numerotransazione_C.Text & " and partitadoppia.idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " and not partitadoppia.idconto = " & F_ProgettiCreditiOng()
            sql = sql & vbCrLf & " and not partitadoppia.idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " and not partitadoppia.idconto = " & F_ContoInvii()
            ' The bank row of C is limited to accounts whose idmastro is 2 or 3, which keeps it
            ' apart from the charges and exchange-difference rows.
            sql = sql & vbCrLf & " and conti.idmastro between 2 and 3  "
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            C_ContoBanca_C = 0
            If Not rs.EOF Then
                C_ContoBanca_C = rs.Fields("idconto").Value
                CambiatiInforEuro.Text = rs.Fields("eurodepositi").Value - rs.Fields("europrelievi").Value
            End If
            DcBanca2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
            rs.Close()
            ''' Legge Riga Spese Variacambio C
            sql = "Select * from partitadoppia  where numerotransazione=" & Numerotransazione_C.Text & " and idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " and not idconto = " & F_ProgettiCreditiOng()
            sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " and not idconto = " & F_ContoInvii()
            ' Leaving out the bank account found just above means the first remaining row of C is
            ' taken as the charges row.
            sql = sql & vbCrLf & " and not idconto = " & C_ContoBanca_C
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            C_ContoSpese_C = 0
            If Not rs.EOF Then
                C_ContoSpese_C = rs.Fields("idconto").Value
                If C_ValutaC > 1001 Then
                    Bankcharges.Text = rs.Fields("importodepositi").Value - rs.Fields("importoprelievi").Value
                Else
                    Bankcharges.Text = rs.Fields("eurodepositi").Value - rs.Fields("europrelievi").Value
                End If
            End If
            rs.Close()
            ' Carica Sede Amm
            If Not IsNothing.IsNt(C_SedeAmm1) Then
                ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
            If Not IsNothing.IsNt(C_SedeCompetenza_C) Then
                ComboSede1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
            End If
            '  Carica Valuta C
            If Not IsNothing.IsNt(C_ValutaC) Then
                DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
            ' Carica IdSede Contatto
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo4.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                On Error Resume Next
            End If
            ' Leggi la Riga Diff. cambio
            sql = "Select * from partitadoppia  "
            sql = sql & vbCrLf & " inner join conti on conti.idconto=partitadoppia.idconto"
            sql = sql & vbCrLf & " where numerotransazione=" & Numerotransazione_D.Text & " and partitadoppia.idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " and not partitadoppia.idconto = " & F_ProgettiCreditiOng()
            sql = sql & vbCrLf & " and not partitadoppia.idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " and not partitadoppia.idconto = " & F_ContoInvii()
            ' The exchange-difference row is taken from transaction D, on accounts whose idmastro
            ' is outside 2–3 and not above 4.
            sql = sql & vbCrLf & " and not conti.idmastro between 2 and 3 and not conti.idmastro > 4 "
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            C_ContoDiffC = 0
            If Not rs.EOF Then
                C_ContoDiffC = rs.Fields("idconto").Value
                DiffCambioCambiati.Text = rs.Fields("eurodepositi").Value - rs.Fields("europrelievi").Value
            End If
            rs.Close()

            ' Adding 0 converts the text to a number, so this is a numeric subtraction. This value
            ' replaces the one read from the bank row: for example, NetTransferred 1000 and a
            ' difference of 25 give 975.
            CambiatiInforEuro.Text = NetTransferred.Text + 0 - (DiffCambioCambiati.Text + 0)
            ' The received amount is gross less charges: for example, 5000 − 30 = 4970.
            received.Text = grossbirr.Text + 0 - (Bankcharges.Text + 0)
            ' Carica Conto Differenze Cambio
            If Not IsNothing.IsNt(C_ContoDiffC) Then
                Check1.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            ' The account lists are loaded before the bank, charges and difference labels are
            ' assigned from the IDs found above.
            Carica_Conti() 'banca
            Carica_Conti_C() 'spese
            Carica_Conti_C_spese()
            DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca) 'banca
            DcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)  'spese
            DcDCambio.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
            DcDCambio.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
            DcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)
            Visualizza()
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' Check2 is ticked when F_Spuntato returns true for either the C or the S transaction
            ' number.
            If F_Spuntato(CDbl(Numerotransazione_C.Text), Sede_Passaggio) Or F_Spuntato(CDbl(Numerotransazione_S.Text), Sede_Passaggio) Then
                Check2.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            ' Keeps the amount as it was first shown, in importoSalvato.
            importoSalvato = AmountInCurrency.Text
            Dim cambio As Double
            ' The rate is the currency amount divided by the euro net amount, shown to 6 decimals:
            ' for example, 5400 / 100 gives 54.000000. A zero or empty NetTransferred shows 0
            ' instead of dividing.
            If Not IsNothing.IsNt(AmountInCurrency.Text) And Not IsNothing.IsNt(NetTransferred.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
                cambio = AmountInCurrency.Text() / NetTransferred.Text()
                ExchangeRate.Text = FormatNumber(Math.Round(cambio, 6), 6)
            Else
                ExchangeRate.Text = FormatNumber(0, 6)
            End If
            ' Exit Sub keeps normal flow from falling into the error label.
            Exit Sub
fine:
            ' An error in any read after the handler was set resumes at the next statement, so
            ' that field keeps its earlier value and the rest of the form still loads.
            Resume Next
        End If
	End Sub
	
	''' <summary>
	''' Sets the origin and destination sites to 0 when IsNothing.IsNt reports them as empty.
	''' </summary>
	Private Sub CaricaAdcSedi()
		If IsNothing.IsNt(C_SedeOrigine) Then
			C_SedeOrigine = 0
		End If
		If IsNothing.IsNt(C_SedeDestino) Then
			C_SedeDestino = 0
		End If
	End Sub
	
	''' <summary>
	''' Choosing a non-empty language hides the selector and translates the form.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			TraduciFormTransfersProjToOngCor()
		End If
	End Sub
	
	''' <summary>
	''' The three language codes are cleared and added again on each entry, so repeated visits do
	''' not add duplicates; the current language from F_Lingua is then fully selected so typing
	''' replaces it.
	''' </summary>
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		With ComboLingua
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With
        ComboLingua.Text = F_Lingua("") '''vedere se prende lista per tutto lo schema sotto programmi o solo per centro stato
		With ComboLingua
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) with a language present acts like a selection. KeyAscii is not changed
	''' here, so Handled is set only for a character whose code is 0.
	''' </summary>
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormTransfersProjToOngCor()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
