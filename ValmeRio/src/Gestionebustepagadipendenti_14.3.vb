' Drives keyboard data entry on a payslip form: eight account/amount rows (DCIrpef0–7 with
' ImpIrpef0–7), then the Acconti and AltreTrattenute boxes, plus the site selectors ComboSede and
' ComboSedeAmm. Each row's combo stores its chosen value in the matching ArrContoIrpefN field.
' Each amount box rewrites its text to two decimals. Both steps call SalvataggioIrpefTemp with the
' row number, and the amount handlers then call Totale_busta. Focus moves row by row from combo to
' amount to the next combo, and a combo left without an account jumps straight to Acconti. The
' site combos depend on shared state (C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm,
' C_Valuta): entering them with no project sends focus back to DcProgetto, and an unset
' administrative site is filled from the competence site. Option Strict Off is relied on for
' implicit conversions such as assigning TextBox text to ImportoConVirgola, SelectedValue objects
' to the site fields, and Boolean results to Short.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Data.SqlClient


Partial Friend Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form

#Region "Designer"

#End Region
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms row 0; Handled stops the key reaching the combo. If
    ''' IsNothing.IsNt returns false for ArrContoIrpef0, the row is saved and focus goes to its
    ''' amount. Otherwise "0,00" is written into the amount before SalvataggioIrpefTemp(0) runs, and
    ''' focus skips every remaining row to Acconti.
    ''' </summary>
    Private Sub DCIrpef0_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef0.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef0) Then
                SalvataggioIrpefTemp(0)
                ImpIrpef0.Focus()
            Else
                ImpIrpef0.Text = "0,00"
                SalvataggioIrpefTemp(0)
                Acconti.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry means the first typed digit replaces the old amount
    ''' instead of being appended to it.
    ''' </summary>
    Private Sub ImpIrpef0_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef0.Enter
        With ImpIrpef0
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Only Enter is intercepted here, so Tab keeps its default focus movement and does not save or
    ''' reformat. A numeric entry is passed through ControllaVirgola and then FormatNumber with two
    ''' decimals: under a comma-decimal culture, typing 12,5 shows 12,50. Non-numeric or empty text
    ''' becomes "0,00". The row is saved and the payslip total recomputed before focus moves to row
    ''' 1's account combo.
    ''' </summary>
    Private Sub ImpIrpef0_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef0.Text) Then
                ImportoConVirgola = ImpIrpef0.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef0.Text = "0,00"
            End If
            SalvataggioIrpefTemp(0)
            Totale_busta()
            DCIrpef1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The With block is not used; the select targets DCIrpef1 directly, highlighting the editable
    ''' text so typing replaces it.
    ''' </summary>
    Private Sub DCIrpef1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef1.Enter
        With DCIrpef1
            DCIrpef1.Select(0, Len(DCIrpef1.Text))
        End With
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires when the user commits a pick, not when the code sets Text or
    ''' SelectedValue. A null SelectedValue returns before CDbl, which would otherwise fail
    ''' converting Nothing. Writing the item's display text back keeps the visible text in line with
    ''' the stored value. The row is saved immediately, so picking with the mouse saves without
    ''' Enter.
    ''' </summary>
    Private Sub DCIrpef1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef1.SelectionChangeCommitted
        If DCIrpef1.SelectedValue Is Nothing Then Return
        ArrContoIrpef1 = CDbl(DCIrpef1.SelectedValue)
        DCIrpef1.Text = DCIrpef1.GetItemText(DCIrpef1.SelectedItem)
        SalvataggioIrpefTemp(1)
        ImpIrpef1.Focus()
    End Sub
    ''' <summary>
    ''' Same Enter/Tab rule as row 0: a row whose account gives false from IsNt moves on to its
    ''' amount, otherwise the amount is zeroed, saved and the rest of the rows are skipped.
    ''' </summary>
    Private Sub DCIrpef1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef1) Then
                SalvataggioIrpefTemp(1)
                ImpIrpef1.Focus()
            Else
                ImpIrpef1.Text = "0,00"
                SalvataggioIrpefTemp(1)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef1.Enter
        With ImpIrpef1
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Same normalisation as row 0's amount. Enter here saves row 1, updates the total and moves on
    ''' to row 2's combo.
    ''' </summary>
    Private Sub ImpIrpef1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef1.KeyPress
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
            SalvataggioIrpefTemp(1)
            Totale_busta()
            DCIrpef2.Focus()
        End If
    End Sub
    Private Sub DCIrpef2_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef2.Enter
        With DCIrpef2
            DCIrpef2.Select(0, Len(DCIrpef2.Text))
        End With
    End Sub
    ''' <summary>
    ''' Mouse or list commit for row 2: stores the numeric value in ArrContoIrpef2, saves the row
    ''' and moves to ImpIrpef2.
    ''' </summary>
    Private Sub DCIrpef2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef2.SelectionChangeCommitted
        If DCIrpef2.SelectedValue Is Nothing Then Return
        ArrContoIrpef2 = CDbl(DCIrpef2.SelectedValue)
        DCIrpef2.Text = DCIrpef2.GetItemText(DCIrpef2.SelectedItem)
        SalvataggioIrpefTemp(2)
        ImpIrpef2.Focus()
    End Sub
    ''' <summary>
    ''' Row 2 keyboard confirm. Like every earlier row, an account for which IsNt gives true ends
    ''' the row chain at Acconti.
    ''' </summary>
    Private Sub DCIrpef2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef2) Then
                SalvataggioIrpefTemp(2)
                ImpIrpef2.Focus()
            Else
                ImpIrpef2.Text = "0,00"
                SalvataggioIrpefTemp(2)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef2_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef2.Enter
        With ImpIrpef2
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 2 amount: numeric text is formatted to two decimals, anything else becomes "0,00"; then
    ''' save, total, and on to DCIrpef3.
    ''' </summary>
    Private Sub ImpIrpef2_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef2.Text) Then
                ImportoConVirgola = ImpIrpef2.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef2.Text = "0,00"
            End If
            SalvataggioIrpefTemp(2)
            Totale_busta()
            DCIrpef3.Focus()
        End If
    End Sub
    Private Sub DCIrpef3_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef3.Enter
        With DCIrpef3
            DCIrpef3.Select(0, Len(DCIrpef3.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 3 commit: the guard on SelectedValue must stay ahead of CDbl.
    ''' </summary>
    Private Sub DCIrpef3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef3.SelectionChangeCommitted
        If DCIrpef3.SelectedValue Is Nothing Then Return
        ArrContoIrpef3 = CDbl(DCIrpef3.SelectedValue)
        DCIrpef3.Text = DCIrpef3.GetItemText(DCIrpef3.SelectedItem)
        SalvataggioIrpefTemp(3)
        ImpIrpef3.Focus()
    End Sub
    ''' <summary>
    ''' Row 3 Enter/Tab: with an account the row is saved and focus goes to ImpIrpef3; without one
    ''' the zeroed row is saved and focus leaves the grid.
    ''' </summary>
    Private Sub DCIrpef3_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef3) Then
                SalvataggioIrpefTemp(3)
                ImpIrpef3.Focus()
            Else
                ImpIrpef3.Text = "0,00"
                SalvataggioIrpefTemp(3)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef3_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef3.Enter
        With ImpIrpef3
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 3 amount; the save happens after the text is reformatted, so the formatted value is what
    ''' the box holds during SalvataggioIrpefTemp(3).
    ''' </summary>
    Private Sub ImpIrpef3_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef3.KeyPress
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
            SalvataggioIrpefTemp(3)
            Totale_busta()
            DCIrpef4.Focus()
        End If
    End Sub
    Private Sub DCIrpef4_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef4.Enter
        With DCIrpef4
            DCIrpef4.Select(0, Len(DCIrpef4.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 4 commit, same as earlier rows, storing into ArrContoIrpef4 before the save call reads
    ''' row 4.
    ''' </summary>
    Private Sub DCIrpef4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef4.SelectionChangeCommitted
        If DCIrpef4.SelectedValue Is Nothing Then Return
        ArrContoIrpef4 = CDbl(DCIrpef4.SelectedValue)
        DCIrpef4.Text = DCIrpef4.GetItemText(DCIrpef4.SelectedItem)
        SalvataggioIrpefTemp(4)
        ImpIrpef4.Focus()
    End Sub
    ''' <summary>
    ''' Row 4 keyboard confirm, with the same zero-and-jump path to Acconti.
    ''' </summary>
    Private Sub DCIrpef4_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef4) Then
                SalvataggioIrpefTemp(4)
                ImpIrpef4.Focus()
            Else
                ImpIrpef4.Text = "0,00"
                SalvataggioIrpefTemp(4)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef4_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef4.Enter
        With ImpIrpef4
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 4 amount; Enter advances to DCIrpef5.
    ''' </summary>
    Private Sub ImpIrpef4_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef4.KeyPress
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
            SalvataggioIrpefTemp(4)
            Totale_busta()
            DCIrpef5.Focus()
        End If
    End Sub
    Private Sub DCIrpef5_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef5.Enter
        With DCIrpef5
            DCIrpef5.Select(0, Len(DCIrpef5.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 5 commit into ArrContoIrpef5, then save and focus to its amount.
    ''' </summary>
    Private Sub DCIrpef5_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef5.SelectionChangeCommitted
        If DCIrpef5.SelectedValue Is Nothing Then Return
        ArrContoIrpef5 = CDbl(DCIrpef5.SelectedValue)
        DCIrpef5.Text = DCIrpef5.GetItemText(DCIrpef5.SelectedItem)
        SalvataggioIrpefTemp(5)
        ImpIrpef5.Focus()
    End Sub
    ''' <summary>
    ''' Row 5 Enter/Tab confirm.
    ''' </summary>
    Private Sub DCIrpef5_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef5.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef5) Then
                SalvataggioIrpefTemp(5)
                ImpIrpef5.Focus()
            Else
                ImpIrpef5.Text = "0,00"
                SalvataggioIrpefTemp(5)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef5_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef5.Enter
        With ImpIrpef5
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 5 amount; Enter advances to DCIrpef6.
    ''' </summary>
    Private Sub ImpIrpef5_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef5.KeyPress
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
            SalvataggioIrpefTemp(5)
            Totale_busta()
            DCIrpef6.Focus()
        End If
    End Sub
    Private Sub DCIrpef6_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef6.Enter
        With DCIrpef6
            DCIrpef6.Select(0, Len(DCIrpef6.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 6 commit into ArrContoIrpef6.
    ''' </summary>
    Private Sub DCIrpef6_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef6.SelectionChangeCommitted
        If DCIrpef6.SelectedValue Is Nothing Then Return
        ArrContoIrpef6 = CDbl(DCIrpef6.SelectedValue)
        DCIrpef6.Text = DCIrpef6.GetItemText(DCIrpef6.SelectedItem)
        SalvataggioIrpefTemp(6)
        ImpIrpef6.Focus()
    End Sub
    ''' <summary>
    ''' Row 6 Enter/Tab confirm.
    ''' </summary>
    Private Sub DCIrpef6_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef6.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef6) Then
                SalvataggioIrpefTemp(6)
                ImpIrpef6.Focus()
            Else
                ImpIrpef6.Text = "0,00"
                SalvataggioIrpefTemp(6)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef6_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef6.Enter
        With ImpIrpef6
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 6 amount; Enter advances to DCIrpef7, the last row.
    ''' </summary>
    Private Sub ImpIrpef6_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImpIrpef6.Text) Then
                ImportoConVirgola = ImpIrpef6.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef6.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef6.Text = "0,00"
            End If
            SalvataggioIrpefTemp(6)
            Totale_busta()
            DCIrpef7.Focus()
        End If
    End Sub
    Private Sub DCIrpef7_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef7.Enter
        With DCIrpef7
            DCIrpef7.Select(0, Len(DCIrpef7.Text))
        End With
    End Sub
    ''' <summary>
    ''' Row 7 commit into ArrContoIrpef7, then save and focus to ImpIrpef7.
    ''' </summary>
    Private Sub DCIrpef7_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCIrpef7.SelectionChangeCommitted
        If DCIrpef7.SelectedValue Is Nothing Then Return
        ArrContoIrpef7 = CDbl(DCIrpef7.SelectedValue)
        DCIrpef7.Text = DCIrpef7.GetItemText(DCIrpef7.SelectedItem)
        SalvataggioIrpefTemp(7)
        ImpIrpef7.Focus()
    End Sub
    ''' <summary>
    ''' Row 7 Enter/Tab confirm; both branches of the last row lead out of the grid, one through the
    ''' amount box.
    ''' </summary>
    Private Sub DCIrpef7_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef7.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(ArrContoIrpef7) Then
                SalvataggioIrpefTemp(7)
                ImpIrpef7.Focus()
            Else
                ImpIrpef7.Text = "0,00"
                SalvataggioIrpefTemp(7)
                Acconti.Focus()
            End If
        End If
    End Sub
    Private Sub ImpIrpef7_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ImpIrpef7.Enter
        With ImpIrpef7
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Last amount row: instead of another combo, Enter moves focus to Acconti, so the chain ends
    ''' here after saving row 7 and recomputing the total.
    ''' </summary>
    Private Sub ImpIrpef7_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImpIrpef7.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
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
    ''' Prepara_inserimento runs before error trapping is turned on, so its errors still propagate.
    ''' Any error raised from Ridimensiona_dettaglio onward is ignored.
    ''' </summary>
    Private Sub Combo4_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Leave
        Prepara_inserimento()
        On Error Resume Next
        Ridimensiona_dettaglio()
    End Sub
    ''' <summary>
    ''' Same two-decimal normalisation as the amount rows, but nothing is saved per row; only the
    ''' total is recomputed. Invalid text gets FormatNumber(0, 2), which follows the current culture
    ''' rather than the fixed "0,00" literal used in the rows.
    ''' </summary>
    Private Sub Acconti_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Acconti.Text) Then
                ImportoConVirgola = Acconti.Text
                ControllaVirgola(ImportoConVirgola)
                Acconti.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Acconti.Text = FormatNumber(0, 2)
            End If
            Totale_busta()
            AltreTrattenute.Focus()
        End If
    End Sub
    ''' <summary>
    ''' When C_Contatto is 0, entering Combo1 forwards focus to DataCombo1, so the combo is skipped
    ''' until a contact value exists.
    ''' </summary>
    Private Sub Combo1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Enter
        If C_Contatto = 0 Then
            Me.DataCombo1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' When C_Contatto is above 0, leaving Combo1 sends focus to Databusta rather than the next
    ''' control in tab order.
    ''' </summary>
    Private Sub Combo1_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Leave
        If C_Contatto > 0 Then
            Me.Databusta.Focus()
        End If
    End Sub
    ''' <summary>
    ''' k holds the Boolean from IsNothing.IsNt as a Short (True becomes -1), and any non-zero value
    ''' counts as true in the If. When IsNt returns true for the project, focus is sent back to
    ''' DcProgetto and nothing is loaded.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        Dim k As Short
        k = IsNothing.IsNt(C_ProgettoRendiconto)
        If k Then
            DcProgetto.Focus()
        Else
            ' Both site lists are rebound from elencosedi sorted by city, showing Città and
            ' keeping idsede as the value, on every entry to ComboSede.
            CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
            CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
            ' And evaluates both operands, so the comparison with 10000001 runs even when the
            ' first test is false. Only projects above that number colour the combo and derive the
            ' competence site through Funzioni.Sede_progetto. The administrative site is filled
            ' from it only when IsNt returns true for C_SedeAmm, so an existing choice is kept.
            If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                C_SedeCompetenza = Funzioni.Sede_progetto(C_ProgettoRendiconto)
                If Not IsNothing.IsNt(C_SedeCompetenza) Then
                    If IsNothing.IsNt(C_SedeAmm) Then
                        C_SedeAmm = C_SedeCompetenza
                    End If
                End If
            End If
            ' The displayed texts are set after the lists are rebound, so each combo shows the
            ' city looked up by id for the current site fields.
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If
    End Sub
    ''' <summary>
    ''' A committed pick stores the raw SelectedValue object in C_SedeCompetenza through an implicit
    ''' conversion. If IsNt returns true for C_SedeAmm, it takes the same site and its combo text is
    ''' refreshed. C_Valuta is set to 1001 before focus moves on. Focus goes to ComboSedeAmm only
    ''' when Funzioni.UsaSedeAmm() returns true, otherwise to DCBItem.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            If IsNothing.IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
        End If
        C_Valuta = 1001
        If Funzioni.UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DCBItem.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard path matching the commit handler. The key is marked handled even when IsNt returns
    ''' true for C_SedeCompetenza, and in that case Enter or Tab does nothing and focus stays on the
    ''' combo.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                If IsNothing.IsNt(C_SedeAmm) Then
                    C_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                C_Valuta = 1001
                If Funzioni.UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCBItem.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prepara_inserimento runs on every exit from the combo, whether or not the site changed, and
    ''' C_Valuta is set again afterwards.
    ''' </summary>
    Private Sub ComboSede_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Leave
        Prepara_inserimento()
        C_Valuta = 1001 '06/09/2007 AGGIUNTO PER NON FAR FARE DUBBIO VALUTA
    End Sub
    ''' <summary>
    ''' A committed pick sets C_SedeAmm from SelectedValue and writes back the display text. Focus
    ''' moves to NrPr only when IsNt returns false for the stored value.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(C_SedeAmm) Then
            NrPr.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same project gate as ComboSede_Enter, but the lists are not reloaded here. The
    ''' administrative site is filled from the competence site only when IsNt returns true for
    ''' C_SedeAmm and false for C_SedeCompetenza. The text is then selected so typing replaces it.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        Dim h As Short
        h = IsNothing.IsNt(C_ProgettoRendiconto)
        If h Then
            DcProgetto.Focus()
        Else
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
                C_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab is always consumed, but focus only advances to NrPr when IsNt returns false for
    ''' C_SedeAmm.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_SedeAmm) Then
                NrPr.Focus()
            End If
        End If
    End Sub

End Class
