' Drives data entry on a bookkeeping form through its combo boxes, in a fixed order. The user
' picks a project first, then an operating site and, when UsaSedeAmm allows it, an administrative
' site, and then moves on to the Data field; the account combo then decides whether DataCombo1 or
' Command5 receives focus. The handlers share form-level fields such as C_Progetto, C_Sede,
' C_SedeAmm and C_contoCp, so each handler relies on the values that earlier steps stored. A
' separate filter pair, DcProgettoF and DcSedeF, feeds C_ProgettoF and C_SedeAmmF and reloads the
' listing through CaricaFiltri and LeggiTabella.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filter combo for the listing; its value goes to C_ProgettoF, not to C_Progetto, so filtering
    ''' never changes the project being entered.
    ''' </summary>
    Public WithEvents DcProgettoF As System.Windows.Forms.ComboBox
    Public WithEvents DcSedeF As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Receives focus instead of DataCombo1 when IdContoLeggi rejects the chosen account and group.
    ''' </summary>
    Public WithEvents Command5 As System.Windows.Forms.Button

    ''' <summary>
    ''' On a committed choice, stores the account, derives its linked group and refreshes both
    ''' balance labels. It then routes focus one of three ways: badge accounts enable DataCombo1,
    ''' accounts that IdContoLeggi rejects tint DataCombo1 and jump to Command5, and all others show
    ''' DataCombo1 in white.
    ''' </summary>
    Private Sub DcBitemCp_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBitemCp.SelectionChangeCommitted
        If DcBitemCp.SelectedValue Is Nothing Then Exit Sub

        C_contoCp = DcBitemCp.SelectedValue
        ' Rewrites the text from the selected item so the box shows the committed entry rather
        ' than any partial text the user typed.
        DcBitemCp.Text = DcBitemCp.GetItemText(DcBitemCp.SelectedItem)
        If IsNt(C_contoCp) Then
            DcBitemCp.Focus()
            Exit Sub
        End If

        ' The group comes from the account, so every later check in this handler needs a valid
        ' C_contoCp set first.
        C_IdgruppoCp = Conto_Collegato(C_contoCp)
        Saldo_Cassa1.Text = Saldo_Cassa()
        Saldo_Banca1.Text = Saldo_Banca()

        If Not (IsNt(C_contoCp)) And Not (IsNt(C_IdgruppoCp)) Then
            If F_UsaBadge(C_contoCp) Then
                DataCombo1.Enabled = True
                DataCombo1.Visible = True
                DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DataCombo1.Focus()
                Exit Sub
            End If
            ' IdContoLeggi receives the shared Variabile_passaggio pair, not the C_ fields
            ' themselves, so these two copies must come right before the call.
            Variabile_passaggio = C_contoCp
            Variabile_passaggio1 = C_IdgruppoCp
            If Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
                DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                ' Clears the supplier value so no leftover one stays with an account that failed
                ' the lookup.
                C_fornitoreCp = 0
                Command5.Focus()
                Exit Sub
            End If


            DataCombo1.Visible = True
            DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DataCombo1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The account list relies on a chosen project, so entering without one sends the user back to
    ''' DcProgetto.
    ''' </summary>
    Private Sub DcBitemCp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitemCp.Enter
        If IsNt(C_Progetto) Then
            DcProgetto.Focus()
        Else
            With DcBitemCp
                .Select(0, Len(.Text))
            End With
        End If

    End Sub
    ''' <summary>
    ''' Runs the same routing as the selection handler, but only on Enter (13) or Tab (9). It works
    ''' on C_contoCp as already stored and never reads SelectedValue, so typed text that was not
    ''' committed does not change the account.
    ''' </summary>
    Private Sub DcBitemCp_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitemCp.KeyPress


        If Not Asc(e.KeyChar) = Windows.Forms.Keys.Enter And Not Asc(e.KeyChar) = Windows.Forms.Keys.Tab Then Exit Sub

        If IsNt(C_contoCp) Then Exit Sub
        If Not IsNt(C_contoCp) Then C_IdgruppoCp = Conto_Collegato(C_contoCp)

        Saldo_Cassa1.Text = Saldo_Cassa()
        Saldo_Banca1.Text = Saldo_Banca()

        If Not (IsNt(C_contoCp)) And Not (IsNt(C_IdgruppoCp)) Then
            If F_UsaBadge(C_contoCp) Then
                DataCombo1.Enabled = True
                DataCombo1.Visible = True
                DataCombo1.Visible = True
                DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DataCombo1.Focus()
                Exit Sub
            End If
            Variabile_passaggio = C_contoCp
            Variabile_passaggio1 = C_IdgruppoCp
            If Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
                DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                C_fornitoreCp = 0
                Command5.Focus()
                Exit Sub
            End If

            DataCombo1.Visible = True
            DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DataCombo1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On Error Resume Next makes a failure in LeggiTabella or CaricaFiltri skip only that
    ''' statement, so focus still moves on to DcSedeF.
    ''' </summary>
    Private Sub DcProgettoF_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoF.SelectionChangeCommitted
        If DcProgettoF.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default


        C_ProgettoF = DcProgettoF.SelectedValue
        DcProgettoF.Text = DcProgettoF.GetItemText(DcProgettoF.SelectedItem)

        LeggiTabella()
        CaricaFiltri()


        DcSedeF.Focus()
    End Sub

    ''' <summary>
    ''' Reloads the filter lists on every entry, then shows the project's titolobreve looked up by
    ''' C_ProgettoF, with all of it selected so that typing replaces it.
    ''' </summary>
    Private Sub DcProgettoF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoF.Enter

        CaricaFiltri()
        With DcProgettoF
            .Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoF)
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DcProgettoF_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoF.KeyPress
        If Asc(e.KeyChar) = Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = Windows.Forms.Keys.Tab Then

            CaricaFiltri()
            LeggiTabella()

            DcSedeF.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Delete without Shift clears the project filter: C_ProgettoF becomes 0 and the filters and
    ''' listing reload without it.
    ''' </summary>
    Private Sub DcProgettoF_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoF.KeyUp
        If eventArgs.Shift = 0 And (eventArgs.KeyCode = System.Windows.Forms.Keys.Delete) Then
            C_ProgettoF = 0
            CaricaFiltri()
            LeggiTabella()
        End If

    End Sub
    ''' <summary>
    ''' Stores the entry project and rebuilds the dependent list through CaricaDcBItem before focus
    ''' moves to ComboSede, whose Enter handler then fills in the sites.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default


        C_Progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        CaricaDcBItem()
        ComboSede.Focus()
    End Sub

    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        With DcProgetto
            .Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab rebuilds and advances only when a project is already set; otherwise focus stays
    ''' here.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = Windows.Forms.Keys.Tab Then
            If Not IsNt(C_Progetto) Then
                CaricaDcBItem()

                ComboSede.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shift+R clears the entry project and its text and then reloads the listing.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            C_Progetto = 0
            DcProgetto.Text = ""


            LeggiTabella()

        End If

    End Sub
    ''' <summary>
    ''' Ids above 10000001 take their operating site from Sede_progetto; for example, 10000002 takes
    ''' this branch while 10000001 takes the else branch. That site is filled in, the combo is
    ''' tinted, and focus skips past it. For other projects the site defaults to Id_SedeGlobale and
    ''' the administrative site defaults to the site, but only when they are still empty.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNt(C_Progetto) Then Exit Sub
        If C_Progetto > 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            C_Sede = Sede_progetto(C_Progetto)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            If IsNt(C_SedeAmm) Then C_SedeAmm = Sede_progetto(C_Progetto)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else
            If IsNt(C_Sede) Then C_Sede = Id_SedeGlobale
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_Sede
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ComboSede.Focus()
        End If

        ' Reloads the listing on every exit that has a project, after focus has already been
        ' moved.
        LeggiTabella()
    End Sub
    ''' <summary>
    ''' Repeats the project-based site lookup on entry, so arriving by mouse or Tab gives the same
    ''' defaults as leaving DcProgetto.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

        If IsNt(C_Progetto) Then DcProgetto.Focus() : Exit Sub
        If Not IsNt(C_Progetto) And C_Progetto > 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            C_Sede = Sede_progetto(C_Progetto)
            If IsNt(C_SedeAmm) Then C_SedeAmm = Sede_progetto(C_Progetto)
            ' Fills in the text and moves on only when the project resolves to a site; otherwise
            ' the user picks one here.
            If Not IsNt(C_Sede) Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Enabled = True
                Else
                    Data.Enabled = True
                    Data.Focus()
                End If
            End If
        End If
        ' Runs on every entry, including after focus was sent to Data above, so ComboSede ends up
        ' white with its text selected.
        With ComboSede
            .BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' The next stop depends on UsaSedeAmm: ComboSedeAmm when administrative sites are in use, Data
    ''' otherwise.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        C_Sede = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If Not IsNt(C_Sede) Then
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        End If

    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = Windows.Forms.Keys.Tab Then

            If Not IsNt(C_Sede) Then
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters by administrative site through C_SedeAmmF, reloads the listing, then moves to
    ''' DataCombo5.
    ''' </summary>
    Private Sub DcSedeF_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSedeF.SelectionChangeCommitted
        If DcSedeF.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmmF = DcSedeF.SelectedValue
        DcSedeF.Text = DcSedeF.GetItemText(DcSedeF.SelectedItem)

        LeggiTabella()

        DataCombo5.Focus()
    End Sub
    ''' <summary>
    ''' Refreshes the filter lists before the user picks, so they reflect the current C_ProgettoF.
    ''' </summary>
    Private Sub DcSedeF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedeF.Enter

        CaricaFiltri()
        With DcSedeF
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DcSedeF_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedeF.KeyPress
        If Asc(e.KeyChar) = Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = Windows.Forms.Keys.Tab Then

            LeggiTabella()

            DataCombo5.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A committed administrative site ends the site steps and sends focus to Data.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(C_SedeAmm) Then
            Data.Focus()
        End If

    End Sub

    ''' <summary>
    ''' When the administrative site is still empty, it copies the operating site; for example,
    ''' C_Sede 5 with no C_SedeAmm gives both 5.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_Progetto) Then DcProgetto.Focus() : Exit Sub
        If IsNt(C_SedeAmm) And Not IsNt(C_Sede) Then
            C_SedeAmm = C_Sede
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab advances to Data only once an administrative site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = Windows.Forms.Keys.Tab Then
            If Not IsNt(C_SedeAmm) Then Data.Focus()

        End If
    End Sub

End Class
