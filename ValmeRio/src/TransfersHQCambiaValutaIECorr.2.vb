' Saves a currency-exchange transfer to the Transfershq table and fills the form's bank-account
' and currency combo boxes. Shared values such as C_SedeC, C_ProgettoRendiconto, C_ValutaSC and
' C_contobanca drive both the query filters and the fields written on save. Every loader builds
' its SQL in the shared TblInput string, loads a combo with CaricaValoriControlli.CaricaCB and
' then preselects the current value. The currency loaders return early unless project, site and a
' valid date in Iddate are set. Salvataggio reads the form's text boxes and those shared values,
' writes one record through rrcd1, then gives it an ID.
Imports VB = Microsoft.VisualBasic

Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Transaction number; Salvataggio uses it both to find an existing record and to store it on a
	''' new one.
	''' </summary>
	Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
	''' <summary>
	''' Bank-account list filled by Carica_Conti, showing name plus report code with idconto as the
	''' value.
	''' </summary>
	Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox

	''' <summary>
	''' Loads the bank-account combo: accounts in the bank account group, plus the account from
	''' F_ContoInvii when it has one.
	''' </summary>
	Private Sub Carica_Conti()
		' Skips accounts whose ContoReport ends in ".0" or ".00", so "12.0" is left out but
		' "12.01" stays.
		ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"


		Call Funzioni_leggi_conto_fornitori.IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
		' Set again after the call so that the filter appended below is this one, whatever the
		' call left in the shared field.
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
		' Joined with OR inside the parentheses, so this account is added even when it is outside
		' the bank group.
		If Not IsNt(F_ContoInvii) Then TblInput = TblInput & " or conti.idconto = " & F_ContoInvii()
		TblInput = TblInput & ") "
		' Leaves out any account that a TipoAnagrafica row refers to.
		TblInput = TblInput & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = Conti.IdConto)"
		TblInput = TblInput & ApriDbSede.Stringa
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

		Call CaricaValoriControlli.CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

		'STABILISCO LA PREDEFINITA
		On Error Resume Next
		On Error Resume Next
		' The text is built as name plus report code, the same format as the combo's entries, so
		' it can match one; errors are ignored here.
		If Not IsNt(C_contobanca) Then DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
	End Sub

	''' <summary>
	''' Lists the currencies posted in partitadoppia before the chosen date for this project and
	''' site.
	''' </summary>
	Private Sub Visualizza()
		If IsNt(C_ProgettoRendiconto) Then Exit Sub
		If IsNt(C_SedeC) Then Exit Sub

		If IsNt(Iddate.Text) Then Exit Sub
		If Not IsDate(Iddate.Text) Then Exit Sub


		' Of the three currency loaders, only this one calls E_UpdateDataFattura, and it runs
		' before the query is built.
		Call E_UpdateDataFattura()

		TblInput = " SELECT "
		TblInput = TblInput & " V.Descrizione as Valuta,"
		TblInput = TblInput & " P.idValuta as ValutaCaricata"
		TblInput = TblInput & " FROM partitadoppia AS p  "
		TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
		TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
		TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

		TblInput = TblInput & " where "
		' The comparison is strict, so postings dated on the chosen day are not counted.
		TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"

		If Not IsNt(C_SedeC) Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
		If Funzioni.UsaSedeAmm() Then
			If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
		End If

		TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
		' Currency 1001 is dropped from the grouped part and added back by the UNION below, so it
		' is listed exactly once even with no postings.
		TblInput = TblInput & " and  not P.idValuta = 1001"
		TblInput = TblInput & " GROUP BY  "
		TblInput = TblInput & " P.idValuta, "
		TblInput = TblInput & " V.Descrizione"

		TblInput = TblInput & " union  SELECT "
		TblInput = TblInput & " Descrizione,"
		TblInput = TblInput & " id"
		TblInput = TblInput & " from  Valute "
		TblInput = TblInput & " where id = 1001"

		TblInput = TblInput & " ORDER BY "
		TblInput = TblInput & " V.Descrizione"

		' A loading error shows a message, and Resume Next moves on to the preselection and cursor
		' reset.
		On Error GoTo ErrDataCombo1
		Call CaricaValoriControlli.CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
		On Error Resume Next
		If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)


		Me.Cursor = System.Windows.Forms.Cursors.Default

		Exit Sub
