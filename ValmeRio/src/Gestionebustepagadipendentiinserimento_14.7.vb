' Recalculates the net figures on the form and steers keyboard entry through numbered rows, each
' pairing a combo box DCIrpefN with an amount box ImpIrpefN. Totale_busta turns every amount box
' into a two-decimal number, sums the ImpIrpef amounts into IrpefNetta, calls the Calcola_ helpers
' and then derives NettoInBusta and EmolumentoNetto. Committing a choice in a row's combo stores
' its value in that row's ArrContoIrpefN field, calls SalvataggioIrpefTemp with the row index and
' moves focus to the amount box. Enter in an amount box formats it, saves the row, reruns
' Totale_busta and moves to the next row's combo. Enter or Tab in a combo whose stored value IsNt
' accepts instead zeroes the row and jumps to Acconti.
Partial Friend Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds every derived total from the text boxes alone, so it can run after any single field
    ''' changes; each amount handler calls it right after saving its row.
    ''' </summary>
    Private Sub Totale_busta()

        ' Non-numeric inputs are replaced by "0,00" before any CDbl below, because CDbl throws on
        ' text it cannot parse; the literal uses a comma as decimal separator, so it reads as zero
        ' only where the current culture does too.
        If Not IsNumeric(Emolumentolordo.Text) Then Emolumentolordo.Text = "0,00"
        If Not IsNumeric(TotaleImponibile.Text) Then TotaleImponibile.Text = "0,00"
        If Not IsNumeric(InailDipendente.Text) Then InailDipendente.Text = "0,00"
        If Not IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = "0,00"
        If Not IsNumeric(InpsDatore.Text) Then InpsDatore.Text = "0,00"
        If Not IsNumeric(AltriFondiDipendente.Text) Then AltriFondiDipendente.Text = "0,00"
        If Not IsNumeric(AltriFondiDatore.Text) Then AltriFondiDatore.Text = "0,00"
        If Not IsNumeric(InailDatore.Text) Then InailDatore.Text = "0,00"
        If Not IsNumeric(Acconti.Text) Then Acconti.Text = "0,00"
        If Not IsNumeric(ArrAttuale.Text) Then ArrAttuale.Text = "0,00"
        If Not IsNumeric(ArrPrecedente.Text) Then ArrPrecedente.Text = "0,00"
        If Not IsNumeric(AltreTrattenute.Text) Then AltreTrattenute.Text = "0,00"
        ' IrpefNetta is reset rather than read, so the sum below never carries over a previous
        ' total.
        IrpefNetta.Text = "0,00"
        ' Each amount box is zeroed when IsNt accepts its text, which lets the eight additions
        ' below run without testing the boxes one by one.
        If IsNt(ImpIrpef7.Text) Then ImpIrpef7.Text = "0,00"
        If IsNt(ImpIrpef6.Text) Then ImpIrpef6.Text = "0,00"
        If IsNt(ImpIrpef5.Text) Then ImpIrpef5.Text = "0,00"
        If IsNt(ImpIrpef4.Text) Then ImpIrpef4.Text = "0,00"
        If IsNt(ImpIrpef3.Text) Then ImpIrpef3.Text = "0,00"
        If IsNt(ImpIrpef2.Text) Then ImpIrpef2.Text = "0,00"
        If IsNt(ImpIrpef1.Text) Then ImpIrpef1.Text = "0,00"
        If IsNt(ImpIrpef0.Text) Then ImpIrpef0.Text = "0,00"



        ' Each step adds one row and rounds the running total to cents through FormatNumber, which
        ' CDbl reads back on the next step; rows holding 120,50, 30,25 and six zeros give 150,75.
        ' FormatNumber may add thousand separators, which CDbl parses under the same culture.
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef0.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef1.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef2.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef3.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef4.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef5.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef6.Text))), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + CDbl(0 + (CDbl(ImpIrpef7.Text))), 2)
        ' Reformatting comes after the zero defaults above, so every box shows exactly two
        ' decimals before the totals below read it.
        If IsNumeric(ArrPrecedente.Text) Then ArrPrecedente.Text = FormatNumber(ArrPrecedente.Text, 2)
        If IsNumeric(ArrAttuale.Text) Then ArrAttuale.Text = FormatNumber(ArrAttuale.Text, 2)

        If IsNumeric(TotaleImponibile.Text) Then TotaleImponibile.Text = FormatNumber(TotaleImponibile.Text, 2)
        If IsNumeric(Emolumentolordo.Text) Then Emolumentolordo.Text = FormatNumber(Emolumentolordo.Text, 2)
        If IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = FormatNumber(InpsDipendente.Text, 2)
        If IsNumeric(AltriFondiDipendente.Text) Then AltriFondiDipendente.Text = FormatNumber(AltriFondiDipendente.Text, 2)
        If IsNumeric(InailDipendente.Text) Then InailDipendente.Text = FormatNumber(InailDipendente.Text, 2)
        If IsNumeric(IrpefNetta.Text) Then IrpefNetta.Text = FormatNumber(IrpefNetta.Text, 2)
        If IsNumeric(Acconti.Text) Then Acconti.Text = FormatNumber(Acconti.Text, 2)
        If IsNumeric(AltreTrattenute.Text) Then AltreTrattenute.Text = FormatNumber(AltreTrattenute.Text, 2)
        ' These calls run only after every field has been normalized, and the net figures below
        ' reread the text boxes afterwards, so whatever these helpers leave in those boxes is
        ' included.
        Calcola_inps_Totale_1()
        Calcola_AltriFondi_Totale_1()
        Calcola_Inail_Totale_1()
        Calcola_irpef()
        Dim ArrPrec As Double
        Dim ArrAtt As Double
        ArrAtt = CDbl(ArrAttuale.Text)
        ArrPrec = CDbl(ArrPrecedente.Text)
        ' The arrears adjustment is the current value minus the previous one, rounded to cents;
        ' ArrAttuale 0,40 and ArrPrecedente 0,25 give 0,15, added to both net figures.
        ArrAtt = Math.Round(ArrAtt - ArrPrec, 2)
        ' Gross minus funds, INPS, INAIL, IRPEF, advances and other deductions, plus the arrears
        ' difference; gross 1500,00 with INPS 137,70, IRPEF 200,00, advances 100,00, other fields
        ' zero and arrears 0,15 gives 1.062,45.
        NettoInBusta.Text = FormatNumber(CDbl(Emolumentolordo.Text) - CDbl(AltriFondiDipendente.Text) - CDbl(InpsDipendente.Text) - CDbl(InailDipendente.Text) - CDbl(IrpefNetta.Text) - CDbl(Acconti.Text) - CDbl(AltreTrattenute.Text) + CDbl(ArrAtt), 2)
        ' Same formula as NettoInBusta without Acconti and AltreTrattenute, so the figures above
        ' give 1.162,45; the two results always differ by exactly those two fields.
        EmolumentoNetto.Text = FormatNumber(CDbl(Emolumentolordo.Text) - CDbl(AltriFondiDipendente.Text) - CDbl(InpsDipendente.Text) - CDbl(InailDipendente.Text) - CDbl(IrpefNetta.Text) + CDbl(ArrAtt), 2)
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets a typed value replace the old one instead of being
    ''' appended to it.
    ''' </summary>
    Private Sub DCIrpef0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef0.Enter

        With DCIrpef0
            .Select(0, Len(DCIrpef0.Text))
        End With

    End Sub
    ''' <summary>
    ''' Runs only when the user commits a choice; a commit with no SelectedValue is ignored and the
    ''' stored account stays as it was.
    ''' </summary>
    Private Sub DCIrpef0_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef0.SelectionChangeCommitted
        With DCIrpef0
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' The chosen value is kept in a form-level field so the KeyPress handler can later
            ' tell whether this row has an account.
            ArrContoIrpef0 = .SelectedValue
            ' Rewriting Text from the selected item keeps the visible text in step with the stored
            ' value.
            .Text = .GetItemText(.SelectedItem)
            ' The row is saved under index 0 before focus moves, so the choice is recorded even if
            ' no amount is ever confirmed.
            SalvataggioIrpefTemp(0)
            ImpIrpef0.Focus()
        End With
    End Sub


    Private Sub DCIrpef0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef0.KeyPress
        ' Enter (13) and Tab (9) both confirm the combo; marking them handled stops the combo's
        ' own processing of those keys.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(ArrContoIrpef0) Then
                Call SalvataggioIrpefTemp(0)
                ImpIrpef0.Focus()
            Else
                ' With no account stored, the amount is forced to zero, the row is saved and focus
                ' skips every later row straight to Acconti; Totale_busta is not called on this
                ' path, so the totals reflect the zero only at the next recomputation.
                ImpIrpef0.Text = "0,00"
                SalvataggioIrpefTemp(0)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef0.Enter


        With ImpIrpef0
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Only Enter is acted on; every other key reaches the text box unchanged.
    ''' </summary>
    Private Sub ImpIrpef0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef0.Text) Then
                ' The error trap is set only in the numeric branch and lasts until On Error GoTo 0
                ' below, so a failing conversion leaves the box with whatever text it had reached
                ' and the row is still saved and totalled.
                On Error Resume Next
                ' ImportoConVirgola is a form-level field handed to ControllaVirgola, and the
                ' value it holds after that call is what gets formatted into the box.
                ImportoConVirgola = ImpIrpef0.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' Non-numeric text becomes zero, so the save and the totals that follow start from
                ' a parsable amount.
                ImpIrpef0.Text = "0,00"
            End If
            On Error GoTo 0
            ' Save, then recompute, then advance: the totals include this row's new amount before
            ' focus reaches row 1's combo.
            SalvataggioIrpefTemp(0)
            Totale_busta()

            DCIrpef1.Focus()
        End If
        ' KeyAscii is never altered above, so this writes back the same character, and the zero
        ' check only suppresses a NUL key.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DCIrpef1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef1.Enter
        With DCIrpef1
            .Select(0, Len(DCIrpef1.Text))
        End With

    End Sub
    Private Sub DCIrpef1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef1.SelectionChangeCommitted
        With DCIrpef1
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' Same pattern as row 0 with its own field and index 1; the index passed to
            ' SalvataggioIrpefTemp has to match the row whose controls are being edited.
            ArrContoIrpef1 = .SelectedValue
            .Text = .GetItemText(.SelectedItem)
            SalvataggioIrpefTemp(1)
            ImpIrpef1.Focus()
        End With
    End Sub

    Private Sub DCIrpef1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab moves to ImpIrpef1 when an account is stored, otherwise zeroes row 1
            ' and jumps to Acconti.
            If Not IsNt(ArrContoIrpef1) Then
                SalvataggioIrpefTemp(1)
                ImpIrpef1.Focus()
            Else
                ImpIrpef1.Text = "0,00"
                SalvataggioIrpefTemp(1)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef1.Enter


        With ImpIrpef1
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' No error trap is set in this handler, so an exception from ControllaVirgola or FormatNumber
    ''' is not suppressed as it is for row 0.
    ''' </summary>
    Private Sub ImpIrpef1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef1.Text) Then
                ImportoConVirgola = ImpIrpef1.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef1.Text = "0,00"
            End If
            ' Saved under index 1 before recomputing, after which focus moves on to row 2.
            SalvataggioIrpefTemp(1)
            Totale_busta()
            DCIrpef2.Focus()
        End If
    End Sub
    Private Sub DCIrpef2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef2.Enter
        With DCIrpef2
            .Select(0, Len(DCIrpef2.Text))
        End With

    End Sub
    Private Sub DCIrpef2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef2.SelectionChangeCommitted
        With DCIrpef2
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' Row 2 stores its choice in ArrContoIrpef2 and saves with index 2 before focusing
            ' ImpIrpef2.
            ArrContoIrpef2 = .SelectedValue
            .Text = .GetItemText(.SelectedItem)
            SalvataggioIrpefTemp(2)
            ImpIrpef2.Focus()
        End With
    End Sub


    Private Sub DCIrpef2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' For row 2 the Tab or Enter path also ends at Acconti when IsNt accepts
            ' ArrContoIrpef2.
            If Not IsNt(ArrContoIrpef2) Then
                SalvataggioIrpefTemp(2)
                ImpIrpef2.Focus()
            Else
                ImpIrpef2.Text = "0,00"
                SalvataggioIrpefTemp(2)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef2.Enter


        With ImpIrpef2
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ImpIrpef2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' A valid amount such as 45,5 is shown as 45,50 after FormatNumber; anything else
            ' becomes 0,00 before saving with index 2.
            If IsNumeric(ImpIrpef2.Text) Then
                ImportoConVirgola = ImpIrpef2.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef2.Text = "0,00"
            End If
            SalvataggioIrpefTemp(2)
            Totale_busta()
            ' Focus moves to row 3 only after Totale_busta has refreshed every total.
            DCIrpef3.Focus()
        End If
    End Sub
    Private Sub DCIrpef3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef3.Enter
        With DCIrpef3
            .Select(0, Len(DCIrpef3.Text))
        End With

    End Sub
    Private Sub DCIrpef3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef3.SelectionChangeCommitted
        With DCIrpef3
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' Row 3 follows the same store, save and focus sequence with index 3.
            ArrContoIrpef3 = .SelectedValue
            .Text = .GetItemText(.SelectedItem)
            SalvataggioIrpefTemp(3)
            ImpIrpef3.Focus()
        End With
    End Sub


    Private Sub DCIrpef3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' An account stored in ArrContoIrpef3 sends focus to ImpIrpef3; otherwise row 3 is
            ' zeroed and focus leaves the rows.
            If Not IsNt(ArrContoIrpef3) Then
                SalvataggioIrpefTemp(3)
                ImpIrpef3.Focus()
            Else
                ImpIrpef3.Text = "0,00"
                SalvataggioIrpefTemp(3)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef3.Enter


        With ImpIrpef3
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ImpIrpef3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef3.Text) Then
                ImportoConVirgola = ImpIrpef3.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef3.Text = "0,00"
            End If
            ' Index 3 is saved before recomputing; the next combo reached is DCIrpef4.
            SalvataggioIrpefTemp(3)
            Totale_busta()
            DCIrpef4.Focus()
        End If
    End Sub
    Private Sub DCIrpef4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef4.Enter
        With DCIrpef4
            .Select(0, Len(DCIrpef4.Text))
        End With

    End Sub
    Private Sub DCIrpef4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef4.SelectionChangeCommitted
        With DCIrpef4
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' Row 4 keeps its choice in ArrContoIrpef4 and saves with index 4.
            ArrContoIrpef4 = .SelectedValue
            .Text = .GetItemText(.SelectedItem)
            SalvataggioIrpefTemp(4)
            ImpIrpef4.Focus()
        End With
    End Sub


    Private Sub DCIrpef4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Without a stored account, row 4's amount is zeroed and focus jumps past rows 5 to 7
            ' to Acconti.
            If Not IsNt(ArrContoIrpef4) Then
                SalvataggioIrpefTemp(4)
                ImpIrpef4.Focus()
            Else
                ImpIrpef4.Text = "0,00"
                SalvataggioIrpefTemp(4)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef4.Enter


        With ImpIrpef4
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ImpIrpef4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef4.Text) Then
                ImportoConVirgola = ImpIrpef4.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef4.Text = "0,00"
            End If
            ' Saved under index 4, totals refreshed, then focus goes to DCIrpef5.
            SalvataggioIrpefTemp(4)
            Totale_busta()
            DCIrpef5.Focus()
        End If
    End Sub
    Private Sub DCIrpef5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef5.Enter
        With DCIrpef5
            .Select(0, Len(DCIrpef5.Text))
        End With

    End Sub
    Private Sub DCIrpef5_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef5.SelectionChangeCommitted
        With DCIrpef5
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' Row 5 stores its choice in ArrContoIrpef5 and saves with index 5.
            ArrContoIrpef5 = .SelectedValue
            .Text = .GetItemText(.SelectedItem)
            SalvataggioIrpefTemp(5)
            ImpIrpef5.Focus()
        End With
    End Sub


    Private Sub DCIrpef5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef5.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Row 5 takes the same Enter or Tab branching on ArrContoIrpef5.
            If Not IsNt(ArrContoIrpef5) Then
                SalvataggioIrpefTemp(5)
                ImpIrpef5.Focus()
            Else
                ImpIrpef5.Text = "0,00"
                SalvataggioIrpefTemp(5)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef5.Enter


        With ImpIrpef5
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ImpIrpef5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef5.Text) Then
                ImportoConVirgola = ImpIrpef5.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef5.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef5.Text = "0,00"
            End If
            ' Saved under index 5, totals refreshed, then focus goes to DCIrpef6.
            SalvataggioIrpefTemp(5)
            Totale_busta()
            DCIrpef6.Focus()
        End If
    End Sub
    Private Sub DCIrpef6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef6.Enter
        With DCIrpef6
            ' As in the other rows, entering row 6's combo selects its whole text so typing
            ' replaces it.
            .Select(0, Len(DCIrpef6.Text))
        End With

    End Sub
    Private Sub DCIrpef6_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCIrpef6.SelectionChangeCommitted
        With DCIrpef6
            If Information.IsNothing(.SelectedValue) Then Exit Sub
            ' Row 6 stores its choice in ArrContoIrpef6 and saves with index 6 before focusing
            ' ImpIrpef6.
            ArrContoIrpef6 = .SelectedValue
            .Text = .GetItemText(.SelectedItem)
            SalvataggioIrpefTemp(6)
            ImpIrpef6.Focus()
        End With
    End Sub

End Class
