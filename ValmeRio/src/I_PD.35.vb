' Handles keyboard entry on the contribution and tax fields of a pay-envelope form. Confirming a
' field normalizes its number and recomputes the amounts that depend on it, then moves focus along
' a fixed path: quota, employee share, employer share, and so on through six IRPEF code/amount
' pairs numbered 0 to 5. The handlers share state kept elsewhere in the class: the scratch value
' ImportoConVirgola, the sql string and recordset rrcd0, and the PD_IPDC_Irpef0..5 codes. Entering
' an employee-share box also rewrites percentualeprogetto in every row of Tabella_Buste, then
' refreshes the totals and the grid.
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Tab (9) fills a blank INPS or INAIL quota with 1 and leaves focus on this box. Enter also
	''' splits TotaleInps into the employee share (total × quota) and the employer share (the
	''' remainder), then moves to BPInpsDipendente.
	''' </summary>
	Private Sub QuotaInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaInps.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 9 Then
			
			' Both quotas get the default, not only this one, so the INAIL split can later
			' multiply a number.
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(QuotaInps.Text) Then QuotaInps.Text = 1
			
			QuotaInps.Focus()
		ElseIf KeyAscii = Keys.Return Then 
			eventArgs.Handled = True
			
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(QuotaInps.Text) Then QuotaInps.Text = 1
			
			' The value left in the shared ImportoConVirgola after ControllaVirgola is what gets
			' formatted, here to four decimals because it is a multiplier.
			ImportoConVirgola = QuotaInps.Text
			ControllaVirgola(ImportoConVirgola)
			QuotaInps.Text = FormatNumber(ImportoConVirgola, 4)
			
			' Example: TotaleInps 1000 and quota 0,3 give 300 for the employee. The employer part
			' is then 1000 − 300 = 700. Because it is taken from the rounded employee share, the
			' two parts add back to the total.
			BPInpsDipendente.Text = System.Math.Round((CDbl(TotaleInps.Text) + 0) * (CDbl(QuotaInps.Text) + 0), 2)
			BPInpsDatore.Text = System.Math.Round(CDbl(TotaleInps.Text) + 0 - (CDbl(BPInpsDipendente.Text) + 0), 2)
			
			BPInpsDipendente.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry lets a typed value replace the old one. The other Enter
	''' handlers below do the same for their boxes.
	''' </summary>
	Private Sub QuotaInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaInail.Enter
		With QuotaInail
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Only Enter is handled here; Tab keeps its normal behaviour. The INAIL split follows the same
	''' rule as the INPS one and leaves focus on BPInailDipendente.
	''' </summary>
	Private Sub QuotaInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaInail.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = Keys.Return Then
			eventArgs.Handled = True
			
			' Both quotas are defaulted to 1 when blank, as in the INPS handler.
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(QuotaInps.Text) Then QuotaInps.Text = 1
			
			If Not IsNothing.IsNt(QuotaInail.Text) Then
				ImportoConVirgola = QuotaInail.Text
				ControllaVirgola(ImportoConVirgola)
				QuotaInail.Text = FormatNumber(ImportoConVirgola, 4)
			Else
				QuotaInail.Text = "1,0000"
			End If
			
			' Example: TotaleInail 200 and quota 0,25 give 50 for the employee and 150 for the
			' employer.
			BPInailDipendente.Text = System.Math.Round((CDbl(TotaleInail.Text) + 0) * (CDbl(QuotaInail.Text) + 0), 2)
			BPInailDatore.Text = System.Math.Round(CDbl(TotaleInail.Text) + 0 - (CDbl(BPInailDipendente.Text) + 0), 2)
			BPInailDipendente.Focus()
			
			KeyAscii = 0
		End If
	End Sub
	
	Private Sub BPAltriFondiDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPAltriFondiDatore.Enter
		With BPAltriFondiDatore
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter and Tab both confirm. Text that is not numeric ends the handler with nothing
	''' recomputed and focus unchanged. A valid amount is formatted to two decimals and passed to
	''' BPCalcola_AltriFondi_Totale_1, then focus moves to the first IRPEF code combo.
	''' </summary>
	Private Sub BPAltriFondiDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPAltriFondiDatore.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If Not IsNumeric(BPAltriFondiDatore.Text) Then Exit Sub
			
			ImportoConVirgola = BPAltriFondiDatore.Text
			ControllaVirgola(ImportoConVirgola)
			BPAltriFondiDatore.Text = FormatNumber(ImportoConVirgola, 2)
			
			BPCalcola_AltriFondi_Totale_1()
			
			BPDCIrpef0.Focus()
		End If
	End Sub
	
	
	''' <summary>
	''' On entry, the handler refreshes the envelope totals and selects the text. It then
	''' recalculates percentualeprogetto in Tabella_Buste against the current gross, and finally
	''' refreshes the emolument total and resizes BPDataGrid1.
	''' </summary>
	Private Sub BPAltriFondiDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPAltriFondiDipendente.Enter
		Dim strc As String
		
		BPTotale_busta()
		
		
		
		With BPAltriFondiDipendente
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
		strc = S_C_sql
		
		' The query reads the whole table, with no filter, using the connection string held in
		' S_C_sql.
		sql = "Select * FROM " & Tabella_Buste
		rrcd0.Open(sql, strc, 3, 2)
		' The trap is set after Open, so a failure to open reaches the caller directly. Errors
		' while walking or updating rows go to ChiudiRrcd0, which closes the recordset.
		On Error GoTo ChiudiRrcd0
		
		If rrcd0.EOF Then
		Else
			rrcd0.MoveFirst()
			' Each row's percentualeprogetto becomes its share of the gross pay: Eurodepositi ×
			' 100 / gross. Example: 500 on a gross of 2000 gives 25. Rows are left unchanged while
			' the gross field is empty or zero.
			Do While Not rrcd0.EOF()
				
				If Not IsNothing.IsNt(BPEmolumentolordo.Text) AndAlso CDbl(BPEmolumentolordo.Text) <> 0 Then
					rrcd0.Fields("percentualeprogetto").Value = (rrcd0.Fields("Eurodepositi").Value * 100) / CDbl(BPEmolumentolordo.Text)
					rrcd0.Update()
				End If
				rrcd0.MoveNext()
			Loop 
		End If
		
		' The trap is cleared before Close so that a normal close is not routed into the handler.
		On Error GoTo 0
		rrcd0.Close()
		
		BPSt_TotaleEmolumento()
		
		' Any error from the grid resize is ignored. Exit Sub keeps the normal path from falling
		' into the handler label.
		On Error Resume Next 
		BTRidimensiona(BPDataGrid1)
		Exit Sub
ChiudiRrcd0:
		' The exception is captured before any other call can reset Err. A pending edit (EditMode
		' non-zero) is cancelled, the recordset is closed, and the original error is rethrown.
		Dim erroreRrcd0 As Exception = Err.GetException()
		If rrcd0.EditMode <> 0 Then rrcd0.CancelUpdate()
		rrcd0.Close()
		Throw erroreRrcd0
		
	End Sub
	
	''' <summary>
	''' A non-numeric employee amount becomes 0,00 instead of blocking. The employer amount is then
	''' the total minus the employee part. Example: a total of 150 with an employee part of 40 gives
	''' 110. Focus then moves on to BPAltriFondiDatore.
	''' </summary>
	Private Sub BPAltriFondiDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPAltriFondiDipendente.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If (Not IsNumeric(BPAltriFondiDipendente.Text)) Then
				BPAltriFondiDipendente.Text = FormatNumber(0, 2) 'UPB-2009-02-06
			Else
				ImportoConVirgola = BPAltriFondiDipendente.Text
				ControllaVirgola(ImportoConVirgola)
				BPAltriFondiDipendente.Text = FormatNumber(ImportoConVirgola, 2)
			End If

            ' These blank guards make sure CDbl gets a number. The "0,00" literal reads as zero
            ' under a culture that uses the comma as its decimal separator.
            If IsNothing.IsNt(BPTotaleAltriFondi.Text) Then BPTotaleAltriFondi.Text = "0,00"
            If IsNothing.IsNt(BPAltriFondiDipendente.Text) Then BPAltriFondiDipendente.Text = "0,00"

            BPAltriFondiDatore.Text = System.Math.Round(CDbl(BPTotaleAltriFondi.Text) + 0 - (CDbl(BPAltriFondiDipendente.Text) + 0), 2)
			
            ' The envelope totals are recomputed after the employer amount changes, so they
            ' include the new split.
            BPTotale_busta()

            BPAltriFondiDatore.Focus()
        End If
	End Sub
	
	Private Sub BPInpsDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPInpsDatore.Enter
        ' If either text is not numeric, the assignment is skipped and the old employer value
        ' stays. The selection still runs because errors resume.
        On Error Resume Next
        BPInpsDatore.Text = FormatNumber(System.Math.Round(CDbl(TotaleInps.Text) + 0 - (CDbl(BPInpsDipendente.Text) + 0), 2), 2)
		
		With BPInpsDatore
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Tab just moves on to BPEmolumentolordo, with no check or reformat. Enter validates and
	''' formats the amount, recomputes via BPCalcola_inps_Totale_1, and moves to BPImponibileInail.
	''' Non-numeric text leaves everything as it is.
	''' </summary>
	Private Sub BPInpsDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPInpsDatore.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 9 Then
			eventArgs.Handled = True
			BPEmolumentolordo.Focus()
		ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then 
			eventArgs.Handled = True
			If Not IsNumeric(BPInpsDatore.Text) Then Exit Sub
			
			ImportoConVirgola = BPInpsDatore.Text
			ControllaVirgola(ImportoConVirgola)
			BPInpsDatore.Text = FormatNumber(ImportoConVirgola, 2)
			
			BPCalcola_inps_Totale_1()
			
			BPImponibileInail.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Same percentage recalculation as in BPAltriFondiDipendente_Enter. Here the trap is armed
	''' only inside the non-empty branch, so errors from Open or the EOF test propagate without
	''' closing the recordset through the handler.
	''' </summary>
	Private Sub BPInpsDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPInpsDipendente.Enter
		Dim strc As String
		
		BPTotale_busta()
		
		With BPInpsDipendente
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
		strc = S_C_sql
		
		sql = "Select * FROM " & Tabella_Buste
		rrcd0.Open(sql, strc, 3, 2)
		
		If rrcd0.EOF Then
		Else
			' The handler from here on cancels any pending edit and closes rrcd0 before
			' rethrowing.
			On Error GoTo ChiudiRrcd0
			rrcd0.MoveFirst()
			Do While Not rrcd0.EOF()
				If Not IsNothing.IsNt(BPEmolumentolordo.Text) AndAlso CDbl(BPEmolumentolordo.Text) <> 0 Then
					rrcd0.Fields("percentualeprogetto").Value = (rrcd0.Fields("Eurodepositi").Value * 100) / CDbl(BPEmolumentolordo.Text)
					rrcd0.Update()
				End If
				rrcd0.MoveNext()
			Loop 
		End If
		On Error GoTo 0
		
		rrcd0.Close()
		
		BPSt_TotaleEmolumento()
		
		On Error Resume Next 
		BTRidimensiona(BPDataGrid1)
		
		' The text is selected again after the grid resize, which runs after the first selection.
		With BPInpsDipendente
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		Exit Sub
ChiudiRrcd0:
		Dim erroreRrcd0 As Exception = Err.GetException()
		If rrcd0.EditMode <> 0 Then rrcd0.CancelUpdate()
		rrcd0.Close()
		Throw erroreRrcd0
	End Sub
	
	''' <summary>
	''' The order matters. The amount is normalized first, then BPCalcola_inps_Totale runs, then
	''' BPTotale_busta. Only after that is the employer share derived from TotaleInps, so it uses
	''' the total as those calls leave it.
	''' </summary>
	Private Sub BPInpsDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPInpsDipendente.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
			eventArgs.Handled = True

            ' A non-numeric entry becomes 0,00, so the subtraction below always has a number for
            ' the employee part.
            If (Not IsNumeric(BPInpsDipendente.Text)) Then
                BPInpsDipendente.Text = FormatNumber(0, 2) 'UPB-2009-02-06
            Else
                'Controllo e formatto l'importo INPS
                ImportoConVirgola = BPInpsDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                BPInpsDipendente.Text = FormatNumber(ImportoConVirgola, 2)
            End If

            BPCalcola_inps_Totale()

            If IsNothing.IsNt(BPImponibileInps.Text) Then BPImponibileInps.Text = "0,00"
            If IsNothing.IsNt(BPInpsDipendente.Text) Then BPInpsDipendente.Text = "0,00"

            BPTotale_busta()

            ' Example: TotaleInps 1000 and employee 300 give "700,00", formatted to two decimals.
            BPInpsDatore.Text = FormatNumber(System.Math.Round(CDbl(TotaleInps.Text) + 0 - (CDbl(BPInpsDipendente.Text) + 0), 2), 2)

            BPInpsDatore.Focus()
		End If
	End Sub
	
	''' <summary>
	''' The whole combo text is selected so typing replaces the shown code.
	''' </summary>
	Private Sub BPDCIrpef0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef0.Enter
		With BPDCIrpef0
			BPDCIrpef0.Select(0, Len(BPDCIrpef0.Text))
		End With
	End Sub
	
	''' <summary>
	''' Only a real selection is stored. The value goes into PD_IPDC_Irpef0, the combo shows the
	''' item's display text, and IRPEF slot 0 is saved before focus moves to its amount.
	''' </summary>
	Private Sub BPDCIrpef0_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef0.SelectionChangeCommitted
		If BPDCIrpef0.SelectedValue Is Nothing Then Exit Sub
		
		PD_IPDC_Irpef0 = BPDCIrpef0.SelectedValue
		
		BPDCIrpef0.Text = BPDCIrpef0.GetItemText(BPDCIrpef0.SelectedItem)
		
		BPSalvataggioIrpefTemp(0)
		
		BPImpIrpef0.Focus()
		
	End Sub
	
    ''' <summary>
    ''' If a code is held for slot 0, Enter or Tab saves it and moves to its amount. Without a code,
    ''' the amount is zeroed, saved, and focus jumps to BPAccontiInB, skipping the remaining IRPEF
    ''' rows.
    ''' </summary>
    Private Sub BPDCIrpef0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef0.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(PD_IPDC_Irpef0) Then
                BPSalvataggioIrpefTemp(0)
                BPImpIrpef0.Focus()
            Else
                BPImpIrpef0.Text = "0,00"
                BPSalvataggioIrpefTemp(0)
                BPAccontiInB.Focus()
            End If
        End If
    End Sub

    Private Sub BPImpIrpef0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef0.Enter
		With BPImpIrpef0
			.Select(0, Len(.Text))
		End With
	End Sub
	
    ''' <summary>
    ''' A non-numeric amount is stored as 0,00. The slot is saved before BPTotale_busta, so the
    ''' totals include the new amount. Focus then moves to the next code combo.
    ''' </summary>
    Private Sub BPImpIrpef0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPImpIrpef0.Text) Then
                ' From here to the end of this handler, errors are skipped. In this slot only, a
                ' failing ControllaVirgola or FormatNumber leaves the text as typed.
                On Error Resume Next
                ImportoConVirgola = BPImpIrpef0.Text
                ControllaVirgola(ImportoConVirgola)
                BPImpIrpef0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef0.Text = "0,00"
            End If
            ' The slot index passed to BPSalvataggioIrpefTemp must match the row number. Each
            ' IRPEF handler uses its own index, 0 to 5.
            BPSalvataggioIrpefTemp(0)
            BPTotale_busta()
            BPDCIrpef1.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub BPDCIrpef1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef1.Enter
		With BPDCIrpef1
			BPDCIrpef1.Select(0, Len(BPDCIrpef1.Text))
		End With
	End Sub
	
    ''' <summary>
    ''' Slot 1 follows the slot-0 pattern. It stores PD_IPDC_Irpef1, saves slot 1, and moves to
    ''' BPImpIrpef1.
    ''' </summary>
    Private Sub BPDCIrpef1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef1.SelectionChangeCommitted
        If BPDCIrpef1.SelectedValue Is Nothing Then Exit Sub

        PD_IPDC_Irpef1 = BPDCIrpef1.SelectedValue

        BPDCIrpef1.Text = BPDCIrpef1.GetItemText(BPDCIrpef1.SelectedItem)

        BPSalvataggioIrpefTemp(1)

        BPImpIrpef1.Focus()
    End Sub

    ''' <summary>
    ''' As for slot 0, a missing code zeroes amount 1 and leaves the IRPEF rows for BPAccontiInB.
    ''' </summary>
    Private Sub BPDCIrpef1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(PD_IPDC_Irpef1) Then
                BPSalvataggioIrpefTemp(1)
                BPImpIrpef1.Focus()
            Else
                BPImpIrpef1.Text = "0,00"
                BPSalvataggioIrpefTemp(1)
                BPAccontiInB.Focus()
            End If
        End If
    End Sub

    Private Sub BPImpIrpef1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef1.Enter
        With BPImpIrpef1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Unlike slot 0, no error trap is set here, so a failure in ControllaVirgola or FormatNumber
    ''' reaches the caller.
    ''' </summary>
    Private Sub BPImpIrpef1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPImpIrpef1.Text) Then
                ImportoConVirgola = BPImpIrpef1.Text
                ControllaVirgola(ImportoConVirgola)
                BPImpIrpef1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef1.Text = "0,00"
            End If
            BPSalvataggioIrpefTemp(1)
            BPTotale_busta()
            ' Each amount hands focus to the next row's code combo, so rows are filled in order 0
            ' to 5.
            BPDCIrpef2.Focus()
        End If
    End Sub

    Private Sub BPDCIrpef2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef2.Enter
        With BPDCIrpef2
            BPDCIrpef2.Select(0, Len(BPDCIrpef2.Text))
        End With
    End Sub

    ''' <summary>
    ''' Slot 2 stores PD_IPDC_Irpef2 and saves index 2 before moving to its amount.
    ''' </summary>
    Private Sub BPDCIrpef2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef2.SelectionChangeCommitted
        If BPDCIrpef2.SelectedValue Is Nothing Then Exit Sub

        PD_IPDC_Irpef2 = BPDCIrpef2.SelectedValue

        BPDCIrpef2.Text = BPDCIrpef2.GetItemText(BPDCIrpef2.SelectedItem)

        BPSalvataggioIrpefTemp(2)

        BPImpIrpef2.Focus()
    End Sub

    ''' <summary>
    ''' With no slot-2 code, amount 2 is saved as 0,00 and focus leaves the IRPEF rows.
    ''' </summary>
    Private Sub BPDCIrpef2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(PD_IPDC_Irpef2) Then
                BPSalvataggioIrpefTemp(2)
                BPImpIrpef2.Focus()
            Else
                BPImpIrpef2.Text = "0,00"
                BPSalvataggioIrpefTemp(2)
                BPAccontiInB.Focus()
            End If
        End If
    End Sub

    Private Sub BPImpIrpef2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef2.Enter
        With BPImpIrpef2
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same confirm rule as the other amounts, applied to slot 2. Focus then moves to BPDCIrpef3.
    ''' </summary>
    Private Sub BPImpIrpef2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPImpIrpef2.Text) Then
                ImportoConVirgola = BPImpIrpef2.Text
                ControllaVirgola(ImportoConVirgola)
                BPImpIrpef2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef2.Text = "0,00"
            End If
            BPSalvataggioIrpefTemp(2)
            BPTotale_busta()
            BPDCIrpef3.Focus()
        End If
    End Sub

    Private Sub BPDCIrpef3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef3.Enter
        With BPDCIrpef3
            BPDCIrpef3.Select(0, Len(BPDCIrpef3.Text))
        End With
    End Sub

    ''' <summary>
    ''' Slot 3 stores PD_IPDC_Irpef3 and saves index 3.
    ''' </summary>
    Private Sub BPDCIrpef3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef3.SelectionChangeCommitted
        If BPDCIrpef3.SelectedValue Is Nothing Then Exit Sub

        PD_IPDC_Irpef3 = BPDCIrpef3.SelectedValue

        BPDCIrpef3.Text = BPDCIrpef3.GetItemText(BPDCIrpef3.SelectedItem)

        BPSalvataggioIrpefTemp(3)

        BPImpIrpef3.Focus()
    End Sub

    ''' <summary>
    ''' With no slot-3 code, amount 3 is zeroed and focus goes to BPAccontiInB.
    ''' </summary>
    Private Sub BPDCIrpef3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(PD_IPDC_Irpef3) Then
                BPSalvataggioIrpefTemp(3)
                BPImpIrpef3.Focus()
            Else
                BPImpIrpef3.Text = "0,00"
                BPSalvataggioIrpefTemp(3)
                BPAccontiInB.Focus()
            End If
        End If
    End Sub

    Private Sub BPImpIrpef3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef3.Enter
        With BPImpIrpef3
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Slot 3 amount is normalized or zeroed, saved, and the totals are refreshed before moving to
    ''' BPDCIrpef4.
    ''' </summary>
    Private Sub BPImpIrpef3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPImpIrpef3.Text) Then
                ImportoConVirgola = BPImpIrpef3.Text
                ControllaVirgola(ImportoConVirgola)
                BPImpIrpef3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef3.Text = "0,00"
            End If
            BPSalvataggioIrpefTemp(3)
            BPTotale_busta()
            BPDCIrpef4.Focus()
        End If
    End Sub

    Private Sub BPDCIrpef4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef4.Enter
        With BPDCIrpef4
            BPDCIrpef4.Select(0, Len(BPDCIrpef4.Text))
        End With
    End Sub

    ''' <summary>
    ''' Slot 4 stores PD_IPDC_Irpef4, saves index 4, and moves to BPImpIrpef4.
    ''' </summary>
    Private Sub BPDCIrpef4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef4.SelectionChangeCommitted
        If BPDCIrpef4.SelectedValue Is Nothing Then Exit Sub

        PD_IPDC_Irpef4 = BPDCIrpef4.SelectedValue

        BPDCIrpef4.Text = BPDCIrpef4.GetItemText(BPDCIrpef4.SelectedItem)

        BPSalvataggioIrpefTemp(4)

        BPImpIrpef4.Focus()
    End Sub

    ''' <summary>
    ''' With no slot-4 code, amount 4 is zeroed, saved, and focus leaves the IRPEF rows.
    ''' </summary>
    Private Sub BPDCIrpef4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(PD_IPDC_Irpef4) Then
                BPSalvataggioIrpefTemp(4)
                BPImpIrpef4.Focus()
            Else
                BPImpIrpef4.Text = "0,00"
                BPSalvataggioIrpefTemp(4)
                BPAccontiInB.Focus()
            End If
        End If
    End Sub

    Private Sub BPImpIrpef4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef4.Enter
        With BPImpIrpef4
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Slot 4 amount is normalized or zeroed, saved, and the totals are refreshed before moving to
    ''' the last code combo, BPDCIrpef5.
    ''' </summary>
    Private Sub BPImpIrpef4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPImpIrpef4.Text) Then
                ImportoConVirgola = BPImpIrpef4.Text
                ControllaVirgola(ImportoConVirgola)
                BPImpIrpef4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef4.Text = "0,00"
            End If
            BPSalvataggioIrpefTemp(4)
            BPTotale_busta()
            BPDCIrpef5.Focus()
        End If
    End Sub

    Private Sub BPDCIrpef5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef5.Enter
        With BPDCIrpef5
            BPDCIrpef5.Select(0, Len(BPDCIrpef5.Text))
        End With
    End Sub

    ''' <summary>
    ''' Slot 5, the last row, stores PD_IPDC_Irpef5, saves index 5, and moves to BPImpIrpef5.
    ''' </summary>
    Private Sub BPDCIrpef5_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef5.SelectionChangeCommitted
        If BPDCIrpef5.SelectedValue Is Nothing Then Exit Sub

        PD_IPDC_Irpef5 = BPDCIrpef5.SelectedValue

        BPDCIrpef5.Text = BPDCIrpef5.GetItemText(BPDCIrpef5.SelectedItem)

        BPSalvataggioIrpefTemp(5)

        BPImpIrpef5.Focus()
    End Sub

End Class
