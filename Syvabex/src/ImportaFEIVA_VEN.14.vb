' Event handlers for a form that gathers the heading data of an invoice: a project, a competence
' site, an administrative site, a contact and its registry type. Each choice is kept in shared
' variables (C_ProgettoR, C_SedeComp, C_SedeAmm, C_Contatto, C_Tipo_Contatto, C_Pagamento) and, at
' given points, written to the single row with id 1 of the per-machine table "FE_Temp" & NomePc
' through the shared recordset rrcd1 and connection cn. Focus moves in a fixed order: project,
' then the sites, then Data, then the contact, then Button2. The recordset is opened and closed
' inside each handler, so no handler may leave it open for another. After a contact is picked, a
' duplicate check against Partitadoppia stops the flow when the invoice already exists.
Imports ADODB

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picking a project sets C_ProgettoR, fills both site combos and moves focus on.
    ''' </summary>
    Private Sub DCProgetti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCProgetti.SelectionChangeCommitted
        ' A DBNull value means no real row was picked, so the shared variables stay as they were.
        If DCProgetti.SelectedValue Is System.DBNull.Value Then Exit Sub
        C_ProgettoR = DCProgetti.SelectedValue
        DCProgetti.Text = DCProgetti.GetItemText(DCProgetti.SelectedItem)
        ' The competence site always comes from the project, while the administrative site falls
        ' back to the global site only when it is still empty.
        C_SedeComp = Funzioni.Sede_progetto(C_ProgettoR)
        If IsNt(C_SedeAmm) Then C_SedeAmm = Identificasede.Id_SedeGlobale
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
        ' Project ids above 10000001 skip the competence combo (10000002 goes to ComboSedeAmm or
        ' Data), while 10000001 and below stop on ComboSede so a site can be chosen by hand.
        If C_ProgettoR > 10000001 Then
            'ok
            If Funzioni.UsaSedeAmm Then

                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else

            ComboSede.Focus()

        End If
    End Sub

    ''' <summary>
    ''' On leaving the project combo, the chosen project and both sites are saved into row 1 of the
    ''' temp table, along with the VAT register and type when both are set.
    ''' </summary>
    Private Sub DCProgetti_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCProgetti.Leave
        If Not IsNt(C_ProgettoR) Then
            ' From here on, any runtime error skips to the next statement, so a missing temp row
            ' or a failed update does not stop the handler.
            On Error Resume Next
            With rrcd1
                ' Only the row with id 1 is edited; if it is missing, EOF is true and nothing is
                ' written.
                sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .Fields("IdProgettorendiconto").Value = C_ProgettoR
                    .Fields("IdSedeComp").Value = C_SedeComp
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Update()
                End If
                .Close()
            End With
            ' Both updates have no WHERE clause, so they set SezIva and Tipoiva on every row of
            ' the temp table.
            If Not IsNt(Sezionale_Iva) And Not IsNt(Tipoiva) Then
                On Error Resume Next
                sql = "UPDATE FE_Temp" & NomePc & " set SezIva =" & Sezionale_Iva
                cn.Execute(sql)
                ' Single quotes in Tipoiva are doubled so the value stays inside its string
                ' literal.
                sql = "UPDATE FE_Temp" & NomePc & " set Tipoiva ='" & Replace(Tipoiva, "'", "''") & "'"
                cn.Execute(sql)
            End If
        End If
        ' RidimensionaPiede runs on every exit from the combo, whether or not a project was
        ' chosen.
        RidimensionaPiede()
    End Sub

    ''' <summary>
    ''' F8 reloads the project list filtered by the typed text, and F9 reloads it unfiltered; both
    ''' then show the current project's title selected.
    ''' </summary>
    Private Sub DCProgetti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetti.KeyUp
        ' Shift = 0 means Shift is not held, so Shift+F8 does nothing here.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before it is placed in the LIKE
            ' pattern, and closed projects (chiuso not 0 and not null) are left out.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DCProgetti.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DCProgetti, sql, "TitoloBreve", "id")
            ' Errors are ignored from here, for example when C_ProgettoR is empty and no title can
            ' be found.
            On Error Resume Next
            DCProgetti.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoR)
            With DCProgetti
                .Select(0, Len(.Text))
            End With

        End If
        ' Unlike F8, this list has no text filter and no chiuso filter, so closed projects appear
        ' too.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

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

    ''' <summary>
    ''' Picking a competence site by hand stores it and moves on in the same way as the project
    ''' path.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is System.DBNull.Value Then Exit Sub
        C_SedeComp = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ' The colon keeps both statements on the If line, so ComboSedeAmm.Text is refreshed only
        ' when the global site was just filled in.
        If IsNt(C_SedeAmm) Then C_SedeAmm = Identificasede.Id_SedeGlobale : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If Funzioni.UsaSedeAmm Then

            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' SalvaAnagrafica runs first; the contact and payment are written to temp row 1 only if a
    ''' contact is set after that call.
    ''' </summary>
    Private Sub Command9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command9.Click
        SalvaAnagrafica()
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
                ' The combo then shows the company name from the Nomesocietà field instead of the
                ' list text.
                DcContatti.Text = Nomesocietà.Text
            End With
        End If
    End Sub

    ''' <summary>
    ''' On entering the competence combo, projects above 10000001 reload the site from the project
    ''' and send focus forward, so the user cannot stay on this combo.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If C_ProgettoR > 10000001 Then
            'ok
            C_SedeComp = Funzioni.Sede_progetto(C_ProgettoR)

            Me.Cursor = Cursors.Default
            If IsNt(C_SedeAmm) Then C_SedeAmm = Identificasede.Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            If Funzioni.UsaSedeAmm Then

                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else

            ' For the other projects the current text is selected so typing replaces it.
            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) and Tab (9) are taken over; focus moves on only when a competence site is already
    ''' set, otherwise it stays here.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_SedeComp) Then
                If IsNt(C_SedeAmm) Then C_SedeAmm = Identificasede.Id_SedeGlobale
                If Not IsNt(C_SedeAmm) Then
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                If Funzioni.UsaSedeAmm Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' This check tests for Nothing rather than DBNull, unlike the other combos.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(C_SedeAmm) Then Data.Focus()
    End Sub

    ''' <summary>
    ''' The administrative site cannot be edited before a project is chosen; focus goes back to
    ''' DCProgetti.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_ProgettoR) Then
            DCProgetti.Focus()
        Else
            If IsNt(C_SedeAmm) Then C_SedeAmm = Identificasede.Id_SedeGlobale : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            With ComboSedeAmm
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab moves to Data only once an administrative site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_SedeAmm) Then Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' F8 searches contacts by company name, badge or both joined with a space, and F9 lists
    ''' contacts by ledger group; F3 opens the registry form.
    ''' </summary>
    Private Sub DcContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatti.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            ' The list text is the company name and badge joined, aliased as nomesocietà so
            ' CaricaCB2 can bind it as the display column.
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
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
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

            ' A Tipoiva containing an upper-case V (for example "V" or "VEN") lists contacts whose
            ' registry type's account is in mastro 3; any other value, including an empty one,
            ' uses mastro 2.
            If Tipoiva Like "*V*" Then
                sql = "Select  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " Where "
                ' EXISTS keeps each contact once even when the joins would return it more than
                ' once.
                sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
                sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
                sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
                sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 3)"
                sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Else
                sql = "Select  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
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
        ' F3 clears C_Contatto to 0, sets Ripeti, opens the "anagrafica" form and hides this one.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then

            Ripeti = True
            C_Contatto = 0
            LoadForm("anagrafica", True)
            Hide()
        End If
    End Sub

    ''' <summary>
    ''' Picking a contact stores its id, shows its registry data and then checks whether the invoice
    ''' is already recorded.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcContatti.SelectionChangeCommitted
        If DcContatti.SelectedValue Is System.DBNull.Value Then
            Exit Sub
        End If
        On Error Resume Next
        C_Contatto = DcContatti.SelectedValue
        DcContatti.Text = DcContatti.GetItemText(DcContatti.SelectedItem)

        VisualizzaAnagrafica()


        ' The temp row counts as recorded when Partitadoppia has a row with the same contact,
        ' invoice date and purchase invoice number as the temp row's idcontatto, data and Numero.
        With rrcd1
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql += vbCrLf + " where exists"
            sql += vbCrLf + "(Select idcontatto from Partitadoppia"
            sql += vbCrLf + "      Where idcontatto = F.idcontatto"
            sql += vbCrLf + "      And datafattura = F.data"
            sql += vbCrLf + "      And NumeroFatturaAcquisto = F.Numero)"


            ' When a match is found, the recordset is closed before the message so it is free for
            ' the next handler, and focus stays on the combo.
            Dim Registrata As Boolean = False
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Registrata = Not .EOF
            If Registrata Then
                .Close()
                MsgBox("Fattura già registrata!!!!")
                Exit Sub

            End If
            .Close()
            Button2.Focus()

        End With
    End Sub

    ''' <summary>
    ''' On entry, an empty contact is looked up by VAT number, then tax code, then company name,
    ''' each step running only if the one before found nothing.
    ''' </summary>
    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContatti.Enter
        On Error Resume Next
        ' Apostrofo is applied to each value before it is passed to CaricaLikeStr.
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_Codice)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "PartitaIva", Stringa)
        End If
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_CodiceFiscale)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "Codicefiscale", Stringa)
        End If
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_NomeSocietà)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "NomeSocietà", Stringa)
        End If
        If Not IsNt(C_Contatto) Then
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        With DcContatti
            .Select(0, Len(DcContatti.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab runs the same display and duplicate check as a list selection, but without
    ''' changing C_Contatto.
    ''' </summary>
    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcContatti.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            VisualizzaAnagrafica()

            With rrcd1
                sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
                sql += vbCrLf + " where exists"
                sql += vbCrLf + "(Select idcontatto from Partitadoppia"
                sql += vbCrLf + "      Where idcontatto = F.idcontatto"
                sql += vbCrLf + "      And datafattura = F.data"
                sql += vbCrLf + "      And NumeroFatturaAcquisto = F.Numero)"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .Close()
                    MsgBox("Fattura già registrata!!!!")
                    Exit Sub
                End If
                .Close()
                Button2.Focus()
                ' With no match, focus goes to Button2 and the handler ends.
                Exit Sub
            End With
        End If
    End Sub

    ''' <summary>
    ''' The OLE color &amp;HC0FFFF set in DataTipoAnagr_Enter marks a contact that already has
    ''' Partitadoppia rows, and then a new type choice is ignored.
    ''' </summary>
    Private Sub DataTipoAnagr_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataTipoAnagr.SelectionChangeCommitted
        If DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF) Then Exit Sub
        If DataTipoAnagr.SelectedValue Is System.DBNull.Value Then Exit Sub
        C_Tipo_Contatto = DataTipoAnagr.SelectedValue
        DataTipoAnagr.Text = DataTipoAnagr.GetItemText(DataTipoAnagr.SelectedItem)
        DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
        Command9.Focus()
    End Sub
    ''' <summary>
    ''' On entry, the type is reloaded from the saved contact and the payment is filled only if it
    ''' is still empty.
    ''' </summary>
    Private Sub DataTipoAnagr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTipoAnagr.Enter
        DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
        If Not IsNt(C_Contatto) Then
            C_Tipo_Contatto = CaricaValore("Contatti", "IdTipoAnagrafica", "IdContatto", C_Contatto)
            DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
            If IsNt(C_Pagamento) Then C_Pagamento = CaricaValore("Contatti", "IdPagamento", "IdContatto", C_Contatto)

            ' C_Contatto is placed straight into the SQL text, so it must hold a numeric id at
            ' this point.
            TblInput = "select * from partitadoppia where idcontatto = " & C_Contatto
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd1.EOF Then
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                ' A contact with Partitadoppia rows gets this color, which blocks the type change,
                ' and focus skips to Command9.
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                rrcd1.Close()
                Command9.Focus()
                Exit Sub
            Else
                ' A contact without such rows gets the other color, and the type stays editable
                ' with its text selected.
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                rrcd1.Close()
            End If
        End If
        With DataTipoAnagr
            .Select(0, Len(DataTipoAnagr.Text))
        End With
    End Sub
End Class
