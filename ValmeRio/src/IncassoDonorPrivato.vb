' Records a cash receipt from a private donor as one double-entry posting. The form's event
' handlers walk the user through date, reference, project, sites, donor, revenue account, bank
' account, description, currency and amounts, in that order, storing each choice in the form
' fields below. Command1_Click checks that every required choice is set and then calls
' Aggiorna_Lgg, which writes four partitadoppia rows sharing one transaction number. Cambio
' converts the local gross amount into the net amount from the rate table valid on the entry date,
' and NetTransferred_KeyPress derives the displayed rate back from the two amounts.
Option Strict Off
Option Explicit On

Imports ADODB
Friend Class IncassoDonorPrivato
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Carried with the other selection fields but not read in this form's code.
	''' </summary>
	Dim Id_conto As Double
	''' <summary>
	''' Donor chosen in DataCombo2; Aggiorna_Lgg resolves its account through IdContoRiLeggi for the
	''' first and fourth posted rows.
	''' </summary>
	Dim C_Contatto As Integer
	Dim C_Progetto As Double
	''' <summary>
	''' Project chosen in DcProgetto; 0 after load and after each posting, so Command1_Click refuses
	''' to post until a project is picked again.
	''' </summary>
	Dim C_ProgettoRendiconto As Double
	Dim C_idgruppo1 As Double
	Dim C_idgruppo2 As Double
	Dim C_idgruppo3 As Double
	Dim C_sede_1 As Double
	''' <summary>
	''' Competence site; it comes from the project's idsede when the project id is above 10000001,
	''' otherwise from ComboSede.
	''' </summary>
	Dim C_SedeC As Double

	Dim Cassa As Double
	Dim Banca As Double
	''' <summary>
	''' Cassa and Banca are passed to IdgruppoLeggiCash in Carica_Conti.
	''' </summary>
	Dim CassaLoco As Double
	Dim BancaLoco As Double
	Dim C_ContoTransfers As Double
	''' <summary>
	''' Read once at load from TabellaContiUtiliTransfersHq row id = 1.
	''' </summary>
	Dim C_ContoInvio As Double
	''' <summary>
	''' Administrative site; whenever it is unset and a competence site exists, the handlers default
	''' it to C_SedeC.
	''' </summary>
	Dim C_SedeAmm As Double

	''' <summary>
	''' Bank or cash account receiving the money (DCBItem2); it is the debit-side account of the
	''' second posted row.
	''' </summary>
	Dim C_contobanca As Double

	Dim C_ContoDebito As Double
	''' <summary>
	''' Currency id from DataCombo3. 1001 switches the posting to use the euro amounts in the local
	''' columns and skips the gross amount field.
	''' </summary>
	Dim C_Valuta_2 As Double
	''' <summary>
	''' Formatta_data's outcome for the date field; it is read right after each call.
	''' </summary>
	Dim valida As Boolean
	Dim Val_Data As String
	''' <summary>
	''' Revenue account (DcBitem1), posted on the withdrawal side of the third row.
	''' </summary>
	Dim C_contoRicavo As Double
	Dim xRate As Decimal
	''' <summary>
	''' Transaction number passed to AggiornaProgressivoPrimaNota and then written into every row of
	''' the posting.
	''' </summary>
	Dim iii As Double

	''' <summary>
	''' Writes a balanced four-row posting: donor account out, bank account in, revenue account out,
	''' donor account in, so the donor's account nets to zero. Each row carries the euro net amount
	''' and, unless the currency is 1001, the local gross amount. The routine starts after
	''' Command1_Click has validated the inputs, and it checks the closing-date rule again for the
	''' competence site.
	''' </summary>
	Private Sub Aggiorna_Lgg()
		' From here on an error stops the routine and shows its description.
		On Error GoTo ERR_Renamed
		' For project ids above 10000001 the competence site is taken from the project, overriding
		' whatever ComboSede holds.
		If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
			C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
		End If
		' Refuses to post when the date falls in a period ControllaDate rejects for this project
		' and site; nothing is written in that case.
		If Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
			Exit Sub
		End If

		' The filter only serves to open the table updatable for AddNew; the rows read are not
		' used.
		TblOutput = "select * from partitadoppia where idtransazione =0"

		rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		' Must run before the first AddNew so that all four rows get the same numerotransazione.
		AggiornaProgressivoPrimaNota(iii)
		rrcd4.AddNew()

		' Every row is posted under project 10000001, while the chosen project goes into
		' idProgettoRendiconto.
		rrcd4("idprogetto").Value = 10000001

		rrcd4("DataTransazione").Value = Me.Iddate.Text
		rrcd4("Description").Value = Me.Description.Text
		rrcd4("Ref_Nr").Value = Me.Ref_Nr.Text
		rrcd4("idContatto").Value = C_Contatto
		rrcd4("idconto").Value = IdContoRiLeggi(rrcd4("idContatto").Value)
		rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
		rrcd4("DataReport").Value = Me.Iddate.Text
		rrcd4("importodepositi").Value = 0
		' Row 1, donor account, withdrawal side. Example: 3,000.00 local and 100.00 euro put 3000
		' in importoprelievi and 100 in europrelievi.
		If C_Valuta_2 <> 1001 Then
			rrcd4("importoprelievi").Value = grossbirr.Text
		Else
			rrcd4("importoprelievi").Value = 0
		End If
		rrcd4("eurodepositi").Value = 0
		rrcd4("europrelievi").Value = NetTransferred.Text

		rrcd4("IdValuta").Value = C_Valuta_2
		rrcd4("definito").Value = True
		rrcd4("idsede").Value = Id_SedeGlobale
		rrcd4("numerotransazione").Value = iii
		rrcd4("idProgettoRendiconto").Value = C_ProgettoRendiconto
		rrcd4("idsedecompetenza").Value = C_SedeC
		rrcd4("idsedeamm").Value = C_SedeAmm

		' Errors are ignored for these currency columns, so a failure here does not abort the
		' posting.
		On Error Resume Next
		rrcd4("DValuta").Value = 0
		rrcd4("AValuta").Value = 0
		' For currency 1001 the local columns mirror the euro ones; with net 100.00 the row ends
		' with importoprelievi = 100.
		If rrcd4("IdValuta").Value = 1001 Then
			rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
			rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
		End If
		rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
		rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
		On Error GoTo ERR_Renamed
		' Each Update commits the current row before AddNew starts the next; with pessimistic
		' locking, a failure leaves the earlier rows already stored.
		rrcd4.Update()
		rrcd4.AddNew()
		rrcd4("idprogetto").Value = 10000001
		rrcd4("DataTransazione").Value = Iddate.Text
		rrcd4("Description").Value = Description.Text
		rrcd4("Ref_Nr").Value = Ref_Nr.Text

		' Row 2, bank account, deposit side, with the same amounts as row 1 mirrored.
		rrcd4("idconto").Value = C_contobanca

		rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
		rrcd4("DataReport").Value = Iddate.Text

		rrcd4("IdValuta").Value = C_Valuta_2
		rrcd4("definito").Value = True
		If C_Valuta_2 <> 1001 Then
			rrcd4("importodepositi").Value = grossbirr.Text
		Else
			rrcd4("importodepositi").Value = 0
		End If

		rrcd4("importoprelievi").Value = 0

		rrcd4("eurodepositi").Value = NetTransferred.Text
		rrcd4("europrelievi").Value = 0

		rrcd4("idsede").Value = Id_SedeGlobale
		rrcd4("numerotransazione").Value = iii
		rrcd4("idProgettoRendiconto").Value = C_ProgettoRendiconto
		rrcd4("idsedecompetenza").Value = C_SedeC
		rrcd4("idsedeamm").Value = C_SedeAmm
		On Error Resume Next
		rrcd4("DValuta").Value = 0
		rrcd4("AValuta").Value = 0
		If rrcd4("IdValuta").Value = 1001 Then
			rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
			rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
		End If
		rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
		rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

		On Error GoTo ERR_Renamed
		rrcd4.Update()
		rrcd4.AddNew()

		rrcd4("idprogetto").Value = 10000001

		rrcd4("DataTransazione").Value = Iddate.Text
		rrcd4("Description").Value = Description.Text
		rrcd4("Ref_Nr").Value = Ref_Nr.Text
		rrcd4("DataReport").Value = Iddate.Text
		' Row 3, revenue account, withdrawal side.
		rrcd4("idconto").Value = C_contoRicavo
		rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

		rrcd4("importodepositi").Value = 0
		If C_Valuta_2 <> 1001 Then
			rrcd4("importoprelievi").Value = grossbirr.Text
		Else
			rrcd4("importoprelievi").Value = 0
		End If

		rrcd4("eurodepositi").Value = 0
		rrcd4("europrelievi").Value = NetTransferred.Text
		rrcd4("IdValuta").Value = C_Valuta_2
		rrcd4("definito").Value = True

		rrcd4("idsede").Value = Id_SedeGlobale
		rrcd4("numerotransazione").Value = iii
		rrcd4("idProgettoRendiconto").Value = C_ProgettoRendiconto
		rrcd4("idsedecompetenza").Value = C_SedeC
		rrcd4("idsedeamm").Value = C_SedeAmm
		On Error Resume Next
		rrcd4("DValuta").Value = 0
		rrcd4("AValuta").Value = 0
		If rrcd4("IdValuta").Value = 1001 Then
			rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
			rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
		End If
		rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
		rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

		On Error GoTo ERR_Renamed
		rrcd4.Update()
		rrcd4.AddNew()
		rrcd4("idprogetto").Value = 10000001
		rrcd4("DataTransazione").Value = Iddate.Text
		rrcd4("Description").Value = Description.Text
		rrcd4("Ref_Nr").Value = Ref_Nr.Text
		' Row 4, the donor account again on the deposit side, balancing row 1.
		rrcd4("idContatto").Value = C_Contatto
		rrcd4("idconto").Value = IdContoRiLeggi(rrcd4("idContatto").Value)
		rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
		rrcd4("DataReport").Value = Iddate.Text

		rrcd4("IdValuta").Value = C_Valuta_2
		rrcd4("definito").Value = True

		If C_Valuta_2 <> 1001 Then
			rrcd4("importodepositi").Value = grossbirr.Text
		Else
			rrcd4("importodepositi").Value = 0
		End If

		rrcd4("importoprelievi").Value = 0

		rrcd4("eurodepositi").Value = NetTransferred.Text
		rrcd4("europrelievi").Value = 0

		rrcd4("idsede").Value = Id_SedeGlobale
		rrcd4("numerotransazione").Value = iii
		rrcd4("idProgettoRendiconto").Value = C_ProgettoRendiconto
		rrcd4("idsedecompetenza").Value = C_SedeC
		rrcd4("idsedeamm").Value = C_SedeAmm
		On Error Resume Next
		rrcd4("DValuta").Value = 0
		rrcd4("AValuta").Value = 0
		If rrcd4("IdValuta").Value = 1001 Then
			rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
			rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
		End If
		rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
		rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

		On Error GoTo ERR_Renamed
		rrcd4.Update()
		rrcd4.Close()
		' Runs after the recordset is closed so the local-ledger update sees all four rows.
		P_AggiornaLoco(iii, Id_SedeGlobale)
		MsgBox(S_InfoRcdNr & iii)

