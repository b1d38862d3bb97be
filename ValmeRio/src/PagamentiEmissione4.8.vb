' Moves prepared supplier payments into the emitted-payments table and drives keyboard entry of a
' manual payment line on this form. SalvataggioDistinta copies the flagged rows of one distinta,
' bank and date from FornitoriPreparaPagamentiManServer into FornitoriEmettiPagamenti. It then
' deletes those rows from the source and gives every Manuale = 2 row a fresh distinta number. The
' Enter and KeyPress handlers pass focus along Description, DcValute, Importo or ImportoVal and
' Command2, branching on C_Valuta. Button2 moves the prepared rows from one bank to another and
' refreshes the form. All methods share form or module state such as SQL, cn, C_Valuta,
' C_BancaFiltra, P_Sepa and P_euro, so each call depends on what earlier handlers left there.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class PagamentiEmissione4
	Inherits System.Windows.Forms.Form
	
	
#Region "Windows Form Designer generated code "
#End Region 
	
	''' <summary>
	''' Builds a single INSERT ... SELECT so that the copy of every matching row happens in one
	''' statement on the server. Because the same filters are reused by the DELETE that follows, the
	''' two statements together move the rows rather than duplicate them.
	''' </summary>
	Private Sub SalvataggioDistinta(ByVal NrDistinta As Integer, ByVal DataDistinta As Date)
		
		' Resume Next in L0 shows the error, writes the failing SQL with SalvaInTxtComando, and
		' carries on with the next statement. A failed INSERT goes to L1 instead, which shows the
		' error, writes the SQL and leaves, so the DELETE and the renumbering do not run.
		On Error GoTo L1
		
		' The target column list and the SELECT list below are matched by position only, so
		' adding, removing or moving a column needs the same change at the same place in both
		' lists.
		SQL = "INSERT INTO FornitoriEmettiPagamenti (  "
		SQL = SQL & vbCrLf & " IdScadenziario   "
		
		SQL = SQL & vbCrLf & "  , Iddebito   "
		SQL = SQL & vbCrLf & "  , idTransazione   "
		SQL = SQL & vbCrLf & "  , IdFornitore   "
		
		SQL = SQL & vbCrLf & "  , idprogettoRendiconto   "
		SQL = SQL & vbCrLf & "  , IdSedeCompetenza   "
		
		
		SQL = SQL & vbCrLf & "  , NumeroFattura   "
		SQL = SQL & vbCrLf & "  , DataFattura"
		SQL = SQL & vbCrLf & "  , DataEmissione"
		
		SQL = SQL & vbCrLf & "  , DataPresentazione"
		SQL = SQL & vbCrLf & "  , DataScadenza"
		SQL = SQL & vbCrLf & "  , ImportoPagamento"
		SQL = SQL & vbCrLf & "  , ImportoRitenuta"
		
		SQL = SQL & vbCrLf & "  , ImportoPagamentoVal"
		SQL = SQL & vbCrLf & "  , ImportoRitenutaVal"
		
		
		SQL = SQL & vbCrLf & "  , IDValuta   "
		SQL = SQL & vbCrLf & "  , IDValutaOr   "
		
		SQL = SQL & vbCrLf & "  , PagInEuro   "
		SQL = SQL & vbCrLf & "  , TassoC   "
		
		SQL = SQL & vbCrLf & "  , IDBanca   "
		SQL = SQL & vbCrLf & "  , Pagato"
		SQL = SQL & vbCrLf & "  , Presentata"
		SQL = SQL & vbCrLf & "  , NumeroPagamento   "
		SQL = SQL & vbCrLf & "  , NumeroDistinta   "
		SQL = SQL & vbCrLf & "  , Abi   "
		SQL = SQL & vbCrLf & "  , Cab   "
		SQL = SQL & vbCrLf & "  , CCorrente   "
		SQL = SQL & vbCrLf & "  , Cin   "
		SQL = SQL & vbCrLf & "  , Iban   "
		SQL = SQL & vbCrLf & "  , SWIFT   "
		SQL = SQL & vbCrLf & "  , Banca   "
		SQL = SQL & vbCrLf & "  , Sportello   "
		SQL = SQL & vbCrLf & "  , Intestatario"
		SQL = SQL & vbCrLf & "  , Emetti "
		SQL = SQL & vbCrLf & "  , Note "
		SQL = SQL & vbCrLf & "  , Estero "
		SQL = SQL & vbCrLf & "  , Manuale "
		
		SQL = SQL & vbCrLf & "  , NomeSocietà "
		SQL = SQL & vbCrLf & "  , Indirizzo "
		SQL = SQL & vbCrLf & "  , Città "
		SQL = SQL & vbCrLf & "  , StatoOProvincia "
		SQL = SQL & vbCrLf & "  , CAP "
		SQL = SQL & vbCrLf & "  , IdStato "
		SQL = SQL & vbCrLf & "  , Codicefiscale "
		SQL = SQL & vbCrLf & "  , PartitaIva "
		SQL = SQL & vbCrLf & "  , MioIBAN "
		SQL = SQL & vbCrLf & "  , MioAbi "
		SQL = SQL & vbCrLf & "  , MioCab "
		SQL = SQL & vbCrLf & "  , MioCin "
		SQL = SQL & vbCrLf & "  , MioCCorrente "
		SQL = SQL & vbCrLf & "  , MIOSwift "
		SQL = SQL & vbCrLf & "  , CodiceSia "
		SQL = SQL & vbCrLf & "  , ContoAnticipi "
		
		SQL = SQL & vbCrLf & "  , IdContoD   "
		SQL = SQL & vbCrLf & "  , IdContoF   "
		SQL = SQL & vbCrLf & "  , IdContoRF   "
		
		SQL = SQL & vbCrLf & "  , BancaCVS  "
		SQL = SQL & vbCrLf & "  , CausCVS  "
		SQL = SQL & vbCrLf & "  , DataDocCVS  "
		SQL = SQL & vbCrLf & "  , DataDogana  "
		SQL = SQL & vbCrLf & "  , ImpScaricoCVS  "
		SQL = SQL & vbCrLf & "  , IndDechiarazione  "
		SQL = SQL & vbCrLf & "  , PaeseBen  "
		SQL = SQL & vbCrLf & "  , SpeseCif  "
		SQL = SQL & vbCrLf & "  , TariffaDog  "
		SQL = SQL & vbCrLf & "  , TipoDocS  "
		SQL = SQL & vbCrLf & "  , TipoResa  "
		SQL = SQL & vbCrLf & "  , NumCVS  "
		SQL = SQL & vbCrLf & "  , Sepa  "
		SQL = SQL & vbCrLf & "  , Description  "
		
		SQL = SQL & vbCrLf & ")"
		
		SQL = SQL & vbCrLf & " SELECT"
		
		SQL = SQL & vbCrLf & " IdScadenziario   "
		
		SQL = SQL & vbCrLf & "  , Iddebito   "
		SQL = SQL & vbCrLf & "  , idTransazione   "
		SQL = SQL & vbCrLf & "  , IdFornitore   "
		
		SQL = SQL & vbCrLf & "  , idprogettoRendiconto   "
		SQL = SQL & vbCrLf & "  , IdSedeCompetenza   "
		
		
		SQL = SQL & vbCrLf & "  , NumeroFattura   "
		SQL = SQL & vbCrLf & "  , DataFattura"
		SQL = SQL & vbCrLf & "  , DataEmissione"
		
		SQL = SQL & vbCrLf & "  , DataPresentazione"
		SQL = SQL & vbCrLf & "  , DataScadenza"
		SQL = SQL & vbCrLf & "  , ImportoPagamento"
		' ImportoRitenuta is written as 0 whatever the source row holds; the foreign-value
		' retention below is also 0.
		SQL = SQL & vbCrLf & "  , 0"
		
		' In SEPA or P_euro mode the value column is filled from ImportoPagamento, so
		' ImportoPagamentoVal in the target equals ImportoPagamento; otherwise the source's own
		' foreign value is copied.
		If P_Sepa Or P_euro Then
			SQL = SQL & vbCrLf & "  , ImportoPagamento"
			SQL = SQL & vbCrLf & "  , 0"
		Else
			SQL = SQL & vbCrLf & "  , ImportoPagamentoVal"
			SQL = SQL & vbCrLf & "  , 0"
		End If
		
		
		' In SEPA or P_euro mode both currency columns are forced to 1001 instead of copying the
		' source's currency ids.
		If P_Sepa Or P_euro Then
			SQL = SQL & vbCrLf & "  , 1001"
			SQL = SQL & vbCrLf & "  , 1001"
		Else
			SQL = SQL & vbCrLf & "  , IDValuta   "
			SQL = SQL & vbCrLf & "  , IDValutaOr   "
		End If
		
		' Fills PagInEuro and TassoC: both are 1 in SEPA or P_euro mode; otherwise PagInEuro is 0
		' and the source rate is kept, so a foreign row with TassoC 1.25 stays 1.25.
		If P_Sepa Or P_euro Then
			SQL = SQL & vbCrLf & "  , 1"
			SQL = SQL & vbCrLf & "  , 1"
		Else
			SQL = SQL & vbCrLf & "  , 0   "
			SQL = SQL & vbCrLf & "  , TassoC   "
		End If
		
		SQL = SQL & vbCrLf & "  , IDBanca   "
		SQL = SQL & vbCrLf & "  , Pagato"
		SQL = SQL & vbCrLf & "  , Presentata"
		SQL = SQL & vbCrLf & "  , NumeroPagamento   "
		SQL = SQL & vbCrLf & "  , NumeroDistinta   "
		SQL = SQL & vbCrLf & "  , Abi   "
		SQL = SQL & vbCrLf & "  , Cab   "
		SQL = SQL & vbCrLf & "  , CCorrente   "
		SQL = SQL & vbCrLf & "  , Cin   "
		SQL = SQL & vbCrLf & "  , Iban   "
		SQL = SQL & vbCrLf & "  , SWIFT   "
		SQL = SQL & vbCrLf & "  , Banca   "
		SQL = SQL & vbCrLf & "  , Sportello   "
		SQL = SQL & vbCrLf & "  , Intestatario"
		SQL = SQL & vbCrLf & "  , Emetti "
		SQL = SQL & vbCrLf & "  , Note "
		SQL = SQL & vbCrLf & "  , Estero "
		SQL = SQL & vbCrLf & "  , Manuale "
		
		SQL = SQL & vbCrLf & "  , NomeSocietà "
		SQL = SQL & vbCrLf & "  , Indirizzo "
		SQL = SQL & vbCrLf & "  , Città "
		SQL = SQL & vbCrLf & "  , StatoOProvincia "
		SQL = SQL & vbCrLf & "  , CAP "
		SQL = SQL & vbCrLf & "  , IdStato "
		SQL = SQL & vbCrLf & "  , Codicefiscale "
		SQL = SQL & vbCrLf & "  , PartitaIva "
		SQL = SQL & vbCrLf & "  , MioIBAN "
		SQL = SQL & vbCrLf & "  , MioAbi "
		SQL = SQL & vbCrLf & "  , MioCab "
		SQL = SQL & vbCrLf & "  , MioCin "
		SQL = SQL & vbCrLf & "  , MioCCorrente "
		SQL = SQL & vbCrLf & "  , MIOSwift "
		SQL = SQL & vbCrLf & "  , CodiceSia "
		SQL = SQL & vbCrLf & "  , ContoAnticipi "
		
		
		SQL = SQL & vbCrLf & "  , IdContoD   "
		SQL = SQL & vbCrLf & "  , IdContoF   "
		SQL = SQL & vbCrLf & "  , IdContoRF   "
		
		SQL = SQL & vbCrLf & "  , BancaCVS  "
		SQL = SQL & vbCrLf & "  , CausCVS  "
		SQL = SQL & vbCrLf & "  , DataDocCVS  "
		SQL = SQL & vbCrLf & "  , DataDogana  "
		SQL = SQL & vbCrLf & "  , ImpScaricoCVS  "
		SQL = SQL & vbCrLf & "  , IndDechiarazione  "
		SQL = SQL & vbCrLf & "  , PaeseBen  "
		SQL = SQL & vbCrLf & "  , SpeseCif  "
		SQL = SQL & vbCrLf & "  , TariffaDog  "
		SQL = SQL & vbCrLf & "  , TipoDocS  "
		SQL = SQL & vbCrLf & "  , TipoResa  "
		SQL = SQL & vbCrLf & "  , NumCVS  "
		SQL = SQL & vbCrLf & "  , Sepa  "
		SQL = SQL & vbCrLf & "  , Description  "
		
		SQL = SQL & vbCrLf & " FROM FornitoriPreparaPagamentiManServer"
		
		' Only rows marked Emetti = 1 with this distinta number, the filtered bank C_BancaFiltra
		' and the given presentation date are copied; the values go straight into the SQL text,
		' with the date turned into SQL text by StringaData.
		SQL = SQL & vbCrLf & " Where Emetti = 1"
		SQL = SQL & vbCrLf & " And NumeroDistinta = " & NrDistinta
		SQL = SQL & vbCrLf & " And idBanca=" & C_BancaFiltra
		SQL = SQL & vbCrLf & " And DataPresentazione = " & StringaData(DataDistinta)
		
		' P_Sepa and P_euro can both add the idvaluta = 1001 condition; repeating it selects the
		' same rows.
		If P_Sepa Then
			SQL = SQL & vbCrLf & " And Sepa = 1"
			SQL = SQL & vbCrLf & " and idvaluta = 1001"
		End If
		If P_Estero Then SQL = SQL & vbCrLf & " and Estero = 1"
		If P_euro Then
			SQL = SQL & vbCrLf & " and idvaluta = 1001"
		Else
			
		End If
		cn.Execute(SQL)
		' Reached only after the INSERT succeeded, so the rest of the method runs under the L0
		' handler.
		On Error GoTo L0
		
		
		' Must use the same filters as the INSERT: if the two drift apart, rows could be deleted
		' without having been copied, or stay behind and be copied again on the next run.
		SQL = "DELETE   FROM FornitoriPreparaPagamentiManServer"
		SQL = SQL & vbCrLf & " Where Emetti = 1"
		If P_Sepa Then SQL = SQL & vbCrLf & " and (sepa=1) and idvaluta = 1001"
		If P_euro Then SQL = SQL & vbCrLf & " and idvaluta = 1001"
		If P_Estero Then SQL = SQL & vbCrLf & " and Estero = 1"
		SQL = SQL & vbCrLf & " And NumeroDistinta = " & NrDistinta
		SQL = SQL & vbCrLf & " And idBanca=" & C_BancaFiltra
		SQL = SQL & vbCrLf & " And DataPresentazione = " & StringaData(DataDistinta)
		
		cn.Execute(SQL)
		
		' The new number comes from F_NumeroDistintaPagamento and is kept in C_numerodistinta for
		' the rest of the form.
		C_numerodistinta = F_NumeroDistintaPagamento
		
		' Every row with Manuale = 2 gets the new number, whatever its bank or date.
		SQL = "UPDATE FornitoriPreparaPagamentiManServer"
		SQL = SQL & vbCrLf & " SET NumeroDistinta=" & C_numerodistinta
		SQL = SQL & vbCrLf & " WHERE Manuale = 2"
		
		
		cn.Execute(SQL)
		
		Exit Sub
L0: 
		MsgBox(Err.Description)
		SalvaInTxtComando(SQL)
		Resume Next
L1: 
		MsgBox(Err.Description)
		SalvaInTxtComando(SQL)
		Exit Sub
	End Sub
	
	
	''' <summary>
	''' When IsNothing.IsNt is true for C_Conto, focus goes to DCBItem so an account is chosen
	''' first. Otherwise, when it is true for N_riga, the text is prefilled with "INVIO FONDI " and
	''' the project name. The whole text is then selected so typing replaces it.
	''' </summary>
	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		
		If IsNothing.IsNt(C_Conto) Then
			DCBItem.Focus()
		Else
			If IsNothing.IsNt(N_riga) Then Description.Text = "INVIO FONDI " & DcProgetto.Text
			With Description
				.Select(0, Len(Description.Text))
			End With
		End If
		
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) is consumed here; focus moves to DcValute only when IsNothing.IsNt is
	''' false for the description.
	''' </summary>
	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If IsNothing.IsNt(Description.Text) Then
				Exit Sub
			End If
			DcValute.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Stores the committed currency in C_Valuta and routes focus: for 1001, Importo is enabled and
	''' focused; for any other currency, ImportoVal is focused.
	''' </summary>
	Private Sub DcValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcValute.SelectionChangeCommitted
		If DcValute.SelectedValue Is Nothing Then Exit Sub
		On Error GoTo L0
