' Prints the VAT register for one register type, VAT section and period, optionally as a final
' print. After the inputs are checked, it sizes and loads per-code label arrays from the VAT
' treatment table, builds the invoice query for the chosen month or quarter, and hands the open
' recordset to StampaMdbNew. Shared state (TblInput, rrcd0, rrcd2, F, the arrays, Mese_Prima,
' Mese_Ultimo, Pagina, Progressivo) carries values between these steps and the print routine. For
' a final print, the section's last page and progressive are read before printing and written back
' afterwards.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class I_Iva_stamparegistri
	Inherits System.Windows.Forms.Form

	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

		' Any missing input ends the handler before anything is opened, queried or printed.
		If IsNothing.IsNt(C_TipoIva) = True Then Exit Sub
		If IsNothing.IsNt(C_Sezionale_Iva) = True Then Exit Sub
		If IsNothing.IsNt(Mese.Text) = True Then Exit Sub
		If IsNothing.IsNt(Anno.Text) = True Then Exit Sub
		VerificaData()

		CommonDialog1.Filter = "Excel file(*.xls)|*.xls"
		Dim Intracom As Boolean = False
		If CheckIntra.CheckState = System.Windows.Forms.CheckState.Checked Then
			Intracom = True
		End If


		Dim MyContesto As String = ""
		Dim MyImpo As Double = 0
		Dim MyContratto As String = ""
		CreaRigaFattura(Intracom, MyContesto, MyImpo, MyContratto)


		' The same three locals are cleared before the second call, so nothing left in them by the
		' first call carries over.
		MyContratto = ""
		MyImpo = 0
		MyContesto = ""
		CreaRigaFatturaIntra(MyContratto, MyImpo, MyContesto)

		TblInput = "SELECT max(IdAutoNumber) AS Righe FROM IvaTrattamento"
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' F is the highest treatment id plus one, so every IdAutoNumber can index the arrays
		' directly; with a highest id of 40, F is 41 and each array spans 0 to 41.
		F = rrcd0.Fields("Righe").Value + 1
		rrcd0.Close()

		Call Pulisci()

		ReDim DescrizioneArray(F)
		ReDim AliqArray(F)
		ReDim DetrArray(F)

		ReDim ImpArray(F)
		ReDim IvDArray(F)
		ReDim IvNDArray(F)

		ReDim PImpArray(F)
		ReDim PIvDArray(F)
		ReDim PIvNDArray(F)

		ReDim TImpArray(F)
		ReDim TIvDArray(F)
		ReDim TIvNDArray(F)

		rrcd0.Open("select * from ivatrattamento order by idautonumber")
		Do While rrcd0.EOF = False
			DescrizioneArray(rrcd0.Fields("IdAutonumber").Value) = rrcd0.Fields("descrizione").Value
			If IsNothing.IsNt(rrcd0.Fields("Aliquota").Value) = False Then
				AliqArray(rrcd0.Fields("IdAutonumber").Value) = rrcd0.Fields("Aliquota").Value
			ElseIf Not IsDBNull(rrcd0.Fields("Articolo").Value) Then
				' When a code has no rate, its Articolo text is shown in the rate column instead;
				' with neither, such as the invoice total, the rate column stays empty.
				AliqArray(rrcd0.Fields("IdAutonumber").Value) = rrcd0.Fields("Articolo").Value
			End If

			rrcd0.MoveNext()
		Loop
		rrcd0.Close()

		' Every amount array starts at decimal zero for indexes 1 to F; index 0 is not set here.
		For L = 1 To F
			ImpArray(L) = CDec("0")
			IvDArray(L) = CDec("0")

			IvNDArray(L) = CDec("0")

			PImpArray(L) = CDec("0")
			PIvDArray(L) = CDec("0")
			PIvNDArray(L) = CDec("0")

			TImpArray(L) = CDec("0")
			TIvDArray(L) = CDec("0")
			TIvNDArray(L) = CDec("0")

		Next L

		TblInput = "SELECT  P.TipoIva,"
		TblInput = TblInput & " P.SezIva,"
		TblInput = TblInput & " P.DataTransazione,"
		TblInput = TblInput & " P.NumeroTransazione as NumeroTransazione, "
		TblInput = TblInput & " contatti.NomeSocietà, "
		TblInput = TblInput & " P.NumeroFattura as NumeroFattura, "
		TblInput = TblInput & " P.NumeroFatturaAcquisto, "
		TblInput = TblInput & " P.DataFattura,"
		TblInput = TblInput & " P.TraIva,"
		TblInput = TblInput & " T.tipo,"
		TblInput = TblInput & " P.Aliquota, "
		TblInput = TblInput & " P.QuotaDeduzione, "
		TblInput = TblInput & " P.idcontatto, "
		TblInput = TblInput & " p.idValuta,"
		TblInput = TblInput & " P.TassoCambio,"
		TblInput = TblInput & " P.ImportoDepositi, "
		TblInput = TblInput & " P.ImportoPrelievi, "
		TblInput = TblInput & " P.EuroDepositi,"
		TblInput = TblInput & " P.europrelievi"
		' The Intra box picks the source view; both must expose the columns listed above.
		If CheckIntra.Checked = False Then
			TblInput = TblInput & " FROM EstraiIntestazioneFattura as P  "
		Else
			TblInput = TblInput & " FROM EstraiIntestazioneFatturaIntra as P  "
		End If
		TblInput = TblInput & " LEFT OUTER JOIN contatti "
		TblInput = TblInput & " ON p.IDContatto = contatti.IdContatto"
		TblInput = TblInput & " LEFT OUTER JOIN ivaTrattamento as T "
		TblInput = TblInput & " ON T.Idautonumber = P.TraIva"
		TblInput = TblInput & " WHERE     (P.SezIva =" & C_Sezionale_Iva & ")"
		' The type is matched as a substring, so "A" also selects "RA" and "AR" rows; single
		' quotes are doubled to keep the literal intact.
		TblInput = TblInput & " AND (P.TipoIva like '%" & Replace(C_TipoIva, "'", "''") & "%')"
		TblInput = TblInput & " and (P.DataTransazione BETWEEN"
		Dim MyMese As Date
		Dim Stampato As Boolean = False

		' A Liquidazione of 1 means monthly periods; any other value treats Mese as a quarter
		' number, with the Case Else branch giving the first quarter.
		If Not IsNothing.IsNt(Liquidazione) Then
			If Liquidazione = 1 Then
				Mese_Prima = DateSerial(CInt(Anno.Text), CInt(Mese.Text), 1)
				TblInput = TblInput & StringaData(Mese_Prima)
				' Day 0 of the next month is the last day of this one: Mese 2 in 2024 gives 29
				' February, and Mese 12 rolls to 31 December of the same year.
				MyMese = DateSerial(CInt(Anno.Text), Mese.Text + 1, 0)
				TblInput = TblInput & " and " & StringaData(MyMese) & ")"
			Else
				Select Case Mese.Text
					Case 2
						Mese_Prima = DateSerial(CInt(Anno.Text), 04, 1)
						TblInput = TblInput & StringaData(Mese_Prima)
						' Quarter 2 runs from 1 April to day 0 of July, that is 30 June.
						MyMese = DateSerial(CInt(Anno.Text), 07, 0)
						TblInput = TblInput & " and " & StringaData(MyMese) & ")"
					Case 3
						Mese_Prima = DateSerial(CInt(Anno.Text), 07, 1)
						TblInput = TblInput & StringaData(Mese_Prima)
						MyMese = DateSerial(CInt(Anno.Text), 10, 0)
						TblInput = TblInput & " and " & StringaData(MyMese) & ")"
					Case 4
						Mese_Prima = DateSerial(CInt(Anno.Text), 10, 1)
						TblInput = TblInput & StringaData(Mese_Prima)
						MyMese = DateSerial(CInt(Anno.Text), 12, 31)
						TblInput = TblInput & " and " & StringaData(MyMese) & ")"
					Case Else
						Mese_Prima = DateSerial(CInt(Anno.Text), 1, 1)
						TblInput = TblInput & StringaData(Mese_Prima)
						MyMese = DateSerial(CInt(Anno.Text), 4, 0)
						TblInput = TblInput & " and " & StringaData(MyMese) & ")"
				End Select
			End If

		Else
			Mese_Prima = DateSerial(CInt(Anno.Text), CInt(Mese.Text), 1)
			TblInput = TblInput & StringaData(Mese_Prima)
			MyMese = DateSerial(CInt(Anno.Text), Mese.Text + 1, 0)
			TblInput = TblInput & " and " & StringaData(MyMese) & ")"


		End If
		' Mese_Ultimo keeps the period end for the write-back to the section record below.
		Mese_Ultimo = MyMese
		TblInput = TblInput & " ORDER BY P.DataTransazione, P.TipoIva,P.NumeroFattura,  p.idcontatto desc, P.TraIva"
