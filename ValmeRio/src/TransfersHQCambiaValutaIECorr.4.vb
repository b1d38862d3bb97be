' Event handlers for a form where the user picks a project, a seat, an administrative seat, a
' second administrative seat and a bank account. Each choice is kept in shared variables such as
' C_ProgettoRendiconto, C_SedeC, C_SedeAmm, C_SedeAmm1 and C_contobanca, which the later handlers
' read. The project's Leave handler derives the seat and account from the project. The seat
' handlers copy the seat into the administrative seat when that one is empty, then move focus
' along a fixed chain ending at DataCombo1 or DataCombo2. Most handlers finish by calling
' Visualizza.
Option Strict Off
Option Explicit On
Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form
    Public WithEvents ComboSedeAmm1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Filled with the same query as DcProgetto each time F8 or F9 reloads the project list.
    ''' </summary>
    Public WithEvents DcProgetto1 As System.Windows.Forms.ComboBox
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        ' F8 without Shift reloads DcProgetto with open projects whose titolobreve contains the
        ' typed text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            ' The query text is rebuilt from scratch on every key press.
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                ' Jumping to the label skips the " and " joiner, so the like filter follows the
                ' where directly.
                GoTo onlysedeamm
            End If
            sql = sql & vbCrLf & " and " 'lo metto nel caso sia impostato il metodo 1
onlysedeamm:
            ' The typed text passes through Controlla_Likestringa and is wrapped in % on both
            ' sides, so typing "abc" gives titolobreve like '%abc%'.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            ' Rows with chiuso equal to 0 or null are kept, so closed projects are left out of the
            ' F8 list.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' From here on, errors in this handler are skipped, so a failed lookup leaves the
            ' combo text as it was.
            On Error Resume Next
            On Error Resume Next
            ' The shown text is set back to the title of the current C_ProgettoRendiconto after
            ' the list is refilled.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                ' Selecting all the text lets the next keystroke replace it.
                .Select(0, Len(.Text))
            End With

        End If
        ' F9 without Shift lists every project, closed ones included, with no text filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

        ' Errors in the first part of the handler show S_WarnAccTransfers and end the handler.
        On Error GoTo errore
        ' All of this block needs a project to be set; otherwise the handler only calls Visualizza
        ' and moves focus.
        If Not IsNt(C_ProgettoRendiconto) Then

            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ' Ids above 10000001 take their seat from Sede_progetto, for example 10000005 gives
            ' Sede_progetto(10000005). Exactly 10000001 falls back to Sede_Passaggio, but only
            ' when no seat is set yet. Lower ids leave C_SedeC unchanged.
            If C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            ElseIf C_ProgettoRendiconto = 10000001 And IsNt(C_SedeC) Then
                C_SedeC = Sede_Passaggio
            End If

            ' The administrative seat defaults to the seat when it is still empty.
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' The account comes from F_ContoTransfers and its linked group from Conto_Collegato.
            ' Combo4 shows NomeConto and contoreport joined with a space by the query expression.
            C_ContoTransfers = F_ContoTransfers()
            C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
            Combo4.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoTransfers)
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' This stays active for the rest of the handler, so errors after this point no longer
            ' reach errore.
            On Error Resume Next
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Visualizza()
        ' For project 10000001 the seat combo is left editable-looking and gets focus so the seat
        ' can be chosen by hand. Other projects skip to the administrative seat if it is visible,
        ' otherwise to DataCombo1.
        If C_ProgettoRendiconto = 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible = True Then

                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()

            End If

        End If
        Exit Sub
errore:

        MsgBox(S_WarnAccTransfers)
    End Sub
    'Evento aggiunto da modifica SQL Server 2000
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        ' Nothing is stored when the commit has no selected value.
        If DCBanca1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        ' C_idgruppo2 is kept in step with the chosen bank account.
        C_idgruppo2 = Conto_Collegato(C_contobanca)
        Descrizione.Focus()
    End Sub
    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' 13 is Enter and 9 is Tab. Both are swallowed, and focus moves to Descrizione only once
        ' an account has been chosen.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNt(C_contobanca) Then Descrizione.Focus()

        End If
    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' When the project sets the seat, the seat combo is passed over right away: focus jumps to
        ' the administrative seat or DataCombo1.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
            If Not IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm = True Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo1.Focus()
                End If

            End If
        Else
            ' In a single-line If the statements after the colon belong to the Then part. So the
            ' administrative seat is defaulted only when C_SedeC was empty and has just been set
            ' from Sede_Passaggio.
            If IsNt(C_SedeC) Then C_SedeC = Sede_Passaggio : If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
    End Sub
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected value becomes the seat. The administrative seat copies it only if still
        ' empty.
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
        If Not IsNt(C_SedeC) Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' UsaSedeAmm decides whether the administrative seat is offered or focus goes straight
            ' to DataCombo1.
            If UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If

        End If

        ' Runs even when no seat resulted from the selection.
        Visualizza()
    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Same flow as a committed selection, but here Visualizza runs only when a seat is set.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
            If Not IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm = True Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo1.Focus()
                End If

                Visualizza()
            End If
        End If
    End Sub
    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        ' F4 without Shift calls VisualizzaFiltra.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then
            VisualizzaFiltra()
        End If
    End Sub
    Private Sub ComboSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Leave

        Visualizza()
    End Sub
    'Evento aggiunto da modifica SQL Server 2000
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Sets the administrative seat directly, overriding any default copied from the seat.
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        Visualizza()
        DataCombo1.Focus()
    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' The text is reloaded from C_SedeAmm, so typed text that was never committed is
            ' replaced by the stored seat's city.
            If Not IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Visualizza()
            DataCombo1.Focus()
        End If
    End Sub
    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        ' F4 without Shift calls VisualizzaFiltraAmm.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then
            VisualizzaFiltraAmm()
        End If
    End Sub
    'Evento aggiunto da modifica SQL Server 2000
    Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted
        If ComboSedeAmm1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' C_SedeAmm1 is a separate chain from C_SedeAmm, and its focus goes on to DataCombo2.
        C_SedeAmm1 = ComboSedeAmm1.SelectedValue
        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)
        DataCombo2.Focus()
    End Sub
    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
        With ComboSedeAmm1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' On Enter or Tab an empty C_SedeAmm1 takes C_SedeCompetenza_C when that is set. An
            ' already chosen value is kept as is.
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If

            DataCombo2.Focus()

        End If
    End Sub
End Class
