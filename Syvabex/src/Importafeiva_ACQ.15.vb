' Event handlers that lead the user through a purchase-invoice import: first a project, then the
' competence and administrative sites, the date field, a contact and finally its registry type.
' Choices live in shared variables such as C_ProgettoR, C_SedeComp, C_SedeAmm, C_Contatto,
' C_Pagamento and C_Tipo_Contatto. Some handlers copy them into the row with id 1 of a per-machine
' table named "FE_Temp" plus NomePc, through the shared recordset rrcd1 and connection cn, closing
' rrcd1 before leaving. Each handler moves focus to the next expected field, so the intended order
' is project, sites, Data, contact, then Button2 or Command9.
Imports ADODB
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    Private Sub DCProgetti_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCProgetti.SelectionChangeCommitted
        ' Leaves everything unchanged when no list item is selected, so typed text that matches no
        ' item never reaches C_ProgettoR.
        If DCProgetti.SelectedValue Is Nothing Then Exit Sub
        C_ProgettoR = DCProgetti.SelectedValue
        DCProgetti.Text = DCProgetti.GetItemText(DCProgetti.SelectedItem)
        ' The competence site always follows the chosen project, while the administrative site
        ' keeps any earlier value and falls back to Id_SedeGlobale only when unset.
        C_SedeComp = Funzioni.Sede_progetto(C_ProgettoR)

        'e la sede amministrativa
        If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
        ' Both site combos show the city read from elencosedi for the stored idsede, not an item
        ' chosen in the list.
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)

        ' Projects with ids above 10000001 take their site from the project, so the
        ' competence-site combo is skipped: 10000002 jumps to ComboSedeAmm or Data depending on
        ' UsaSedeAmm, while 10000001 or lower lands on ComboSede for a manual choice.
        If C_ProgettoR > 10000001 Then
            If Funzioni.UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else
            ComboSede.Focus()
        End If
    End Sub

    Private Sub DCProgetti_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCProgetti.Leave
        ' Nothing is written to the temp table until a project has been chosen, but the footer is
        ' resized in every case.
        If Not IsNt(C_ProgettoR) Then

            ' From here on any runtime error, such as a missing temp table, is skipped and
            ' execution continues with the next statement until the procedure ends.
            On Error Resume Next
            With rrcd1
                ' Only the row with id 1 receives project and sites; the table name carries NomePc
                ' so each machine works on its own copy.
                sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
                ' A keyset cursor with pessimistic locking is opened because the fields are edited
                ' in place and saved with Update.
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .Fields("IdProgettorendiconto").Value = C_ProgettoR
                    .Fields("IdSedeComp").Value = C_SedeComp
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Update()
                End If
                .Close()
            End With

            ' Both values must be set; they are then written to every row of the temp table, since
            ' these UPDATEs have no WHERE clause.
            If Not IsNt(Sezionale_Iva) And Not IsNt(Tipoiva) Then
                On Error Resume Next
                ' The section number is concatenated unquoted as a numeric literal, whereas
                ' Tipoiva below is quoted with its apostrophes doubled.
                sql = "UPDATE FE_Temp" & NomePc & " set SezIva =" & Sezionale_Iva & ""
                cn.Execute(sql)
                sql = "UPDATE FE_Temp" & NomePc & " set Tipoiva =" & "'" & Replace(Tipoiva, "'", "''") & "'"
                cn.Execute(sql)
            End If
        End If
        RidimensionaPiede()

    End Sub

    Private Sub DCProgetti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetti.KeyUp
        ' F8 without Shift filters open projects (chiuso 0 or NULL) whose short title contains the
        ' typed text; F9 below reloads every project, closed ones included.
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DCProgetti.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DCProgetti, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' Reloading the list replaces the text, so the current project's title is restored and
            ' fully selected for overtyping.
            DCProgetti.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoR)
            With DCProgetti
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DCProgetti, sql, "TitoloBreve", "id")
            On Error Resume Next
            DCProgetti.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoR)
            With DCProgetti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        ' A manual site choice replaces the value derived from the project, and only an unset
        ' administrative site is defaulted.
        C_SedeComp = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        If Funzioni.UsaSedeAmm = True Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If
    End Sub


    Private Sub Command9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command9.Click

        ' The contact registry is saved first, so C_Contatto and C_Pagamento hold their final
        ' values before they are copied into row id 1.
        Call SalvaAnagrafica()

        If Not IsNt(C_Contatto) Then
            With rrcd1
                sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .Fields("IdContatto").Value = C_Contatto
                    .Fields("IdPagamento").Value = C_Pagamento
                    .Update()
                End If
                .Close()
                ' The contact combo is refreshed with the company name typed in the registry
                ' fields.
                DcContatti.Text = Nomesocietà.Text
            End With
        End If

    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' Same threshold as on project selection: for ids above 10000001 the site is recomputed
        ' and focus moves straight on, so ComboSede cannot be edited for those projects.
        If C_ProgettoR > 10000001 Then
            C_SedeComp = Funzioni.Sede_progetto(C_ProgettoR)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Funzioni.UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else
            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub


    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        ' Enter (13) and Tab (9) are swallowed and act as "next field", but only once a competence
        ' site exists.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_SedeComp) Then
                If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                ' Skips the lookup if Id_SedeGlobale is itself unset, leaving the combo text
                ' untouched.
                If Not IsNt(C_SedeAmm) Then
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                If Funzioni.UsaSedeAmm = True Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub


    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(C_SedeAmm) Then
            Data.Focus()
        End If
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ' Sends the user back to the project combo when no project is chosen, enforcing
        ' project-first order.
        If IsNt(C_ProgettoR) Then
            DCProgetti.Focus()
        Else
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            With ComboSedeAmm
                ' Selecting the whole text lets the user overtype the city to search.
                .Select(0, Len(ComboSedeAmm.Text))
            End With
        End If
    End Sub


    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_SedeAmm) Then
                Data.Focus()
            End If
        End If
    End Sub


    Private Sub DcContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatti.KeyUp
        ' F8 matches the typed text against company name, badge or both joined with a space; the
        ' LIKE text is passed through Controlla_Likestringa first.
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            'contatto
            If Tipoiva Like "*V*" Then
                sql = "Select  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " Where "
                sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
                sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
                sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
                sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 3)"
                sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Else
                sql = "Select  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " Where "
                sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
                sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
                sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
                sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 2)"
                sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            End If

            CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        ' F3 clears the contact, sets Ripeti and opens the "anagrafica" form while hiding this
        ' one, so a new contact can be created.
        If eventArgs.KeyCode = Keys.F3 And eventArgs.Shift = 0 Then
            Ripeti = True
            C_Contatto = 0
            LoadForm("anagrafica", True)
            Me.Hide()
        Else
        End If
    End Sub


    Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcContatti.SelectionChangeCommitted
        If DcContatti.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' Errors are ignored from here, so a failed lookup or query leaves the previous state and
        ' continues.
        C_Contatto = DcContatti.SelectedValue
        DcContatti.Text = DcContatti.GetItemText(DcContatti.SelectedItem)
        Call VisualizzaAnagrafica()
        With rrcd1
            ' The check spans every temp-table row: any row whose contact, date and number match a
            ' partitadoppia entry counts as already registered.
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql &= vbCrLf & " where exists"
            sql &= vbCrLf & "(Select idcontatto from Partitadoppia"
            sql &= vbCrLf & "      Where idcontatto = F.idcontatto"
            sql &= vbCrLf & "      And datafattura = F.data"
            sql &= vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                .Close()
                ' On a duplicate, the message is shown and focus stays put; otherwise it moves on
                ' to Button2.
                MsgBox("Fattura già registrata!!!!")
                Exit Sub
            End If
            .Close()
            Button2.Focus()
        End With
    End Sub

    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContatti.Enter
        On Error Resume Next
        ' The contact is resolved in order by VAT number, then fiscal code, then company name,
        ' each tried only if the previous gave nothing; each value goes through Apostrofo into
        ' ApriDbSede.Stringa first.
        If IsNt(C_Contatto) Then
            ApriDbSede.Stringa = Apostrofo(C_Codice)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "PartitaIva", ApriDbSede.Stringa)
        End If

        If IsNt(C_Contatto) Then
            ApriDbSede.Stringa = Apostrofo(C_CodiceFiscale)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "Codicefiscale", ApriDbSede.Stringa)
        End If

        If IsNt(C_Contatto) Then
            ApriDbSede.Stringa = Apostrofo(C_NomeSocietà)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "NomeSocietà", ApriDbSede.Stringa)
        End If

        If Not IsNt(C_Contatto) Then


            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        With DcContatti
            .Select(0, Len(DcContatti.Text))
        End With
    End Sub

    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcContatti.KeyPress
        ' Enter or Tab repeats the duplicate-invoice check for the contact already chosen without
        ' changing C_Contatto.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            Call VisualizzaAnagrafica()
            With rrcd1
                sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
                sql &= vbCrLf & " where exists"
                sql &= vbCrLf & "(Select idcontatto from Partitadoppia"
                sql &= vbCrLf & "      Where idcontatto = F.idcontatto"
                sql &= vbCrLf & "      And datafattura = F.data"
                sql &= vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .Close()
                    MsgBox("Fattura già registrata!!!!")
                    Exit Sub
                Else
                    .Close()
                    Button2.Focus()
                End If

            End With
        End If
    End Sub

    Private Sub DataTipoAnagr_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataTipoAnagr.SelectionChangeCommitted
        ' This colour is set on entry when the contact already has partitadoppia entries; the
        ' registry type is then locked and selections are ignored.
        If DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF) Then Exit Sub
        If DataTipoAnagr.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Tipo_Contatto = CDbl(DataTipoAnagr.SelectedValue)
            DataTipoAnagr.Text = DataTipoAnagr.GetItemText(DataTipoAnagr.SelectedItem)
            ' The shown text is replaced by the name read from tipoanagrafica for the stored id.
            DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
            Command9.Focus()
        End If
    End Sub

    Private Sub DataTipoAnagr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTipoAnagr.Enter
        ' First shows the type already held, before the contact's own type is read below.
        DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)

        If Not IsNt(C_Contatto) Then
            ' Type and payment come from the contact record; an existing C_Pagamento is kept.
            C_Tipo_Contatto = CaricaValore("Contatti", "IdTipoAnagrafica", "IdContatto", C_Contatto)
            If IsNt(C_Pagamento) Then
                C_Pagamento = CaricaValore("Contatti", "IdPagamento", "IdContatto", C_Contatto)
            End If
            ' The contact id is concatenated as a number; any row in partitadoppia means the
            ' contact already has postings.
            TblInput = "select * from partitadoppia where idcontatto = " & C_Contatto

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd1.EOF Then
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                ' Marks the field locked and skips to Command9, so the type of a contact with
                ' postings is shown but not changed.
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                rrcd1.Close()
                Command9.Focus()
                Exit Sub
            Else
                ' The other colour marks the field editable for a contact without postings.
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                rrcd1.Close()
            End If
        End If
        With DataTipoAnagr
            .Select(0, Len(DataTipoAnagr.Text))
        End With
    End Sub

End Class
