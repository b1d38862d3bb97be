' Handles Enter-key navigation between the entry fields of a double-entry correction form, saves
' header changes to every row of a transaction, and shows the transaction's totals and balances.
' Each KeyPress handler moves focus to the next field, so the Enter chain runs Ref_Nr, NrPr, then
' DCValute, NrRes or Quantita, and then DCValute. Aggiorna checks the currency and dates, then
' updates every PartitaDoppia row for N_transizione and Sede_Passaggio. It then clears badges and
' calls the follow-up procedures. Calcola_balance reads the same transaction, filtered by C_Sede,
' and fills the Dare/Avere/saldo boxes in both amount columns.
Option Explicit On
Partial Friend Class M_Partitadoppia_errori
	Inherits System.Windows.Forms.Form
	
	Public WithEvents Eurodare As System.Windows.Forms.TextBox
	Public WithEvents Euroavere As System.Windows.Forms.TextBox
	Public WithEvents saldoeuro As System.Windows.Forms.TextBox
	Public WithEvents saldo As System.Windows.Forms.TextBox
	Public WithEvents avere As System.Windows.Forms.TextBox
	Public WithEvents Dare As System.Windows.Forms.TextBox
	Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
	
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter is intercepted. Marking it handled stops the carriage return from reaching
		' the text box.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			NrPr.Focus()
		End If
		
	End Sub
	Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
		
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' Enter moves to the currency combo under V_vellalor. Otherwise it goes to NrRes for
			' an economic account, or to Quantita.
			If V_vellalor Then
				DCValute.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				DCValute.Enabled = True
				DCValute.Focus()
				GoTo EventExitSub
			Else
                ' The account in C_Conto decides the branch. An economic account goes through
                ' NrRes, and any other account skips straight to Quantita.
                If F_Economico(C_Conto) Then
                    NrRes.Focus()
                    GoTo EventExitSub
                Else
                    DCValute.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    DCValute.Enabled = True
                    Quantita.Focus()
                    GoTo EventExitSub
                End If
            End If
		End If
