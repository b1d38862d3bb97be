' Records a currency change as two balancing double-entry rows and steers the user through the
' contact and currency pickers. Aggiorna_Lgg_C takes its inputs from the form's text boxes and
' shared fields: C_ValutaCredito, C_ContoCredito, C_ProgettoRendiconto, C_SedeC and C_SedeAmm. The
' currency and contact fields are set by the combo handlers below. It appends a withdrawal row on
' F_ContoTransfers and a matching deposit row on C_ContoCredito, both under one transaction
' number. The handlers enable the currency combo only after a contact is chosen or C_ContoSpese is
' already set, and then move focus to the gross amount box.
Option Strict Off
Option Explicit On
Partial Friend Class TransfersAcquistoValutaCorr
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "

#End Region
	
	Private Sub Aggiorna_Lgg_C()
		
		Dim Numerotransazione_C_s As Double
		
		
		' The site is looked up from the project only for a set project number above 10000001.
		' Otherwise C_SedeC keeps whatever value it already holds.
		If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then C_SedeC = Sede_progetto(C_ProgettoRendiconto)
		
		' An empty transaction box gets the next progressive number, and that number is written
		' back to the box. A typed number is parsed and used as it is.
		If IsNt(Numerotransazione_C.Text) Then
			Call AggiornaProgressivoPrimaNota(Numerotransazione_C_s)
			Numerotransazione_C.Text = Numerotransazione_C_s
		Else
			Numerotransazione_C_s = CDbl(Numerotransazione_C.Text)
		End If
		
		Numerotransazione_C_s = CDbl(Numerotransazione_C.Text)
		'Tx3------------------------------------->Riga Credito uscita
		On Error GoTo errore_Aggiorna_Lgg_C
		' This query only serves as an updatable keyset cursor on partitadoppia, so that AddNew
		' can append the two rows.
		TblOutput = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rrcd4.AddNew()
		rrcd4("idprogetto").Value = 10000001
		rrcd4("dataTransazione").Value = Iddate.Text
		rrcd4("dataFattura").Value = Iddate.Text
		rrcd4("Description").Value = "Change currency "
		rrcd4("Ref_Nr").Value = ""
		rrcd4("idconto").Value = F_ContoTransfers
		rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
		rrcd4("DataReport").Value = Iddate.Text
		If F_UsaBadge(rrcd4("idconto").Value) Then rrcd4("Badge").Value = N_Badge
		
		' All four amounts start at zero, so that a column the later steps never fill is saved as
		' 0.
		rrcd4("importodepositi").Value = 0
		rrcd4("importoprelievi").Value = 0
		rrcd4("europrelievi").Value = 0
		rrcd4("eurodepositi").Value = 0
		
		
		' The first row is the outgoing side. The net changed amount goes to the euro withdrawal
		' column. The local withdrawal is set from grossbirr only for a currency other than 1001;
		' for 1001 it is filled from the euro column further down.
		rrcd4("europrelievi").Value = NettoCambiato.Text
		If C_ValutaCredito <> 1001 Then rrcd4("importoprelievi").Value = grossbirr.Text
		
		
		' A negative amount is moved to the opposite column as a positive value. For example,
		' europrelievi of -50 becomes eurodepositi 50 with europrelievi 0. Deposits are checked
		' before withdrawals, so a value moved by the first check is already positive and is not
		' moved back.
		If rrcd4("importodepositi").Value < 0 Then
			rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
			rrcd4("importodepositi").Value = 0
		End If
		If rrcd4("importoprelievi").Value < 0 Then
			rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
			rrcd4("importoprelievi").Value = 0
		End If
		
		If rrcd4("eurodepositi").Value < 0 Then
			rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
			rrcd4("eurodepositi").Value = 0
		End If
		If rrcd4("europrelievi").Value < 0 Then
			rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
			rrcd4("europrelievi").Value = 0
		End If
		
		
		rrcd4("IdValuta").Value = C_ValutaCredito
		'-------------------usati in cambio valuta
		rrcd4("Definito").Value = True
		rrcd4("Spunta").Value = 0
		rrcd4("Correzione").Value = 0
		
		rrcd4("idsede").Value = Sede_Passaggio
		rrcd4("numerotransazione").Value = Numerotransazione_C_s
		rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
		Id_Progetto = C_ProgettoRendiconto
		rrcd4("IdSedeCompetenza").Value = C_SedeC
		' C_SedeAmm defaults to the competence site when empty. The shared value is kept, so the
		' second row reuses it.
		If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
		rrcd4("IdSedeAmm").Value = C_SedeAmm
		
		
		' From here on, a failing assignment stops the save and reports the error.
		On Error GoTo errore_Aggiorna_Lgg_C
		rrcd4("DValuta").Value = 0
		rrcd4("AValuta").Value = 0
		' For currency 1001 the local columns copy the euro columns. On this row the local
		' withdrawal then equals NettoCambiato.
		If rrcd4("IdValuta").Value = 1001 Then
			rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
			rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
		End If
		
		rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
		rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
		
		
		' Reporting amounts are the local amounts times the rate for the currency, report date and
		' project. For example, a local withdrawal of 100 at a rate of 0.5 gives AvereRendiconto
		' 50.
		rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value _
		* F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
		rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value _
		* F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
		
		rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
		' The stored exchange rate is the reciprocal of the reporting rate, so 0.5 gives 2. A zero
		' rate raises an error, which goes to the handler.
		rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
		
		' The first row is written here, before the second is started. The handler's CancelUpdate
		' only drops the row still being built.
		rrcd4.Update()
		
		'Tx2------------------------------------->Riga Netto Cambi
		
		rrcd4.AddNew()
		' The second row mirrors the first on the credit account. The same amounts are placed on
		' the deposit side, so the two rows balance.
		rrcd4("idprogetto").Value = 10000001
		rrcd4("dataTransazione").Value = Iddate.Text
		rrcd4("dataFattura").Value = Iddate.Text
		rrcd4("Description").Value = "Change currency "
		
		rrcd4("Ref_Nr").Value = ""
		rrcd4("idconto").Value = C_ContoCredito
		rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
		rrcd4("DataReport").Value = Iddate.Text
		rrcd4("IdValuta").Value = C_ValutaCredito
		rrcd4("importodepositi").Value = 0
		rrcd4("importoprelievi").Value = 0
		rrcd4("europrelievi").Value = 0
		rrcd4("eurodepositi").Value = 0
		If F_UsaBadge(rrcd4("idconto").Value) Then rrcd4("Badge").Value = N_Badge
		rrcd4("Definito").Value = True
		rrcd4("Spunta").Value = 0
		rrcd4("Correzione").Value = 0
		
		
		
		
		' For currency 1001 the zero set here is replaced by the euro deposit further down.
		If C_ValutaCredito <> 1001 Then rrcd4("importodepositi").Value = grossbirr.Text Else rrcd4("importodepositi").Value = 0
		
		rrcd4("importoprelievi").Value = 0
		
		rrcd4("eurodepositi").Value = NettoCambiato.Text
		
		rrcd4("europrelievi").Value = 0
		
		
		If rrcd4("importodepositi").Value < 0 Then
			rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
			rrcd4("importodepositi").Value = 0
		End If
		If rrcd4("importoprelievi").Value < 0 Then
			rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
			rrcd4("importoprelievi").Value = 0
		End If
		
		If rrcd4("eurodepositi").Value < 0 Then
			rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
			rrcd4("eurodepositi").Value = 0
		End If
		If rrcd4("europrelievi").Value < 0 Then
			rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
			rrcd4("europrelievi").Value = 0
		End If
		
		
		rrcd4("idsede").Value = Sede_Passaggio
		' The shared transaction number links this row to the withdrawal row.
		rrcd4("numerotransazione").Value = Numerotransazione_C_s
		rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
		Id_Progetto = C_ProgettoRendiconto
		rrcd4("IdSedeCompetenza").Value = C_SedeC
		rrcd4("IdSedeAmm").Value = C_SedeAmm
		
		On Error GoTo errore_Aggiorna_Lgg_C
		rrcd4("DValuta").Value = 0
		rrcd4("AValuta").Value = 0
		If rrcd4("IdValuta").Value = 1001 Then
			rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
			rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
		End If
		
		rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
		rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
		
		
		rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value _
		* F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
		rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value _
		* F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
		
		
		rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
		rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
		
		rrcd4.Update()
		'--------------------------------------------------------
		
		Call Close_rrcd()
		' Exit Sub keeps a successful run from falling through into the error handler.
		Exit Sub
		
