' Lets the user enter an employee pay slip: IRPEF account and amount pairs, INAIL and INPS
' contributions split between employee and employer, other funds, and a final save. Key handlers
' move focus through the fields in a fixed order. Each amount is normalized with ControllaVirgola
' and FormatNumber, stored through SalvataggioIrpefTemp, and then Totale_busta is recomputed. The
' INAIL and INPS routines work in both directions: from a total and an employee quota they derive
' the two shares, and from the shares they derive the quota or the total. Registra checks the
' header state held in shared variables, saves, then empties the working tables.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class Gestionebustepagadipendentiinserimento_14
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Receives the INAIL total rebuilt from the shares by the Calcola_Inail routines. It is a
	''' different control from TotaleInail, which is the input total the quota is applied to.
	''' </summary>
	Public WithEvents InailTotale As System.Windows.Forms.TextBox
	Public WithEvents InpsTotale As System.Windows.Forms.TextBox
	''' <summary>
	''' Option10, Option11 and Option12 act as one exclusive group: each CheckedChanged handler
	''' clears the other two itself and then reloads accounts with CaricaConti.
	''' </summary>
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Enter (13) or Tab (9) on the sixth IRPEF account box confirms the row.
    ''' </summary>
    Private Sub DCIrpef6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef6.KeyPress
        Dim IntroSenzaCriptare As Short = VB.Asc(e.KeyChar)

        If IntroSenzaCriptare = 13 Or IntroSenzaCriptare = 9 Then
            ' Marking the key handled keeps the control from processing it further.
            e.Handled = True
            ' With an account chosen, the row is saved and focus moves to its amount. Without one,
            ' the amount is forced to 0,00, the empty row is still saved, and focus skips row 7 to
            ' go straight to Acconti.
            If Not IsNt(ArrContoIrpef6) Then
                SalvataggioIrpefTemp(6)
                ImpIrpef6.Focus()
            Else
                ImpIrpef6.Text = "0,00"
                SalvataggioIrpefTemp(6)
                Acconti.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets the next keystroke replace the old amount instead of
    ''' appending to it.
    ''' </summary>
    Private Sub ImpIrpef6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef6.Enter
        With ImpIrpef6
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter commits the sixth amount. Numeric text passes through ControllaVirgola in the shared
    ''' ImportoConVirgola variable and is shown with two decimals; anything else is reset to 0,00.
    ''' </summary>
    Private Sub ImpIrpef6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef6.Text) Then
                ImportoConVirgola = ImpIrpef6.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef6.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef6.Text = "0,00"
            End If
            ' The row is saved, the slip total is recomputed, and focus moves on to row 7, the
            ' next step in the entry chain.
            SalvataggioIrpefTemp(6)
            Totale_busta()
            DCIrpef7.Focus()
        End If
    End Sub

    Private Sub DCIrpef7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef7.Enter
        With DCIrpef7
            DCIrpef7.Select(0, Len(DCIrpef7.Text))
        End With
    End Sub

    ''' <summary>
    ''' Runs only on a user choice in the list. An empty selection leaves the previous
    ''' ArrContoIrpef7 untouched.
    ''' </summary>
    Private Sub DCIrpef7_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef7.SelectionChangeCommitted
        If Nothing Is DCIrpef7.SelectedValue Then Exit Sub

        ArrContoIrpef7 = DCIrpef7.SelectedValue
        ' Resetting Text to the displayed item text keeps the box showing the chosen entry rather
        ' than whatever was typed.
        DCIrpef7.Text = DCIrpef7.GetItemText(DCIrpef7.SelectedItem)
        SalvataggioIrpefTemp(7)
        ImpIrpef7.Focus()
    End Sub
    Private Sub DCIrpef7_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef7.KeyPress
        Dim IntroSenzaCriptare As Short = VB.Asc(e.KeyChar)
        If IntroSenzaCriptare = 13 Or IntroSenzaCriptare = 9 Then
            e.Handled = True

            ' Same branching as row 6: an account leads to its amount, while no account zeroes the
            ' amount and jumps to Acconti.
            If Not IsNt(ArrContoIrpef7) Then
                SalvataggioIrpefTemp(7)
                ImpIrpef7.Focus()
            Else
                ImpIrpef7.Text = "0,00"
                SalvataggioIrpefTemp(7)
                Acconti.Focus()
            End If
        End If
    End Sub

    Private Sub ImpIrpef7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef7.Enter
        With ImpIrpef7
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Row 7 is the last IRPEF row, so after saving and totalling, focus leaves for Acconti rather
    ''' than another account box.
    ''' </summary>
    Private Sub ImpIrpef7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef7.Text) Then
                ImportoConVirgola = ImpIrpef7.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef7.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef7.Text = "0,00"
            End If

            SalvataggioIrpefTemp(7)
            Totale_busta()
            Acconti.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Each handler also fires when its button becomes unchecked. The If lets only the newly
    ''' checked button act, so unchecking the other two triggers no extra CaricaConti, and the
    ''' accounts reload once per selection.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False

            CaricaConti()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False

            CaricaConti()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False

            CaricaConti()
        End If
    End Sub

    Private Sub QuotaInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaInail.Enter
        With QuotaInail
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter applies the employee quota to the INAIL total. Any quota for which IsNt holds,
    ''' including the INPS one, first becomes 1.
    ''' </summary>
    Private Sub QuotaInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaInail.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            eventArgs.Handled = True


            If IsNt(QuotaInail.Text) Then
                QuotaInail.Text = 1
            End If
            If IsNt(QuotaInps.Text) Then
                QuotaInps.Text = 1
            End If

            ' Valid input is kept to four decimals; anything non-numeric falls back to 0,3333.
            If IsNumeric(QuotaInail.Text) Then
                ImportoConVirgola = QuotaInail.Text
                ControllaVirgola(ImportoConVirgola)
                QuotaInail.Text = FormatNumber(ImportoConVirgola, 4)

            Else
                QuotaInail.Text = "0,3333"
            End If

            If IsNt(TotaleInail.Text) Then
                TotaleInail.Text = "0,00"
            End If
            If IsNt(ImponibileInail.Text) Then
                ImponibileInail.Text = "0,00"
            End If
            If IsNt(InailDipendente.Text) Then
                InailDipendente.Text = "0,00"
            End If
            ' Employee share = total × quota rounded to cents, and the employer share is the rest,
            ' so the two add back to the total. For example, 120,00 × 0,3333 = 39,996 rounds to
            ' 40, leaving 80 for the employer. The +0 terms change nothing, and the results are
            ' stored unformatted.
            InailDipendente.Text = System.Math.Round((CDbl(TotaleInail.Text) + 0) * (CDbl(QuotaInail.Text) + 0), 2)
            InailDatore.Text = System.Math.Round(CDbl(TotaleInail.Text) + 0 - (CDbl(InailDipendente.Text) + 0), 2)
            InailDipendente.Focus()

        End If
    End Sub
    ''' <summary>
    ''' Works backwards from the employee share: total = share / quota, then employer = total −
    ''' share, written to InailTotale and InailDatore. For example, a share of 40,00 with quota
    ''' 0,3333 gives 120,012, which rounds to 120,01, leaving 80,01 for the employer.
    ''' </summary>
    Private Sub Calcola_Inail_Totale()
        Dim Totale As Double
        If IsNt(TotaleInail.Text) Then
            TotaleInail.Text = "0,00"
        End If
        If IsNt(ImponibileInail.Text) Then
            ImponibileInail.Text = "0,00"
        End If
        If IsNt(InailDipendente.Text) Then
            InailDipendente.Text = "0,00"
        End If
        If IsNt(InailDipendente.Text) And IsNt(InailDatore.Text) Then Exit Sub
        If Not IsNumeric(InailDipendente.Text) Then
            InailDipendente.Text = 0
        End If
        ' A non-numeric quota defaults to 0,3333, or to 1,0000 when the lowercased company name is
        ' exactly "emergency" or "fondazione". The patterns hold no wildcards, so Like acts as
        ' equality.
        If Not IsNumeric(QuotaInail.Text) Then
            QuotaInail.Text = "0,3333"
            If LCase(ApriDbSede.Nome_Azienda) Like "emergency" Or LCase(ApriDbSede.Nome_Azienda) Like "fondazione" Then
                QuotaInail.Text = "1,0000"
            End If
        End If

        If Not IsNt(CDbl(QuotaInail.Text) + 0) And Not IsNt(InailDipendente.Text) Then
            ' Multiplying both numerator and denominator by 100 cancels out, so the quotient is
            ' simply Dipendente / Quota.
            Totale = System.Math.Round((CDbl(InailDipendente.Text) + 0) * 100 / ((CDbl(QuotaInail.Text) + 0) * 100), 2)
            InailTotale.Text = FormatNumber(Totale, 2)
            InailDatore.Text = FormatNumber(CDbl(InailTotale.Text) - CDbl(InailDipendente.Text), 2)
        End If
        ' When one share satisfies IsNt, the total is simply the other share.
        If IsNt(InailDipendente.Text) Then
            InailTotale.Text = FormatNumber(InailDatore.Text, 2)
        End If
        If IsNt(InailDatore.Text) Then
            InailTotale.Text = FormatNumber(InailDipendente.Text, 2)
        End If
        InailTotale.Text = FormatNumber(InailTotale.Text, 2)
        ' The employer share is recomputed from the final total on every path that reaches here,
        ' so it matches InailTotale minus InailDipendente.
        InailDatore.Text = FormatNumber(CDbl(InailTotale.Text) - CDbl(InailDipendente.Text), 2)
        If IsNt(InailTotale.Text) Then InailTotale.Text = FormatNumber(0, 2)

    End Sub
    ''' <summary>
    ''' Derives the quota from the two entered shares: total = employee + employer, and quota =
    ''' employee / total to four decimals. For example, 40,00 + 80,00 = 120,00 gives 0,3333. When
    ''' IsNt holds for the total or the employee share, it falls back to Calcola_Inail_Totale, which
    ''' works from the quota instead.
    ''' </summary>
    Private Sub Calcola_Inail_Totale_1()
        Dim PercentualeDipendente As Decimal
        Dim TotaleGenerale As Double
        Dim Dipendente As Double
        Dim Datore As Double
        If IsNt(TotaleInail.Text) Then
            TotaleInail.Text = "0,00"
        End If
        If IsNt(ImponibileInail.Text) Then
            ImponibileInail.Text = "0,00"
        End If
        If IsNt(InailDipendente.Text) Then
            InailDipendente.Text = "0,00"
        End If
        If Not IsNumeric(InailDipendente.Text) Then
            InailDipendente.Text = 0
        End If
        If Not IsNumeric(InailDatore.Text) Then
            InailDatore.Text = 0
        End If

        ' The text is converted to Double implicitly. The IsNumeric checks above replace
        ' non-numeric text with 0 first.
        Dipendente = InailDipendente.Text
        Datore = InailDatore.Text
        TotaleGenerale = System.Math.Round(Dipendente + Datore, 2)
        If Not IsNt(TotaleGenerale) And Not IsNt(Dipendente) Then
            PercentualeDipendente = System.Math.Round(Dipendente / TotaleGenerale, 4)
            QuotaInail.Text = FormatNumber(PercentualeDipendente, 4)

            InailTotale.Text = FormatNumber(TotaleGenerale, 2)
        Else
            Call Calcola_Inail_Totale()
        End If
    End Sub
    ''' <summary>
    ''' INPS counterpart of Calcola_Inail_Totale_1. It writes QuotaInps and InpsTotale and falls
    ''' back to Calcola_inps_Totale.
    ''' </summary>
    Private Sub Calcola_inps_Totale_1()
        Dim PercentualeDipendente As Decimal
        Dim TotaleGenerale As Double
        Dim Dipendente As Double
        Dim Datore As Double
        If IsNt(TotaleInps.Text) Then
            TotaleInps.Text = "0,00"
        End If
        If IsNt(ImponibileInps.Text) Then
            ImponibileInps.Text = "0,00"
        End If
        If IsNt(InpsDipendente.Text) Then
            InpsDipendente.Text = "0,00"
        End If

        If Not IsNumeric(InpsDipendente.Text) Then
            InpsDipendente.Text = 0
        End If
        If Not IsNumeric(InpsDatore.Text) Then
            InpsDatore.Text = 0
        End If
        Dipendente = InpsDipendente.Text
        Datore = InpsDatore.Text
        TotaleGenerale = System.Math.Round(Dipendente + Datore, 2)

        If Not IsNt(TotaleGenerale) And Not IsNt(Dipendente) Then
            PercentualeDipendente = System.Math.Round(Dipendente / TotaleGenerale, 4)
            QuotaInps.Text = FormatNumber(PercentualeDipendente, 4)

            InpsTotale.Text = FormatNumber(TotaleGenerale, 2)
        Else
            Call Calcola_inps_Totale()
        End If
    End Sub
    ''' <summary>
    ''' Other funds have no quota, so only the sum of the employee and employer amounts is computed.
    ''' TotaleAltriFondi keeps its text unless IsNt is false for both the sum and the employee
    ''' amount.
    ''' </summary>
    Private Sub Calcola_AltriFondi_Totale_1()
        Dim TotaleGenerale As Double
        Dim Dipendente As Double
        Dim Datore As Double
        If IsNt(TotaleAltriFondi.Text) Then
            TotaleAltriFondi.Text = "0,00"
        End If

        If IsNt(AltriFondiDipendente.Text) Then
            AltriFondiDipendente.Text = "0,00"
        End If
        If Not IsNumeric(AltriFondiDipendente.Text) Then
            AltriFondiDipendente.Text = 0
        End If
        If Not IsNumeric(AltriFondiDatore.Text) Then
            AltriFondiDatore.Text = 0
        End If
        Dipendente = AltriFondiDipendente.Text
        Datore = AltriFondiDatore.Text
        TotaleGenerale = System.Math.Round(Dipendente + Datore, 2)

        If Not IsNt(TotaleGenerale) And Not IsNt(Dipendente) Then
            TotaleAltriFondi.Text = FormatNumber(TotaleGenerale, 2)
        End If
    End Sub
    Private Sub QuotaInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaInps.Enter
        With QuotaInps
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Tab only fills blank quotas with 1 and keeps focus on this box; the key is not marked
    ''' handled.
    ''' </summary>
    Private Sub QuotaInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaInps.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        If KeyAscii = 9 Then
            If IsNt(QuotaInail.Text) Then
                QuotaInail.Text = 1
            End If
            If IsNt(QuotaInps.Text) Then
                QuotaInps.Text = 1
            End If
            QuotaInps.Focus()
        End If
        If KeyAscii = 13 Then
            eventArgs.Handled = True


            If IsNt(QuotaInail.Text) Then
                QuotaInail.Text = 1
            End If
            If IsNt(QuotaInps.Text) Then
                QuotaInps.Text = 1
            End If
            ' Unlike INAIL, a non-numeric INPS quota becomes 1, so the whole total goes to the
            ' employee and the employer share is 0.
            If Not IsNumeric(QuotaInps.Text) Then QuotaInps.Text = 1
            ' ControllaVirgola runs before the blank INPS amounts are defaulted. The normalized
            ' quota reaches the box only at the four-decimal formatting step.
            ImportoConVirgola = QuotaInps.Text
            ControllaVirgola(ImportoConVirgola)

            If IsNt(TotaleInps.Text) Then
                TotaleInps.Text = "0,00"
            End If
            If IsNt(ImponibileInps.Text) Then
                ImponibileInps.Text = "0,00"
            End If
            If IsNt(InpsDipendente.Text) Then
                InpsDipendente.Text = "0,00"
            End If
            QuotaInps.Text = FormatNumber(ImportoConVirgola, 4)

            ' Same split as INAIL: employee = TotaleInps × quota rounded to cents, and the
            ' employer takes the remainder.
            InpsDipendente.Text = System.Math.Round((CDbl(TotaleInps.Text) + 0) * (CDbl(QuotaInps.Text) + 0), 2)
            InpsDatore.Text = System.Math.Round(CDbl(TotaleInps.Text) + 0 - (CDbl(InpsDipendente.Text) + 0), 2)
            InpsDipendente.Focus()

        End If
    End Sub
    ''' <summary>
    ''' INPS counterpart of Calcola_Inail_Totale: total = InpsDipendente / QuotaInps, and employer =
    ''' total − employee. It also fills blank INAIL fields with 0,00, and it has no company-based
    ''' default quota.
    ''' </summary>
    Private Sub Calcola_inps_Totale()
        Dim Totale As Double

        If Not IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = 0


        If (IsNt(TotaleInps.Text)) Then
            TotaleInps.Text = "0,00"
        End If
        If IsNt(ImponibileInps.Text) Then
            ImponibileInps.Text = "0,00"
        End If
        If IsNt(InpsDipendente.Text) Then
            InpsDipendente.Text = "0,00"
        End If
        If IsNt(TotaleInail.Text) Then
            TotaleInail.Text = "0,00"
        End If
        If IsNt(ImponibileInail.Text) Then
            ImponibileInail.Text = "0,00"
        End If
        If IsNt(InailDipendente.Text) Then
            InailDipendente.Text = "0,00"
        End If

        Totale = 0
        ' This routine does not default QuotaInps, so its text must already be numeric for CDbl to
        ' succeed.
        If Not IsNt(CDbl(QuotaInps.Text) + 0) And Not IsNt(InpsDipendente.Text) Then
            Totale = System.Math.Round(((CDbl(InpsDipendente.Text) + 0) * 100) / ((CDbl(QuotaInps.Text) + 0) * 100), 2)
            InpsTotale.Text = FormatNumber(Totale, 2)
            InpsDatore.Text = FormatNumber(CDbl(InpsTotale.Text) - CDbl(InpsDipendente.Text), 2)
        End If
        If IsNt(InpsDipendente.Text) Then
            InpsTotale.Text = FormatNumber(InpsDatore.Text, 2)
        End If
        If IsNt(InpsDatore.Text) Then
            InpsTotale.Text = FormatNumber(InpsDipendente.Text, 2)
        End If
        If IsNt(InpsTotale.Text) Then InpsTotale.Text = FormatNumber(0, 2)
        ' The employer share is recomputed last from the final total, as in the INAIL routine.
        InpsDatore.Text = FormatNumber(System.Math.Round(CDbl(InpsTotale.Text) + 0 - (CDbl(InpsDipendente.Text) + 0), 2), 2)
    End Sub

    ''' <summary>
    ''' Shows the sum of eurodepositi over the working table in Emolumentolordo. A NULL sum, which
    ''' SQL returns when no row qualifies, is shown as 0,00.
    ''' </summary>
    Private Sub St_TotaleEmolumento()
        sql = "SELECT Sum(" & Tabella_Buste & ".eurodepositi) AS SommaDiPercentualeProgetto FROM " & Tabella_Buste & " where not eurodepositi is null"
        ' rrcd10 is a shared recordset: it must be closed when this runs, and it is closed again
        ' before returning.
        rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd10.EOF Then
            If Not IsNt(rrcd10.Fields(0).Value) Then
                Emolumentolordo.Text = FormatNumber(rrcd10.Fields(0).Value, 2)
            Else
                Emolumentolordo.Text = "0,00"
            End If
        Else
            Emolumentolordo.Text = "0,00"
        End If
        rrcd10.Close()
    End Sub

    ''' <summary>
    ''' Checks, then saves the slip. Each check that fails shows a message, sets Errore_Dati to True
    ''' and returns before any save step; the routine never sets the flag back to False.
    ''' </summary>
    Private Sub Registra()
        ' The direction text must equal "Debito" or "Credito" exactly.
        If Combo1.Text <> "Debito" And Combo1.Text <> "Credito" Then
            MsgBox(S_DebitoCredito)
            Errore_Dati = True
            Exit Sub
        End If

        If Not IsDate(Databusta.Text) Then
            MsgBox(S_WrongDate)
            Databusta.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        If IsNt(C_Contatto) Or IsNt(VariabiliComuni.C_SedeCompetenza) Or IsNt(C_Valuta) Or IsNt(C_InailE) Or IsNt(C_Inail) Or IsNt(C_InpsE) _
            Or IsNt(C_Inps) Then
            MsgBox(S_NonCompleto)
            Errore_Dati = True
            Exit Sub
        End If
        ' Passes the slip date, report date, project and site to ControllaDate, and treats a False
        ' result as a wrong date.
        If Not ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) Then
            MsgBox(S_WrongDate)
            Databusta.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        If Not IsNt(C_Contatto) Then
            ' The contact reaches IdContoRiLeggi and IdContoRiLeggi_1 through
            ' VariabiliComuni.Variabile_passaggio, which this overwrites.
            VariabiliComuni.Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(VariabiliComuni.Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(VariabiliComuni.Variabile_passaggio)
        Else
            GoTo Errore_Grave
        End If
        If IsNt(C_ProgettoRendiconto) Then GoTo Errore_Grave
        ' Save steps run before the deletes, so the working tables are emptied only after both
        ' have run. Any earlier exit leaves their rows in place.
        RegistraStipendi()
        Aggiorna_Impegni()
        ' The header table name carries ApriDbSede.NomePc as a suffix.
        EseguiSqlComm("delete  from BusteTesta" & ApriDbSede.NomePc)
        EseguiSqlComm("delete  from " & Tabella_Buste)
        Exit Sub
' Reached when the contact or the project is missing; it uses the same message and flag as the
' checks above.
Errore_Grave:
        MsgBox(S_NonCompleto)
        Errore_Dati = True
    End Sub
End Class