L0:
		' A row left half-written by a failed Update is dropped, so Close_rrcd can close rrcd4.
		On Error Resume Next
		If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
		Close_rrcd()

		Exit Sub
' Any error reaching here is shown and execution resumes at the L0 cleanup, so the recordsets are
' always closed.
ERR_Renamed:
		MsgBox(Err.Description)
		Resume L0

	End Sub
	''' <summary>
	''' Stores the chosen project, enables Frame4 and moves focus to the next field needed. Projects
	''' above 10000001 take their site from the project and skip ComboSede; others go to ComboSede
	''' when no competence site is set yet. The account lists are reloaded at the end.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub

		C_ProgettoRendiconto = DcProgetto.SelectedValue

		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

		Frame4.Enabled = True

		If C_ProgettoRendiconto > 10000001 Then
			If Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
				Exit Sub
			End If

			If UsaSedeAmm() = True Then
				ComboSedeAmm.Focus()
			Else
				' Without a separate administrative site, the administrative site simply follows
				' the competence site and is only displayed.
				If IsNt(C_SedeAmm) = True Then
					C_SedeAmm = C_SedeC
				End If
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				DataCombo2.Focus()
			End If
		Else
			If IsNt(C_SedeC) = True Then

				ComboSede.Enabled = True
				ComboSede.Focus()

			Else
				ComboSede.Enabled = True
				If UsaSedeAmm() = True Then
					ComboSedeAmm.Focus()
				Else
					If IsNt(C_SedeAmm) = True Then
						C_SedeAmm = C_SedeC
					End If

					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
					DataCombo2.Focus()
				End If

			End If

		End If

		Carica_Conti()
	End Sub
	''' <summary>
	''' Before the project can be chosen the date must be valid and pass DataDefinitivaLeggi;
	''' otherwise focus goes back to Iddate.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter

		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If

		Val_Data = Iddate.Text
		Formatta_data(Val_Data, valida)

		' An invalid non-empty date is selected for retyping; an empty one falls through without
		' change.
		If Not valida And Not IsNt(Val_Data) Then
			With Iddate
				.Select(0, Len(.Text))
			End With
			Iddate.Focus()
		Else
			If valida Then
				Iddate.Text = Val_Data
				If DataDefinitivaLeggi(CDate(Iddate.Text)) = True Then
				Else
					MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
					Iddate.Focus()
					Exit Sub
				End If
				DcProgetto.Focus()
			End If
		End If

		DcProgetto.Select(0, Len(DcProgetto.Text))

	End Sub
	''' <summary>
	''' Enter (13) or Tab (9) moves on with the same routing as a committed selection, without the
	''' date check or the account reload.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			Frame4.Enabled = True
			If C_ProgettoRendiconto > 10000001 Then
				If UsaSedeAmm() = True Then
					ComboSedeAmm.Focus()
				Else
					If IsNt(C_SedeAmm) = True Then
						C_SedeAmm = C_SedeC
					End If
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
					DataCombo2.Focus()
				End If
			Else

				If IsNt(C_SedeC) = True Then
					ComboSede.Enabled = True
					ComboSede.Focus()

				Else
					DataCombo2.Focus()

				End If

			End If
		End If
	End Sub
	''' <summary>
	''' F8 reloads the list with open projects whose short title contains the typed text; F9 reloads
	''' every project, closed ones included. After either reload the current project's title is
	''' shown again.
	''' </summary>
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			' sql never contains "where" at this point, so control always takes the M_WHERE path
			' with " where ".
			If InStr(1, sql, "where") <> 0 Then

			Else
				sql = sql & vbCrLf & " where "
				GoTo M_WHERE
			End If
			sql = sql & vbCrLf & " and "
M_WHERE:
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With

		End If

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With

		End If

	End Sub
	''' <summary>
	''' Reads the project's site into C_SedeC, shows its city, and loads the currencies allowed for
	''' that site. For project 10000001 the list is replaced by the currencies of site 1.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

		If IsNt(C_ProgettoRendiconto) Then Exit Sub
		TblInput = "select * from Progetti where id = "
		TblInput = TblInput & C_ProgettoRendiconto
		If IsNt(C_sede_1) Then

			C_sede_1 = Id_SedeGlobale

		End If
		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		' The query already filters on id, so the loop normally stops on the first row.
		Do While rrcd0.EOF = False
			If rrcd0("id").Value = C_ProgettoRendiconto Then Exit Do

			rrcd0.MoveNext()
		Loop
		C_SedeC = rrcd0("idsede").Value
		rrcd0.Close()

		rrcd0.Open("Select * from elencosedi where idsede=" & C_SedeC, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rrcd0.EOF = False Then
			ComboSede.Text = rrcd0("città").Value

		End If

		rrcd0.Close()
		Cursor = System.Windows.Forms.Cursors.AppStarting
		CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
		If C_ProgettoRendiconto = 10000001 Then CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")

		On Error Resume Next
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' The bank account's group is kept in C_idgruppo2 for Salvataggio.
	''' </summary>
	Private Sub DCBItem2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem2.SelectionChangeCommitted
		If DCBItem2.SelectedValue Is Nothing Then Exit Sub
		C_contobanca = DCBItem2.SelectedValue
		DCBItem2.Text = DCBItem2.GetItemText(DCBItem2.SelectedItem)

		C_idgruppo2 = Conto_Collegato(C_contobanca)
		Description.Focus()
	End Sub
	Private Sub DCBItem2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem2.Enter
		DCBItem2.Select(0, Len(DCBItem2.Text))
	End Sub
	''' <summary>
	''' Enter or Tab only moves on once a bank account is set.
	''' </summary>
	Private Sub DCBItem2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem2.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If IsNt(C_contobanca) = True Then Exit Sub

			Description.Focus()
		End If
	End Sub
	''' <summary>
	''' A default donation revenue account is loaded when none is set, then the user's selection
	''' replaces it.
	''' </summary>
	Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBitem1.SelectionChangeCommitted

		If DcBitem1.SelectedValue Is Nothing Then Exit Sub
		If IsNt(C_contoRicavo) = True Then

			C_contoRicavo = F_ContoProventiDonazioni()
			DcBitem1.Text = CaricaValore("Conti", "nomeconto", "idconto", C_contoRicavo)

		End If
		C_contoRicavo = DcBitem1.SelectedValue
		DcBitem1.Text = DcBitem1.GetItemText(DcBitem1.SelectedItem)

		DCBItem2.Focus()
	End Sub
	''' <summary>
	''' For projects above 10000001 the revenue account is forced to the third-party revenue account
	''' each time the field is entered.
	''' </summary>
	Private Sub DCBItem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitem1.Enter

		If IsNt(C_ProgettoRendiconto) Then Exit Sub

		If C_ProgettoRendiconto > 10000001 Then
			C_contoRicavo = Id_ContoProventiTerzi()
			DcBitem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_contoRicavo)
		End If

		DcBitem1.Select(0, Len(DcBitem1.Text))

	End Sub
	Private Sub DCBItem1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitem1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If IsNt(C_contoRicavo) = True Then Exit Sub

			DCBItem2.Focus()
		End If
	End Sub
	''' <summary>
	''' Choosing a competence site also seeds the administrative site when that is still unset.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted

		If ComboSede.SelectedValue Is Nothing Then Exit Sub

		C_SedeC = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

		If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
		If UsaSedeAmm() = True Then
			ComboSedeAmm.Focus()
		Else
			DataCombo2.Focus()

		End If

	End Sub
	''' <summary>
	''' For projects above 10000001 the site is fixed by the project, so entering this combo resets
	''' the administrative site to it and moves focus past both site combos.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

		If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
			C_SedeC = Sede_progetto(C_ProgettoRendiconto)
			C_SedeAmm = 0
			If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC

			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

			If UsaSedeAmm() = True Then
				ComboSedeAmm.Focus()

			Else
				DataCombo2.Focus()
			End If
			Exit Sub
		End If
		ComboSede.Select(0, Len(ComboSede.Text))
	End Sub
	''' <summary>
	''' Enter or Tab seeds and shows the administrative site, and leaves the combo only when a
	''' competence site exists.
	''' </summary>
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

			If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC

			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

			If IsNt(C_SedeC) = False Then

				If UsaSedeAmm() = True Then
					ComboSedeAmm.Focus()
				Else
					DataCombo2.Focus()
				End If
			End If

			Exit Sub
		End If
	End Sub
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

		C_SedeAmm = ComboSedeAmm.SelectedValue
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

		If IsNt(C_SedeAmm) = False Then
			DataCombo2.Focus()

		End If

	End Sub
	''' <summary>
	''' Without a project there is nothing to default from, so focus moves straight to the donor.
	''' </summary>
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		If IsNt(C_ProgettoRendiconto) = True Then
			DataCombo2.Focus()
			Exit Sub
		End If

		If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC

		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

		ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

	End Sub
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

			If IsNt(C_SedeAmm) = False Then
				DataCombo2.Focus()

			End If

		End If
	End Sub
	''' <summary>
	''' Checks the inputs in order and sends focus to the first missing or invalid one. It then
	''' posts through Aggiorna_Lgg and clears the project, bank account text and amounts for the
	''' next entry. The gross amount is required only for currencies above 1001.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		If IsDate(Iddate.Text) = False Then
			Iddate.Focus()
			Exit Sub
		End If

		If IsNt(C_ProgettoRendiconto) = True Then
			DcProgetto.Focus()
			Exit Sub
		End If

		If IsNt(Description.Text) = True Then Description.Focus() : Exit Sub
		If Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
			Exit Sub
		End If

		If IsNumeric(NetTransferred.Text) = False Then
			MsgBox(S_WrongData)
			NetTransferred.Focus()
			Exit Sub
		End If

		If IsNt(C_Valuta_2) = True Then
			MsgBox(S_WrongData)
			DataCombo3.Focus()
			Exit Sub
		End If

		If IsNumeric(grossbirr.Text) = False And C_Valuta_2 > 1001 Then
			MsgBox(S_WrongData)
			grossbirr.Focus()
			Exit Sub
		End If

		If IsNt(C_contoRicavo) = True Then
			DcBitem1.Focus()

			Exit Sub
		End If

		If IsNt(C_contobanca) = True Then
			DCBItem2.Focus()

			Exit Sub

		End If

		' C_Valuta_2 was already checked above, so this test does not change the outcome.
		If IsNt(C_Valuta_2) = True Then
			DataCombo3.Focus()

			Exit Sub
		End If

		If IsNt(NetTransferred.Text) = True Then
			NetTransferred.Focus()

			Exit Sub
		End If

		If IsNt(C_Contatto) = True Then
			DataCombo2.Focus()

			Exit Sub
		End If
		Cursor = System.Windows.Forms.Cursors.AppStarting

		Aggiorna_Lgg()

		' Cleared after each posting so a later Salvataggio call would insert a new Transfershq
		' row.
		Id_Transferhq = 0

		Cursor = System.Windows.Forms.Cursors.Default

		DCBItem2.Text = "Seleziona"
		C_ProgettoRendiconto = 0

		grossbirr.Text = "0,00"
		NetTransferred.Text = "0,00"

	End Sub
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Close()
	End Sub
	''' <summary>
	''' F4 (key value 115) opens the contact registry pre-filled with the typed name and hides this
	''' form. Ripeti tells the Activated handler to reload the donor list when this form comes back.
	''' </summary>
	Private Sub DataCombo2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
		If e.KeyValue = 115 Then

			On Error Resume Next
			C_Contatto = 0
			Ripeti = True
			Id_Fornitore = 0

			LoadForm("anagrafica", True)

			Cursor = System.Windows.Forms.Cursors.Default
			Anagrafica.Nomesocietà.Text = DataCombo2.Text
			Me.Hide()

		Else
		End If
	End Sub
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub

		C_Contatto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

		DcBitem1.Focus()
	End Sub
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		DataCombo2.Select(0, Len(DataCombo2.Text))
	End Sub
	''' <summary>
	''' Currency 1001 needs no local gross amount, so focus skips straight to the net amount.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub

		C_Valuta_2 = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

		If C_Valuta_2 = 1001 Then
			NetTransferred.Focus()
		Else
			grossbirr.Focus()
		End If

	End Sub
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter

		DataCombo3.Select(0, Len(DataCombo3.Text))

	End Sub
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If C_Valuta_2 = 1001 Then
				NetTransferred.Focus()
			Else
				grossbirr.Focus()
			End If
		End If
	End Sub
	Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave
	End Sub
	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		With Description
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			DataCombo3.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Reloads donors only after returning from the contact registry, so a newly added donor shows
	''' up.
	''' </summary>
	Private Sub IncassoDonorPrivato_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		If Ripeti Then
			Ripeti = False
			CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà From contatti where idtipoanagrafica = 8  ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
		End If
	End Sub
	''' <summary>
	''' Translates the labels, shows the administrative-site controls only when UsaSedeAmm is set,
	''' and fills every list. It then resets the selection fields and keeps Frame4 disabled until a
	''' project is chosen. Errors are ignored from the translation onward.
	''' </summary>
	Private Sub IncassoDonorPrivato_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		TraduciFormIncassoDonorPrivato()

		On Error Resume Next

		If UsaSedeAmm() = True Then
			ComboSedeAmm.Visible = True
			Label24.Visible = True
		Else
			ComboSedeAmm.Visible = False
			Label24.Visible = False
		End If

		CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà From contatti where idtipoanagrafica = 8  ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

		On Error Resume Next

		Carica_Conti()

		' Only idconto is used; C_ContoInvio keeps its old value when the row is missing.
		rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rrcd0.EOF = False Then
			rrcd0.MoveFirst()
			C_ContoInvio = rrcd0("idconto").Value
		End If

		rrcd0.Close()

		CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

		On Error Resume Next
		TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "

		TblInput = TblInput & " ORDER BY Valute.Descrizione"
		CaricaCB(DataCombo3, TblInput, "descrizione", "id")

		On Error Resume Next
		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		On Error Resume Next

		On Error Resume Next
		ComboSede.Text = ""

		If IsNt(C_SedeC) = False Then

			If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC

			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
		End If

		' C_SedeAmm is reset at the very end, after it was used above to show the administrative
		' site.
		C_ProgettoRendiconto = 0
		C_Progetto = 0
		C_idgruppo1 = 0
		C_idgruppo2 = 0
		C_Progetto = 0
		C_contobanca = 0

		Frame4.Enabled = False
		C_SedeAmm = 0
	End Sub
	Private Sub IncassoDonorPrivato_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()

	End Sub
	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
		With grossbirr
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab formats a nonzero numeric gross amount to two decimals and moves to the net
	''' amount. A zero keeps focus here, and non-numeric text is selected for retyping.
	''' </summary>
	Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			If IsNumeric(grossbirr.Text) = True Then

				If grossbirr.Text = 0 Then
					grossbirr.Focus()

				Else
					Dim Importo As String = grossbirr.Text
					ControllaVirgola(Importo)
					grossbirr.Text = FormatNumber(Importo, 2)
					NetTransferred.Focus()
				End If
			Else
				With grossbirr
					.Select(0, Len(.Text))
				End With
				grossbirr.Focus()

			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Leaving the field always leaves both amount boxes numeric, which Cambio and the rate
	''' computation need.
	''' </summary>
	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave

		If IsNumeric(grossbirr.Text) = False Then
			grossbirr.Text = "0,00"

		Else
			grossbirr.Text = FormatNumber(grossbirr.Text, 2)
		End If

		If IsNumeric(NetTransferred.Text) = False Then
			NetTransferred.Text = "0,00"

		End If
	End Sub
	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		If IsNt(Iddate.Text) Then Iddate.Text = Today

		With Iddate
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			If IsNt(Iddate.Text) = True Then GoTo EventExitSub

			Val_Data = Iddate.Text
			Formatta_data(Val_Data, valida)
			If Not valida And Not IsNt(Val_Data) Then
				With Iddate
					.Select(0, Len(.Text))
				End With
				Iddate.Focus()
			Else
				If valida Then
					Iddate.Text = Val_Data
					Ref_Nr.Focus()
				End If
			End If
		End If

EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Entering the net amount replaces it with the gross amount converted by Cambio. Errors are
	''' ignored, so a failed lookup leaves the earlier value in place.
	''' </summary>
	Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
		If IsNumeric(grossbirr.Text) = False Then
			grossbirr.Text = "0,00"
		End If
		If IsNt(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
		With NetTransferred
			.Select(0, Len(.Text))
		End With

		On Error Resume Next
		NetTransferred.Text = FormatNumber(Cambio, 2)

		With NetTransferred
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Returns the local gross amount divided by the rate valid on the entry date, rounded to 2
	''' decimals, or 0 when there is no valid date or currency. It also returns 0 when the currency
	''' text is "euro" or no rate row matches. The table is CambiUIC or CambiInfoEuro depending on
	''' F_UsaUic.
	''' </summary>
	Private Function Cambio() As Decimal
		Dim minimo2 As Decimal
		Dim xData As Date

		Cambio = 0
		If IsDate(Iddate.Text) = False Or IsNt(Iddate.Text) = True Then Exit Function
		If IsNt(DataCombo3.Text) = True Then Exit Function
		If DataCombo3.Text Like "euro" Then Exit Function

		xData = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text))
		sql = "select * from "
		If F_UsaUic = True Then
			sql = sql & vbCrLf & " CambiUIC  "
		Else
			sql = sql & vbCrLf & " CambiInfoEuro  "
		End If
		sql = sql & vbCrLf & " where ("
		' Picks rows whose range covers the date, with both ends inclusive; the descending order
		' makes the latest-starting range come first.
		sql = sql & vbCrLf & " (inizio <" & StringaData(xData)
		sql = sql & vbCrLf & " or inizio = " & StringaData(xData) & ")"

		sql = sql & vbCrLf & " and  "
		sql = sql & vbCrLf & " (fine >" & StringaData(xData)
		sql = sql & vbCrLf & " or fine = " & StringaData(xData) & ")"
		sql = sql & vbCrLf & ") AND "
		sql = sql & vbCrLf & " ("
		' Matches the currency by the combo's displayed text, with quotes doubled for the SQL
		' literal.
		sql = sql & vbCrLf & " isoValuta = '" & Replace(DataCombo3.Text, "'", "''")
		sql = sql & "' )"
		sql = sql & vbCrLf & " ORDER BY Inizio desc"

		rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		On Error Resume Next
		If rrcd30.EOF Or rrcd30.BOF Then
			Cambio = 0
		Else
			If IsNt(rrcd30("Tasso").Value) = False Then
				' The rate is held as an integer of millionths. Example: Tasso 1.5 gives 1500000,
				' and gross 300 gives 300 / 1500000 * 1000000 = 200.00.
				minimo2 = Math.Round(rrcd30("Tasso").Value * 1000000)
			End If
			' A missing rate leaves minimo2 at its initial value, so the warning shows and 0 is
			' returned.
			If IsNt(minimo2) = True Then
				MsgBox(S_WarnRateMissing, MsgBoxStyle.OkOnly)
				Cambio = 0
			Else
				Cambio = Math.Round((grossbirr.Text + 0) / minimo2 * 1000000, 2)
			End If
		End If

		rrcd30.Close()
	End Function
	''' <summary>
	''' Enter or Tab formats the net amount and enables the post button. For currencies above 1001
	''' it shows the rate as gross divided by net to 6 decimals (3000 / 100 = 30.000000). Otherwise
	''' the gross amount is cleared and the rate shown as 1.
	''' </summary>
	Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			If IsNumeric(NetTransferred.Text) = True Then
				Dim Importo As String = NetTransferred.Text
				ControllaVirgola(Importo)

				NetTransferred.Text = FormatNumber(Importo, 2)
				Command1.Enabled = True

				Command1.Focus()
			Else
				NetTransferred.Text = FormatNumber(0, 2)
			End If
			If IsNt(NetTransferred.Text) = False And C_Valuta_2 > 1001 Then
				If NetTransferred.Text <> 0 Then
					xRate = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
					ExchangeRate.Text = FormatNumber(xRate, 6)
				End If
			Else
				grossbirr.Text = "0,00"
				ExchangeRate.Text = FormatNumber(1, 6)
			End If

		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Refills the displayed project, sites, account and currency texts from the stored ids,
	''' running the project Leave handler to reload the site and currencies.
	''' </summary>
	Private Sub Visualizza_G()

		Cursor = System.Windows.Forms.Cursors.AppStarting
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
		DcProgetto_Leave(DcProgetto, New System.EventArgs())
		Carica_Conti()

		If IsNt(C_SedeC) = False Then

			If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC

			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
		End If

		CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
		If C_ProgettoRendiconto = 10000001 Then CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")

		On Error Resume Next
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
		Cursor = System.Windows.Forms.Cursors.Default

	End Sub
	''' <summary>
	''' Writes the receipt to Transfershq, inserting a new row when Id_Transferhq is unset and
	''' updating that row otherwise. The gross and net columns both get the euro amount, and
	''' received gets the local gross amount.
	''' </summary>
	Private Sub Salvataggio()

		If IsNt(Id_Transferhq) = True Then
			TblInput = "Select * from Transfershq "

			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
		Else
			TblInput = "Select * from Transfershq where id=" & Id_Transferhq

			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

			rrcd1.MoveFirst()
		End If

		With rrcd1
			.Fields("iddate").Value = Iddate.Text
			.Fields("grossTransferred").Value = NetTransferred.Text
			.Fields("Transfercharges").Value = 0
			.Fields("NetTransferred").Value = NetTransferred.Text
			.Fields("grossbirr").Value = grossbirr.Text
			.Fields("bankcharges").Value = 0
			.Fields("received").Value = grossbirr.Text
			.Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
			.Fields("numerotransazione").Value = iii
			.Fields("idprogetto").Value = C_ProgettoRendiconto

			.Fields("IDContoBanca").Value = C_contobanca
			.Fields("IDContoSpese").Value = 0
			.Fields("Valuta").Value = 0
			.Fields("ExchangeRateAltraValuta").Value = 1
			.Fields("AmountInCurrency").Value = 0
			.Fields("TransferChargesAV").Value = 0
			.Fields("ValutaCaricata").Value = C_Valuta_2
			.Fields("idsede").Value = C_SedeC
			.Fields("Idsede1").Value = Id_SedeGlobale
			.Fields("idsedeamm").Value = C_SedeAmm
			.Fields("idgruppo1").Value = 0
			.Fields("idgruppo2").Value = C_idgruppo2
			.Fields("idgruppo3").Value = C_idgruppo3
		End With

		' The first Update is needed so that IdAutonumber is assigned before the id is built from
		' it.
		rrcd1.Update()
		' Example: IdSede1 = 3 and IdAutonumber = 45 give id 30000045.
		rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
		rrcd1.Update()
		Close_rrcd()

	End Sub

	''' <summary>
	''' Fills the bank list from the cash-account filter and the revenue list from accounts under
	''' idmastro 1 in groups A.1.2, A.1.3 and A.1.5. The Stringa filter is appended to both queries.
	''' It then restores the texts of any accounts already chosen.
	''' </summary>
	Private Sub Carica_Conti()

		' Excludes accounts whose report code ends in ".0" or ".00".
		ApriDbSede.Stringa = " and not (contoreport Like '%.0')  and not (contoreport Like '%.00')"
		Call IdgruppoLeggiCash(Cassa, Banca, 0, 0, 0, 0, 0)

		sql = "select "
		sql = sql & vbCrLf & " conti.IdConto, "
		sql = sql & vbCrLf & " conti.NomeConto + ' ' + conti.contoreport as nomeconto"

		sql = sql & vbCrLf & " from conti "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & "( "
		sql = sql & StringaFinCash()
		sql = sql & vbCrLf & ")  " & Stringa
		sql = sql & vbCrLf & " ORDER BY  conti.NomeConto + ' ' + conti.contoreport "

		CaricaCB(DCBItem2, sql, "nomeconto", "idconto")

		sql = "select "
		sql = sql & vbCrLf & " IdConto, "
		sql = sql & vbCrLf & " conti.NomeConto + ' ' + conti.contoreport as NomeConto,"
		sql = sql & vbCrLf & " IdProgetto,"
		sql = sql & vbCrLf & " IdGruppoCoge,"
		sql = sql & vbCrLf & " conti.IDTipoConto, "
		sql = sql & vbCrLf & " conti.idmastro,  "
		sql = sql & vbCrLf & " gruppicoge.budgetitem"

		sql = sql & vbCrLf & " from conti "
		sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		sql = sql & vbCrLf & " where "

		sql = sql & vbCrLf & " conti.idmastro = 1  "
		sql = sql & vbCrLf & " and ("

		sql = sql & vbCrLf & " conti.idgruppi like 'A.1.2'  "

		sql = sql & vbCrLf & " or conti.idgruppi like 'A.1.3'  "
		sql = sql & vbCrLf & " or conti.idgruppi like 'A.1.5'  "
		sql = sql & vbCrLf & ")    " & Stringa
		sql = sql & vbCrLf & " order by conti.NomeConto + ' ' + conti.contoreport "
		CaricaCB(DcBitem1, sql, "nomeconto", "idconto")

		If IsNt(C_contobanca) = False Then
			DCBItem2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
		End If

		If IsNt(C_contoRicavo) = False Then
			DcBitem1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoRicavo)
		End If
	End Sub
	''' <summary>
	''' Enter moves on to the project; Tab keeps its default behaviour.
	''' </summary>
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DcProgetto.Focus()

		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Sets the label texts for the client language; any language not listed gets the Case Else
	''' texts.
	''' </summary>
	Private Sub TraduciFormIncassoDonorPrivato()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Label1.Text = "Date"

				Label12.Text = "Ref. Nr"
				Label13.Text = "Cash account"
				Label18.Text = "Currency"
				Label19.Text = "Rate computed"

				Label2.Text = "Project"

				Label21.Text = "Cashed Private Donor"
				Label22.Text = "Branch"
				Label24.Text = "Field"
				Label3.Text = "Revenue account"
				Label4.Text = "Description"
				Label5.Text = "Donor"

				Label7.Text = "€ cashed"
				Label8.Text = "Net received"

			Case "ES"
				Label1.Text = "Fecha"

				Label12.Text = "Ref. Nº"
				Label13.Text = "Cuenta de caja"
				Label18.Text = "Moneda"
				Label19.Text = "Tasa calculada"

				Label2.Text = "Proyecto"

				Label21.Text = "Cobrado Donante privado"
				Label22.Text = "Rama Principal"
				Label24.Text = "Rama Adm."
				Label3.Text = "Cuenta Ingreso"
				Label4.Text = "Descripción"
				Label5.Text = "Donante"

				Label7.Text = "€ cobrado"
				Label8.Text = "Neta recibida"
			Case "PO"
				Label1.Text = "Data"

				Label12.Text = "Ref. Nº"
				Label13.Text = "Conta caixa"
				Label18.Text = "Moeda"
				Label19.Text = "Taxa de câmbio calculada"

				Label2.Text = "Projeto"

				Label21.Text = "Saca Doadores privado"
				Label22.Text = "Filial Comp."
				Label24.Text = "Filial debitado"
				Label3.Text = "Conta de Renda"
				Label4.Text = "Descrição"
				Label5.Text = "Doador"

				Label7.Text = "€ descontou"
				Label8.Text = "Líquido recebido"
			Case "FR"

				Label1.Text = "Date"

				Label12.Text = "Réf. N°"
				Label13.Text = "Compte de trésorerie"
				Label18.Text = "Devise"
				Label19.Text = "Taux de change calculé"

				Label2.Text = "Projet"

				Label21.Text = "Donateurs privés Collection"
				Label22.Text = "Branche Compétence"
				Label24.Text = "Branche Adm"
				Label3.Text = "Compte revenu"
				Label4.Text = "Description"
				Label5.Text = "Donateur"

				Label7.Text = "€ encaissé"
				Label8.Text = "Net reçu"

			Case Else
				Label1.Text = "Data"

				Label12.Text = "Ref. Nr"
				Label13.Text = "Conto Incasso"
				Label18.Text = "Valuta"
				Label19.Text = "Tasso calcolato"

				Label2.Text = "Progetto"

				Label21.Text = "Incasso da Donatori Privati"
				Label22.Text = "Sede Competenza"
				Label24.Text = "Sede Amministrativa"
				Label3.Text = "Conto Provento"
				Label4.Text = "Descrizione"
				Label5.Text = "Donatore"

				Label7.Text = "€ incassati"
				Label8.Text = "Netto ricevuto"
		End Select
	End Sub
End Class