' The half-written row is dropped and the error goes to Command1_Click, which shows it and undoes
' the save.
errore_Aggiorna_Lgg_C: 
		' The error is captured before cleanup, so it is kept even if the cleanup calls reset Err.
		Dim ErroreLggC As Exception = Err.GetException()
		' CancelUpdate is called only while the recordset is open, since a failure in Open leaves
		' nothing to cancel.
		If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd4.CancelUpdate()
		Call Close_rrcd()
		Throw ErroreLggC
	End Sub
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)  Handles DataCombo2.SelectionChangeCommitted

		' A commit with no selected item is ignored.
		If DataCombo2.SelectedValue Is Nothing Then
			Exit Sub
		End If

		' The chosen currency id is the C_ValutaCredito that Aggiorna_Lgg_C writes on both rows
		' and tests against 1001.
		C_ValutaCredito = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		grossbirr.Focus()
	End Sub
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)  Handles DataCombo2.KeyPress
		' Character codes 13 and 9 are Enter and Tab. Focus moves on only once a currency is set.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNt(C_ValutaCredito) Then grossbirr.Focus()
		End If
	End Sub
	
	Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)  Handles DataCombo4.SelectionChangeCommitted
		If DataCombo4.SelectedValue Is Nothing Then
			Exit Sub
		End If
		' The selected contact is stored, then the currency combo is unlocked for the next step.
		C_Contatto = DataCombo4.SelectedValue

		DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
		DataCombo2.Enabled = True
		DataCombo2.Focus()
	End Sub
	
	Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)  Handles DataCombo4.Enter
		' When C_ContoSpese is already set, entering the contact combo skips straight to the
		' currency combo.
		If Not IsNt(C_ContoSpese) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
			
		End If
	End Sub
	
	Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)  Handles DataCombo4.KeyPress
		
		If Asc(e.KeyChar) = 13 Then
			' Errors from enabling or focusing the currency combo are ignored, so pressing Enter
			' never interrupts the user.
			On Error Resume Next
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		End If
		
	End Sub
End Class
