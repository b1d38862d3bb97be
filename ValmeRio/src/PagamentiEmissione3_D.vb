' Loads and edits the bank account used by a payment-issuing form. VisualizzaBanca reads the
' BancheSedi row for C_banca, shows its name, account number, IBAN and SWIFT, derives the foreign,
' euro and SEPA flags from the account group and currency, and reloads the currency and contact
' lists. The edit handlers save each bank field to the database when Enter or Tab is pressed, then
' move focus along a fixed chain: IBAN, BIC, name, account number, date, project, site. Every
' write targets whatever C_banca holds, and C_ValutaB, C_Valuta, C_progR, P_Sepa and P_euro are
' shared with the rest of the form.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Friend Class PagamentiEmissione3
	Inherits System.Windows.Forms.Form
#Region "Declares"

	''' <summary>
	''' Id of the selected bank account; the lookup query and every UPDATE in this file filter on
	''' it.
	''' </summary>
	Dim C_banca#
	''' <summary>
	''' Currency id of the selected bank, read from BancheSedi.IDValuta; it drives the foreign, euro
	''' and SEPA choices in VisualizzaBanca.
	''' </summary>
	Dim C_ValutaB#
	''' <summary>
	''' Supplier id whose name is shown in DcContatti once that list is reloaded.
	''' </summary>
	Dim C_Fornitore#
	''' <summary>
	''' Account number taken from P_CCorr after a valid IBAN, passed on to AggiornaDistinte.
	''' </summary>
	Dim MIOCcorrente$
	Private Sub VisualizzaBanca()
		'scarico le banche labels
		IbanSwift.Text = ""
		NomeB.Text = ""
		' On any error the handler shows the message, saves the failing SQL and resumes at the
		' next statement, so one failed step does not stop the rest of the refresh.
		On Error GoTo L0
		If IsNt(C_banca) = True Then Exit Sub
		sql = " SELECT  " & vbCrLf & " FEP.IDBanca" & vbCrLf & " , C.NomeConto As BLine" & vbCrLf & " , C.IdConto As IdContoB" & vbCrLf & " , C.IdGruppi As IdGruppi" & vbCrLf & " , FEP.nomeconto AS NomeConto" & vbCrLf & " , FEP.ABI" & vbCrLf & " , FEP.CAB" & vbCrLf & " , FEP.ccorrente" & vbCrLf & " , FEP.cin" & vbCrLf & " , FEP.IBAN" & vbCrLf & " , FEP.Swift" & vbCrLf & " , FEP.IDValuta" & vbCrLf & " , Fep.IDSede" & vbCrLf & " FROM  " & vbCrLf & " BancheSedi FEP " & vbCrLf & " INNER JOIN conti C ON FEP.IDConto = C.IdConto " & vbCrLf & " Where  " & vbCrLf & " FEP.IdConto = " & C_banca & vbCrLf & " ORDER BY  " & vbCrLf & " C.IdGruppi" & vbCrLf & " ,  FEP.IDValuta" & vbCrLf & " , C.NomeConto"
		' Cleared first so that only the current bank's group or currency can set it again.
		CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked
		rrcd0.Open(sql, cn, 1, 2)
		If rrcd0.EOF = False Then
			' A null currency resets C_ValutaB to 0.
			If IsDBNull(rrcd0.Fields("Idvaluta").Value) = False Then C_ValutaB = rrcd0.Fields("Idvaluta").Value Else C_ValutaB = 0

			' A group id ending in ".2" (for example "3.2") or a currency above 1001 marks the
			' account as foreign, even when the currency is 1001.
			If rrcd0.Fields("idGruppi").Value Like "*.2" Or C_ValutaB > 1001 Then
				CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
			End If
			If IsDBNull(rrcd0.Fields("ccorrente").Value) = False Then CCorr.Text = Trim(rrcd0.Fields("ccorrente").Value) Else CCorr.Text = ""
			If IsDBNull(rrcd0.Fields("NomeConto").Value) = False Then NomeB.Text = rrcd0.Fields("NomeConto").Value
			If IsDBNull(rrcd0.Fields("Iban").Value) = False Then IbanSwift.Text = Trim(rrcd0.Fields("Iban").Value)
			If IsDBNull(rrcd0.Fields("Swift").Value) = False Then MioBic.Text = Trim(rrcd0.Fields("Swift").Value) Else MioBic.Text = ""
		End If
		rrcd0.Close()
		' Any currency other than 1001, including 0 from a null, switches SEPA off before the
		' later checks.
		If C_ValutaB <> 1001 Then P_Sepa = False : CheckSepa.CheckState = Windows.Forms.CheckState.Unchecked
		If IsNt(IbanSwift.Text) = False Then
			Dim scIban As String = Trim(IbanSwift.Text)
			If VerificaIban(scIban) = True Then
				
				' Clears the bank codes so that values left by a previous bank are not carried
				' over; each is then copied from its P_ global only when that global is not empty.
				MIOCcorrente$ = "" : MioCab = "" : MIOAbi$ = "" : MIOCin$ = "" : MIOCcorrente$ = ""
				MIOCin$ = P_Cin
				If IsNt(P_Abi) = False Then MIOAbi$ = P_Abi
				If IsNt(P_Cab) = False Then MioCab = P_Cab
				If IsNt(P_CCorr) = False Then MIOCcorrente$ = P_CCorr
				If IsNt(P_Cin) = False Then MIOCin$ = P_Cin
				
				AggiornaDistinte(C_banca, scIban, MIOAbi, MioCab, MIOCin, MIOCcorrente)
			End If
		End If
		If IsNt(C_ValutaB) = False Then
			Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_ValutaB)
			' Above 1001 the user can pick any currency; otherwise the list holds only 1001 and
			' C_Valuta is forced to it.
			If C_ValutaB > 1001 Then
				P_Sepa = False : CheckSepa.CheckState = Windows.Forms.CheckState.Unchecked
				sql = StringaDcValute() ' carica le valute
				CaricaCB(DcValute, sql, "descrizione", "id")
				CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
				CaricaCB(DcValute, sql, "descrizione", "id")
				C_Valuta = 1001
				DcValute.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
			End If
			
			If C_ValutaB <> 1001 Then
				P_Sepa = False : CheckSepa.CheckState = Windows.Forms.CheckState.Unchecked
				CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				CheckEuro.CheckState = System.Windows.Forms.CheckState.Checked
			End If
			' The final flags depend on both checks. 1001 and not foreign gives SEPA and euro.
			' 1001 with a ".2" group keeps euro but does not set SEPA. Any other currency clears
			' SEPA and euro.
			If CheckEstero.CheckState <> CheckState.Checked And C_ValutaB = 1001 Then
				P_Sepa = True : CheckSepa.CheckState = Windows.Forms.CheckState.Checked
				P_euro = True : CheckEuro.CheckState = Windows.Forms.CheckState.Checked
			ElseIf CheckEuro.CheckState = CheckState.Checked And C_ValutaB = 1001 Then
				P_euro = True : CheckEuro.CheckState = Windows.Forms.CheckState.Checked
			Else
				P_Sepa = False : CheckSepa.CheckState = Windows.Forms.CheckState.Unchecked : CheckEuro.CheckState = Windows.Forms.CheckState.Unchecked
			End If
			If CheckEuro.CheckState = CheckState.Checked Then ' carica solo valuta euro
				sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
				CaricaCB(DcValute, sql, "descrizione", "id")
			End If
		End If
		' Foreign payments may go to any contact; domestic ones list only contacts with idStato =
		' 1.
		If CheckEstero.CheckState = CheckState.Checked Then
			sql = "SELECT  " & vbCrLf _
					& " IdContatto, " & vbCrLf _
					& " NomeSocietà + ' ' + Badge as nomesocietà " & vbCrLf _
					& " FROM contatti " & vbCrLf _
					& " ORDER BY NomeSocietà  + ' ' + Badge"
		Else
			sql = "SELECT  " & vbCrLf _
					& " IdContatto, " & vbCrLf _
					& " NomeSocietà + ' ' + Badge as nomesocietà " & vbCrLf _
					& " FROM contatti " & vbCrLf _
					& " Where idStato = 1" & vbCrLf _
					& " ORDER BY NomeSocietà  + ' ' + Badge"
		End If
		CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
		If IsNt(C_Fornitore) = False Then
			DcContatti.Text = CaricaValore("Contatti", "Nomesocietà + ' ' +Badge", "IdContatto", C_Fornitore)
		End If
		If IsNt(C_banca) = False Then
			DCBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_banca)
		End If
		' These two updates are complementary. A row gets Sepa = 1 only when its currency is 1001
		' and its state has Sepa = 1 in Stati; the second update sets every other row to 0.
		sql = "update FornitoriPreparaPagamentiManServer set Sepa = 1"
		sql = sql & vbCrLf & "Where IdValuta = 1001  "
		sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
		cn.Execute(sql)
		sql = "update FornitoriPreparaPagamentiManServer set Sepa = 0"
		sql = sql & vbCrLf & "Where NOT IdValuta = 1001  "
		sql = sql & vbCrLf & "OR NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
		cn.Execute(sql)
		Exit Sub

