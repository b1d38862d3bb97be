' Loads one Transfershq row into this loan-transfer form and saves the form back to that table. It
' also keeps the received amount and the exchange rate in step with the gross, net and bank-charge
' boxes. Visualizza fills the text boxes, combos and form-level fields C_Sede*, C_Conto*,
' C_Valuta_* and C_Contatto from the row, and Salva_Trasf_HqToHq writes those same fields back.
' InvertiSegno negates the four amount boxes: saving calls it before writing and again after, so
' stored amounts carry the opposite sign to the screen. The shared recordset rrcd1 and the query
' string TblInput are form-level state that both loading and saving use.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersLoanHq
	Inherits System.Windows.Forms.Form
	
    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter
		' Any box that is blank or non-numeric is reset to zero first, so the CDbl calls below
		' cannot fail on empty input.
		If IsNumeric(grossbirr.Text) = False Then
			grossbirr.Text = "0,00"
			
		End If
		If IsNumeric(NetTransferred.Text) = False Then
			NetTransferred.Text = "0,00"
			
		End If
		If IsNumeric(Bankcharges.Text) = False Then
			Bankcharges.Text = "0,00"
			
		End If
        ' Received is gross minus bank charges. For example, gross 1.000,00 and charges 25,00 give
        ' 975,00.
        received.Text = FormatNumber(CDbl(grossbirr.Text) - CDbl(Bankcharges.Text), 2)
		' The rate is gross divided by net, e.g. 1.000,00 / 50,00 = 20,000000. A blank or zero net
		' falls back to a rate of 1, which avoids dividing by zero.
		If IsNothing.IsNt(NetTransferred.Text) = False AndAlso CDbl(NetTransferred.Text) <> 0 Then
            ExchangeRate.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)
		Else
            ExchangeRate.Text = FormatNumber(1, 6)
            
		End If
		With received
			' Selecting the whole text lets typing replace the computed value rather than append
			' to it.
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' The key codes of Return (13) and Tab (9) match their ASCII values. Both keys are
		' swallowed so this handler decides where focus goes.
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
			eventArgs.Handled = True
			If IsNumeric(received.Text) = True Then
				' A zero amount keeps focus here, so the user cannot move on without entering a
				' value.
				If CDbl(received.Text) = 0 Then
					received.Focus()
				Else
                    Dim T As String = received.Text
                    ' The box is reformatted from T after ControllaVirgola has been given it.
                    ' Whatever T holds after that call is what gets displayed.
                    Call ErrorHandling.ControllaVirgola(T)

                    received.Text = FormatNumber(T, 2)
					Description.Focus()
				End If
			Else
				' Non-numeric text is fully selected and focus stays here so the user can retype
				' it.
				received.SelectionStart = 0
				received.SelectionLength = Len(received.Text)
				received.Focus()
				
			End If
			
		End If
	End Sub
	
    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave
		If IsNumeric(received.Text) = True Then
			' Leaving the box always leaves a two-decimal number, with zero in place of anything
			' non-numeric.
			received.Text = FormatNumber(received.Text, 2)
		Else
			received.Text = FormatNumber(0, 2)
		End If
	End Sub
	
    Private Sub Visualizza()
        ' Without an Id_Transferhq there is no record to show, so the form is left as it is.
        If IsNothing.IsNt(Id_Transferhq) = True Then
            Exit Sub
        End If
        Inserimento = False
        Dim RRCodiceParente As ADODB.Recordset

        Cursor = Cursors.AppStarting
        RRCodiceParente = New ADODB.Recordset
        ' The row is fetched by id. Only one matching row is expected; only the first is read.
        RRCodiceParente.Open("Select * from Transfershq where id=" & Id_Transferhq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If RRCodiceParente.EOF = False Then

            If IsNothing.IsNt(RRCodiceParente.Fields("Iddate").Value) = False Then
                Iddate.Text = RRCodiceParente.Fields("Iddate").Value
                IdDataBilancio.Text = RRCodiceParente.Fields("Iddate").Value
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("NetTransferred").Value) = False Then
                NetTransferred.Text = FormatNumber(RRCodiceParente.Fields("NetTransferred").Value, 2)
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("grossbirr").Value) = False Then
                grossbirr.Text = FormatNumber(RRCodiceParente.Fields("grossbirr").Value, 2)
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("bankcharges").Value) = False Then
                Bankcharges.Text = FormatNumber(RRCodiceParente.Fields("bankcharges").Value, 2)
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("Received").Value) = False Then
                received.Text = FormatNumber(RRCodiceParente.Fields("Received").Value, 2)
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("ExchangeRate").Value) = False Then
                ExchangeRate.Text = FormatNumber(RRCodiceParente.Fields("ExchangeRate").Value, 6)
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("numerotransazione").Value) = False Then
                Numerotransazione.Text = RRCodiceParente.Fields("numerotransazione").Value
            Else
                ' A missing transaction number shows as 0, so the box is never left with an
                ' earlier record's number.
                Numerotransazione.Text = 0
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("IdSedeAmm").Value) = False Then
                C_SedeAmm = RRCodiceParente.Fields("IdSedeAmm").Value
            End If
            ' If the row has no IdSedeAmm, C_SedeAmm keeps whatever value it held before this
            ' call.
            If IsNothing.IsNt(C_SedeAmm) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("idorigine").Value) = False Then
                C_SedeOrigine = RRCodiceParente.Fields("idorigine").Value
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("IdDestinazione").Value) = False Then

                C_SedeDestino = RRCodiceParente.Fields("IdDestinazione").Value
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("idprogetto").Value) = False Then
                C_progetto_Crendiconto_C = RRCodiceParente.Fields("idprogetto").Value
                DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            Else
                C_progetto_Crendiconto_C = 0
            End If

            ' C_Contatto is reset first so a value from an earlier record does not survive when
            ' this row's IdProgettoAdmin is null. It is set before Carica_Conti_C runs.
            C_Contatto = 0
            If IsNothing.IsNt(RRCodiceParente.Fields("IdProgettoAdmin").Value) = False Then
                C_Contatto = RRCodiceParente.Fields("IdProgettoAdmin").Value
            End If
            Carica_Conti_C()

            If IsNothing.IsNt(RRCodiceParente.Fields("IDContoBanca").Value) = False Then
                C_ContoBanca_C = RRCodiceParente.Fields("IDContoBanca").Value
                If IsNothing.IsNt(C_ContoBanca_C) = False Then

                    DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoBanca_C)
                End If
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("IdProgettoAdmin").Value) = False Then
                C_Contatto = RRCodiceParente.Fields("IdProgettoAdmin").Value
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("IDContoSpese").Value) = False Then
                C_ContoSpese_C = RRCodiceParente.Fields("IDContoSpese").Value
                ' The expense-account list is loaded after C_ContoSpese_C is set and before
                ' DcSpese is given its text.
                Carica_Conti_C_spese()
                If IsNothing.IsNt(C_ContoSpese_C) = False Then

                    DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
                End If
            End If
            ' Carica_Conti_C runs a second time here, after the expense accounts have been loaded.
            Carica_Conti_C()
            If IsNothing.IsNt(RRCodiceParente.Fields("idsede").Value) = False Then
                C_SedeC = RRCodiceParente.Fields("idsede").Value
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If
            If IsNothing.IsNt(RRCodiceParente.Fields("Valuta").Value) = False Then
                C_Valuta_1_C = RRCodiceParente.Fields("Valuta").Value

            Else
                C_Valuta_1_C = 0
            End If

            If IsNothing.IsNt(RRCodiceParente.Fields("ValutaCaricata").Value) = False Then
                C_Valuta_2_C = RRCodiceParente.Fields("ValutaCaricata").Value

            Else
                C_Valuta_2_C = 0
            End If


            ' For project id 10000001 the currency list is built for Id_SedeGlobale; any other
            ' project uses the row's idsede held in C_SedeC.
            If C_progetto_Crendiconto_C = 10000001 Then
                CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
            Else
                CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
            End If
            ' From here to the end of the method, runtime errors are skipped and execution
            ' continues with the next statement.
            On Error Resume Next
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
            If IsNothing.IsNt(RRCodiceParente.Fields("IdSede1").Value) = False Then
                ' C_SedeC is overwritten with IdSede1 only after ComboSede and the currency list
                ' have been filled from idsede. Reordering these steps would change what those
                ' controls show.
                C_SedeC = RRCodiceParente.Fields("IdSede1").Value

            End If

            On Error Resume Next
            Dim RRFornitore As New ADODB.Recordset

            With RRFornitore
                TblInput = "select * from partitadoppia"
                TblInput = TblInput & " where "
                ' This lookup filters on N_transizione and Sede_Passaggio rather than on values
                ' read from the loaded row.
                TblInput = TblInput & " numerotransazione = " & N_transizione
                TblInput = TblInput & " and idsede = " & Sede_Passaggio
                TblInput = TblInput & " and ( "
                TblInput = TblInput & " idconto = " & F_ContoInviiTraloco()
                TblInput = TblInput & ") "
                .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                If .EOF = False Then

                    ' Only the first matching ledger row supplies the description.
                    Description.Text = .Fields("Description").Value

                End If
                .Close()
            End With

            DcTransfer.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", F_ContoInviiTraloco())

            ' When ControllaCambio returns False, Check3 is ticked and the amounts keep their
            ' stored signs. Otherwise a negative gross has all four amounts negated for display.
            If ControllaCambio() = False Then
                Check3.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check3.CheckState = System.Windows.Forms.CheckState.Unchecked

                If CDbl(grossbirr.Text) + 0 < 0 Then
                    Call InvertiSegno()
                End If
            End If

            RRCodiceParente.Close()
            Cursor = System.Windows.Forms.Cursors.Default

            ' Command1 is enabled only when both a transaction number and C_SedeC are present.
            ' Because And is used, both checks are always evaluated.
            If IsNothing.IsNt(Numerotransazione.Text) = False And IsNothing.IsNt(C_SedeC) = False Then
                Command1.Enabled = True
            End If

        Else
            ' When no row matches, the recordset is still closed and the controls keep their
            ' previous contents.
            RRCodiceParente.Close()
        End If
    End Sub
    ''' <summary>
    ''' Each non-empty amount box is negated and reformatted to two decimals. For example, -1.000,00
    ''' becomes 1.000,00, so calling this twice restores the original signs.
    ''' </summary>
    Private Sub InvertiSegno()


        If IsNothing.IsNt(NetTransferred.Text) = False Then
            NetTransferred.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) * -1, 2)
        End If

        If IsNothing.IsNt(grossbirr.Text) = False Then
            grossbirr.Text = FormatNumber((CDbl(grossbirr.Text) + 0) * -1, 2)
        End If

        If IsNothing.IsNt(Bankcharges.Text) = False Then
            Bankcharges.Text = FormatNumber((CDbl(Bankcharges.Text) + 0) * -1, 2)
        End If

        If IsNothing.IsNt(received.Text) = False Then
            received.Text = FormatNumber((CDbl(received.Text) + 0) * -1, 2)
        End If


    End Sub

    Private Sub Salva_Trasf_HqToHq()

        On Error GoTo ErrSalva
        Dim Invertito As Boolean = False
        Dim RR As New ADODB.Recordset

        ' With no current id, the whole table is opened and a new row is added. IdSede1 is set
        ' from Id_SedeGlobale only on such new rows.
        If IsNothing.IsNt(Id_Transferhq) = True Then

            TblInput = "Select * from Transfershq "


            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
        Else

            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no row has this id, MoveFirst fails and control passes to ErrSalva.
            rrcd1.MoveFirst()
        End If
        With rrcd1


            ' The amounts are negated before being written. Invertito records this so that the
            ' error handler can undo it.
            Call InvertiSegno()
            Invertito = True

            .Fields("Iddate").Value = Iddate.Text

            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = grossbirr.Text
            If Not IsNothing.IsNt(Bankcharges.Text) Then .Fields("bankcharges").Value = Bankcharges.Text
            .Fields("Received").Value = received.Text
            ' The rate is rounded to six decimals, the same precision the form displays.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
            If IsNothing.IsNt(Numerotransazione.Text) = False Then
                .Fields("numerotransazione").Value = Numerotransazione.Text
            End If

            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("IDContoBanca").Value = C_ContoBanca_C
            .Fields("IDContoSpese").Value = C_ContoSpese_C
            ' Valuta and ValutaCaricata both receive C_Valuta_2_C.
            .Fields("Valuta").Value = C_Valuta_2_C
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_Valuta_2_C
            .Fields("idsede").Value = C_SedeC
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdProgettoAdmin").Value = C_Contatto
            .Fields("idorigine").Value = C_SedeOrigine
            .Fields("IdDestinazione").Value = C_SedeDestino

        End With
        rrcd1.Update()
        ' The id is computed only after the first Update, which is when IdAutonumber is read back.
        ' For example, IdSede1 3 and IdAutonumber 42 give id 30000042. The second Update stores
        ' that id.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()

        ' The signs are flipped back so the screen again shows the amounts as the user entered
        ' them.
        Call InvertiSegno()
        Invertito = False
        Call Close_rrcd()
        Exit Sub

ErrSalva:
        ' The error details are copied first, because On Error GoTo -1 below clears the Err
        ' object.
        Dim NumeroErr As Integer = Err.Number
        Dim FonteErr As String = Err.Source
        Dim DescrErr As String = Err.Description
        On Error GoTo -1
        ' Errors are skipped during cleanup, so a failing CancelUpdate or close cannot hide the
        ' original error.
        On Error Resume Next
        If Invertito = True Then Call InvertiSegno()
        rrcd1.CancelUpdate()
        Call Close_rrcd()
        On Error GoTo 0
        ' The original error is raised again to the caller after the screen signs are restored and
        ' the pending edit is cancelled.
        Err.Raise(NumeroErr, FonteErr, DescrErr)

    End Sub

End Class
