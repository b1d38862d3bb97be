' Handles the keyboard and focus events of the budget form's percentage fields and its
' exchange-rate field. QuotaForfait writes its percentage to the contiforfait row of the current
' account C_Conto, or deletes that row when the field is emptied. QuotaTerzi, QuotaOng and
' QuotaAltri reload the figures with Leggi_bilancio and Calcola_totali on entry, tidy their text
' on Enter or Tab, and save it through Salvataggio on leave. RateOfExchange stores TassoBudget for
' project C_Progetto and then rebuilds every Budget column of this machine's TmpRevision table by
' dividing the matching Expenses column by the rate. All handlers share the form-level
' ImportoConVirgola buffer, the rrcd1 recordset and the cn connection, so rrcd1 must be closed
' before another handler opens it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Gestione_budget
    Inherits System.Windows.Forms.Form

    Private Sub QuotaForfait_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaForfait.KeyPress
		' Only Enter (13) and Tab (9) are acted on; setting Handled stops the key from reaching
		' the text box.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If ((KeyAscii = 13) Or (KeyAscii = 9)) Then
			eventArgs.Handled = True

			If Not IsNothing.IsNt(QuotaForfait.Text) Then
				
				ImportoConVirgola = QuotaForfait.Text
				ControllaVirgola(ImportoConVirgola)
				' Text that is still not numeric is reset to "0,00" and the handler exits before
				' any database write or focus move.
				If Not IsNumeric(ImportoConVirgola) Then QuotaForfait.Text = "0,00" : Exit Sub
				
				QuotaForfait.Text = FormatNumber(ImportoConVirgola, 2)
				
				' Values above 100 are reset but still saved, so typing 150 stores 0 for the
				' account.
				If CDbl(QuotaForfait.Text) > 100 Then
					QuotaForfait.Text = "0,00"
				End If
				
				' The first row found for the account is updated in place; a row is added only
				' when none exists.
				rrcd1.Open("select * from contiforfait where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd1.EOF Then
					rrcd1.MoveFirst()
				Else
					rrcd1.AddNew()
				End If
				
				rrcd1("idconto").Value = C_Conto
				rrcd1("quotaForfait").Value = CDbl(QuotaForfait.Text)
				
				rrcd1.Update()
				rrcd1.Close()
			Else
				' An empty field deletes the account's row, and the delete runs only when the
				' lookup found one.
				If Not IsNothing.IsNt(C_Conto) Then
					rrcd20.Open("select * from contiforfait where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					If Not rrcd20.EOF Then
						rrcd20.Close()
						EseguiSqlComm("delete from contiforfait where idconto = " & C_Conto)
					Else
						rrcd20.Close()
					End If
				End If
			End If

			' Focus goes to the first editable budget cell in the order 1_1, 2_1, 1_2, 2_2 and so
			' on up to 2_6, falling back to QuotaTerzi; errors from Focus are ignored.
			On Error Resume Next
			If Not Budget_1_1.ReadOnly Then Budget_1_1.Focus() : Exit Sub
			If Not Budget_2_1.ReadOnly Then Budget_2_1.Focus() : Exit Sub
			If Not Budget_1_2.ReadOnly Then Budget_1_2.Focus() : Exit Sub
			If Not Budget_2_2.ReadOnly Then Budget_2_2.Focus() : Exit Sub
			If Not Budget_1_3.ReadOnly Then Budget_1_3.Focus() : Exit Sub
			If Not Budget_2_3.ReadOnly Then Budget_2_3.Focus() : Exit Sub
			If Not Budget_1_4.ReadOnly Then Budget_1_4.Focus() : Exit Sub
			If Not Budget_2_4.ReadOnly Then Budget_2_4.Focus() : Exit Sub
			If Not Budget_1_5.ReadOnly Then Budget_1_5.Focus() : Exit Sub
			If Not Budget_2_5.ReadOnly Then Budget_2_5.Focus() : Exit Sub
			If Not Budget_1_6.ReadOnly Then Budget_1_6.Focus() : Exit Sub
			If Not Budget_2_6.ReadOnly Then Budget_2_6.Focus() : Exit Sub
			QuotaTerzi.Focus()
			
		End If
	End Sub
	
	Private Sub QuotaOng_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaOng.Enter
		With QuotaOng
			
			On Error Resume Next
			' The figures are reloaded and the totals recomputed before the whole text is
			' selected, so the user types over a current value.
			Leggi_bilancio()
			Calcola_totali()
			
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub QuotaOng_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaOng.Leave
		If IsNumeric(QuotaOng.Text) Then
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			' The raw text is saved before it is formatted; non-numeric text is only reset to
			' "0,00" and is not saved.
			Call Salvataggio("QuotaOng", (QuotaOng.Text))
			QuotaOng.Text = FormatNumber(QuotaOng.Text, 2)
			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			QuotaOng.Text = "0,00"
		End If
	End Sub
	
	Private Sub QuotaOng_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaOng.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		On Error Resume Next
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			' This handler only tidies the text; the save happens in QuotaOng_Leave, which runs
			' when focus moves on to QuotaAltri.
			ImportoConVirgola = QuotaOng.Text
			ControllaVirgola(ImportoConVirgola)
			
			QuotaOng.Text = FormatNumber(ImportoConVirgola, 2)
			
			QuotaAltri.Focus()
			
		End If
	End Sub
	
	Private Sub QuotaAltri_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAltri.Enter
		With QuotaAltri
			
			On Error Resume Next
			Call Leggi_bilancio()
			Call Calcola_totali()
			
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub QuotaAltri_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAltri.Leave
		If IsNumeric(QuotaAltri.Text) Then
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			Call Salvataggio("QuotaAltri", (QuotaAltri.Text))
			QuotaAltri.Text = FormatNumber(QuotaAltri.Text, 2)
			Call Calcola_totali()
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			QuotaAltri.Text = "0,00"
		End If
		
		' The total is checked after the save and the message is only a warning: nothing is
		' reverted.
		If CDbl(QuoteTotali.Text) > 100 Then
			MsgBox(S_WarnWrongPercent)
		Else
			
		End If
		
	End Sub
	
	Private Sub QuotaAltri_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaAltri.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		On Error Resume Next
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True

			ImportoConVirgola = QuotaAltri.Text
			ControllaVirgola(ImportoConVirgola)

			QuotaAltri.Text = FormatNumber(ImportoConVirgola, 2)
			
			' Enter in QuotaAltri ends the QuotaTerzi, QuotaOng, QuotaAltri chain by moving to the
			' grid.
			DataGrid1.Focus()

		End If
	End Sub
	
	Private Sub QuotaTerzi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaTerzi.Enter
		With QuotaTerzi
			
			On Error Resume Next
			Call Leggi_bilancio()
			Call Calcola_totali()
			
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub QuotaTerzi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaTerzi.Leave
		If IsNumeric(QuotaTerzi.Text) Then
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			Call Salvataggio("QuotaTerzi", (QuotaTerzi.Text))
			QuotaTerzi.Text = FormatNumber(QuotaTerzi.Text, 2)
			Call Calcola_totali()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			QuotaTerzi.Text = "0,00"
		End If
	End Sub
	
	Private Sub QuotaTerzi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaTerzi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		On Error Resume Next
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			ImportoConVirgola = QuotaTerzi.Text
			ControllaVirgola(ImportoConVirgola)
			
			QuotaTerzi.Text = FormatNumber(ImportoConVirgola, 2)
			
			' Focus moves from QuotaTerzi to QuotaOng, which fires QuotaTerzi_Leave and saves the
			' value.
			QuotaOng.Focus()
			
		End If
	End Sub
	
	Private Sub RateOfExchange_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RateOfExchange.Enter
		With RateOfExchange
			
		End With
		
		With RateOfExchange
			
			' The whole rate is selected on entry so that a new value replaces it.
			.Select(0, Len(.Text))
			
		End With
	End Sub
	
	Private Sub RateOfExchange_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RateOfExchange.KeyPress
		' Divisor applied to every Expenses value of the temporary table.
		Dim i As Double
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(RateOfExchange.Text) = True Then

                On Error Resume Next
                ' Answering No leaves the rate and the budget lines unchanged.
                If MsgBox(S_Salvo, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    ImportoConVirgola = RateOfExchange.Text
                    ControllaVirgola(ImportoConVirgola)

                    ' The rate is kept to four decimals, and this formatted text is what gets
                    ' stored in TassoBudget.
                    RateOfExchange.Text = FormatNumber(ImportoConVirgola, 4)
                    sql = "select * from progettitermine  "
                    sql = sql & vbCrLf & "  where id = " & C_Progetto

                    ' From here any runtime error jumps to ErrHand, which shows the error, closes
                    ' the recordset and recomputes the totals; rows already updated in the loop
                    ' keep their new values.
                    On Error GoTo ErrHand
                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' A project with no row gets one with IdStato from F_StatoSede for the current
                    ' seat, idprogettoprincipale 0 and Rendiconto 30.
                    If rrcd1.EOF Then
                        rrcd1.AddNew()
                        rrcd1("id").Value = C_Progetto

                        rrcd1("IdStato").Value = F_StatoSede(Id_SedeGlobale)
                        rrcd1("idprogettoprincipale").Value = 0
                        rrcd1("Rendiconto").Value = 30
                    End If

                    rrcd1("TassoBudget").Value = RateOfExchange.Text
                    rrcd1.Update()
                    rrcd1.Close()

                    ' The rate is already saved at this point; the budget lines are recalculated
                    ' only when C_Valuta is set and is not 1001, and the rate text is not empty.
                    If C_Valuta = 1001 Then Exit Sub
                    If IsNothing.IsNt(C_Valuta) Then Exit Sub

                    If IsNothing.IsNt(RateOfExchange.Text) Then Exit Sub
                    ' Example: a rate of 1,5 turns an expense of 300 into a budget of 200,00, and
                    ' 100 with a rate of 3 gives 33,33.
                    i = CDbl(RateOfExchange.Text) + 0

                    With rrcd1
                        ' The table name carries the NomePc suffix, so each machine rewrites only
                        ' its own temporary rows, and every row is processed.
                        .Open("Select * from TmpRevision" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        Do Until .EOF

                            ' BudgetApproved comes from BudgetProposal, and each Budget_r_c comes
                            ' from the Expenses_r_c with the same suffix, rounded to two decimals.
                            .Fields("BudgetApproved").Value = Math.Round((.Fields("BudgetProposal").Value / i), 2)
                            .Fields("Budget_1_1").Value = Math.Round((.Fields("Expenses_1_1").Value / i), 2)
                            .Fields("Budget_2_1").Value = Math.Round((.Fields("Expenses_2_1").Value / i), 2)
                            .Fields("Budget_1_2").Value = Math.Round((.Fields("Expenses_1_2").Value / i), 2)
                            .Fields("Budget_2_2").Value = Math.Round((.Fields("Expenses_2_2").Value / i), 2)
                            .Fields("Budget_1_3").Value = Math.Round((.Fields("Expenses_1_3").Value / i), 2)
                            .Fields("Budget_2_3").Value = Math.Round((.Fields("Expenses_2_3").Value / i), 2)
                            .Fields("Budget_1_4").Value = Math.Round((.Fields("Expenses_1_4").Value / i), 2)
                            .Fields("Budget_2_4").Value = Math.Round((.Fields("Expenses_2_4").Value / i), 2)
                            .Fields("Budget_1_5").Value = Math.Round((.Fields("Expenses_1_5").Value / i), 2)
                            .Fields("Budget_2_5").Value = Math.Round((.Fields("Expenses_2_5").Value / i), 2)
                            .Fields("Budget_1_6").Value = Math.Round((.Fields("Expenses_1_6").Value / i), 2)
                            .Fields("Budget_2_6").Value = Math.Round((.Fields("Expenses_2_6").Value / i), 2)
                            .Update()
                            .MoveNext()
                        Loop
                        .Close()
                    End With
                    ' The totals are recomputed from the rewritten rows.
                    Calcola_totali()
                Else
                    Exit Sub

                End If
            End If
        End If
        Exit Sub
' CancelUpdate drops the pending change on the failing row so that Close does not fail, and the
' totals are recomputed whether or not the loop finished.
ErrHand:
        MsgBox(Err.Description)
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Calcola_totali()
    End Sub
End Class