' Resume Next returns to the statement after the failing one, so the refresh continues even if the
' bank query or a list load fails.
L0: MsgBox(Err.Description)
		SalvaInTxtComando((sql))
		Resume Next
	End Sub

	Private Sub MioBIC_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MioBic.Enter
		With MioBic
			' Selects the whole text on entry so that typing replaces the stored value.
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub MioBIC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MioBic.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) commits; marking the key handled stops it from reaching the text
		' box.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(MioBic.Text) = False Then
				' Single quotes are doubled before being placed in the SQL literal; the same BIC
				' is then copied as MioSwift into the three payment tables for this bank.
				sql = " UPDATE  BancheSedi SET Swift ='" & Replace(Trim(MioBic.Text), "'", "''") & "' WHERE IDConto=" & C_banca
				cn.Execute(sql)
				sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MioSwift='" & Replace(Trim(MioBic.Text), "'", "''") & "'"
				sql += vbCrLf & " where  IdBanca=" & C_banca
				cn.Execute(sql)
				sql = "UPDATE  PagamentiDistintaDefinitiva SET MioSwift='" & Replace(Trim(MioBic.Text), "'", "''") & "'"
				sql += vbCrLf & " where  IdBanca=" & C_banca
				cn.Execute(sql)
				sql = "UPDATE  FornitoriEmettiPagamenti SET MioSwift='" & Replace(Trim(MioBic.Text), "'", "''") & "'"
				sql += vbCrLf & " where  IdBanca=" & C_banca
				cn.Execute(sql)
				RidimensioBanche()
			End If
			NomeB.Focus()
		End If
	End Sub

	Private Sub IbanSwift_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IbanSwift.Enter
		With IbanSwift
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub IbanSwift_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IbanSwift.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(IbanSwift.Text) = False Then
				' The untrimmed text is saved as the IBAN; the trimmed copy is checked again
				' before the bank codes are rebuilt and the payment batches are updated through
				' AggiornaDistinte.
				If VerificaIban(IbanSwift.Text) = True Then
					sql = " UPDATE  BancheSedi SET IBAN ='" & Replace(IbanSwift.Text, "'", "''") & "' WHERE IDConto=" & C_banca
					cn.Execute(sql)
					Stringa = Trim(IbanSwift.Text)
					If VerificaIban(Stringa) = True Then
						MIOCcorrente$ = "" : MioCab = "" : MIOAbi$ = "" : MIOCin$ = "" : MIOCcorrente$ = ""
						MIOCin$ = P_Cin
						If IsNt(P_Abi) = False Then MIOAbi$ = P_Abi
						If IsNt(P_Cab) = False Then MioCab = P_Cab
						If IsNt(P_CCorr) = False Then MIOCcorrente$ = P_CCorr
						If IsNt(P_Cin) = False Then MIOCin$ = P_Cin
						AggiornaDistinte(C_banca, Stringa, MIOAbi, MioCab, MIOCin, MIOCcorrente)
						RidimensioBanche()
					End If
				End If
			End If
			MioBic.Focus()
		End If
	End Sub

	Private Sub NomeB_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NomeB.Enter
		With NomeB
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub NomeB_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NomeB.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(NomeB.Text) = False Then
				' An empty name is ignored, not saved, so the stored name cannot be blanked from
				' here.
				sql = " UPDATE  BancheSedi SET NomeConto ='" & Replace(NomeB.Text, "'", "''") & "' WHERE IDConto=" & C_banca
				cn.Execute(sql)
			End If
			CCorr.Focus()
		End If
	End Sub

	Private Sub CCorr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCorr.Enter
		With CCorr
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub CCorr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CCorr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(CCorr.Text) = False Then
				' The trimmed value is written back to the box so that what is shown matches what
				' is stored.
				Stringa = Trim(CCorr.Text)
				CCorr.Text = Stringa
				sql = " UPDATE  BancheSedi SET ccorrente ='" & Replace(Stringa, "'", "''") & "' WHERE IDConto=" & C_banca
				cn.Execute(sql)
			End If
			TextBox2.Focus()
		End If
	End Sub

	Private Sub TextBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Enter
		With TextBox2
			' An empty date box defaults to today's date when it gets focus.
			If IsNt(.Text) Then .Text = Today
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Only Enter commits here; Tab moves focus without checking the date.
		If KeyAscii = 13 Then

			e.Handled = True
			Val_Data = TextBox2.Text
			Formatta_data(TextBox2.Text, Valida)
			' Text that is not a date is cleared and focus stays in the box.
			If IsDate(TextBox2.Text) = False Then
				TextBox2.Text = ""
				Exit Sub
			End If
			If Valida = False Then
				TextBox2.SelectionStart = 0
				TextBox2.SelectionLength = Len((TextBox2.Text))
				TextBox2.Focus()

			Else

				' Dates before Id_DataEsercizio or before today are rejected with S_WrongDate.
				If TextBox2.Text < Id_DataEsercizio Or TextBox2.Text < Today Then
					MsgBox(S_WrongDate)
					TextBox2.Text = ""
					Exit Sub
				Else
					'Controllo data
					If IsNt(C_progR) = False Then
						' The date is checked against the chosen project, or against project
						' 10000001 when none is chosen, for the global site.
						If ControllaDate(TextBox2.Text, TextBox2.Text, C_progR, Id_SedeGlobale) = False Then
							MsgBox(S_WrongDate, MsgBoxStyle.Critical)
							TextBox2.Text = ""
							TextBox2.Focus()
							Exit Sub
						End If
					Else
						If ControllaDate(TextBox2.Text, TextBox2.Text, 10000001, Id_SedeGlobale) = False Then
							MsgBox(S_WrongDate, MsgBoxStyle.Critical)
							TextBox2.Text = ""
							TextBox2.Focus()
							Exit Sub
						End If
					End If
				End If
			End If
			DcProgetto.Focus()
		End If
	End Sub

	Private Sub DcProgetto_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.Enter
		With DcProgetto
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted

		' Leaves the current project unchanged when the commit carries no item.
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		C_progR = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		If IsNt(C_progR) = False Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			' Only project ids above 10000001 replace the commercial site with the project's own
			' site.
			If C_progR > 10000001 Then
				C_sedeCom = Sede_progetto(C_progR)
			End If
			' A foreign payment may use any currency; otherwise the list is limited to 1001 and
			' C_Valuta is set to it.
			If CheckEstero.CheckState <> 0 Then
				sql = StringaDcValute() ' carica le valute
				CaricaCB(DcValute, sql, "descrizione", "id")
			Else
				sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
				CaricaCB(DcValute, sql, "descrizione", "id")
				C_Valuta = 1001
			End If
			If IsNt(C_Valuta) = False Then
				DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)
			End If
			If IsNt(C_ValutaB) = False Then
				Valuta.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
			End If
			' Site and currency fall back to the global site and that site's currency when they
			' are still unset.
			If IsNt(C_SedeAmm) = True Then C_SedeAmm = Id_SedeGlobale
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeCom)
			If IsNt(C_Valuta) = True Then C_Valuta = F_IdValutaSede(Id_SedeGlobale)
			DcValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progR)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		ComboSede.Focus()

	End Sub

#End Region

End Class
