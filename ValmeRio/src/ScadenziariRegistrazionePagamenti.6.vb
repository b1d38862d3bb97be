' Writes "Saldo fatture" movements into the transaction recordset rrcd4 for the
' payment-registration form. Both routines add rows with AddNew and fill them from their
' arguments, from form-level state (C_IdConto, C_SedeCompetenza, Id_SedeGlobale, iii) and from the
' Iddata, Data_report and Ref_Nr controls. They then commit each row with Update, so rrcd4 must be
' open and updatable before either is called. Aggiorna_pn writes one withdrawal row on C_IdConto.
' Aggiorna_pn2023 writes a deposit on the contact's own account followed by a matching withdrawal
' on C_IdConto, and keeps the first row's IdTransazione in C_IdTransazione.
Partial Friend Class ScadenziariRegistrazionePagamenti
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Adds one row that books Importo as a euro withdrawal on C_IdConto, with a description naming
	''' the company of C_Contatto. Errors raised before the On Error Resume Next point show a
	''' message box and leave the routine.
	''' </summary>
	Private Sub Aggiorna_pn(ByRef Importo As Double, ByRef C_Progetto As Double, ByRef C_Contatto As Double)
		On Error GoTo L0
		
		rrcd4.AddNew()
		
		If IsNt(Importo) Then
			Exit Sub
		End If
		
		rrcd4.Fields("idprogetto").Value = 10000001
		'destinazioni
		rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
		rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
		rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale
		
		'dati
		rrcd4.Fields("dataTransazione").Value = Iddata.Text
		rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
		
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = Importo
		rrcd4.Fields("IdValuta").Value = 1001
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("idconto").Value = C_IdConto
		' IdGruppo is derived from the account already stored in the row, so idconto must be set
		' before this line.
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = Data_report.Text
		Stringa = "Saldo fatture "
		' The company name is looked up in the contatti table by idcontatto, and the whole
		' description is then cut to its first 60 characters.
		Stringa = Stringa & CaricaValore("contatti", "NomeSocietà ", "idcontatto", C_Contatto)
		rrcd4.Fields("Description").Value = Microsoft.VisualBasic.Left(Stringa, 60)
		
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = iii
		' Sign normalisation moves a negative amount to the opposite column as a positive value.
		' Example: Importo = -50 gives europrelievi -50, so eurodepositi becomes 50 and
		' europrelievi 0. The next check then sees 50 and does nothing. The same pair of checks
		' applies to the importo columns.
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
			rrcd4.Fields("europrelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
			rrcd4.Fields("importodepositi").Value = 0
		End If
		
		rrcd4.Fields("Spunta").Value = 0
		rrcd4.Fields("Correzione").Value = 0
		rrcd4.Fields("definito").Value = 0
		
		' Badge is filled only for accounts where F_UsaBadge returns True; otherwise the new row
		' keeps its default for that field.
		If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
			rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
		End If
		
		' From here on, any error, including one raised by Update, is skipped without a message.
		On Error Resume Next
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		' IdValuta is set to 1001 above, so this branch always runs, and the importo columns end
		' up equal to the normalised euro columns.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
		
		rrcd4.Update()
		Exit Sub
L0: 
		MsgBox(Err.Description)
	End Sub
	
	
	''' <summary>
	''' Writes two linked rows that share the number iii, the dates and the description. The first
	''' is a deposit of Importo on the account that IdContoRiLeggi returns for C_Contatto; the
	''' second is a withdrawal of Importo on C_IdConto with idContatto 0.
	''' </summary>
	Private Sub Aggiorna_pn2023(ByRef Importo As Double, ByVal ImportoVal As Double, ByRef C_Progetto As Double, ByRef C_Contatto As Double)
		
		On Error GoTo L0
		
		If IsNt(Importo) Then
			Exit Sub
		End If
		
		If IsDBNull(ImportoVal) Then ImportoVal = 0
		
		' The description uses MemNomesocietà, taken from form state instead of a lookup, and both
		' rows use it.
		Stringa = "Saldo fatture "
		Stringa = Stringa & MemNomesocietà
		rrcd4.AddNew()
		rrcd4.Fields("idContatto").Value = C_Contatto
		rrcd4.Fields("idconto").Value = IdContoRiLeggi(rrcd4.Fields("idContatto").Value)
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
		rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
		rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale
		rrcd4.Fields("dataTransazione").Value = Iddata.Text
		rrcd4.Fields("DataFattura").Value = Iddata.Text
		rrcd4.Fields("DataReport").Value = Data_report.Text
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = iii
		
		rrcd4.Fields("Description").Value = Microsoft.VisualBasic.Left(Stringa, 60)
		rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
		
		' ImportoVal is written to the importo columns of both rows, but the IdValuta 1001 branch
		' later copies the euro columns over them before Update.
		rrcd4.Fields("importodepositi").Value = ImportoVal 'Val
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("europrelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = Importo '€
		rrcd4.Fields("IdValuta").Value = 1001
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
			rrcd4.Fields("europrelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
			rrcd4.Fields("importodepositi").Value = 0
		End If
		
		rrcd4.Fields("Spunta").Value = 0
		rrcd4.Fields("Correzione").Value = 0
		rrcd4.Fields("definito").Value = 0
		
		If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
			rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
		End If
		
		On Error Resume Next
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
		
		rrcd4.Update()
		
		' Read after Update so the first row's id stays available in form state; the AddNew that
		' follows starts a separate record.
		C_IdTransazione = rrcd4.Fields("IdTransazione").Value
		
		rrcd4.AddNew()
		
		rrcd4.Fields("idprogetto").Value = 10000001
		'destinazioni
		rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
		rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
		rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale
		
		'dati
		rrcd4.Fields("dataTransazione").Value = Iddata.Text
		rrcd4.Fields("DataFattura").Value = Iddata.Text
		rrcd4.Fields("DataReport").Value = Data_report.Text
		rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
		
		
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = ImportoVal
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = Importo
		rrcd4.Fields("IdValuta").Value = 1001
		' The second row carries no contact, yet the badge below is still taken from C_Contatto
		' when the account uses badges.
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("idconto").Value = C_IdConto
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		
		rrcd4.Fields("Description").Value = Microsoft.VisualBasic.Left(Stringa, 60)
		
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = iii
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
			rrcd4.Fields("europrelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
			rrcd4.Fields("importodepositi").Value = 0
		End If
		
		rrcd4.Fields("Spunta").Value = 0
		rrcd4.Fields("Correzione").Value = 0
		rrcd4.Fields("definito").Value = 0
		
		If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
			rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
		End If
		
		' Errors in the rest of this row, including its Update, are ignored; the L0 handler is
		' restored only after the second row is saved.
		On Error Resume Next
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
		
		
		rrcd4.Update()
		
		On Error GoTo L0
		
		
		
		Exit Sub
L0: 
		' Logs the shared sql text through SalvaInTxtComando. Resume Next then continues at the
		' statement after the one that failed, so an error while filling the first row does not
		' stop the second row from being written.
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		
		Resume Next
		
	End Sub
End Class
