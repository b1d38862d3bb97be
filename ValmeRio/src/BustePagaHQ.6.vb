' Keeps the form's header selections (project, country, competence site, administrative site,
' currency) consistent as focus moves between their combo boxes. The handlers share the fields
' C_ProgettoRendiconto, C_Stato, VariabiliComuni.C_SedeCompetenza and C_SedeAmm, show each one's
' text through CaricaValoriControlli.CaricaValore lookups, and copy the ids into the per-machine
' table TempLggBusta plus NomePc. Focus is pushed along project, country, competence site,
' administrative site (BPNField) and currency. BPNField is skipped when Funzioni.UsaSedeAmm is
' false. Project ids above 10000001 also skip the site combo, because their site is read from the
' project.
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    Private Sub BPNDcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDcProgetto.Leave
        ' Errors from the lookups or updates below are ignored, so a failing step leaves the
        ' remaining steps to run.
        On Error Resume Next
        'sul leave cerca la valuta della sede del progetto
        If IsNt(C_Valuta) Then C_Valuta = 1001
        If IsNt(VariabiliComuni.C_SedeCompetenza) Then
            VariabiliComuni.C_SedeCompetenza = Identificasede.Id_SedeGlobale
        End If

        ' Only project ids above 10000001 carry their own site. For example, for project 10000050,
        ' C_SedeCompetenza becomes Sede_progetto(10000050), while 10000001 or a null id keeps the
        ' global site set above.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            Cursor = Cursors.Default
            VariabiliComuni.C_SedeCompetenza = Funzioni.Sede_progetto(C_ProgettoRendiconto)

            ' An administrative site that is null or still 1 is re-derived. It becomes the
            ' competence site when CheckLoco is ticked and the global site otherwise. Any other
            ' value chosen by the user is kept.
            If IsNt(C_SedeAmm) Or C_SedeAmm = 1 Then
                If CheckLoco.Checked Then
                    C_SedeAmm = VariabiliComuni.C_SedeCompetenza
                Else
                    C_SedeAmm = Identificasede.Id_SedeGlobale
                End If
            End If
            Cursor = Cursors.Default
        End If
        ' Each CaricaValore call takes a table, a display column, a key column and an id, and
        ' returns the display text that is written back into the combo.
        DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        BPNDcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        BPNField.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        BPNComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", VariabiliComuni.C_SedeCompetenza)
        BPNDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        ' The UPDATEs have no WHERE clause, so every row of this machine's temp table receives the
        ' new project and site ids.
        cn.Execute("update TempLggBusta" & NomePc & " set IdProgettoRendiconto = " & C_ProgettoRendiconto)
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & VariabiliComuni.C_SedeCompetenza)
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & C_SedeAmm)
        ' The item list is rebuilt after the project and sites change, and only then is its text
        ' set from C_Conto.
        BPNCaricaDcBitem()
        BPNDCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        ' When F_CheckProgetto returns False, S_MancaProgettoBL is run.
        If F_CheckProgetto() = False Then
            S_MancaProgettoBL()
        End If

    End Sub

    Private Sub DcStati_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcStati.Enter
        ' With CheckLoco ticked, the country defaults from the competence site when it is null or
        ' still 1, and the user can then edit it. Otherwise the country is forced to 1 and focus
        ' moves straight on, so the combo is effectively skipped.
        If CheckLoco.Checked Then

            If IsNt(C_Stato) Or C_Stato = 1 Then
                C_Stato = F_StatoSede(VariabiliComuni.C_SedeCompetenza)

            End If


        Else
            C_Stato = 1
            DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            ' The next control is chosen as in SelectionChangeCommitted: a project with its own
            ' site goes to the administrative site or the currency, anything else goes to the site
            ' combo.
            If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                If Funzioni.UsaSedeAmm Then
                    BPNField.Focus()
                Else
                    BPNDcValuta.Focus()
                End If
            Else
                BPNComboSede.Focus()
            End If
            cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
            DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            ' Leaving here skips the text selection at the end, which is only wanted when the user
            ' stays in the combo.
            Exit Sub
        End If

        ' The default country is written to the temp table at once, so the stored value is set
        ' even if the user never changes it.
        cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
        DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        With DcStati
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DcStati_SelectionChangemitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcStati.SelectionChangeCommitted

        ' A commit with no selected value changes nothing.
        If DcStati.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Stato = DcStati.SelectedValue
        DcStati.Text = DcStati.GetItemText(DcStati.SelectedItem)
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            If Funzioni.UsaSedeAmm Then
                BPNField.Focus()
            Else
                BPNDcValuta.Focus()
            End If


        Else
            BPNComboSede.Focus()
        End If
    End Sub

    Private Sub DcStati_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcStati.KeyPress
        ' Characters 13 and 9 are Enter and Tab. They are consumed here and replaced by explicit
        ' focus moves.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_Stato) Then Exit Sub
            DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            ' A missing project sends the user back to pick one. An id of exactly 10000001 goes to
            ' the site combo. Any other id goes to the administrative site or the currency.
            If IsNt(C_ProgettoRendiconto) Then
                BPNDcProgetto.Focus()
            ElseIf Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto = 10000001 Then
                BPNComboSede.Focus()
            Else
                If Funzioni.UsaSedeAmm Then
                    BPNField.Focus()
                Else
                    BPNDcValuta.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DcStati_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcStati.Leave
        On Error Resume Next
        ' Only the country is saved on leave. The currency default guarantees C_Valuta is set
        ' before later steps read it.
        If IsNt(C_Valuta) Then C_Valuta = 1001

        DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        cn.Execute("update TempLggBusta" & NomePc & " set idstato = " & C_Stato)

    End Sub

    Private Sub BPNComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles BPNComboSede.SelectionChangeCommitted
        If BPNComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        VariabiliComuni.C_SedeCompetenza = BPNComboSede.SelectedValue
        BPNComboSede.Text = BPNComboSede.GetItemText(BPNComboSede.SelectedItem)

        ' Only a null administrative site is defaulted here, so an explicit earlier choice
        ' survives a change of the competence site.
        If IsNt(C_SedeAmm) Then
            If CheckLoco.Checked Then
                C_SedeAmm = VariabiliComuni.C_SedeCompetenza
            Else
                C_SedeAmm = Identificasede.Id_SedeGlobale
            End If
            BPNField.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ' Choosing a site unlocks the second frame and shows the grid.
        BPNFrame2.Enabled = True
        DGBustaPaga.Visible = True

        ' From here on, errors are ignored. Earlier statements in this method are not covered.
        On Error Resume Next

        cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & VariabiliComuni.C_SedeCompetenza)
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & C_SedeAmm)

        If Funzioni.UsaSedeAmm Then
            BPNField.Focus()
        Else
            BPNDcValuta.Focus()
        End If
    End Sub

    Private Sub BPNComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNComboSede.Enter
        ' For a project with its own site the site is already fixed by the project's Leave
        ' handler, so this control is passed over. The frame and grid are enabled here instead of
        ' in SelectionChangeCommitted. C_ProgettoRendiconto is compared without an IsNt check.
        If C_ProgettoRendiconto > 10000001 Then
            BPNFrame2.Enabled = True
            DGBustaPaga.Visible = True
            Cursor = Cursors.Default

            If IsNt(C_SedeAmm) Then
                If CheckLoco.Checked Then
                    C_SedeAmm = VariabiliComuni.C_SedeCompetenza
                Else
                    C_SedeAmm = Identificasede.Id_SedeGlobale
                End If
            End If
            BPNField.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Funzioni.UsaSedeAmm Then
                BPNField.Focus()
            Else
                BPNDcValuta.Focus()
            End If


        Else

            ' Otherwise the whole text is selected, so that typing replaces it.
            With BPNComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub BPNComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab defaults a null administrative site before moving on. The move only
            ' happens once a competence site exists.
            If IsNt(C_SedeAmm) Then
                If CheckLoco.Checked Then
                    C_SedeAmm = VariabiliComuni.C_SedeCompetenza
                Else
                    C_SedeAmm = Identificasede.Id_SedeGlobale
                End If
            End If
            If Not IsNt(VariabiliComuni.C_SedeCompetenza) Then
                BPNField.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm Then
                    BPNField.Focus()
                Else
                    BPNDcValuta.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub BPNComboSede_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles BPNComboSede.Leave
        If Not IsNt(VariabiliComuni.C_SedeCompetenza) Then
            cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & VariabiliComuni.C_SedeCompetenza)
            ' A still-null administrative site takes the competence site here directly, whether or
            ' not CheckLoco is ticked.
            If IsNt(C_SedeAmm) Then C_SedeAmm = VariabiliComuni.C_SedeCompetenza
            cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & C_SedeAmm)
        End If
    End Sub

    Private Sub BPNField_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles BPNField.SelectionChangeCommitted
        If BPNField.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = BPNField.SelectedValue

        BPNField.Text = BPNField.GetItemText(BPNField.SelectedItem)

        ' Errors raised by the update below are ignored.
        On Error Resume Next

        cn.Execute("update TempLggBusta" & NomePc & " set idsedeamm = " & C_SedeAmm)


        ' Focus goes to the currency only once an administrative site is set.
        If Not IsNt(C_SedeAmm) Then
            BPNDcValuta.Focus()
        End If
    End Sub

    Private Sub BPNField_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNField.Enter
        ' BPNField cannot be used before a project is chosen.
        If IsNt(C_ProgettoRendiconto) Then
            BPNDcProgetto.Focus()
        Else
            If IsNt(C_SedeAmm) Then

                If CheckLoco.Checked Then
                    C_SedeAmm = VariabiliComuni.C_SedeCompetenza
                Else
                    C_SedeAmm = Identificasede.Id_SedeGlobale
                End If
                BPNField.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ' The whole text is selected for replacement. When Funzioni.UsaSedeAmm is off, focus
            ' then jumps straight to the currency.
            BPNField.Select(0, Len(BPNField.Text))
            If Not Funzioni.UsaSedeAmm Then
                BPNDcValuta.Focus()
            End If
        End If
    End Sub

    Private Sub BPNField_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNField.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab keeps the user in place until an administrative site exists.
            If Not IsNt(C_SedeAmm) Then
                BPNDcValuta.Focus()
            End If

        End If
    End Sub

    Private Sub BPNField_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles BPNField.Leave
        ' Nothing is written while the administrative site is unset.
        If IsNt(C_SedeAmm) Then
            Exit Sub
        End If

        ' The competence site, administrative site and country are all saved together.
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & VariabiliComuni.C_SedeCompetenza)
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & C_SedeAmm)
        cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)

    End Sub

End Class
