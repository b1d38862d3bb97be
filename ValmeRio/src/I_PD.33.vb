' A data-entry form's keyboard and selection handlers: each amount field is normalised to two
' decimals on Enter or Tab, and the running total is rebuilt by BPTotale_busta while focus is
' pushed along a fixed field order. Combo boxes for account, office and administrative office
' store their chosen ids in shared PD_ fields that later handlers read; the administrative office
' falls back to Id_SedeGlobale when it is unset. BPCommand2 checks those ids, saves through
' BPRegistra and empties the work tables, and BPCommand3 deletes one grid row.
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Enter (13) or Tab (9) accepts the value. A numeric entry passes through ImportoConVirgola
	''' and ControllaVirgola and is shown with two decimals. Anything else becomes 0 with two
	''' decimals, so "abc" turns into 0,00 or 0.00 depending on the regional settings. Focus then
	''' moves to BPArrPrecedente, and unlike the neighbouring amount fields this one does not
	''' recompute the total.
	''' </summary>
	Private Sub BPAltreTrattenute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPAltreTratt.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Marking the key handled stops the control from processing the character itself.
			eventArgs.Handled = True
            If IsNumeric(BPAltreTratt.Text) Then
                ImportoConVirgola = BPAltreTratt.Text
                Call ControllaVirgola(ImportoConVirgola)
                BPAltreTratt.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPAltreTratt.Text = FormatNumber(0, 2)
            End If
            BPArrPrecedente.Focus()
        End If
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry lets the next keystroke replace the old amount instead of
	''' adding to it.
	''' </summary>
	Private Sub BPArrAttuale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPArrAttuale.Enter
		With BPArrAttuale
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' This is the last amount in the chain. After formatting and recomputing the total it enables
	''' BPCommand2 and moves focus there, so confirming this field is what enables the save button
	''' in this file.
	''' </summary>
	Private Sub BPArrAttuale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPArrAttuale.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(BPArrAttuale.Text) Then
				ImportoConVirgola = BPArrAttuale.Text
				Call ControllaVirgola(ImportoConVirgola)
				BPArrAttuale.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				BPArrAttuale.Text = FormatNumber(0, 2)
			End If
			Call BPTotale_busta()
			BPCommand2.Enabled = True
			BPCommand2.Focus()
		End If
	End Sub
	
	Private Sub BPArrPrecedente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPArrPrecedente.Enter
		With BPArrPrecedente
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' This field uses the same normalisation as the other amounts, and the total is recomputed
	''' before focus moves on to BPArrAttuale.
	''' </summary>
	Private Sub BPArrPrecedente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPArrPrecedente.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            If IsNumeric(BPArrPrecedente.Text) Then
                ImportoConVirgola = BPArrPrecedente.Text
                Call ControllaVirgola(ImportoConVirgola)
                BPArrPrecedente.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPArrPrecedente.Text = FormatNumber(0, 2)
            End If
            Call BPTotale_busta()
            BPArrAttuale.Focus()
		End If
	End Sub

    ''' <summary>
    ''' Any change of choice refreshes the total and sends focus to the envelope date, the same path
    ''' as pressing Enter or Tab on the combo.
    ''' </summary>
    Private Sub BPCombo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPCombo1.SelectedIndexChanged
        BPTotale_busta()
        BPDatabusta.Focus()
    End Sub

    Private Sub BPCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPCombo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            BPTotale_busta()
            BPDatabusta.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Errors from resizing the grid are skipped, so entering the combo never fails on layout.
    ''' </summary>
    Private Sub BPDCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCBItem.Enter
        On Error Resume Next

        Call BTRidimensiona(BPDataGrid1)

    End Sub

    ''' <summary>
    ''' Committing an account stores its id as a Double in PD_ContoCp, which the Enter and F5
    ''' handlers later read. The back colour returns to the OLE system window colour
    ''' (&amp;H80000005), which clears the red mark set by the Tab check, and the deposit field is
    ''' unlocked. A null selection changes nothing.
    ''' </summary>
    Private Sub BPDCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPDCBItem.SelectionChangeCommitted
        If BPDCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        PD_ContoCp = CDbl(BPDCBItem.SelectedValue)
        BPDCBItem.Text = BPDCBItem.GetItemText(BPDCBItem.SelectedItem)
        BPDCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        BPEurodepositi.Enabled = True
        BPEurodepositi.ReadOnly = False
        BPEurodepositi.Focus()

    End Sub

    ''' <summary>
    ''' Tab and Enter act differently here. Tab runs Controlla_progetti_busteTmp for PD_ProgR. On
    ''' failure it shows the warning, paints the combo red (&amp;HFF is pure red in OLE BGR order)
    ''' and keeps focus on it; on success focus jumps to BPImponibileInps. Enter only unlocks
    ''' BPEurodepositi when an account id is already stored.
    ''' </summary>
    Private Sub BPDCBItem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCBItem.KeyPress
        If Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not Controlla_progetti_busteTmp(PD_ProgR) Then
                MsgBox(S_WarnCambiaBLinesPerProg, vbOKOnly)

                ' From here on, errors in this handler are skipped, so a failing grid resize still
                ' lets the combo be marked and refocused.
                On Error Resume Next

                Call BTRidimensiona(BPDataGrid1)

                BPDCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF)
                BPDCBItem.Enabled = True
                BPDCBItem.Focus()
            Else
                BPImponibileInps.Focus()
            End If

        ElseIf Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If Not IsNt(PD_ContoCp) Then
                BPEurodepositi.Enabled = True
                BPEurodepositi.ReadOnly = False
                BPEurodepositi.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shortcuts apply only without Shift. F5 rewrites the combo text from the conti table for the
    ''' stored account id, joining name and report code, then unlocks deposits. F9 skips straight to
    ''' BPImponibileInps.
    ''' </summary>
    Private Sub BPDCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPDCBItem.KeyUp
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F5
                If eventArgs.Shift = 0 Then
                    BPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
                    BPEurodepositi.Enabled = True
                    BPEurodepositi.ReadOnly = False
                    BPEurodepositi.Focus()
                End If
            Case System.Windows.Forms.Keys.F9
                If eventArgs.Shift = 0 Then
                    BPImponibileInps.Focus()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' This enforces the field order. Entering the project box with no envelope date or no report
    ''' date sends focus back to the first empty one, and its text is selected only when both dates
    ''' are filled.
    ''' </summary>
    Private Sub BPDcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDcProgetto.Enter
        If IsNt(BPDatabusta.Text) Then
            BPDatabusta.Focus()
        ElseIf IsNt(BPDataReport.Text) Then
            BPDataReport.Focus()
        Else
            With BPDcProgetto
                .Select(0, Len(BPDcProgetto.Text))
            End With
        End If
    End Sub
	
	''' <summary>
	''' Leaving BPCombo4 prepares the insert state and then resizes the grid, with any resize error
	''' ignored.
	''' </summary>
	Private Sub BPCombo4_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPCombo4.Leave
		Call BPPrepara_inserimento()
		'UPGRADE_WARNING: On Error Resume Next couldn't be converted to a Structured Exception Handling construct and may cause semantic change. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		On Error Resume Next
		Call BTRidimensiona(BPDataGrid1)
	End Sub
	
	
	''' <summary>
	''' The amount fields are chained in the order BPAccontiInB, BPAltreTratt, BPArrPrecedente,
	''' BPArrAttuale. This first one also recomputes the total before passing focus on.
	''' </summary>
	Private Sub BPAcconti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPAccontiInB.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(BPAccontiInB.Text) Then
				ImportoConVirgola = BPAccontiInB.Text
				Call ControllaVirgola(ImportoConVirgola)
				BPAccontiInB.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				BPAccontiInB.Text = FormatNumber(0, 2)
			End If
			Call BPTotale_busta()
			BPAltreTratt.Focus()
		End If
	End Sub
	
	''' <summary>
	''' With no contact chosen (PD_Contatto = 0), focus is sent to the contact picker, yet the
	''' select-all on BPCombo1 still runs afterwards.
	''' </summary>
	Private Sub BPCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPCombo1.Enter
		If PD_Contatto = 0 Then
			BPDcContatto.Focus()
		End If
		With BPCombo1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Once a contact is set, leaving BPCombo1 always continues at the date field, whatever control
	''' was clicked.
	''' </summary>
	Private Sub BPCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPCombo1.Leave
		If PD_Contatto > 0 Then
			BPDatabusta.Focus()
		End If
	End Sub

	
	''' <summary>
	''' Stores the chosen office id in PD_SedeCom and rebuilds the insert state. It defaults the
	''' administrative office to Id_SedeGlobale when none is set, and reloads that office's city
	''' from elencosedi on every call. UsaSedeAmm decides whether focus goes to the administrative
	''' office or straight to BPNrPr.
	''' </summary>
	Private Sub BPComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPComboSede.SelectionChangeCommitted
		If BPComboSede.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		PD_SedeCom = CDbl(BPComboSede.SelectedValue)
		BPComboSede.Text = BPComboSede.GetItemText(BPComboSede.SelectedItem)
		
		Call BPPrepara_inserimento()
		
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
		End If
		BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		
		If UsaSedeAmm Then
			BPComboSedeAmm.Focus()
		Else
			BPNrPr.Focus()
		End If
	End Sub
	
	''' <summary>
	''' This is the keyboard version of the selection handler. It stops after BPPrepara_inserimento
	''' while PD_SedeCom is unset, and it reloads the administrative office text only when it
	''' applies the default.
	''' </summary>
	Private Sub BPComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			Call BPPrepara_inserimento()
			
			If Not IsNt(PD_SedeCom) Then
				If IsNt(PD_SedeAmm) Then
					PD_SedeAmm = Id_SedeGlobale
					BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
				End If
				
				If UsaSedeAmm Then
					BPComboSedeAmm.Focus()
				Else
					BPNrPr.Focus()
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Records the administrative office id and moves on to BPNrPr once the id is set.
	''' </summary>
	Private Sub BPComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPComboSedeAmm.SelectionChangeCommitted
		If BPComboSedeAmm.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		PD_SedeAmm = CDbl(BPComboSedeAmm.SelectedValue)
		BPComboSedeAmm.Text = BPComboSedeAmm.GetItemText(BPComboSedeAmm.SelectedItem)
		
		If Not IsNt(PD_SedeAmm) Then
			BPNrPr.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Without a project (PD_ProgR), focus goes back to BPDcProgetto. Otherwise the administrative
	''' office is defaulted as in the office handlers and its text is selected.
	''' </summary>
	Private Sub BPComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPComboSedeAmm.Enter
		If IsNt(PD_ProgR) Then
			BPDcProgetto.Focus()
		Else
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			
			BPComboSedeAmm.Select(0, Len(BPComboSedeAmm.Text))
		End If
	End Sub
	
	Private Sub BPComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPComboSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			
			If Not IsNt(PD_SedeAmm) Then
				BPNrPr.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' This is the save button. The checks run in a fixed order: the three other-funds accounts for
	''' the contact, then the eight withholding rows, then the administrative office and the office.
	''' Each failure stops the save with focus on the field to fix, so the user must press the
	''' button again. The form is reset, the totals rebuilt and the temporary tables emptied only
	''' after BPRegistra succeeds.
	''' </summary>
	Private Sub BPCommand2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPCommand2.Click
		Dim temp1 As Double
		'*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*

        temp1 = FF_IdAltriFondiE(PD_Contatto)
		' When an other-funds total is present, each of the three account lookups for PD_Contatto
		' must return an id; any missing one aborts with the same message.
		If IsNt(temp1) And Not IsNt(BPTotaleAltriFondi.Text) Then
			MsgBox(S_MancaConto & "  Altre Ritenute")
			Exit Sub
		End If

		temp1 = FF_AltriFondiP(PD_Contatto)
		If IsNt(temp1) And Not IsNt(BPTotaleAltriFondi.Text) Then
			MsgBox(S_MancaConto & "  Altre Ritenute")
			Exit Sub
		End If

		temp1 = FF_IdGAltriFondiE(PD_Contatto)
		If IsNt(temp1) And Not IsNt(BPTotaleAltriFondi.Text) Then
			MsgBox(S_MancaConto & "  Altre Ritenute")
			Exit Sub
		End If

		' Rows 0 to 7 follow one rule. An amount without an account stops the save with focus on
		' that row's account box, while an account without an amount is reset to 0. For example,
		' BPImpIrpef2 filled and PD_IPDC_Irpef2 unset sends focus to BPDCIrpef2.
		If Not IsNt(BPImpIrpef0.Text) And IsNt(PD_IPDC_Irpef0) Then
			BPDCIrpef0.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef0.Text) And Not IsNt(PD_IPDC_Irpef0) Then 
			PD_IPDC_Irpef0 = 0
		End If

		If Not IsNt(BPImpIrpef1.Text) And IsNt(PD_IPDC_Irpef1) Then
			BPDCIrpef1.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef1.Text) And Not IsNt(PD_IPDC_Irpef1) Then 
			PD_IPDC_Irpef1 = 0
		End If

		If Not IsNt(BPImpIrpef2.Text) And IsNt(PD_IPDC_Irpef2) Then
			BPDCIrpef2.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef2.Text) And Not IsNt(PD_IPDC_Irpef2) Then 
			PD_IPDC_Irpef2 = 0
		End If

		If Not IsNt(BPImpIrpef3.Text) And IsNt(PD_IPDC_Irpef3) Then
			BPDCIrpef3.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef3.Text) And Not IsNt(PD_IPDC_Irpef3) Then 
			PD_IPDC_Irpef3 = 0
		End If

		If Not IsNt(BPImpIrpef4.Text) And IsNt(PD_IPDC_Irpef4) Then
			BPDCIrpef4.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef4.Text) And Not IsNt(PD_IPDC_Irpef4) Then 
			PD_IPDC_Irpef4 = 0
		End If

		If Not IsNt(BPImpIrpef5.Text) And IsNt(PD_IPDC_Irpef5) Then
			BPDCIrpef5.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef5.Text) And Not IsNt(PD_IPDC_Irpef5) Then 
			PD_IPDC_Irpef5 = 0
		End If

		If Not IsNt(BPImpIrpef6.Text) And IsNt(PD_IPDC_Irpef6) Then
			BPDCIrpef6.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef6.Text) And Not IsNt(PD_IPDC_Irpef6) Then 
			PD_IPDC_Irpef6 = 0
		End If

		If Not IsNt(BPImpIrpef7.Text) And IsNt(PD_IPDC_Irpef7) Then
			BPDCIrpef7.Focus()
			Exit Sub
		ElseIf IsNt(BPImpIrpef7.Text) And Not IsNt(PD_IPDC_Irpef7) Then 
			PD_IPDC_Irpef7 = 0
		End If
		
		Call BPTotale_busta()
		'*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			If UsaSedeAmm Then
				BPComboSedeAmm.Focus()
			Else
				BPComboSede.Focus()
			End If
			Exit Sub
		End If
		'*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*
		If IsNt(PD_SedeCom) Then
			BPDcProgetto.Focus()
			Exit Sub
		End If
		'*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*
		Call BPCaricaContiBuste()
		'*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The error flag is cleared before the eight temporary withholding rows are written and
        ' BPRegistra runs. It is read only afterwards, and a True value leaves every field as
        ' entered so the user can correct it.
        BPErrore_Dati = False
		For i = 0 To 7
			Call BPSalvataggioIrpefTemp(i)
		Next i
        '*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*
        Call BTRidimensiona(BPDataGrid1)
        Call BPRegistra()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If BPErrore_Dati Then
            Exit Sub
        End If
        ' After a successful save, the detail is cleared and the totals and withholding figures
        ' are recomputed from the temporary data for the next entry.
        Call BPAzzera()
		Call BPAzzera_dettaglio()
		Call BPSt_TotaleEmolumento()
		Call BPCaricaIrpefTemp()
		Call BPCalcola_irpef()
		Call BPTotale_busta()
		
		'UPGRADE_WARNING: On Error Resume Next couldn't be converted to a Structured Exception Handling construct and may cause semantic change. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		On Error Resume Next
        ' From this point errors are skipped, so the cleanup below carries on to the refocus on
        ' the contact picker even if a step fails.
        LastNrPn.Text = BP_NrTr.Text

        ' Empties every row of the per-computer header table (its name ends with NomePc) and of
        ' the detail table, so the next entry starts with no leftover rows.
        Call EseguiSqlComm("delete  FROM BusteTesta" & NomePc)
        Call EseguiSqlComm("delete  FROM " & Tabella_Buste)
        '*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-**-*-*-*-*-*-*-*-
        Call BTRidimensiona(BPDataGrid1)
        '*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-*-**-*-*-*-*-*-*-*-
        BPDcContatto.Enabled = True
        ' Contact, number and project are blanked and the contact picker is re-enabled, which
        ' returns the form to its starting step.
        BPDcContatto.Text = ""
		BPNrPr.Text = ""
        BPDcProgetto.Text = ""
        Call ViewTabPage10()
		BPDcContatto.Focus()
        Call Close_rrcd()
		
	End Sub


    ''' <summary>
    ''' Deletes the selected grid row, identified by its IdAutonumber cell, from Tabella_Buste. It
    ''' runs only for users with AB_Cancella and only after a Yes confirmation. The grid and totals
    ''' are then refreshed and focus returns to the account combo.
    ''' </summary>
    Private Sub BPCommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPCommand3.Click
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        If MsgBox(S_SicuroCancella, vbYesNo + vbQuestion) <> vbYes Then
            Exit Sub
        End If

        If Not IsNt(BPDataGrid1.Rows.Count) Then
            cn.Execute("delete  FROM " & Tabella_Buste & " where idautonumber =" & CLng(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value))
            'UPGRADE_WARNING: On Error Resume Next couldn't be converted to a Structured Exception Handling construct and may cause semantic change. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            On Error Resume Next
            Call BTRidimensiona(BPDataGrid1)
            Call BPAzzera_dettaglio()
            Call BPSt_TotaleEmolumento()
            BPDCBItem.Enabled = True
            BPDCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Releases records through Close_rrcd before closing the form.
    ''' </summary>
    Private Sub BPCommand7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call Close_rrcd()

        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty envelope date is prefilled with today's date and then fully selected.
    ''' </summary>
    Private Sub BPDatabusta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDatabusta.Enter

        If IsNt(BPDatabusta.Text) Then
            BPDatabusta.Text = Today
        End If

        With BPDatabusta
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Formatta_data reports validity through DataOk. An invalid date keeps focus with the text
    ''' selected, and a date rejected by DataDefinitivaLeggi shows S_WrongDate. A valid date reveals
    ''' the three frames, prepares the insert and enables the report date and BPCombo1.
    ''' </summary>
    Private Sub BPDatabusta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPDatabusta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataOk As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            'UPGRADE_WARNING: Couldn't resolve default property of object BPDataBusta.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Call Formatta_data(BPDatabusta.Text, DataOk)
            If DataOk = False Then
                With BPDatabusta
                    .Select(0, Len(.Text))
                End With
                BPDatabusta.Focus()
                Exit Sub
            End If

            If Not DataDefinitivaLeggi(CDate(BPDatabusta.Text)) Then
                MsgBox(S_WrongDate)
                BPDatabusta.Focus()
                Exit Sub
            End If
            BPFrame1.Visible = True
            BPFrame2.Visible = True
            BPFrame3.Visible = True
            Call BPPrepara_inserimento()
            BPDataReport.Enabled = True
            BPDataReport.Focus()
            BPCombo1.Enabled = True
            BPDatabusta.Enabled = True
            ' Of the successive Focus calls only the last one holds, so the caret ends in
            ' BPDataReport.
            BPDatabusta.Focus()
            BPDataReport.Focus()
        End If
    End Sub

End Class
