' Posts the exchange difference between the amount sent and its converted value as a two-row
' double entry in partitadoppia, and handles the input of the gross amount that this difference
' comes from. When Enter or Tab is pressed in grossbirr, the converted value and the difference
' are computed into CambiatiInforEuro and DiffCambioCambiati. AggLgg_DiffCambi reads
' DiffCambioCambiati, Iddate and shared project, office and account variables, and writes one row
' to C_ContoTransfers and an opposite row to C_ContoDiffC under the same transaction number.
' Closing the form resets the shared transfer state and returns to the previous form.
Option Strict Off
Option Explicit On
Partial Friend Class TransfersHQCambiaValutaIE
	Inherits System.Windows.Forms.Form


	Private Sub AggLgg_DiffCambi()
		Dim Contatore As Double
		Dim Rs As New ADODB.Recordset


		If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
			C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
		End If
		On Error GoTo ERRORI

		Id_Progetto = C_progetto_Crendiconto_C
		' The transaction number is fetched and shown before the difference is validated, so it is
		' taken even when the method exits at the checks below without writing anything.
		AggiornaProgressivoPrimaNota(Contatore)
		Numerotransazione_DC.Text = Contatore

		If Not IsNumeric((DiffCambioCambiati.Text)) Then Exit Sub

		If IsNothing.IsNt(DiffCambioCambiati.Text) Then Exit Sub

		' The query is used only to open an updatable keyset cursor on partitadoppia so that new
		' rows can be appended with AddNew.
		TblOutput = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rrcd4.AddNew()

		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("dataTransazione").Value = Iddate.Text
		rrcd4.Fields("dataFattura").Value = Iddate.Text
		rrcd4.Fields("Description").Value = "Differenze cambio"
		rrcd4.Fields("Ref_Nr").Value = ""
		rrcd4.Fields("idconto").Value = C_ContoTransfers
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = Iddate.Text
		rrcd4.Fields("DataFattura").Value = Iddate.Text
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = 0
		' The difference goes to the withdrawal side here and to the deposit side in the second
		' row, so the two rows balance.
		rrcd4.Fields("europrelievi").Value = DiffCambioCambiati.Text

		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
			rrcd4.Fields("importodepositi").Value = 0
		End If

		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
			rrcd4.Fields("importoprelievi").Value = 0
		End If

		' Moves a negative amount to the opposite column as a positive value. For example, a
		' difference of -12.50 leaves europrelievi at -12.50; the check at 61 sets eurodepositi to
		' 12.50 and europrelievi to 0.
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
			rrcd4.Fields("eurodepositi").Value = 0
		End If

		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
			rrcd4.Fields("europrelievi").Value = 0
		End If

		rrcd4.Fields("IdValuta").Value = 1001
		rrcd4.Fields("Definito").Value = 0

		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = Contatore
		rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

		rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
		' C_SedeAmm1 is shared state, so once it is filled here the second row and later calls
		' reuse the same value.
		If IsNothing.IsNt(C_SedeAmm1) Then
			C_SedeAmm1 = C_SedeCompetenza_C
		End If
		rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1


		' From here to the save, any error, such as a failing rate lookup or the division at 94,
		' is skipped and the row is saved with the fields set so far.
		On Error Resume Next
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		' For currency 1001, the original-currency amounts are copied from the euro columns after
		' the sign swap, so they inherit the normalised sides.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If

		' Multiplying by zero always leaves DValuta and AValuta at 0.
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		' The report-currency amounts are the amount times the rate F_TassoRendiconto returns for
		' this currency, date and report project; TassoCambio stores the reciprocal of that rate.
		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

		On Error GoTo ERRORI
		' The first row is saved through Cn_rcd1Update, and the same recordset then receives the
		' second row.
		Cn_rcd1Update(rrcd4)

		rrcd4.AddNew()

		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("dataTransazione").Value = Iddate.Text
		rrcd4.Fields("dataFattura").Value = Iddate.Text
		rrcd4.Fields("Description").Value = "Differenze cambio"
		rrcd4.Fields("Ref_Nr").Value = ""
		rrcd4.Fields("idconto").Value = C_ContoDiffC
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = Iddate.Text
		rrcd4.Fields("DataFattura").Value = Iddate.Text
		rrcd4.Fields("idContatto").Value = 0

		rrcd4.Fields("IdValuta").Value = 1001
		rrcd4.Fields("Definito").Value = 0

		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = 0

		' This second row, on the differences account, gets the same amount on the deposit side.
		rrcd4.Fields("eurodepositi").Value = DiffCambioCambiati.Text

		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
			rrcd4.Fields("importodepositi").Value = 0
		End If

		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
			rrcd4.Fields("importoprelievi").Value = 0
		End If

		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
			rrcd4.Fields("eurodepositi").Value = 0
		End If

		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
			rrcd4.Fields("europrelievi").Value = 0
		End If

		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = Contatore
		rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

		rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
		If IsNothing.IsNt(C_SedeAmm1) Then
			C_SedeAmm1 = C_SedeCompetenza_C
		End If
		rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1


		On Error Resume Next
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If

		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

		On Error GoTo ERRORI
		' If this save fails, the handler cancels only this pending row; the first row has already
		' been saved.
		rrcd4.Update()

		On Error Resume Next
		rrcd4.Close()

		Numerotransazione_DC.Text = Contatore
		' Runs only after both rows are saved, with the same transaction number and office.
		CreaViewes_14.P_AggiornaLoco(Contatore, Id_SedeGlobale)
