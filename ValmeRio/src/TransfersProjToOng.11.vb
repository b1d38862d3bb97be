' Records a money transfer in the Transfershq table. It validates the entered date, derives the
' net amount, the exchange difference and the rate from the typed amounts, and loads the bank and
' expense account lists. The amount handler fills CambiatiInforEuro, DiffCambioCambiati and
' ExchangeRate_C. Salva_ProjToOngCarica later converts those texts into fields. The combo handlers
' copy each choice into shared variables (C_ContoBanca_C, C_ContoSpese_C, C_ContoDiffC), which the
' save writes as IDContoBanca, IDContoSpese and IDContoDC. Focus moves from date to bank,
' expenses, difference account and Command1, skipping a step when its amount is empty.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Public Class TransfersProjToOng
	Inherits System.Windows.Forms.Form
	
	
	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
		
		' Any failed CDbl or FormatNumber below skips only that line, so the boxes keep their
		' previous text instead of raising an error.
		On Error Resume Next
		
		' Blank amounts are first set to 0,00 so the conversions that follow have a number to work
		' on.
		If IsNt(NetTransferred.Text) Then
			NetTransferred.Text = FormatNumber(0, 2)
		End If
		If IsNt(CambiatiInforEuro.Text) Then
			CambiatiInforEuro.Text = FormatNumber(0, 2)
		End If
		If IsNt(DiffCambioCambiati.Text) Then
			DiffCambioCambiati.Text = FormatNumber(0, 2)
		End If
		
		
		' CambiatiInforEuro is copied from NetTransferred, so the difference computed next is zero
		' apart from FormatNumber's rounding to two places.
		CambiatiInforEuro.Text = FormatNumber(CDbl(NetTransferred.Text), 2)
		
		DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
		
		If Not IsNumeric(grossbirr.Text) Then
			grossbirr.Text = "0,00"
		Else
			grossbirr.Text = FormatNumber(grossbirr.Text, 2)
		End If
		If Not IsNumeric(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
		
		If Not IsNt(NetTransferred.Text) Then
			' The rate is gross divided by net, rounded to six places: grossbirr 1500 over
			' NetTransferred 50 gives 30,000000 in ExchangeRate_C.
			xRate_C = System.Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)
			ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
		Else
            ' When the net amount is reported empty, the rate falls back to 1 rather than
            ' dividing.
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If

		DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
		
		' For C_ValutaC 1001 the difference becomes net minus gross, so 50 and 1500 give -1450,00.
		If C_ValutaC = 1001 Then
            DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(grossbirr.Text) + 0), 2)
        End If
		
	End Sub
	
	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		With Iddate
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Only Enter (13) and Tab (9) trigger validation; any other key passes through unchanged.
	''' </summary>
	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If IsNt(Iddate.Text) Then GoTo EventExitSub
			
			Val_Data = Iddate.Text
			
			' Both Val_Data and valida are read back after this call, and an accepted date
			' replaces the typed text.
			Formatta_data(Val_Data, valida)
			
			' A rejected, non-empty date is reselected so the user retypes it, and focus stays in
			' the box.
			If valida = False And Not IsNt(Val_Data) Then
				With Iddate
					.Select(0, Len(.Text))
				End With
			Else
				If valida Then
					Iddate.Text = Val_Data
				End If
				
				' The same date is passed as both bounds along with project 10000001 and
				' Sede_Passaggio. On failure, S_WrongDate is shown and focus returns; otherwise it
				' moves on to DcProgetto.
				If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Iddate.Focus()
				Else
					DcProgetto.Focus()
				End If
			End If
		End If
EventExitSub: 
		' KeyAscii is not changed in this handler, so the key is written back as typed; only Enter
		' and Tab were marked handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	
	''' <summary>
	''' Writes the form's values into one Transfershq row through the shared recordset rrcd1, then
	''' derives its composite id.
	''' </summary>
	Private Sub Salva_ProjToOngCarica()
		
		Dim rrcd As ADODB.Recordset
		rrcd = New ADODB.Recordset
		' With no Id_Transferhq a new row is appended and stamped with Id_SedeGlobale; otherwise
		' the row with that id is opened for editing.
		If IsNt(Id_Transferhq) Then
            TblInput = "Select * from Transfershq "
			' Errors raised while opening come before the handler is set, so they reach the caller
			' without CancelUpdate or Close_rrcd.
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
			rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
		Else
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		
		
		' From here on, a field that fails to convert or a failed Update cancels the pending edit,
		' closes the recordset and passes the error on to the caller.
		On Error GoTo ErrSalva
		With rrcd1
			
			
			.Fields("Iddate").Value = Iddate.Text
            ' Box and field names cross over: grossTransferred takes NetTransferred, and the
            ' NetTransferred field takes CambiatiInforEuro.
            .Fields("grossTransferred").Value = CDbl(NetTransferred.Text) + 0
            .Fields("Transfercharges").Value = 0
			.Fields("NetTransferred").Value = CDbl(CambiatiInforEuro.Text) + 0
			.Fields("grossbirr").Value = grossbirr.Text
			If Bankcharges.Text <> "" Then .Fields("bankcharges").Value = Bankcharges.Text
			.Fields("Received").Value = received.Text
			.Fields("ExchangeRate").Value = System.Math.Round(CDbl(ExchangeRate_C.Text), 6)
			If Not IsNt(Numerotransazione_C.Text) Then
				.Fields("numerotransazione").Value = Numerotransazione_C.Text
			End If
			.Fields("idprogetto").Value = C_progetto_Crendiconto_C
			
			.Fields("IDContoBanca").Value = C_ContoBanca_C
			.Fields("IDContoSpese").Value = C_ContoSpese_C
			.Fields("IDContoDC").Value = C_ContoDiffC
			' Like bankcharges above, the difference and its entry number are written only when
			' filled, so a transfer without a difference leaves these fields as they are.
			If DiffCambioCambiati.Text <> "" Then .Fields("DCambio").Value = DiffCambioCambiati.Text
			If Not IsNt(Numerotransazione_D.Text) Then .Fields("NumeroTransazioneDC").Value = Numerotransazione_D.Text
			.Fields("Valuta").Value = C_ValutaSC
			.Fields("ExchangeRateAltraValuta").Value = 1
			.Fields("AmountInCurrency").Value = 0
			.Fields("TransferChargesAV").Value = 0
			.Fields("ValutaCaricata").Value = C_ValutaC
			.Fields("idsede").Value = C_SedeCompetenza_C
			
			.Fields("idgruppo1").Value = 0
			.Fields("idgruppo2").Value = 0
			.Fields("idgruppo3").Value = 0

            ' The fallback to C_SedeCompetenza_C is stored in C_SedeAmm1 itself, so it persists
            ' for later calls.
            If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("IdProgettoAdmin").Value = C_Contatto

            .Fields("idorigine").Value = C_SedeOrigine
            .Fields("IdDestinazione").Value = C_SedeDestino
		End With
        ' The first Update saves the row so that its IdAutonumber can be read for the id below.
        rrcd1.Update()
		
		' The id is IdSede1 times 10000000 plus IdAutonumber, so IdSede1 3 and IdAutonumber 45
		' give 30000045. The second Update stores it, and an existing row recomputes it from its
		' stored values.
		rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
		
		rrcd1.Update()
		' Close_rrcd runs on both the success path and the error path.
		Close_rrcd()
		Exit Sub
		
ErrSalva: 
		Dim exSalva As Exception = Err.GetException()
		If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
		Close_rrcd()
		Throw exSalva
		
	End Sub
    
    ''' <summary>
    ''' Fills DcBanca2 with bank and cash accounts and DcSpese with expense accounts, then shows the
    ''' previously chosen account in each.
    ''' </summary>
    Private Sub Carica_Conti_C()

        'infine anche la lista dei conti per chi fa il trasferimento
        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)

        ' The filter excludes accounts whose ContoReport ends in .0 or .00.
        ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' The bank list is mastro 3 accounts whose idgruppi starts with C.IV, plus up to four
        ' single accounts added with OR.
        TblInput = TblInput & " (conti.idmastro = 3 and conti.idgruppi like 'C.IV%')"

        ' Each extra account is added only when its function returns a value, and each function is
        ' called twice.
        If Not IsNt(F_ProgettiCreditiOng()) Then
            TblInput = TblInput & " or conti.idconto = " & F_ProgettiCreditiOng()
        End If
        If Not IsNt(F_ProgettiDebiti_V_Ong()) Then
            TblInput = TblInput & " or conti.idconto = " & F_ProgettiDebiti_V_Ong()
        End If
        If Not IsNt(F_IdContoTransitorio()) Then
            TblInput = TblInput & " or conti.idconto = " & F_IdContoTransitorio()
        End If
        If Not IsNt(F_IdContoTransitorioE()) Then
            TblInput = TblInput & " or conti.idconto = " & F_IdContoTransitorioE() 'in euro
        End If

        TblInput = TblInput & ") "
        ' Stringa is appended after the closing parenthesis, so it restricts the whole OR group.
        TblInput = TblInput & Stringa

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' The list shows NomeConto and holds idconto as its value. The On Error Resume Next that
        ' follows stays active for the rest of this method.
        CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If Not IsNt(C_ContoBanca_C) Then
            DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
        End If


        'primo cb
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
        ' Like with no wildcards matches only the exact lowercase name. Every other company gets
        ' mastro 4 accounts instead of the 050.030 budget items.
        If Not LCase(Nome_Azienda) Like "emergency" Then
            TblInput = TblInput & " (conti.idmastro = 4 "
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and not conti.idmastro>4)"


        ' For a project above 10000001, its own accounts are added with OR. Project 10000005 adds
        ' conti.idprogetto = 10000005.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            ' The project branch leaves out the four exchange-difference and exchange-risk
            ' accounts.
            TblInput = TblInput & " and not conti.idconto = " & Id_contoDiffCambioA()
            TblInput = TblInput & " and not " & " conti.idconto = " & Id_contoDiffCambioP()
            TblInput = TblInput & " and not  " & " conti.idconto = " & Id_contoSpravvRischiCambioA()
            TblInput = TblInput & " and not  " & " conti.idconto = " & Id_contoSpravvRischiCambioP()
            TblInput = TblInput & " and not conti.idmastro>4)"

        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
        End If

    End Sub
    ''' <summary>
    ''' Reloads only DcSpese with the same expense filter. It does not exclude the exchange
    ''' accounts, and it sorts by budget item first.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()
        'primo cb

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
        If Not LCase(Nome_Azienda) Like "emergency" Then
            TblInput = TblInput & " (conti.idmastro = 4"
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)"


        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
        End If

        TblInput = TblInput & " ORDER BY  budgetitem, NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        ' The display text is set even when C_ContoSpese_C is empty, and a failed lookup is
        ' ignored.
        DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)


    End Sub
    Private Sub DCBanca2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted
        If DcBanca2.SelectedValue Is Nothing Then Exit Sub

        ' The chosen idconto becomes the IDContoBanca value that the save writes.
        C_ContoBanca_C = DcBanca2.SelectedValue
        DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
        DcSpese.Focus()
    End Sub
    Private Sub DCBanca2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca2.Leave
        ' Leaving the bank box moves on only when no bank charges were entered.
        If IsNt(Bankcharges.Text) Then DcSpese.Focus()
    End Sub

    Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            DcSpese.Focus()
        End If
    End Sub

    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then Exit Sub

        C_ContoSpese_C = DcSpese.SelectedValue
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
        ' Moves on to the difference account once an expense account is chosen, or straight away
        ' when there are no bank charges.
        If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then DcDCambio.Focus()
    End Sub
    Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
        ' With no bank charges the expense step is skipped: Command1 is enabled and focus jumps to
        ' DcDCambio.
        If IsNt(Bankcharges.Text) Then
            Command1.Enabled = True
            DcDCambio.Focus()
        End If
        DcSpese.Select(0, Len(DcSpese.Text))
    End Sub
    Private Sub DcDCambio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDCambio.Enter
        With DcDCambio
            DcDCambio.Select(0, Len(DcDCambio.Text))
        End With
    End Sub
    Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted
        If DcDCambio.SelectedValue Is Nothing Then Exit Sub

        C_ContoDiffC = DcDCambio.SelectedValue
        DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)
        ' Command1 is enabled and focused once a difference account is chosen, or when there is no
        ' exchange difference.
        If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then
            Command1.Enabled = True
            Command1.Focus()
        End If
    End Sub
    Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            If Not IsNt(C_ContoDiffC) Or IsNt(DiffCambioCambiati.Text) Then
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub
    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            If Not IsNt(C_ContoSpese_C) Or IsNt(Bankcharges.Text) Then
                ' DcDCambio is enabled before focusing, since Focus does nothing on a disabled
                ' control.
                DcDCambio.Enabled = True
                DcDCambio.Focus()
            End If
        End If
    End Sub
End Class
