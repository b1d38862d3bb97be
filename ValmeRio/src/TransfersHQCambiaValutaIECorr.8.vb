' Records an exchange-rate difference as two opposite rows in the partitadoppia table, and handles
' closing the form and entering the Grossbirr box. Aggiorna_LggDiffCambi picks or allocates a
' transaction number and office, removes earlier rows, then adds one row on C_ContoTransfers and
' one on C_ContoDiffC carrying the same amount on opposite sides. It works through shared state
' (cn, rrcd4, Sede_Passaggio, Id_SedeGlobale and the C_ values), which must be set before it runs.
' After both rows are saved it calls CreaViewes_14.P_AggiornaLoco and sets salvataggio_pn.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form

	Private Sub Aggiorna_LggDiffCambi()
		
		
		Dim rs212 As New ADODB.Recordset
		Dim Numerotransazione As Double
		
		' The office of competence is taken from the reporting project only when that project
		' number is above 10000001; otherwise C_SedeCompetenza_C keeps its current value. This
		' runs before the error handler is set, so a failure here is not caught by ERR_Renamed.
		If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
			C_SedeCompetenza_C = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)
		End If
		
		' From here any error jumps to ERR_Renamed, which shows the message, cancels a pending new
		' row and closes rrcd4.
		On Error GoTo ERR_Renamed
		
		' A non-numeric amount leaves the procedure without touching the database.
		If IsNumeric(DiffCambioCambiati.Text) = False Then Exit Sub
		
		If IsNothing.IsNt(DiffCambioCambiati.Text) = True Then
			
			
			' This delete has no description filter, so it removes every row with this transaction
			' number in this office.
			If IsNothing.IsNt(Numerotransazione_D) = False And IsNothing.IsNt(Sede_Passaggio) = False Then
				If IsNumeric(Numerotransazione_D.Text) Then
					sql = "delete from partitadoppia where numerotransazione = " & CDbl(Numerotransazione_D.Text) & " and idsede = " & Sede_Passaggio
					cn.Execute(sql)
				End If
			End If
			
		Else 
			
			' With no transaction number yet, the global office gets a new one. Numerotransazione
			' is passed to AggiornaProgressivoPrimaNota, and the value it holds afterward is shown
			' and stored in the form. Any other office reuses the number from Numerotransazione_C.
			If IsNothing.IsNt(Numerotransazione_D.Text) = True Then
				
				If Sede_Passaggio = Id_SedeGlobale Then
					
					AggiornaProgressivoPrimaNota(Numerotransazione)
					
					Numerotransazione_D.Text = Numerotransazione
					
					
					MsgBox(S_InfoRcdNr() & Numerotransazione)
					
					Sede_PassaggioT = Id_SedeGlobale
				Else
					
					Numerotransazione = CDbl(Numerotransazione_C.Text)
					Sede_PassaggioT = Sede_Passaggio
					
				End If
				
			Else
				
				' With an existing number, only the 'Differenze cambio' rows are removed, so the
				' rest of the transaction stays. The two rows added below then replace the earlier
				' pair.
				Numerotransazione = CDbl(Numerotransazione_D.Text)
				Sede_PassaggioT = Sede_Passaggio
				sql = "delete from partitadoppia where numerotransazione = " & Numerotransazione & " and idsede = " & Sede_PassaggioT & " and description = 'Differenze cambio'"
				cn.Execute(sql)
			End If
			
			
			' The recordset is opened on this number and office so that AddNew rows land under the
			' same key. After the delete above, it holds no earlier exchange-difference rows.
			TblOutput = "select * from partitadoppia where numerotransazione = " & Numerotransazione & " and idsede = " & Sede_PassaggioT
			
			
			' A keyset cursor with pessimistic locking lets AddNew and Update write rows straight
			' into the table.
			rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			
			'PRIMO RECORD
			
			rrcd4.AddNew()
			
			' The project is fixed at 10000001, while the reporting project goes separately into
			' idprogettorendiconto.
			rrcd4.Fields("idprogetto").Value = 10000001 
			rrcd4.Fields("dataTransazione").Value = Iddate.Text
			rrcd4.Fields("dataFattura").Value = Iddate.Text
			rrcd4.Fields("Description").Value = "Differenze cambio"
			rrcd4.Fields("Ref_Nr").Value = ""
			rrcd4.Fields("idconto").Value = C_ContoTransfers
			
			rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
			
			rrcd4.Fields("DataReport").Value = Iddate.Text
			rrcd4.Fields("DataFattura").Value = Iddate.Text
			
			rrcd4.Fields("idContatto").Value = 0
			
			rrcd4.Fields("eurodepositi").Value = 0
			' The first row puts the difference on the withdrawal side. The second row puts the
			' same amount on the deposit side, so the pair balances.
			rrcd4.Fields("europrelievi").Value = DiffCambioCambiati.Text
			
			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = 0
			
			
			'ATTENZIONE ALTROCCHE CAZZO STAI INVERTENDO IL SEGNO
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
			
			' A negative amount moves to the other side as a positive. For example, an input of
			' -12.5 leaves europrelievi at -12.5, so this sets eurodepositi to 12.5 and
			' europrelievi to 0.
			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
				rrcd4.Fields("europrelievi").Value = 0
			End If
			
			
			rrcd4.Fields("IdValuta").Value = C_ValutaC
			
			rrcd4.Fields("Spunta").Value = Check2.CheckState
			rrcd4.Fields("Definito").Value = True
			rrcd4.Fields("Correzione").Value = 0
			
			
			rrcd4.Fields("idsede").Value = Sede_PassaggioT
			rrcd4.Fields("numerotransazione").Value = Numerotransazione
			
			rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
			
			If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
				rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
			Else
				rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
			End If
			
			
			If IsNothing.IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = C_SedeCompetenza_C
			rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
			
			
			On Error GoTo ERR_Renamed
			
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			
			' Only for currency 1001 do the local-currency amounts copy the euro amounts. Other
			' currencies keep importodepositi and importoprelievi at 0.
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
				
			End If
			
			
			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			
			' Report amounts are the local amounts times F_TassoRendiconto for the currency code,
			' report date and reporting project. For example, 12.5 at a rate of 2 gives 25.
			rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
			rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
			
			
			rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
			
			' TassoCambio stores the reciprocal of the same rate, so a rate of 2 stores 0.5.
			rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
			
			
			' Update saves the first row before the second is added, so an error in the second row
			' leaves the first one in the table.
			rrcd4.Update()
			
			' SECONDO RECORD
			
			
			
			rrcd4.AddNew()
			
			rrcd4.Fields("idprogetto").Value = 10000001 
			rrcd4.Fields("dataTransazione").Value = Iddate.Text
			rrcd4.Fields("dataFattura").Value = Iddate.Text
			rrcd4.Fields("Description").Value = "Differenze cambio"
			rrcd4.Fields("Ref_Nr").Value = ""
			' The second row posts to the exchange-difference account instead of the transfers
			' account.
			rrcd4.Fields("idconto").Value = C_ContoDiffC
			
			rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
			
			rrcd4.Fields("DataReport").Value = Iddate.Text
			
			rrcd4.Fields("DataFattura").Value = Iddate.Text
			
			
			rrcd4.Fields("idContatto").Value = 0
			
			rrcd4.Fields("IdValuta").Value = C_ValutaC
			
			rrcd4.Fields("Spunta").Value = Check2.CheckState
			rrcd4.Fields("Definito").Value = True
			rrcd4.Fields("Correzione").Value = 0
			
			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = 0
			rrcd4.Fields("importodepositi").Value = 0
			' The amount goes on the deposit side here. An input of -12.5 ends up as europrelievi
			' 12.5 through the block at the check below.
			rrcd4.Fields("eurodepositi").Value = DiffCambioCambiati.Text
			rrcd4.Fields("europrelievi").Value = 0
			
			
			'ATTENZIONE ALTROCCHE CAZZO STAI INVERTENDO IL SEGNO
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
			
			
			' Same number and office as the first row, so both rows belong to one transaction.
			rrcd4.Fields("idsede").Value = Sede_PassaggioT
			rrcd4.Fields("numerotransazione").Value = Numerotransazione
			
			rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
			
			
			If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
				rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
			Else
				rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
			End If
			
			
			If IsNothing.IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = C_SedeCompetenza_C
			rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
			
			
			On Error GoTo ERR_Renamed
			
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
			
			
			rrcd4.Update()
			
			
			rrcd4.Close()
			' Called only after rrcd4 is closed, with the number and office the rows were written
			' under.
			CreaViewes_14.P_AggiornaLoco(Numerotransazione, Sede_PassaggioT)
			
			Numerotransazione_D.Text = Numerotransazione
			
			' salvataggio_pn is set only on this successful path, not when the amount is blank or
			' an error occurs.
			salvataggio_pn = True
			
			
			
		End If
		
L0: 
		Exit Sub
		
' Resume ANNULLA clears the error state. Under Resume Next, CancelUpdate and Close then run even
' when no row is pending or the recordset was never opened.
ERR_Renamed: 
		MsgBox(Err.Description)
		Resume ANNULLA
ANNULLA:
		On Error Resume Next
		rrcd4.CancelUpdate()
		rrcd4.Close()
		
	End Sub
	
	
	''' <summary>
	''' Resets the shared transaction number, office and transfer id so the next form does not
	''' inherit them, then returns through Back_Form.
	''' </summary>
	Private Sub TransfersHQCambiaValutaIECorr_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		On Error Resume Next
		
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0
		
		Back_Form()
	End Sub
	
	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Enter
		
		' An empty box gets zero formatted with two decimals. For currency 1001 the value is
		' mirrored into CambiatiInforEuro.
		If IsNothing.IsNt(Grossbirr.Text) = True Then Grossbirr.Text = CStr(FormatNumber(0,2))
		If C_ValutaC = 1001 Then CambiatiInforEuro.Text = Grossbirr.Text
		With Grossbirr
			' Selecting the whole text lets typing replace the value rather than append to it.
			.Select(0, Len(.Text))

		End With
		
	End Sub
End Class
