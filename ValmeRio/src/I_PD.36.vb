' Drives keyboard-led entry on a payroll-style form: Enter or Tab in each field checks or
' normalises its value, stores it and moves focus to the next field, so entry order is set by
' these handlers rather than by tab order. IRPEF slots 5 to 7 pair a code combo with an amount
' box. Each slot is saved through BPSalvataggioIrpefTemp with its slot number, and the amount
' boxes then call BPTotale_busta. The reference fields save a detail line and reset for the next
' one. The project combo checks dates and fills the two site combos. A helper recomputes the INAIL
' total. State is shared through form-level variables such as PD_ProgR, PD_SedeCom, PD_SedeAmm,
' Errore and V_vellalor.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' With a code chosen in slot 5, Enter saves the slot and moves to its amount. With no code,
	''' the amount is zeroed and saved, and focus jumps to BPAccontiInB, skipping the remaining
	''' slots.
	''' </summary>
	Private Sub BPDCIrpef5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef5.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		' 13 is carriage return (Enter) and 9 is Tab. Marking the event handled keeps the
		' character out of the control.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(PD_IPDC_Irpef5) Then
                BPSalvataggioIrpefTemp(5)
				BPImpIrpef5.Focus()
			Else 
                ' The zero literal uses a comma as the decimal separator, the same text every
                ' empty or non-numeric amount falls back to.
                BPImpIrpef5.Text = "0,00"
                BPSalvataggioIrpefTemp(5)
                BPAccontiInB.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry lets a typed value replace the old one instead of being
	''' appended to it.
	''' </summary>
	Private Sub BPImpIrpef5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef5.Enter
		
		With BPImpIrpef5
			.Select(0, Len(.Text))
		End With
	End Sub
    Private Sub BPImpIrpef5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Only numeric text is reformatted. It goes through the shared ImportoConVirgola
            ' variable and ControllaVirgola before FormatNumber fixes two decimals. Anything else,
            ' for example "abc", becomes "0,00".
            If IsNumeric(BPImpIrpef5.Text) Then
                ImportoConVirgola = BPImpIrpef5.Text
                Call ControllaVirgola(ImportoConVirgola)
                BPImpIrpef5.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef5.Text = "0,00"
            End If
            ' The save and the total recalculation run on both branches, so a rejected entry is
            ' stored and totalled as zero.
            BPSalvataggioIrpefTemp(5)
            BPTotale_busta()
            BPDCIrpef6.Focus()
        End If
    End Sub


	Private Sub BPDCIrpef6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef6.Enter
		
		With BPDCIrpef6
			.Select(0, Len(BPDCIrpef6.Text))
		End With
	End Sub
	
	''' <summary>
	''' This fires only on a committed user choice, not on programmatic changes. The null guard
	''' skips commits with no bound value, leaving the stored code and focus unchanged.
	''' </summary>
	Private Sub BPDCIrpef6_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef6.SelectionChangeCommitted
		
		If BPDCIrpef6.SelectedValue Is Nothing Then Exit Sub
		PD_IPDC_Irpef6 = BPDCIrpef6.SelectedValue
		
		' The box text is set to the displayed item text, so the shown text matches the code just
		' stored.
		BPDCIrpef6.Text = BPDCIrpef6.GetItemText(BPDCIrpef6.SelectedItem)
        BPSalvataggioIrpefTemp(6)
        BPImpIrpef6.Focus()
    End Sub
	
	Private Sub BPDCIrpef6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef6.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
            If Not IsNothing.IsNt(PD_IPDC_Irpef6) Then
                BPSalvataggioIrpefTemp(6)
                BPImpIrpef6.Focus()
			Else 
                BPImpIrpef6.Text = "0,00"
                BPSalvataggioIrpefTemp(6)
                BPAccontiInB.Focus()
			End If
		End If
	End Sub
	
	Private Sub BPImpIrpef6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef6.Enter
		
		With BPImpIrpef6
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub BPImpIrpef6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef6.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            If IsNumeric(BPImpIrpef6.Text) Then
                ImportoConVirgola = BPImpIrpef6.Text
                Call ControllaVirgola(ImportoConVirgola)
                BPImpIrpef6.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef6.Text = "0,00"
            End If
            BPSalvataggioIrpefTemp(6)
            BPTotale_busta()
            BPDCIrpef7.Focus()
        End If
	End Sub
	
	
	Private Sub BPDCIrpef7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDCIrpef7.Enter
		
		With BPDCIrpef7
			.Select(0, Len(BPDCIrpef7.Text))
		End With
	End Sub
	
	Private Sub BPDCIrpef7_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDCIrpef7.SelectionChangeCommitted
		
		If BPDCIrpef7.SelectedValue Is Nothing Then Exit Sub
		PD_IPDC_Irpef7 = BPDCIrpef7.SelectedValue
		
		BPDCIrpef7.Text = BPDCIrpef7.GetItemText(BPDCIrpef7.SelectedItem)
        BPSalvataggioIrpefTemp(7)
        BPImpIrpef7.Focus()
    End Sub
	
	Private Sub BPDCIrpef7_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDCIrpef7.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(PD_IPDC_Irpef7) Then
                BPSalvataggioIrpefTemp(7)
                BPImpIrpef7.Focus()
			Else 
                BPImpIrpef7.Text = "0,00"
                BPSalvataggioIrpefTemp(7)
                BPAccontiInB.Focus()
			End If
		End If
	End Sub
	
	Private Sub BPImpIrpef7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImpIrpef7.Enter
		
		With BPImpIrpef7
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub BPImpIrpef7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImpIrpef7.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            If IsNumeric(BPImpIrpef7.Text) Then
                ImportoConVirgola = BPImpIrpef7.Text
                Call ControllaVirgola(ImportoConVirgola)
                BPImpIrpef7.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPImpIrpef7.Text = "0,00"
            End If
            BPSalvataggioIrpefTemp(7)
            BPTotale_busta()
            ' Slot 7 is the last IRPEF slot, so its amount hands focus to BPAccontiInB rather than
            ' to another code combo.
            BPAccontiInB.Focus()
        End If
	End Sub
	
	''' <summary>
	''' The three options are kept mutually exclusive by hand: the checked one clears the other two.
	''' Accounts are reloaded only when the clicked option ends up checked. Checked is read
	''' late-bound from the sender, which Option Strict Off permits.
	''' </summary>
	Private Sub BPOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPOption10.Click
		If eventSender.Checked Then
			
			BPOption11.Checked = False
			BPOption12.Checked = False
			
			BPCaricaConti()
		End If
	End Sub
	
	Private Sub BPOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPOption11.Click
		If eventSender.Checked Then
			
			BPOption10.Checked = False
			BPOption12.Checked = False
			
			BPCaricaConti()
		End If
	End Sub
	Private Sub BPOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPOption12.Click
		If eventSender.Checked Then
			
			BPOption10.Checked = False
			BPOption11.Checked = False
			
			BPCaricaConti()
		End If
	End Sub
	
	Private Sub BPRef_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPRef_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            ' References longer than 50 characters are cut to their first 50 before saving.
            If Len(BPRef_Nr.Text) > 50 Then BPRef_Nr.Text = Mid(BPRef_Nr.Text, 1, 50)
			' Errore is cleared first so that after the save it reflects only this attempt.
			Errore = False
            ' When V_vellalor is set, Enter here saves the detail line. Otherwise focus moves to
            ' BPNrRes, whose Enter does the save.
            If V_vellalor Then
                ' After a successful save the detail fields are reset and a new insert is
                ' prepared. The item combo is re-enabled and focused so the next line can be
                ' entered at once.
                BPSalvataggio_dettaglio()
                If Not Errore Then
                    Call BPAzzera_dettaglio()
                    BPPrepara_inserimento()
                    BPDCBItem.Enabled = True
                    BPDCBItem.Focus()
                Else
                    If V_vellalor Then BPDCBItem.Focus()
                End If
            Else
                BPNrRes.Focus()
            End If
		End If
	End Sub
	
	''' <summary>
	''' Leaving the field trims it as well, so a value left by mouse click still respects the
	''' 50-character limit. Errors are ignored.
	''' </summary>
	Private Sub BPRef_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPRef_Nr.Leave
        On Error Resume Next
        If Len(BPRef_Nr.Text) > 50 Then
            BPRef_Nr.Text = Mid(BPRef_Nr.Text, 1, 50)
        End If
    End Sub
    Private Sub BPNrRes_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPNrRes.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Len(BPNrRes.Text) > 50 Then BPNrRes.Text = Mid(BPNrRes.Text, 1, 50)
			Errore = False
			' Unlike BPRef_Nr, this field saves on Enter whatever V_vellalor holds.
			BPSalvataggio_dettaglio()
			If Not Errore Then
                Call BPAzzera_dettaglio()
                BPPrepara_inserimento()
				BPDCBItem.Enabled = True
				BPDCBItem.Focus()
			Else 
                ' After a failed save, focus goes back to the item box when V_vellalor is set,
                ' otherwise it stays on this field.
                If V_vellalor Then
                    BPDCBItem.Focus()
                Else
                    BPNrRes.Focus()
                End If
			End If
		End If
	End Sub
	
	Private Sub BPNrRes_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNrRes.Leave
        On Error Resume Next
        If Len(BPNrRes.Text) > 50 Then
            BPNrRes.Text = Mid(BPNrRes.Text, 1, 50)
        End If
    End Sub
	
	''' <summary>
	''' On a committed project choice, the project id goes into PD_ProgR. Dates are then checked and
	''' the commercial and administrative sites are worked out, with the path depending on the id.
	''' </summary>
	Private Sub BPDcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPDcProgetto.SelectionChangeCommitted
		
		
		If BPDcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		PD_ProgR = BPDcProgetto.SelectedValue
		
		BPDcProgetto.Text = BPDcProgetto.GetItemText(BPDcProgetto.SelectedItem)
		
        On Error Resume Next

        ' The envelope date is passed as both start and end of the range, with the project and the
        ' global site. On failure, focus returns to the date field and nothing else runs. A failed
        ' project-validity check on the report date only warns.
        If ControllaDate(CDate(BPDatabusta.Text), CDate(BPDatabusta.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BPDatabusta.Focus()
            Exit Sub
        End If

        If DataValiditaProgetto(CDate(BPDataReport.Text), PD_ProgR) = False Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If


        If Not IsNothing.IsNt(PD_ProgR) Then
            BPCaricaConti()
            ' The id picks the branch. For example, 10000002 takes the site from the project,
            ' while 10000001 or less takes it from the contact.
            If PD_ProgR > 10000001 Then
                BPComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)


                PD_SedeCom = Sede_progetto(PD_ProgR)
                ' An administrative site already chosen is kept. Only an unset one falls back to
                ' Id_SedeGlobale.
                If IsNothing.IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Id_SedeGlobale
                End If

                ' Both combos show the site's city, looked up in elencosedi by idsede.
                BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

                BPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

                If UsaSedeAmm() Then
                    BPComboSedeAmm.Focus()
                Else
                    BPNrPr.Focus()
                End If
            Else
                PD_Val = 1001

                If Not IsNothing.IsNt(PD_Contatto) Then

                    ' rrcd0 is a shared recordset. It is closed right after reading idsede so that
                    ' the next Open on it does not fail on an already open recordset. A null
                    ' idsede falls back to the global site.
                    rrcd0.Open("select idsede FROM contatti where idcontatto = " & PD_Contatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not IsNothing.IsNt(rrcd0.Fields("idsede").Value) Then
                        PD_SedeCom = rrcd0.Fields("idsede").Value
                    Else
                        PD_SedeCom = Id_SedeGlobale
                    End If
                    rrcd0.Close()


                    If IsNothing.IsNt(PD_SedeAmm) Then
                        PD_SedeAmm = Id_SedeGlobale
                    End If

                    BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

                    BPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                    BPComboSede.Enabled = True

                    ' With no contact set, this branch leaves the site combos and focus unchanged.
                    BPComboSede.Focus()
                End If
            End If
        End If

    End Sub
	
	Private Sub BPDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Until a project has been committed, every key is ignored here, so Enter cannot advance
		' past an empty project.
		If IsNothing.IsNt(PD_ProgR) Then
			Exit Sub
		End If
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            On Error Resume Next
            If Not IsNothing.IsNt(PD_ProgR) Then
                If ControllaDate(CDate(BPDatabusta.Text), CDate(BPDatabusta.Text), PD_ProgR, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    BPDatabusta.Focus()
                    Exit Sub
                End If
            End If

            If DataValiditaProgetto(CDate(BPDataReport.Text), PD_ProgR) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If

            BPCaricaConti()
            If Not IsNothing.IsNt(PD_ProgR) Then

                If PD_ProgR > 10000001 Then
                    BPComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                    PD_SedeCom = Sede_progetto(PD_ProgR)
                    ' Unlike the selection handler, PD_SedeAmm is reset to 0 here. The
                    ' Id_SedeGlobale default is applied only when the project returned a
                    ' commercial site.
                    PD_SedeAmm = 0

                    If Not IsNothing.IsNt(PD_SedeCom) Then
                        If IsNothing.IsNt(PD_SedeAmm) Then
                            PD_SedeAmm = Id_SedeGlobale
                        End If
                    End If

                    BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

                    BPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

                    If UsaSedeAmm() Then
                        BPComboSedeAmm.Focus()
                    Else
                        BPNrPr.Focus()
                    End If
                Else
                    ' This branch calls BPCarica_Valuta, where the selection handler sets PD_Val
                    ' directly.
                    BPCarica_Valuta()
                    If Not IsNothing.IsNt(PD_Contatto) Then
                        rrcd0.Open("select idsede FROM contatti where idcontatto = " & PD_Contatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not IsNothing.IsNt(rrcd0.Fields("idsede").Value) Then
                            PD_SedeCom = rrcd0.Fields("idsede").Value
                        Else
                            PD_SedeCom = Id_SedeGlobale
                        End If
                        rrcd0.Close()
                        If Not IsNothing.IsNt(PD_SedeCom) Then
                            If IsNothing.IsNt(PD_SedeAmm) Then
                                PD_SedeAmm = Id_SedeGlobale
                            End If
                        End If

                        BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                        BPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

                        BPComboSede.Enabled = True
                        BPComboSede.Focus()
                    End If
                End If
            End If
        End If
    End Sub
	
	Private Sub BPDcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPDcProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyEventArgs.Shift is Boolean and converts to 0 or -1, so the F8 and F9 tests only
		' exclude a held Shift key.
		Dim Shift As Short = eventArgs.Shift
		
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			
			' F8 reloads only open projects (chiuso 0 or null) whose short title contains the
			' typed text. The text passes through Controlla_Likestringa before it is placed
			' between the % wildcards.
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(BPDcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(BPDcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
			' The combo text is reset to the title of the project already in PD_ProgR, not the
			' typed filter. A lookup error is ignored.
			BPDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			
			With BPDcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			' F9 reloads every project, closed ones included, sorted by short title.
			sql = "Select id,titolobreve FROM progetti"
			
			sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(BPDcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
			BPDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With BPDcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	
	''' <summary>
	''' Recomputes the INAIL total from the employee share and the employer share, then derives the
	''' employer share back from the total. The taxable amount is only defaulted here and does not
	''' enter the sum.
	''' </summary>
	Private Sub BPCalcola_Inail_Totale()
		
		Dim Totale_Inail As Double
		
		If IsNothing.IsNt(BPImponibileInail.Text) Then BPImponibileInail.Text = "0,00"
		If IsNothing.IsNt(BPInailDipendente.Text) Then BPInailDipendente.Text = "0,00"
		
		If IsNothing.IsNt(BPInailDipendente.Text) And IsNothing.IsNt(BPInailDatore.Text) Then Exit Sub
		
		' A non-numeric employee share is replaced by 0 so the CDbl below cannot fail on it.
		If Not IsNumeric(BPInailDipendente.Text) Then
			
			BPInailDipendente.Text = 0
		End If
		
		
		If Not IsDBNull(BPInailDipendente.Text) And Not IsDBNull(BPInailDatore.Text) Then
			' A non-numeric employer share counts as 0 in the sum. For example, employee 12,40 and
			' employer "x" give a total of 12,40 under a comma-decimal culture.
			Totale_Inail = Math.Round(CDbl(BPInailDipendente.Text) + If(IsNumeric(BPInailDatore.Text), CDbl(BPInailDatore.Text), 0) + 0, 2)
			BPInailTotale.Text = FormatNumber(Totale_Inail, 2)
		End If
		
		' These two checks overwrite the sum when one share is blank, copying the other share into
		' the total.
		If IsNothing.IsNt(BPInailDipendente.Text) Then _
			BPInailTotale.Text = FormatNumber(BPInailDatore.Text, 2)
		
		If IsNothing.IsNt(BPInailDatore.Text) Then _
			BPInailTotale.Text = FormatNumber(BPInailDipendente.Text, 2)
		
		
		
		
		BPInailTotale.Text = FormatNumber(BPInailTotale.Text, 2)
		' The employer share is always rewritten as total minus employee. With 12,40 and 7,60 it
		' stays 7,60; in the "x" case above it becomes 0,00.
		BPInailDatore.Text = FormatNumber(CDbl(BPInailTotale.Text) - CDbl(BPInailDipendente.Text), 2)
		
		' A blank total after all steps is shown as a formatted zero.
		If IsNothing.IsNt(BPInailTotale.Text) Then _
			BPInailTotale.Text = FormatNumber(0, 2)
		
	End Sub
End Class