L0:
		' A failed open jumps back to L0 and tries again; from the next line on, errors are
		' skipped for the rest of the handler.
		On Error GoTo L0
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		On Error Resume Next
		If rrcd0.EOF = True Then
			MsgBox("Nessuna Registrazione in Iva nel periodo dal " & Mese_Prima & " al " & MyMese)

		Else

			Pagina = 0
			If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
				' With the final-print box checked, numbering resumes from the page and
				' progressive stored on the section record.
				If IsNothing.IsNt(C_Sezionale_Iva) = False And IsNothing.IsNt(C_TipoIva) = False Then
					TblInput = " select * from ivasezionale where id = " & C_Sezionale_Iva
					rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
					If rrcd2.EOF = False Then
						rrcd2.MoveFirst()
						' Purchase types A, RA and AR use the purchase counters and V, VR and VD
						' the sales counters; any other type leaves Progressivo as it was and
						' Pagina at 0.
						If C_TipoIva = "A" Or C_TipoIva = "RA" Or C_TipoIva = "AR" Then
							Progressivo = rrcd2.Fields("ultimoprogressivoAcquisti").Value
							Pagina = rrcd2.Fields("UltimaPaginaAcquisti").Value
						ElseIf C_TipoIva = "V" Or C_TipoIva = "VR" Or C_TipoIva = "VD" Then
							Progressivo = rrcd2.Fields("Ultimoprogressivovendite").Value
							Pagina = rrcd2.Fields("UltimaPaginaVendite").Value
						End If
					End If
					rrcd2.Close()
				End If

			End If
			' PaginaPrima keeps the starting page before StampaMdbNew advances Pagina.
			PaginaPrima = Pagina
			Call StampaMdbNew()
			Stampato = True
		End If


		' The period end is written back whenever the box is checked, so a period with nothing
		' to print still closes and the next one can be printed in final. The counters are
		' written back, as they stand after printing, only when the period was printed.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			TblInput = " select * from ivasezionale where id = " & C_Sezionale_Iva
			rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd2.EOF = False Then
				rrcd2.MoveFirst()
				' The same type groups as above decide which set of section fields is written.
				If C_TipoIva = "A" Or C_TipoIva = "RA" Or C_TipoIva = "AR" Then
					If Stampato Then rrcd2.Fields("ultimoprogressivoAcquisti").Value = Progressivo
					rrcd2.Fields("UltimaDataAcquistir").Value = Mese_Ultimo
					If Stampato Then rrcd2.Fields("UltimaPaginaAcquisti").Value = Pagina
				ElseIf C_TipoIva = "V" Or C_TipoIva = "VR" Or C_TipoIva = "VD" Then
					If Stampato Then rrcd2.Fields("Ultimoprogressivovendite").Value = Progressivo
					rrcd2.Fields("UltimaDatavenditer").Value = Mese_Ultimo
					If Stampato Then rrcd2.Fields("UltimaPaginaVendite").Value = Pagina
				End If
			End If

			rrcd2.Update()
			rrcd2.Close()
		End If
		On Error Resume Next
		' Ridimensiona and Close_rrcd run whether or not anything was printed.
		Ridimensiona()
		Call Close_rrcd()

	End Sub

	Private Sub Command6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Enter

		' Moving focus onto the button also runs the date check, before any click.
		VerificaData()

	End Sub

End Class