ErrDataCombo1:
		MsgBox(Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' Same as Visualize, but only postings on the F_ContoTransfers account are counted, and
	''' E_UpdateDataFattura is not called.
	''' </summary>
	Private Sub VisualizzaFiltra()
		If IsNt(C_ProgettoRendiconto) Then Exit Sub
		If IsNt(C_SedeC) Then Exit Sub

		If IsNt(Iddate.Text) Then Exit Sub
		If Not IsDate(Iddate.Text) Then Exit Sub


		TblInput = " SELECT "
		TblInput = TblInput & " V.Descrizione as Valuta,"
		TblInput = TblInput & " P.idValuta as ValutaCaricata"
		TblInput = TblInput & " FROM partitadoppia AS p  "
		TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
		TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
		TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

		TblInput = TblInput & " where "
		TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
		TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
		If Not IsNt(C_SedeC) Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
		If Funzioni.UsaSedeAmm() Then
			If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
		End If

		TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
		TblInput = TblInput & " and  not P.idValuta = 1001"
		TblInput = TblInput & " GROUP BY  "
		TblInput = TblInput & " P.idValuta, "
		TblInput = TblInput & " V.Descrizione"

		TblInput = TblInput & " union  SELECT "
		TblInput = TblInput & " Descrizione,"
		TblInput = TblInput & " id"
		TblInput = TblInput & " from  Valute "
		TblInput = TblInput & " where id = 1001"

		TblInput = TblInput & " ORDER BY "
		TblInput = TblInput & " V.Descrizione"


		On Error GoTo ErrDataCombo1


		Call CaricaValoriControlli.CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")

		On Error Resume Next
		If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

		Me.Cursor = System.Windows.Forms.Cursors.Default

		Exit Sub
ErrDataCombo1:
		MsgBox(Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' Builds the same query and preselection as VisualizzaFiltra.
	''' </summary>
	Private Sub VisualizzaFiltraAmm()
		If IsNt(C_ProgettoRendiconto) Then Exit Sub
		If IsNt(C_SedeC) Then Exit Sub

		If IsNt(Iddate.Text) Then Exit Sub
		If Not IsDate(Iddate.Text) Then Exit Sub


		TblInput = " SELECT "
		TblInput = TblInput & " V.Descrizione as Valuta,"
		TblInput = TblInput & " P.idValuta as ValutaCaricata"
		TblInput = TblInput & " FROM partitadoppia AS p  "
		TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
		TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
		TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

		TblInput = TblInput & " where "
		TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
		TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
		If Not IsNt(C_SedeC) Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
		If Funzioni.UsaSedeAmm() Then
			If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
		End If

		TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
		TblInput = TblInput & " and  not P.idValuta = 1001"
		TblInput = TblInput & " GROUP BY  "
		TblInput = TblInput & " P.idValuta, "
		TblInput = TblInput & " V.Descrizione"

		TblInput = TblInput & " union  SELECT "
		TblInput = TblInput & " Descrizione,"
		TblInput = TblInput & " id"
		TblInput = TblInput & " from  Valute "
		TblInput = TblInput & " where id = 1001"

		TblInput = TblInput & " ORDER BY "
		TblInput = TblInput & " V.Descrizione"


		On Error GoTo ErrDataCombo1


		Call CaricaValoriControlli.CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")

		On Error Resume Next
		If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

		Me.Cursor = System.Windows.Forms.Cursors.Default

		Exit Sub
ErrDataCombo1:
		MsgBox(Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' Reloads nothing; it only sets the currency combo back to C_ValutaSC once a date is present,
	''' with no error handler.
	''' </summary>
	Private Sub Visualizza_G()

		If IsNt(Me.Iddate.Text) Then Exit Sub

		Me.Cursor = System.Windows.Forms.Cursors.Default

		DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Writes one transfer: it updates the record with this transaction number and Sede_Passaggio,
	''' or adds one if there is none.
	''' </summary>
	Private Sub Salvataggio()
		' Val turns non-numeric text into 0, so the lookup then searches for transaction number 0.
		TblInput = "Select * from Transfershq where numerotransazione =" & CStr(Val(Me.Numerotransazione_S.Text)) & " and idsede1 = " & Sede_Passaggio
		rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd1.EOF Then
			rrcd1.AddNew()
		End If

		With rrcd1
			' From here on any failure, e.g. a non-numeric exchange rate making CDbl fail, stops
			' the save and is shown in a message box.
			On Error GoTo ErrSalvataggio
			.Fields("Iddate").Value = Me.Iddate.Text

			' Gross and net both take NetTransferred, and every charge field is set to 0.
			.Fields("grossTransferred").Value = Me.NetTransferred.Text
			.Fields("Transfercharges").Value = 0

			.Fields("NetTransferred").Value = Me.NetTransferred.Text
			.Fields("grossbirr").Value = Me.AmountInCurrency.Text
			.Fields("bankcharges").Value = 0

			' grossbirr and Received both take AmountInCurrency.
			.Fields("Received").Value = Me.AmountInCurrency.Text
			' Rounded to 6 decimals, so 1.23456789 is stored as 1.234568; ExchangeRateAltraValuta
			' below gets the text unrounded.
			.Fields("ExchangeRate").Value = System.Math.Round(CDbl(Me.ExchangeRate.Text), 6)

			If Not IsNt(Me.Numerotransazione_S.Text) Then .Fields("numerotransazione").Value = CStr(Me.Numerotransazione_S.Text)
			.Fields("idprogetto").Value = C_ProgettoRendiconto
			.Fields("IDContoBanca").Value = C_contobanca
			.Fields("IDContoSpese").Value = C_ContoSpese
			.Fields("Valuta").Value = C_ValutaSC
			.Fields("ExchangeRateAltraValuta").Value = Me.ExchangeRate.Text
			.Fields("AmountInCurrency").Value = Me.AmountInCurrency.Text
			.Fields("TransferChargesAV").Value = 0

			.Fields("ValutaCaricata").Value = C_ValutaSC

			.Fields("idsede").Value = C_SedeC
			.Fields("IdSede1").Value = Sede_Passaggio

			' Writes into the shared C_SedeAmm, so later code also sees the site value when no
			' administrative site was set.
			If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
			.Fields("IdSedeAmm").Value = C_SedeAmm


			.Fields("idgruppo1").Value = C_idgruppo1
			.Fields("idgruppo2").Value = C_idgruppo2
			.Fields("idgruppo3").Value = C_idgruppo3
			.Fields("IdProgettoAdmin").Value = C_Contatto



			.Fields("idorigine").Value = C_SedeAmm
			.Fields("IdDestinazione").Value = C_SedeAmm1


		End With

		Call Cn_rcd1Update(rrcd1)
		Call Close_rrcd()

		' Fills any missing ID from the site and the autonumber, e.g. site 3 and autonumber 42
		' give 30000042.
		cn.Execute("Update Transfershq set ID = " & CStr(Sede_Passaggio * 10000000) & " + IdAutonumber  where id is null")

		' Set only on a full save; the error path leaves it as it was.
		salvataggio_pn = True

		Exit Sub
ErrSalvataggio:
		MsgBox(Err.Description)
		' Cancels the pending edits before closing, so a failed save writes nothing through rrcd1.
		Resume ChiudiSalvataggio
ChiudiSalvataggio:
		On Error Resume Next
		rrcd1.CancelUpdate()
		Call Close_rrcd()

	End Sub

End Class