EventExitSub: 
		' KeyAscii is not changed in this handler, so the key is written back unchanged and is
		' suppressed only if it was already a null character.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub NrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrPr.Enter
		With NrPr
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub NrRes_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrRes.Enter
		With NrRes
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub NrRes_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrRes.KeyPress
		
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Both NrRes routes end at Quantita with DCValute enabled. This matches the non-economic
		' branch of NrPr_KeyPress, except that the combo's colour is left unchanged.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			DCValute.Enabled = True
            Quantita.Focus()
		End If
	End Sub
	
	Private Sub Quantita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Quantita.Enter
		
		On Error Resume Next
		
		With Quantita
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
	End Sub
	Private Sub Quantita_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Quantita.KeyPress
		
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' The value is reformatted only when it is numeric and not empty. Otherwise Enter
			' still moves on and leaves the text as typed.
			If IsNumeric(Quantita.Text) And Not IsNt(Quantita.Text) Then
				
				ImportoConVirgola = Quantita.Text
				ControllaVirgola(ImportoConVirgola)
				' FormatNumber keeps two decimals and, with TriState.False, drops the leading
				' zero, so 0.5 shows as ".50" in the current culture.
				Quantita.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
			End If
			DCValute.Focus()
		End If
	End Sub
	Private Sub Prepara_inserimento()
		
		
		Azzera()
		
		
		N_riga = 0
		C_Conto = 0
		C_IdGruppo = 0
		tuttibi = 0
		Id_Badge = 0
		TestoBadge.Text = ""
		
		' Id_Badge has just been set to 0, so the caption is built from the badge and contact
		' lookups for id 0.
		DataCombo2.Text = F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
		TestoBadge.Text = DataCombo2.Text
		DcBItem.Focus()
	End Sub
	Public Sub Aggiorna()
		
		Dim Ado As ADODB.Recordset
		Dim Dimensione_Multi As Double
		Dim Idvalutasede_Multi As Double
		' Saving is refused until an administrative office is chosen. Focus goes to whichever
		' office combo is in use.
		If IsNothing.IsNt(C_SedeAmm) Then
			If UsaSedeAmm() Then ComboSedeAmm.Focus() Else ComboSede.Focus()
			Exit Sub
		End If
		
		
		Variabile_passaggio = Sede_Passaggio
		If Controlla_primanota.Controlla_IdValuta(CDbl(Nrmov.Text), Variabile_passaggio) Then
		Else
			MsgBox(S_WrongCurr, MsgBoxStyle.Critical)
			DcBItem.Focus()
			Exit Sub
		End If
		
		' Data is passed as both start and end, so this first check validates the transaction date
		' alone before pairing it with the report date.
		If Not ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data.Focus()
			Exit Sub
		End If
		' uguaglianza delle date inserita nella tabella Contratti
		If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data_report.Focus()
			Exit Sub
		End If
		
		Ado = New ADODB.Recordset
		sql = "SELECT * FROM PartitaDoppia WHERE NumeroTransazione = "
		sql = sql & N_transizione
		sql = sql & vbCrLf & " and idsede = "
		sql = sql & Sede_Passaggio
		
		On Error GoTo ERR0
		' The rows are opened with a keyset cursor and pessimistic locks so they can be edited in
		' place. If the open fails, ERR0 reports it and leaves the method.
		Ado.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' From here on ERR1 reports each error and resumes, so a failed field or Update on one row
		' does not stop the loop over the others.
		On Error GoTo ERR1
		
		Do While Ado.EOF = False
			
			
			Ado.Fields("dataTransazione").Value = Data.Text
			Ado.Fields("DataReport").Value = Data_report.Text
			Ado.Fields("IdValuta").Value = C_Valuta
			If Not IsNothing.IsNt(DataFattura.Text) Then
				Ado.Fields("DataFattura").Value = DataFattura.Text
			Else
			End If
			
			If Not IsNothing.IsNt(NumeroFattura.Text) Then
				Ado.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
			Else
			End If
			
			Ado.Fields("idsedeamm").Value = C_SedeAmm
			Ado.Fields("idsedecompetenza").Value = C_SedeComp
			Ado.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
			
			
			' The exchange rate is the local total over the euro total of the row. For example,
			' 150 deposited locally against 100 euro gives 150 / 100 = 1.5, rounded to six
			' decimals.
			Idvalutasede_Multi = Ado.Fields("eurodepositi").Value + Ado.Fields("europrelievi").Value
			Dimensione_Multi = Ado.Fields("importodepositi").Value + Ado.Fields("importoprelievi").Value
			If Not IsNothing.IsNt(Idvalutasede_Multi) Then
				Ado.Fields("TassoCambio").Value = System.Math.Round(Dimensione_Multi / Idvalutasede_Multi, 6)
			End If
			If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
				Ado.Fields("definito").Value = 0
			Else
				Ado.Fields("definito").Value = 1
			End If
			' For rows whose currency id is 1001, the local amount columns are overwritten with
			' the euro amounts.
			If Ado.Fields("IdValuta").Value = 1001 Then
				Ado!importodepositi = Ado!euroDepositi
				Ado!importoprelievi = Ado!euroPrelievi
			End If
			Ado.Fields("QuotaDeduzione").Value = 0
			Ado.Fields("DValuta").Value = 0
			Ado.Fields("AValuta").Value = 0
			Ado.Fields("DValuta").Value = Ado.Fields("importodepositi").Value * 0
			Ado.Fields("AValuta").Value = Ado.Fields("importoprelievi").Value * 0
			
			On Error GoTo ERR1
			
			Ado.Update()
			
