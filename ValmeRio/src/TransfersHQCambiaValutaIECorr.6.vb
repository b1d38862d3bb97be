' Fills a currency-exchange transfer form and derives its exchange rate and exchange-difference
' figures. On load, with errors skipped, it fills the project, office and account combos and
' resets the shared C_ variables. It then either prefills from the global Id_ values when the
' replicate condition holds, or shows an existing movement. Entering DiffCambioCambiati computes
' the rate and the net-minus-exchanged difference from fields filled earlier. Enter or Tab there
' normalises the value to two decimals and moves focus to Bankcharges.
Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form
	
	Public WithEvents ComboSede1 As ComboBox
	Public WithEvents Label11 As Label
	Public WithEvents Label10 As Label
	
	''' <summary>
	''' Focus is sent back to the first missing input (DataCombo2, still on its "Seleziona"
	''' placeholder or empty, then Grossbirr), so the figures are computed only once both are set.
	''' </summary>
	Private Sub DiffCambioCambiati_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DiffCambioCambiati.Enter
		If IsNothing.IsNt(DataCombo2.Text) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If DataCombo2.Text = "Seleziona" Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Grossbirr.Text) Then
			Grossbirr.Focus()
			Exit Sub
		End If
		' The rate is the gross amount divided by the exchanged euro amount, rounded to 6 places;
		' for example 1000 / 50 gives 20.000000. When no euro amount is entered, or a zero one, the
		' rate is shown as 1.
		If IsNothing.IsNt(CambiatiInforEuro.Text) OrElse CDbl(CambiatiInforEuro.Text) = 0 Then
			ExchangeRate_C.Text = FormatNumber(1, 6, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		Else
			ExchangeRate_C.Text = FormatNumber(System.Math.Round(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6), 6, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		End If
		' An empty net amount is seeded with the exchanged euro amount, so the difference computed
		' next starts at 0.00.
		If IsNothing.IsNt(NetTransferred.Text) Then
			NetTransferred.Text = CambiatiInforEuro.Text
		End If
		' The difference is net transferred minus exchanged euros, with an empty euro amount
		' counted as 0; for example 52 − 50 gives 2.00.
		If IsNothing.IsNt(NetTransferred.Text) = False Then
			DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (If(IsNothing.IsNt(CambiatiInforEuro.Text), 0, CDbl(CambiatiInforEuro.Text)) + 0), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		Else
			DiffCambioCambiati.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		End If
		' Selecting the whole text lets the user type over the computed value.
		With DiffCambioCambiati
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DiffCambioCambiati_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DiffCambioCambiati.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) and Tab (9) are acted on, and they are swallowed so the control does not
		' process them itself.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			' Non-numeric text is left unchanged, but focus still moves to Bankcharges below.
			If IsNumeric(DiffCambioCambiati.Text) Or IsNothing.IsNt(DiffCambioCambiati.Text) Then
				If IsNothing.IsNt(DiffCambioCambiati.Text) Then
					DiffCambioCambiati.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
				Else
					Dim numero As String = DiffCambioCambiati.Text
					' The copy is passed to ErrorHandling.ControllaVirgola before formatting to
					' two decimals.
					ErrorHandling.ControllaVirgola(numero)
					DiffCambioCambiati.Text = FormatNumber(numero, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
				End If
			End If
			Bankcharges.Focus()
		End If
	End Sub
	
	Private Sub TransfersHQCambiaValutaIECorr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, any failing statement in this handler is skipped and loading carries
        ' on.
        On Error Resume Next
		Carica_Conti
		' Both project combos list only projects whose chiuso flag is 0 or null, sorted by short
		' title, with the id as value.
		CaricaValoriControlli.CaricaCB(DcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        On Error Resume Next
        C_idgruppo1 = 0
		C_idgruppo2 = 0
		C_idgruppo3 = 0
		' C_idgruppo3 takes the account linked to the transfers account, after all three group ids
		' are cleared.
		C_ContoTransfers = F_ContoTransfers()
		C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
		TblInput = "select * from Conti where IdConto = "
		TblInput = TblInput & C_ContoTransfers
		Combo7.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoTransfers)
		C_SedeC = 0
        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            C_SedeC = C_SedeCompetenza
        End If
        ' Without a current project, the project, office and both currency variables are all reset
        ' to 0.
        If IsNothing.IsNt(Id_Progetto) = False Then
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaSC = DataCombo1.SelectedValue
            C_ValutaC = DataCombo1.SelectedValue
        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_ValutaSC = 0
            C_ValutaC = 0
        End If
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransfersHQCambiaValutaIECorr()
        ' The administrative-office combos and their labels are shown only when
        ' Funzioni.UsaSedeAmm is true.
        If Funzioni.UsaSedeAmm Then
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False
        End If
        If Funzioni.UsaSedeAmm Then
            ComboSedeAmm1.Visible = True
            Label11.Visible = True
        Else
            ComboSedeAmm1.Visible = False
            Label11.Visible = False
        End If
        C_Contatto = 0
        ' All four office combos are filled from the same list, sorted by city, with idsede as
        ' value.
        CaricaValoriControlli.CaricaCB(ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next
        If Funzioni.UsaSedeAmm Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm1.Visible = True
        End If
        ComboSede.Text = "Seleziona"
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
		TblInput = TblInput & " ("
		' DcDCambio is limited to the four exchange-difference and exchange-risk accounts returned
		' by these functions.
		TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA()
		TblInput = TblInput & " or "
		TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
		TblInput = TblInput & " or "
		TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()
		TblInput = TblInput & " or "
		TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()
		TblInput = TblInput & " )"
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		CaricaValoriControlli.CaricaCB(DcDCambio, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        C_Contatto = 0
		' The form is prefilled from the globals only when IsLd succeeds, Id_Valuta is set and
		' Replicate is true.
		If IsLd("i_partita_doppiaAmantiXls") And IsNothing.IsNt(Id_Valuta) = False And Replicate Then
			C_ProgettoRendiconto = Id_Progetto
            ' An empty C_progetto_Crendiconto_C falls back to the current project, so DcProgetto1
            ' then shows the same project as DcProgetto.
            If IsNothing.IsNt(C_progetto_Crendiconto_C) = True Then

                C_progetto_Crendiconto_C = C_ProgettoRendiconto
            End If
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            C_ValutaSC = Id_Valuta
			DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
			C_SedeAmm = Id_SedeAmm
			C_SedeC = Id_SedeAmm
			' Above this id threshold, the office comes from the project itself instead of
			' Id_SedeAmm.
			If C_ProgettoRendiconto > 10000001 Then
				C_SedeC = Sede_progetto(C_ProgettoRendiconto)
			End If
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			' Clearing Id_Valuta makes this branch fail on a later load until it is set again.
			Id_SedeAmm = 0
			Id_Valuta = 0
			Numerotransazione_S.Text = ""
			Numerotransazione_D.Text = ""
			Numerotransazione_D.Text = ""
			Numerotransazione_C.Text = ""
		Else
			' Otherwise the form shows the existing movement, and Replicate is switched off.
			VisualizzaMovimento()
            Visualizza_G()
            Cursor = Cursors.Default
            Replicate = False
        End If
	End Sub
End Class