L0: 
		C_Valuta = DcValute.SelectedValue
		
		DcValute.Text = DcValute.GetItemText(DcValute.SelectedItem)
		
		If IsNothing.IsNt(C_Valuta) Then Exit Sub
		If C_Valuta = 1001 Then
			Importo.Enabled = True
			Importo.Focus()
			Exit Sub
		Else
			ImportoVal.Focus()
		End If
	End Sub
	
	''' <summary>
	''' In SEPA mode the currency is not chosen by the user: P_euro is set, C_Valuta becomes 1001
	''' and focus goes to Importo. P_euro stays True afterwards and changes the filters and values
	''' in SalvataggioDistinta.
	''' </summary>
	Private Sub DcValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcValute.Enter
		If P_Sepa Then
			P_euro = True
			C_Valuta = 1001
			DcValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
			Importo.Enabled = True
			Importo.Focus()
		Else
			With DcValute
				.Select(0, Len(.Text))
			End With
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub DCBanca_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca.Enter
		With DCBanca
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Same routing as the selection handler, triggered by Enter or Tab and using the C_Valuta
	''' already stored.
	''' </summary>
	Private Sub DcValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcValute.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If IsNothing.IsNt(C_Valuta) Then Exit Sub
			If C_Valuta = 1001 Then
				Importo.Enabled = True
				Importo.Focus()
				Exit Sub
			Else
				ImportoVal.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Moves prepared rows from bank C_banca to C_BancaFiltra after the user confirms. It returns
	''' early when either id is 0 or both are the same bank. On Error Resume Next lets a failing
	''' statement be skipped so the later steps still run.
	''' </summary>
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		
		Dim CBancaPartenza As String
		Dim CBancaArrivo As String
		
		On Error Resume Next
		If C_banca = 0 Then
			Exit Sub
		End If
		If C_BancaFiltra = 0 Then
			Exit Sub
		End If
		If IsDBNull(C_banca) Then
			Exit Sub
		End If
		
		If C_banca = C_BancaFiltra Then Exit Sub
		
		CBancaPartenza = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_banca)
		CBancaArrivo = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_BancaFiltra)
		
		If MsgBox("Sposto " & CBancaPartenza & " in " & CBancaArrivo & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		
		' Changes every prepared row of the source bank, across all distinte and dates.
		SQL = "UPDATE  FornitoriPreparaPagamentiManServer SET idBanca=" & C_BancaFiltra
		SQL = SQL & vbCrLf & " where  IdBanca=" & C_banca
		cn.Execute(SQL)
		
		
		' Reads the target bank's BancheSedi data; only the IBAN of the first returned row is
		' used.
		SQL = " SELECT  "
		SQL = SQL & vbCrLf & " FEP.IDBanca"
		SQL = SQL & vbCrLf & " , FEP.nomeconto AS NomeConto"
		SQL = SQL & vbCrLf & " , FEP.ABI"
		SQL = SQL & vbCrLf & " , FEP.CAB"
		SQL = SQL & vbCrLf & " , FEP.ccorrente"
		SQL = SQL & vbCrLf & " , FEP.cin"
		SQL = SQL & vbCrLf & " , FEP.IBAN"
		SQL = SQL & vbCrLf & " , FEP.Swift"
		SQL = SQL & vbCrLf & " , FEP.IDValuta"
		
		SQL = SQL & vbCrLf & " , Fep.IDSede"
		
		SQL = SQL & vbCrLf & " FROM  "
		SQL = SQL & vbCrLf & " BancheSedi FEP "
		SQL = SQL & vbCrLf & " Where  "
		SQL = SQL & vbCrLf & " FEP.IdConto = " & C_BancaFiltra
		
		CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked
		
		Dim Iban As String
		rrcd0.Open(SQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			Iban = Trim(rrcd0.Fields("Iban").Value)
			
		Else
			Iban = ""
			
		End If
		
		rrcd0.Close()
		' With no IBAN the method stops before Ridimensiona, RidimensioBanche and CalcolaTotali,
		' so the form is not refreshed.
		If IsNothing.IsNt(Iban) Then
			Exit Sub
		End If
		
		' When VerificaIban accepts the IBAN, the Mio* fields are cleared, then filled from P_Abi,
		' P_Cab, P_CCorr and P_Cin where IsNothing.IsNt is false. They are passed with the IBAN to
		' AggiornaDistinte.
		If VerificaIban(Iban) Then
			' I dati sono tutti presenti e corretti 
			MIOCcorrente = ""
			MioCab = ""
			MIOAbi = ""
			MIOCin = ""
			MIOCcorrente = ""
			MIOCin = P_Cin
			If Not IsNothing.IsNt(P_Abi) Then
				
				MIOAbi = P_Abi
			End If
			If Not IsNothing.IsNt(P_Cab) Then
				
				MioCab = P_Cab
			End If
			
			If Not IsNothing.IsNt(P_CCorr) Then
				MIOCcorrente = P_CCorr
				
			End If
			
			If Not IsNothing.IsNt(P_Cin) Then
				MIOCin = P_Cin
			End If
			
			
			AggiornaDistinte(C_BancaFiltra, Iban, MIOAbi, MioCab, MIOCin, MIOCcorrente)
			
		End If
		
		' Refreshes layout, bank list and totals after the move.
		Ridimensiona()
		
		RidimensioBanche()
		CalcolaTotali()
		
	End Sub
	
	''' <summary>
	''' After VisualizzaDGridRow loads the selected row, the row, project and seat ids are reset to
	''' 0. The currency is reset only outside SEPA, so the 1001 set in SEPA mode survives. Each
	''' combo text is then reloaded through CaricaValore from the current ids.
	''' </summary>
	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		
		If IsDBNull(PosDgv2) Then Exit Sub
		VisualizzaDGridRow()
		N_riga = 0
		C_progR = 0
		C_sedeCom = 0
		If Not P_Sepa Then C_Valuta = 0
		DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
		DcProgetto.Text = CaricaValore("Progetti", "Titolobreve", "id", C_progR)
		
		DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)
		ComboSede.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_sedeCom)
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		
		
		DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
		
		DcProgetto.Focus()
		
	End Sub
	
	Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
		With Importo
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' On Enter or Tab with numeric text, the amount goes through ControllaVirgola and is
	''' redisplayed with two decimals, a leading digit and no grouping; for example 1234.5 becomes
	''' 1234.50 in the current culture's decimal separator. Non-numeric text leaves focus where it
	''' is.
	''' </summary>
	Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If IsNumeric(Me.Importo.Text) Then
				ImportoConVirgola = Importo.Text
				ControllaVirgola(ImportoConVirgola)
				
				Importo.Text = FormatNumber(ImportoConVirgola, 2, TriState.True, TriState.UseDefault, TriState.False)
				
				' For currency 1001 the foreign-value box mirrors the same amount, so both totals
				' agree.
				If C_Valuta = 1001 Then
					ImportoVal.Text = FormatNumber(ImportoConVirgola, 2, TriState.True, TriState.UseDefault, TriState.False)
					Command2.Focus()
				End If
				
				Command2.Focus()
				Exit Sub
			End If
			
		End If
		
	End Sub
	
	Private Sub ImportoVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoVal.Enter
		With ImportoVal
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Formats the foreign amount like Importo. When the currency is 1001 or equals C_ValutaB, the
	''' same value is copied into Importo and focus goes to Command2. Otherwise focus goes to
	''' Importo so the amount in the other currency is typed separately.
	''' </summary>
	Private Sub ImportoVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoVal.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If IsNumeric(Me.ImportoVal.Text) Then
				ImportoConVirgola = ImportoVal.Text
				ControllaVirgola(ImportoConVirgola)
				
				ImportoVal.Text = FormatNumber(ImportoConVirgola, 2, TriState.True, TriState.UseDefault, TriState.False)
				If C_Valuta = 1001 Then
					Importo.Text = FormatNumber(ImportoConVirgola, 2, TriState.True, TriState.UseDefault, TriState.False)
					Command2.Focus()
				ElseIf C_Valuta = C_ValutaB Then 
					Importo.Text = FormatNumber(ImportoConVirgola, 2, TriState.True, TriState.UseDefault, TriState.False)
					Command2.Focus()
					
				Else
					Importo.Focus()
				End If
				
			End If
		End If
	End Sub
	
	
	''' <summary>
	''' Picks the seat whose currency list is loaded. When Id_SedeGlobale is 1, C_sedeCom is used,
	''' or seat 1 if IsNothing.IsNt is true for it. Any other seat uses its own id, so
	''' Id_SedeGlobale 3 loads seat 3 whatever C_sedeCom holds.
	''' </summary>
	Private Function StringaDcValute() As String
		
		If Id_SedeGlobale = 1 Then
			If Not IsNothing.IsNt(C_sedeCom) Then
				StringaDcValute = ValutaIdeale.StringaCaricaValute(C_sedeCom)
			Else
				StringaDcValute = ValutaIdeale.StringaCaricaValute(1)
			End If
		Else
			StringaDcValute = ValutaIdeale.StringaCaricaValute(Id_SedeGlobale)
		End If
		
	End Function
End Class
