' Handles events on a form for entering accounting movements: deleting a transaction row, keeping
' three option buttons exclusive, checking typed dates, and finding the account for a contact
' picked in one of two combo boxes. The handlers share variables declared elsewhere, such as the
' identifiers N_transizione, Sede_Passaggio and N_riga, the sql string, the connection cn and the
' recordset rrcd21. Each date box reacts only to Enter: Formatta_data reformats Val_Data and sets
' valida, then focus moves to the next field. The combo handlers read idconto and idconto1 for the
' chosen contact from contatti joined to tipoanagrafica, unless F_UsaBadge says the account uses a
' badge, in which case only a badge number is fetched.
Imports ADODB

Partial Friend Class I_partita_doppiaAmantiXls
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Option1_0, Option1_1 and Option1_2 act as one group: each CheckedChanged handler below
	''' unchecks the other two.
	''' </summary>
	Public WithEvents Option1_1 As System.Windows.Forms.RadioButton
	Public WithEvents Option1_0 As System.Windows.Forms.RadioButton

	'----------------------------contoF sta per CONTO FINANZIARIO
	
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		' Nothing is asked or deleted unless IsNt accepts all three identifiers set by an earlier
		' row selection.
		If IsNt(N_transizione) Then Exit Sub
		If IsNt(Sede_Passaggio) Then Exit Sub
		If IsNt(N_riga) Then Exit Sub
		
		' Two confirmations are needed. A No on the second calls Close_rrcd and exits before the
		' identifiers are reset, so they stay set for another try. A No on the first goes straight
		' to the reset.
		If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
			
			If MsgBox(S_Delete, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
				Call Close_rrcd()
				Exit Sub
			End If

			' From here on, an error stops the remaining steps and is reported, so Ridimensiona
			' runs only if the delete succeeds. CancellaPn handles its own errors and refusals, so
			' the row delete still runs after it.
			Try
			' N_transizione and Sede_Passaggio go to CancellaPn, while only N_riga picks the row
			' deleted below.
			CancellaPn(N_transizione, Sede_Passaggio)
			
			' N_riga is joined into the text unquoted. For example, N_riga 57 gives "delete from
			' <NomeTabella> where idTransazione = 57" across three lines.
			sql = " delete from  " & NomeTabella
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " idTransazione = " & N_riga
			cn.Execute(sql)
			Ridimensiona()
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Critical)
			End Try
		End If
		' The identifiers are cleared after a delete, after a caught error or after a No on the
		' first question, so the next click needs a new selection.
		N_transizione = 0
		Sede_Passaggio = 0
		N_riga = 0
    End Sub
	
	
	Private Sub ImportoF_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ImportoF.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Backspace clears C_ContoF so a previously chosen financial account is dropped, and focus
		' stays on the amount box.
		If KeyCode = System.Windows.Forms.Keys.Back Then
			C_ContoF = 0
			ImportoF.Focus()
		End If
	End Sub
	
	Private Sub Option1_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1_0.CheckedChanged
		' Only the button that becomes checked reloads the list. Unchecking the other two raises
		' their handlers with Checked False, and those do nothing, so CaricaDcBItem runs once per
		' switch.
		If eventSender.Checked Then
			Option1_1.Checked = False
			Option1_2.Checked = False
			Call CaricaDcBItem()
		End If
	End Sub
	Private Sub Option1_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1_1.CheckedChanged
		If eventSender.Checked Then
			Option1_0.Checked = False
			Option1_2.Checked = False
            CaricaDcBItem()
        End If
    End Sub
	Private Sub Option1_2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1_2.CheckedChanged
		If eventSender.Checked Then
			Option1_0.Checked = False
			Option1_1.Checked = False
			Call CaricaDcBItem()
		End If
	End Sub
	Private Sub StartDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartDate.Enter
		With StartDate
			' Selecting the whole text on entry lets typing replace the old date.
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub StartDate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StartDate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Key code 13 is Enter, and every other key passes through untouched.
		If KeyAscii = 13 Then
			If Not IsNt(StartDate.Text) Then
				Val_Data = StartDate.Text
				' Formatta_data works on Val_Data and valida, and both are read back right after
				' the call.
				Call Formatta_data(Val_Data, valida)
				If valida = False Then
					StartDate.SelectionStart = 0
					StartDate.SelectionLength = Len(StartDate.Text)
					StartDate.Focus()
				Else
					' A valid start date is copied into EndDate too, so the range defaults to a
					' single day.
					StartDate.Text = Val_Data
					EndDate.Text = Val_Data
				End If
				' LeggiTabella runs whether or not the date was valid, and focus then moves to
				' EndDate.
				Call LeggiTabella()
				EndDate.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub EndDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EndDate.Enter
		With EndDate
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub EndDate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EndDate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNt(EndDate.Text) Then
				Val_Data = EndDate.Text
				Call Formatta_data(Val_Data, valida)
				If valida = False Then
					EndDate.SelectionStart = 0
					EndDate.SelectionLength = Len(EndDate.Text)
					EndDate.Focus()
				Else
					EndDate.Text = Val_Data
					EndDate.Text = Val_Data
				End If
			End If
			' Here LeggiTabella runs on every Enter, including an empty box.
			Call LeggiTabella()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		With Data
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			
			If Not IsNt(Data.Text) Then
				Val_Data = Data.Text
				Call Formatta_data(Val_Data, valida)
				If valida = False Then
					Data.SelectionStart = 0
					Data.SelectionLength = Len(Data.Text)
					Data.Focus()
				Else
					Data.Text = Val_Data
					' The project comes from C_Progetto. ControllaDate gets the same date as both
					' ends, plus the site C_SedeAmm.
					Id_Progetto = C_Progetto
					If ControllaDate(CDate(Data.Text), CDate(Data.Text), Id_Progetto, C_SedeAmm) = False Then
						' On a rejected date the handler exits, so focus stays in Data and does
						' not move to Data_report.
						MsgBox(S_WrongDate)
						Data.Focus()
                        Exit Sub
                    End If

                End If
				Data_report.Focus()
			End If
		End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	Private Sub data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
		With Data_report
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNt(Data_report.Text) Then
				
				Val_Data = Data_report.Text
				Call Formatta_data(Val_Data, valida)
				If valida = False Then
					Data_report.SelectionStart = 0
					Data_report.SelectionLength = Len(Data_report.Text)
					Data_report.Focus()
				Else
					Data_report.Text = Val_Data
					
					Data_report.Text = Val_Data
					Id_Progetto = C_Progetto
					' From here to the end of the handler, runtime errors such as a failing CDate
					' are skipped instead of raised.
					On Error Resume Next
					' The range runs from Data to Data_report. It must pass ControllaDate twice,
					' once with the site C_SedeAmm and once without a site, and any failure stops
					' before focus moves on.
					If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), Id_Progetto, C_SedeAmm) = False Then
						MsgBox(S_WrongDate)
						Data_report.Focus()
                        Exit Sub
                    End If
					If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), Id_Progetto) = False Then
						MsgBox(S_WrongDate)
						Data_report.Focus()
						Exit Sub
					End If


                    ' A date outside the project's validity only shows a warning. The handler does
                    ' not exit, so focus still moves to DataFattura.
                    If DataValiditaProgetto(CDate(Data_report.Text), Id_Progetto) = False Then
                        MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                    End If
                End If
				DataFattura.Focus()
			End If
		End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
		
		' SelectedValue is Nothing when no item is chosen, and then none of the shared state is
		' touched.
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub

        C_fornitoreCp = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        ' The badge test reads C_contoCp as it stands before this selection's lookup updates it.
        If F_UsaBadge(C_contoCp) = True Then
            N_BadgeCp = F_Badge(C_fornitoreCp)
            Command5.Focus()
            Exit Sub
        Else
            If Not IsNt(C_fornitoreCp) Then
                sql = "SELECT tipoanagrafica.IdTipoAnagrafica,"
                sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
                sql = sql & vbCrLf & " tipoanagrafica.IDConto, "
                sql = sql & vbCrLf & " tipoanagrafica.idconto1, "
                sql = sql & vbCrLf & " contatti.IdContatto "
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " contatti "
                sql = sql & vbCrLf & " INNER JOIN tipoanagrafica "
                sql = sql & vbCrLf & " ON contatti.IdTipoAnagrafica = "
                sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica  "
                sql = sql & vbCrLf & " where idcontatto = "
                ' The contact id is added unquoted. For example, contact 12 ends the query with
                ' "where idcontatto = 12".
                sql = sql & C_fornitoreCp

                rrcd21.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' idconto becomes the contact's account and idconto1 its group, both taken from
                ' the first row of the result.
                C_contoCp = rrcd21.Fields("idconto").Value
                C_IdgruppoCp = rrcd21.Fields("idconto1").Value

                ' rrcd21 is shared, so it is closed here to let the next lookup open it again.
                rrcd21.Close()
                Command5.Focus()
            End If
        End If

    End Sub
	
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		' The key code is compared with the Keys values, so only Return (13) and Tab (9) go on.
		If Asc(e.KeyChar) <> System.Windows.Forms.Keys.Return And Asc(e.KeyChar) <> System.Windows.Forms.Keys.Tab Then
			Exit Sub
		End If

        ' Repeats the lookup for keyboard users, using the C_fornitoreCp left by the last
        ' committed selection.
        If Not IsNt(C_fornitoreCp) Then
            If F_UsaBadge(C_contoCp) = True Then
                N_BadgeCp = F_Badge(C_fornitoreCp)
                Command5.Focus()
                Exit Sub
            End If


            sql = "SELECT tipoanagrafica.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
            sql = sql & vbCrLf & " tipoanagrafica.IDConto, "
            sql = sql & vbCrLf & " tipoanagrafica.idconto1, "
            sql = sql & vbCrLf & " contatti.IdContatto "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " contatti "
            sql = sql & vbCrLf & " INNER JOIN tipoanagrafica "
            sql = sql & vbCrLf & " ON contatti.IdTipoAnagrafica = "
            sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica  "
            sql = sql & vbCrLf & " where idcontatto = "
            sql = sql & C_fornitoreCp

            rrcd21.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            C_contoCp = rrcd21.Fields("idconto").Value
            C_IdgruppoCp = rrcd21.Fields("idconto1").Value

            rrcd21.Close()
        End If

    End Sub
	
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		
        C_fornitore = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        ' C_Conto is set to 0 when IsNt rejects it, so F_UsaBadge always gets a number.
        If IsNt(C_Conto) Then
            C_Conto = 0
        End If
        ' When the account uses badges, only N_Badge is fetched, and the account lookup and
        ' Description enabling below are skipped.
        If F_UsaBadge(C_Conto) = True Then
            N_Badge = F_Badge(C_fornitore)
            Description.Focus()
            Exit Sub
        End If


        If Not IsNt(C_fornitore) Then

            sql = "SELECT tipoanagrafica.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
            sql = sql & vbCrLf & " tipoanagrafica.IDConto, "
            sql = sql & vbCrLf & " tipoanagrafica.idconto1, "
            sql = sql & vbCrLf & " contatti.IdContatto "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " contatti "
            sql = sql & vbCrLf & " INNER JOIN tipoanagrafica "
            sql = sql & vbCrLf & " ON contatti.IdTipoAnagrafica = "
            sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica  "
            sql = sql & vbCrLf & " where idcontatto = "
            sql = sql & C_fornitore

            rrcd21.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            C_Conto = rrcd21.Fields("idconto").Value
            C_IdGruppo = rrcd21.Fields("idconto1").Value

            ' DCBItem shows the account's nomeconto and contoreport joined by a space, read
            ' through CaricaValore for the new C_Conto.
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

            rrcd21.Close()
            ' Description is enabled only once a contact has been resolved or cleared.
            Description.Enabled = True
            Description.Focus()

        ElseIf Not IsNt(C_fornitore) And IsNt(C_Conto) Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_fornitore
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd21.EOF Then
                C_Conto = rrcd21.Fields("idconto").Value
                C_IdGruppo = rrcd21.Fields("idconto1").Value
                Close_rrcd()
                TblInput = "select * from Conti where idconto = "
                TblInput = TblInput & C_Conto
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                C_Progetto = rrcd0.Fields("idprogetto").Value
                ' S_budget is reset to 0 first, so an account whose Idmastro is not 4 shows zero
                ' and not an earlier figure.
                S_budget.Text = 0

                If rrcd0.Fields("Idmastro").Value = 4 Then
                    S_budget.Text = FormatNumber(Valore_budget(rrcd0.Fields("idprogetto").Value, rrcd0.Fields("idconto").Value), 2)
                End If

                If Not IsNt(C_fornitore) Then
                    ' With a supplier set, the spent amount is read by supplier alone. Otherwise
                    ' it is read by account and project.
                    Saldo1.Text = FormatNumber(Speso_budget(C_fornitore, 0, 0, 0, 0), 2)
                ElseIf Not IsNt(C_Progetto) Then
                    Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_Progetto, 0, 0), 2)
                End If


                rrcd0.Close()

                If Not IsNt(C_Conto) Then
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If

                Description.Enabled = True
                Description.Focus()
            End If
            rrcd21.Close()
        Else
            Call Close_rrcd()
            ' With no usable contact, C_fornitore is reset to 0 before Description is enabled, so
            ' later steps see a zero supplier.
            C_fornitore = 0
            Description.Enabled = True
            Description.Focus()
        End If
    End Sub
End Class