' ERR1's Resume Next returns within the loop, so after an error the cursor still advances to the
' next row.
RES1: 
			Ado.MoveNext()
		Loop 
		' From here on errors are reported and skipped, including those from the Badge clear and the
		' follow-up updates.
		On Error GoTo ERR1
		Ado.Close()
		' Badge is cleared only on the transaction's rows whose account has no entry in
		' contibadge.
		sql = "update partitadoppia set Badge = NULL "
		sql = sql & vbCrLf & "WHERE NumeroTransazione = " & N_transizione
		sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
		sql = sql & vbCrLf & " AND Not EXISTS (Select idconto From contibadge where idconto= partitadoppia.idconto)"
        cn.Execute(sql)
        ' These follow-up procedures run only after every row is saved and the badges are cleared,
        ' and each receives the same transaction and office.
        CreaViewes_14.P_AggiornaLoco(N_transizione, Sede_Passaggio)
        P_AggiornaNrPr(N_transizione, Sede_Passaggio)
        AggiornaScadenziari(N_transizione, Sede_Passaggio, True)
        Close_rrcd()
        Exit Sub
ERR1: 
		MsgBox(Err.Description)
		Resume Next
ERR0:
		MsgBox(Err.Description)
		Exit Sub
	End Sub
	Private Sub Calcola_balance()
		
		Dim Totale_Accredito, Totale_Addebito As Double
		Dim Totale_Euroaccredito, Totale_Euroaddebito As Double
		Dim AdoSaldo As ADODB.Recordset
		
		AdoSaldo = New ADODB.Recordset
		' SUM returns Null when the transaction has no rows for C_Sede. The IsNt checks below then
		' show "0,00".
		AdoSaldo.Open("SELECT Sum(partitadoppia.importoDepositi) AS SommaDiDepositi, Sum(partitadoppia.importoPrelievi) AS SommaDiPrelievi," & "Sum(partitadoppia.euroDepositi) AS SommaDieuroDepositi, Sum(partitadoppia.euroPrelievi) AS SommaDieuroPrelievi " & "FROM partitadoppia where partitadoppia.NumeroTransazione=" & N_transizione & " and partitadoppia.idsede=" & C_Sede, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not IsNothing.IsNt(AdoSaldo.Fields(0).Value) Then
			Dare.Text = FormatNumber(AdoSaldo.Fields(0).Value, 2)
		Else
			Dare.Text = "0,00"
		End If
		' The totals are read back from the formatted text, so they are rounded to two decimals
		' before the balance is taken. For example, Dare 1.000,00 less Avere 250,00 gives saldo
		' 750,00.
		Totale_Accredito = CDbl(Dare.Text) + 0
		If Not IsNothing.IsNt(AdoSaldo.Fields(1).Value) Then
			avere.Text = FormatNumber(AdoSaldo.Fields(1).Value, 2)
		Else
			avere.Text = "0,00"
		End If
		Totale_Addebito = CDbl(avere.Text) + 0
		Totale = Totale_Accredito - Totale_Addebito
		saldo.Text = FormatNumber(Totale, 2)
		If Not IsNothing.IsNt(AdoSaldo.Fields(2).Value) Then
			Eurodare.Text = FormatNumber(AdoSaldo.Fields(2).Value, 2)
		Else
			Eurodare.Text = "0,00"
		End If
		Totale_Euroaccredito = CDbl(Eurodare.Text) + 0
		If Not IsNothing.IsNt(AdoSaldo.Fields(3).Value) Then
			Euroavere.Text = FormatNumber(AdoSaldo.Fields(3).Value, 2)
		Else
			Euroavere.Text = "0,00"
		End If
		Totale_Euroaddebito = CDbl(Euroavere.Text) + 0
		' The euro balance is computed the same way and left in Totale_e, next to Totale, for use
		' outside this method.
		Totale_e = Totale_Euroaccredito - Totale_Euroaddebito
		saldoeuro.Text = FormatNumber(Totale_e, 2)
		AdoSaldo.Close()
		
    End Sub
End Class
