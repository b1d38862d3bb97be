' The form guides keyboard-driven data entry through four steps in order: project, site, account
' item and contact. Each step fills its combo box from an SQL query through CaricaCB or CaricaCB2
' and shows stored ids as text through CaricaValore. The selections are kept in shared variables
' (C_progR, C_sedeCom, C_SedeAmm, C_Conto, C_Fornitore, C_contoF, C_Valuta), and later handlers
' read them, so the project must be set before the site and account lists are built, and the
' account must be set before the contact list is filtered. Enter or Tab moves focus forward once
' the current value is set. F8 reloads a list filtered by the typed text, and F9 reloads the full
' list.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    ''' <summary>
    ''' Enter (13) and Tab (9) are marked handled so the combo does not process them. If a project
    ''' is set, the site, currency list and display texts are refreshed. Focus then moves to
    ''' ComboSede whether or not a project was chosen.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_progR) Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                ' Only a project id above 10000001 takes its site from Sede_progetto. For any
                ' other id, C_sedeCom keeps its current value.
                If C_progR > 10000001 Then C_sedeCom = Sede_progetto(C_progR)
                ' When CheckEstero is ticked, the currency list comes from StringaDcValute.
                ' Otherwise the list holds only the row with id 1001, and C_Valuta is forced to
                ' that id.
                If CheckEstero.CheckState Then
                    sql = StringaDcValute()
                    CaricaCB(DcValute, sql, "descrizione", "id")
                Else
                    sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
                    CaricaCB(DcValute, sql, "descrizione", "id")
                    C_Valuta = 1001
                End If
                If Not IsNothing.IsNt(C_Valuta) Then DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
                If Not IsNothing.IsNt(C_ValutaB) Then Valuta.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)

                ' C_SedeAmm is filled with Id_SedeGlobale only when it is empty. A value that is
                ' already set is kept.
                If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeCom)
                ' C_Valuta can still be empty only after the CheckEstero branch. In that case it
                ' falls back to the currency of Id_SedeGlobale. The next line then replaces the
                ' DcValute text set above with the description of whichever id results.
                If IsNothing.IsNt(C_Valuta) Then
                    C_Valuta = F_IdValutaSede(Id_SedeGlobale)
                End If
                DcValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progR)
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
            ComboSede.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shift is compared to 0 because CInt of a True Boolean gives -1, so the F8 and F9 lists load
    ''' only when Shift is not held. F8 lists projects whose titolobreve contains the typed text and
    ''' whose chiuso is 0 or null. F9 lists every project, including closed ones.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = CInt(eventArgs.Shift)

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            ' The typed text passes through Controlla_Likestringa and is then wrapped in %
            ' wildcards. For example, typing "ponte" matches any title that contains "ponte".
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' From here until the end of the handler, errors are skipped. A failing lookup or
            ' selection therefore leaves the text as it was and does not stop the form.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progR)
            With DcProgetto
                ' The whole text is selected so that the next keystroke replaces the restored
                ' project title.
                .Select(0, Len(.Text))
            End With
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progR)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    ''' <summary>
    ''' Leaving the project combo rebuilds the account list, so the list reflects the project that
    ''' was just chosen.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        CaricaDcBitem()
    End Sub

    ''' <summary>
    ''' Option10, Option11 and Option12 act as one exclusive group. Checking one clears the other
    ''' two, and those two handlers then see Checked = False and do nothing, so the account list is
    ''' rebuilt once per change.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If

    End Sub

    ''' <summary>
    ''' This event fires only for a choice the user commits. A Nothing value leaves C_sedeCom
    ''' unchanged. Otherwise the id and its display text are stored, and focus moves on to the
    ''' account combo.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_sedeCom = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
        DCBItem.Focus()
    End Sub

    ''' <summary>
    ''' When the project id is above 10000001, the site is taken from the project and focus skips
    ''' straight to DCBItem, so the user never edits the site here. For other projects, the site
    ''' text is selected for overwriting.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

        If C_progR > 10000001 Then
            C_sedeCom = Sede_progetto(C_progR)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
            DCBItem.Focus()
        Else
            ComboSede.Select(0, Len(ComboSede.Text))
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab moves to the account combo only once C_sedeCom holds a value. Otherwise focus
    ''' stays on the site.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_sedeCom) Then
                If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                DCBItem.Focus()
            End If

        End If

    End Sub


    ''' <summary>
    ''' KeyValue is checked without any Shift test, so F8 and F9 also respond when modifiers are
    ''' held. The option buttons set the label order. Option10 shows "ContoReport NomeConto" and
    ''' sorts on it, while the other branches show and sort on "NomeConto ContoReport".
    ''' </summary>
    Private Sub DCBItem_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem.KeyUp
        Dim KeyCode As Integer = e.KeyValue
        If KeyCode = System.Windows.Forms.Keys.F8 Then
            ' Single quotes are doubled so that the typed text stays inside the SQL literal. For
            ' example, dell'arte becomes 'dell''arte'.
            Dim filtro As String = Replace(DCBItem.Text, "'", "''")
            If Option12.Checked Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where  "
                ' This WHERE has no brackets around the project test. Because SQL evaluates AND
                ' before OR, the text filter binds only to the IdProgetto = 10000001 alternative,
                ' and rows of C_progR match unfiltered. The same shape is used in the Option10
                ' branch.
                If C_progR <> 10000001 Then
                    sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") OR (IdProgetto = 10000001)"
                Else
                    sql = sql & vbCrLf & " (idprogetto = 10000001 and IdMastro = 4) "
                End If
                sql = sql & vbCrLf & " and ((contoreport like '%" & filtro & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & filtro & "%'))"
                ' The trailing OR Exists adds every account that is referenced in TipoAnagrafica,
                ' whatever the project or filter.
                sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            ElseIf Option10.Checked Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where  "
                If C_progR <> 10000001 Then
                    sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") OR (IdProgetto = 10000001)"
                Else
                    sql = sql & vbCrLf & " (idprogetto = 10000001 and IdMastro = 4) "
                End If
                sql = sql & vbCrLf & " and ((contoreport like '%" & filtro & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & filtro & "%'))"
                sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            ElseIf Option11.Checked Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                ' Here the project test is wrapped in brackets. With C_progR = 10000005, this
                ' builds "( (idprogetto = 10000005) OR (IdProgetto = 10000001) ) and ((contoreport
                ' like ...) OR (NomeConto like ...))", so the filter applies to both projects.
                sql = sql & vbCrLf & " where ("
                If C_progR <> 10000001 Then
                    sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") OR (IdProgetto = 10000001)"
                Else
                    sql = sql & vbCrLf & " (idprogetto = 10000001 and IdMastro = 4) "
                End If
                sql = sql & vbCrLf & " )"

                sql = sql & vbCrLf & " and ((contoreport like '%" & filtro & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & filtro & "%'))"
                sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            Else
                'TUTTO AL TOTALE
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where ("
                ' With no option checked, only the current project's accounts are considered,
                ' without the 10000001 alternative, unless the project itself is 10000001.
                If C_progR <> 10000001 Then
                    sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") "
                Else
                    sql = sql & vbCrLf & " (idprogetto = 10000001 and IdMastro = 4) "
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and ((contoreport like '%" & filtro & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & filtro & "%'))"
                sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            End If
            CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 Then
            CaricaDcBitem()
        End If

        ' Key code 46 is Delete. It clears the chosen account to 0 and empties the text.
        If KeyCode = 46 Then
            C_Conto = 0
            DCBItem.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' The chosen account id and its text are stored. When an account is set, the currency and
    ''' contact combos are enabled and focus moves to the contact combo.
    ''' </summary>
    Private Sub DCBitem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

        If IsNothing.IsNt(C_Conto) Then
            Exit Sub
        End If

        DcValute.Enabled = True
        If Not IsNothing.IsNt(C_Conto) Then
            DcContatti.Enabled = True
            DcContatti.Focus()
        End If

        Exit Sub

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' On entry, the text is rebuilt from C_Conto as "nomeconto contoreport", or left empty when no
    ''' account is set. It is then fully selected for overwriting.
    ''' </summary>
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter


        On Error Resume Next

        If Not IsNothing.IsNt(C_Conto) Then
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            DCBItem.Text = ""
        End If
        DCBItem.Select(0, Len(DCBItem.Text))


    End Sub

    ''' <summary>
    ''' Enter or Tab moves to the contact combo only after an account has been chosen.
    ''' </summary>
    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_Conto) Then
                DcContatti.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 matches the typed text against the company name, the badge or the two joined with a
    ''' space. F9 lists every contact. After either reload, the text shows only nomesocietà for
    ''' C_Fornitore, without the badge shown in the list items.
    ''' </summary>
    Private Sub DcContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatti.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = CInt(eventArgs.Shift)
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Fornitore)
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Fornitore)
        End If
        ' F3 sets Ripeti and clears C_Fornitore, opens the "anagrafica" form through LoadForm, and
        ' hides this form.
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            Ripeti = True
            C_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Choosing a contact stores C_Fornitore and looks up the contact's account in C_contoF. If no
    ''' account was chosen yet, the contact's account is adopted. If F_UsaContatto is true for the
    ''' account, the account is replaced by the contact's. Otherwise, unless F_UsaBadge holds, the
    ''' user is asked whether to also record the cost: No switches to the contact's account, and Yes
    ''' keeps the cost account.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcContatti.SelectionChangeCommitted
        If DcContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        C_Fornitore = DcContatti.SelectedValue
        DcContatti.Text = DcContatti.GetItemText(DcContatti.SelectedItem)
        C_contoF = F_IdContoContatti(C_Fornitore)
        If IsNothing.IsNt(C_Conto) Then
            C_contoF = F_IdContoContatti(C_Fornitore)
            C_Conto = F_IdContoContatti(C_Fornitore)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoF)
        End If
        If F_UsaContatto(C_Conto) Then
            C_Conto = C_contoF
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            If Not F_UsaBadge(C_Conto) Then
                If MsgBox("Vuoi Registrare anche il costo?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    C_Conto = C_contoF
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If
            End If
        End If
        ' Visualizza runs after the account has settled, so it sees the final C_Conto and
        ' C_Fornitore. Focus then moves to NomeSocietà.
        Visualizza()
        NomeSocietà.Focus()

    End Sub

    ''' <summary>
    ''' With an account set and F_UsaBadge false, the contact list is rebuilt. The text from
    ''' F_IdTipo is appended right after "FROM contatti", so it must fit between that and the ORDER
    ''' BY line. When no account is set, the list is left as it is.
    ''' </summary>
    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContatti.Enter

        On Error Resume Next
        If Not IsNothing.IsNt(C_Conto) Then

            If F_UsaBadge(C_Conto) Then
                With DcContatti
                    .Select(0, Len(.Text))
                End With
            Else
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti"
                sql = sql & F_IdTipo(C_Conto)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
                If Not IsNothing.IsNt(C_Fornitore) Then
                    DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Fornitore)
                End If
            End If
        End If
        ' Whatever branch ran, the contact text ends fully selected for overwriting.
        With DcContatti
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