UscitaPrimaNota3:
		Exit Sub

ERRORI:
		MsgBox(Err.Description)
		' A pending AddNew is cancelled only while the recordset is open and in edit mode, so an
		' error raised before Open does not cause a second error here.
		If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
		Resume UscitaPrimaNota3
	End Sub

	Private Sub TransfersHQCambiaValutaIE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next

		' Clears the shared transfer identifiers so the next form that opens does not reuse them.
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0

		' Errors are ignored above so that Back_Form still runs.
		Back_Form()
	End Sub

	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
		' Empty fields are set to 0.00 so that the numeric expressions in Grossbirr_KeyPress
		' always receive a number.
		If IsNothing.IsNt(NetTransferred.Text) Then
			NetTransferred.Text = FormatNumber(0, 2)
		End If

		If IsNothing.IsNt(CambiatiInforEuro.Text) Then
			CambiatiInforEuro.Text = FormatNumber(0, 2)
		End If

		If IsNothing.IsNt(DiffCambioCambiati.Text) Then
			DiffCambioCambiati.Text = FormatNumber(0, 2)
		End If

		If IsNothing.IsNt(grossbirr.Text) Then
			grossbirr.Text = FormatNumber(0, 2)
		End If

		With grossbirr
			' Selecting all the text lets typing replace the old value.
			.Select(0, Len(.Text))
		End With

		' Runs every time, so the converted value is cleared on each entry even when it was
		' already filled.
		CambiatiInforEuro.Text = 0
	End Sub

	Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Only Enter or Tab trigger the calculation; other keys pass through.
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
			If IsNumeric(grossbirr.Text) Then
				' A zero amount keeps the focus in this field and computes nothing.
				If grossbirr.Text = 0 Then
					grossbirr.Focus()
				Else
					Dim Aux_Renamed As String
					Aux_Renamed = grossbirr.Text
					ControllaVirgola(Aux_Renamed)
					grossbirr.Text = FormatNumber(Aux_Renamed, 2)
					If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
						' When Check1 is checked, the amount is converted with the currency in
						' DataCombo2 at date Iddate, and the difference is the net transferred
						' minus that converted value, for example 1,000.00 - 980.00 = 20.00.
						' Adding 0 turns the text into a number.
						CambiatiInforEuro.Text = FormatNumber(CDbl(CambiUtilizza.Cambio(DataCombo2.Text, CDbl(grossbirr.Text), Iddate.Text)), 2)
						DiffCambioCambiati.Text = FormatNumber(((NetTransferred.Text + 0) - (CambiatiInforEuro.Text + 0)), 2)
					Else

						' When Check1 is not checked, the converted value equals the net
						' transferred, so the difference is 0.00.
						CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
						DiffCambioCambiati.Text = FormatNumber(((NetTransferred.Text + 0) - (CambiatiInforEuro.Text + 0)), 2)

						' For currency 1001 the difference is the net minus the gross instead, for
						' example 1,000.00 - 995.00 = 5.00.
						If C_ValutaC = 1001 Then
							DiffCambioCambiati.Text = FormatNumber(((NetTransferred.Text + 0) - (grossbirr.Text + 0)), 2)
						End If
					End If
					Bankcharges.Focus()
				End If
			Else
				With grossbirr
					.Select(0, Len(.Text))
				End With
				grossbirr.Focus()
			End If
		End If
		' KeyAscii is never changed here, so the key is passed on unchanged, and Handled is set
		' only for a NUL character.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
