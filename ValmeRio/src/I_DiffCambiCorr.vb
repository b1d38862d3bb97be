' Amends one stored exchange-difference transaction in the partitadoppia double-entry table. The
' transaction is selected by the globals N_transizione and Sede_Passaggio. On load the form
' translates its labels, fills its combos and seeds the module fields from the globals ending in
' DC and from P_Badge; Apertura then replaces them with the stored values. The fields starting
' with C_ hold the ids chosen, while the combos only show text. Enter, Tab and selection handlers
' move focus through date, project, branches, debit account, contact, description, counter
' account, currency, currency amount and euro amount, and each handler reads the fields set by
' earlier ones. Command1_Click validates everything, rewrites both ledger rows through
' AggLgg_Debito, writes the per-PC working row through Salva_RigaDebito and closes the form, which
' clears the selecting globals.
Option Strict Off
Option Explicit On
Imports ADODB

Friend Class I_DiffCambiCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Id of the debit account. It is set by a DCDebito selection, by Apertura, or in
    ''' DataCombo2_Leave from the contact's tipoanagrafica. It decides the badge handling, whether a
    ''' contact is needed, and the idconto of the first ledger row.
    ''' </summary>
    Dim C_ContoDebito As Double
    Dim C_progetto_Debito As Double
    ''' <summary>
    ''' Id of the counter account, picked in DcCTransitorio, whose list holds only the two
    ''' exchange-difference accounts. It becomes the idconto of the second ledger row and idcontocp
    ''' of the working row.
    ''' </summary>
    Dim C_ContoAppoggio As Double
    ''' <summary>
    ''' Id of the currency. Ids above 1001 take a separate currency amount. For 1001 the currency
    ''' columns are copied from the euro columns on save. Other ids store only the euro amount.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Badge text stored in place of a contact id when F_UsaBadge is True for the debit account. It
    ''' comes from P_Badge on load, from the stored Badge column in Apertura, or from F_Badge when a
    ''' contact is left on a badge account.
    ''' </summary>
    Dim N_BadgeDebito As String
    ''' <summary>
    ''' Competence branch id. For projects above 10000001 it is recomputed from the project at
    ''' several points, and AggLgg_Debito writes the project's branch directly. Otherwise it is the
    ''' value picked in ComboSede, or Id_SedeGlobale.
    ''' </summary>
    Dim C_SedeCompetenzaDebito As Double
    ''' <summary>
    ''' Out-parameter of Formatta_data in Iddate_KeyPress; True when the typed date was accepted and
    ''' rewritten.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Administrative branch id. Wherever it is found empty, it is filled from the competence
    ''' branch, so both branches are equal unless the user picks another one in ComboSedeAmm.
    ''' </summary>
    Dim C_SedeAmmDebito As Double
    Dim DComodo As Date
    ''' <summary>
    ''' Contact id for the debit row. It is cleared to 0 whenever the account works with badges or
    ''' takes no contact, so only one of contact and badge is saved.
    ''' </summary>
    Dim C_ContattoDebito As Double
    ''' <summary>
    ''' Rebuilds the DCDebito list from whichever option button is checked and from
    ''' C_progetto_Debito. It runs on load, when an option becomes checked, when a project is
    ''' committed, and when Enter is pressed on a chosen project.
    ''' </summary>
    Private Sub Carica_ContiDebito()

        ' Option13 (next to "Clear filters", checked by default) lists accounts of project
        ' 10000001 plus those of the selected project, ordered by name. Option14 lists only the
        ' selected project's accounts, ordered by report code first. Option15 lists the same
        ' accounts ordered by name. Without a project, Option14 and Option15 use project 10000001.
        ' Accounts whose report code ends in ".0" are left out in every case.
        If Option13.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql + vbCrLf + " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(C_progetto_Debito) = False Then
                sql = sql & vbCrLf & " or "
                ' The project id is concatenated as a number. With project 10000005 the filter
                ' reads ((idprogetto = 10000001) or (idprogetto = 10000005)), and the general
                ' accounts stay in the list next to the project's own accounts.
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf + " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option14.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            ' Here the report code comes first in the display text, so the list and its ORDER BY
            ' group accounts by report code rather than by name.
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                ' With a project set, only that project's accounts are listed and the 10000001
                ' accounts are not. With project 10000005 the filter reads idprogetto = 10000005.
                sql = sql & vbCrLf & C_progetto_Debito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option15.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & vbCrLf & C_progetto_Debito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' When none of the three options is checked, the query is the same as the Option13
            ' query, so the list never stays unbound.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(C_progetto_Debito) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf + " ORDER BY NomeConto + ' ' + ContoReport"
        End If

        ' CaricaCB binds the list with NomeConto as the shown text and idconto as the value.
        ' DcDebito_SelectionChangeCommitted relies on this, because it reads SelectedValue
        ' directly as the account id.
        CaricaCB(DCDebito, sql, "NomeConto", "idconto")
        ' From here on, any runtime error in this method is skipped. A failed name lookup then
        ' leaves the combo with the text the binding gave it.
        On Error Resume Next
        ' Rebinding DCDebito replaces its text, so the current account's name is restored.
        If IsNt(C_ContoDebito) = False Then
            DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
        End If
    End Sub
    Private Sub DataCombo2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier keys sit above the low 16 bits of KeyData, so dividing by &H10000 leaves only
        ' them. Plain F8 (&H77) gives 0 and Shift+F8 (&H10077) gives 1. Only unmodified F8 runs
        ' the search.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' The search is built fresh on each F8 and replaces the current contact list. The list
            ' filled by DataCombo2_Enter from F_IdTipo is therefore lost until the combo is
            ' entered again.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before it is embedded in the three
            ' LIKE patterns. A contact matches on company name, on badge, or on both joined with a
            ' space.
            sql = sql + vbCrLf + " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql + vbCrLf + " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql + vbCrLf + " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            ' The value column is idcontatto, which DataCombo2_SelectionChangeCommitted stores in
            ' C_ContattoDebito.
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            ' Rebinding the list replaces the visible text, so the current contact's name is
            ' written back afterwards.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoDebito)
        End If
    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' With no item chosen the handler returns early, and the contact id keeps its previous
        ' value.
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        ' The id is stored before focus moves, because leaving the combo runs DataCombo2_Leave,
        ' which reads C_ContattoDebito for the badge conversion or for the account lookup.
        C_ContattoDebito = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Descrizione.Focus()


    End Sub
    ''' <summary>
    ''' Reloads the contact list for the current debit account each time the combo is entered. Badge
    ''' accounts keep the list they have. Accounts for which IdContoLeggi is False skip the contact
    ''' entirely. Without a debit account the list is left as it is, so a contact can be chosen
    ''' first.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter


        If IsNt(C_ContoDebito) = False Then
            If F_UsaBadge(C_ContoDebito) = True Then
                With DataCombo2

                    DataCombo2.Select(0, Len(DataCombo2.Text))
                End With
                Exit Sub
            End If
            ' IdContoLeggi reads the pair stored by DCDebito_Leave, not C_ContoDebito directly, so
            ' here it tests the account that was last left in DCDebito.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                C_ContattoDebito = 0
                Descrizione.Enabled = True
                DataCombo2.Text = ""
                Descrizione.Focus()
                Exit Sub
            End If
            ' F_IdTipo(C_ContoDebito) is appended straight after "From contatti". Its text must
            ' therefore be empty or start with a space and its own where clause, or the SQL
            ' breaks.
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            sql = sql & F_IdTipo(C_ContoDebito)
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            ' Rebinding clears the visible text, so the stored contact is shown again as company
            ' name plus badge.
            If IsNt(C_ContattoDebito) = False Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
            End If
        End If
        ' Reached with no debit account or after a list reload. Selecting all the text lets the
        ' first keystroke replace it for an F8 search.
        With DataCombo2

            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter only moves focus. The badge conversion and the account lookup happen in
        ' DataCombo2_Leave, which the focus change triggers.
        If KeyAscii = 13 Then
            On Error Resume Next
            Descrizione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On a badge account, the chosen contact becomes N_BadgeDebito through F_Badge and the contact
    ''' id is cleared, so only the badge is saved. Without a debit account, the account is taken
    ''' from the contact's tipoanagrafica.idconto.
    ''' </summary>
    Private Sub DataCombo2_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
        ' The badge case is handled first and returns at once, so none of the lookups below can
        ' overwrite the badge choice.
        If IsNt(C_ContoDebito) = False Then
            If F_UsaBadge(C_ContoDebito) = True Then
                If IsNt(C_ContattoDebito) = False Then
                    ' F_Badge is called with the global Id_Badge, so the contact id is copied
                    ' there first and turned into the badge text kept in N_BadgeDebito.
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If

                C_ContattoDebito = 0
                ' The account name is written again, because focus passing through the contact
                ' combo can leave DCDebito showing stale text.
                DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                Descrizione.Focus()
                Exit Sub
            End If
        Else
            ' No debit account yet: the contact's tipoanagrafica row gives the account. For
            ' contact 42 the query ends with where idcontatto = 42; and returns that contact with
            ' its registry type's IDConto and idconto1.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & " tipoanagrafica.IDConto, " & " tipoanagrafica.idconto1, " & " contatti.IdContatto " & " FROM contatti" & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoDebito & ";"
            ' Cursor type 3 is adOpenStatic and lock type 2 is adLockPessimistic. The record set
            ' is only read here and is closed through Close_rrcd.
            rrcd21.Open(TblInput, cn, 3, 2)
            If rrcd21.EOF = False Then
                ' Only IDConto is used. idconto1 is selected but not read, so the account always
                ' comes from the first account column of the registry type.
                C_ContoDebito = rrcd21.Fields("idconto").Value
                Close_rrcd()
                If IsNt(C_ContoDebito) = False Then
                    DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                End If
                Close_rrcd()
            Else
                Close_rrcd()
            End If
            ' Both outcomes of the lookup return here. Focus is not moved in this branch, so it
            ' goes wherever the user sent it.
            Exit Sub
        End If

        If IsNt(C_ContattoDebito) = False And IsNt(C_ContoDebito) = True Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & " tipoanagrafica.IDConto, " & " tipoanagrafica.idconto1, " & " contatti.IdContatto " & " FROM contatti" & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoDebito
            rrcd21.Open(TblInput, cn, 3, 2)
            If rrcd21.EOF = False Then
                C_ContoDebito = rrcd21.Fields("idconto").Value
                If IsNt(C_ContoDebito) = False Then
                    DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                End If
            End If
            Close_rrcd()
            Descrizione.Focus()
        Else
            ' Here the contact is replaced by its badge only when F_UsaBadge is True for the
            ' account. Otherwise C_ContattoDebito stays as chosen and is saved as the row's
            ' contact.
            Close_rrcd()
            If F_UsaBadge(C_ContoDebito) = True Then
                If IsNt(C_ContattoDebito) = False Then
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If
                C_ContattoDebito = 0
            Else
            End If
        End If


    End Sub
    Private Sub Option13_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option13.CheckedChanged
        ' CheckedChanged fires for the button being cleared as well as for the one being set.
        ' Reacting only to the checked one reloads the list once per switch, not twice.
        If eventSender.Checked Then
            Carica_ContiDebito()
        End If
    End Sub
    Private Sub Option14_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option14.CheckedChanged
        If eventSender.Checked Then Carica_ContiDebito()
    End Sub
    Private Sub Option15_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option15.CheckedChanged
        If eventSender.Checked Then Carica_ContiDebito()
    End Sub
    Private Sub V_Euro_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles V_Euro.Enter
        With V_Euro
            If IsNt(V_Valuta) = False Then
                ' Entering the field recomputes the euro value from the currency amount with
                ' Cambio at the date in Iddate, replacing what was there. A value typed afterwards
                ' is kept.
                V_Euro.Text = Cambio((DC_Valuta.Text), CDbl(V_Valuta.Text), Iddate.Text)
            End If

            ' Selecting the whole value lets a typed amount replace the computed one instead of
            ' being appended to it.
            V_Euro.Select(0, Len(V_Euro.Text))
        End With
    End Sub
    Private Sub V_Euro_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles V_Euro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Text that is not numeric is left as typed. The save button is still enabled, and
            ' Command1_Click then rejects the entry with S_NonCompleto.
            If IsNumeric(V_Euro.Text) Then

                Dim XR As String
                XR = V_Euro.Text
                Call ControllaVirgola(XR)
                ' FormatNumber fixes the value to two decimals, so a computed 12,456 is shown as
                ' 12,46 on a comma-decimal system. This shown text is what AggLgg_Debito and
                ' Salva_RigaDebito write.
                V_Euro.Text = FormatNumber(XR, 2)
            End If
            ' Command1 is disabled in the designer and is enabled only here, after Enter or Tab in
            ' the euro field. The save button cannot be clicked before the euro amount has been
            ' confirmed this way.
            Command1.Enabled = True
            Command1.Focus()
        End If
        ' The character is written back unchanged. Handled is set only for a zero code, so Enter
        ' and Tab still reach the text box after the handler has run.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub V_Valuta_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles V_Valuta.Enter
        With V_Valuta

            ' Selecting the whole amount on entry lets a retyped amount replace the current one.
            V_Valuta.Select(0, Len(V_Valuta.Text))
        End With
    End Sub
    Private Sub V_Valuta_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles V_Valuta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(V_Valuta.Text) Then

                Dim XR As String
                XR = V_Valuta.Text
                Call ControllaVirgola(XR)
                V_Valuta.Text = FormatNumber(XR, 2)
            End If
            ' Moving to the euro field runs V_Euro_Enter, which recomputes the euro amount from
            ' the currency amount just confirmed.
            V_Euro.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted


        ' An empty selection leaves the project, the branches and the account list unchanged.
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The value column of the project list is id, so SelectedValue is the project id that is
        ' later saved as idProgettoRendiconto.
        C_progetto_Debito = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        ' The account list is reloaded before the branches are set, because in Option14 and
        ' Option15 the list depends on the project just chosen.
        Call Carica_ContiDebito()


        ' Same branch rule as on leaving the combo: projects above 10000001 take the project's
        ' branch, the rest use Id_SedeGlobale.
        If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then
            ' Example: a project 10000005 whose branch from Sede_progetto is 7 sets the competence
            ' branch to 7, and also the administrative branch when that one is still empty.
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            If IsNt(C_SedeCompetenzaDebito) = False Then
                If IsNt(C_SedeAmmDebito) = True Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito

                End If
            End If

            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            ' When the administrative branch is in use, the user may change it next. Otherwise
            ' focus skips straight to the debit account, because the competence branch is fixed by
            ' the project.
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Visible = True
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()
            End If
        Else
            ' Unlike DcProgetto_Leave, which sets Id_SedeGlobale only when no branch is set, a
            ' committed selection here always overwrites the competence branch with
            ' Id_SedeGlobale.
            C_SedeCompetenzaDebito = Id_SedeGlobale
            If IsNt(C_SedeCompetenzaDebito) = False Then
                If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                End If
            End If
            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ' Focus goes to the branch combo so the user can replace the default branch with
            ' another.
            ComboSede.Focus()
        End If


    End Sub
    Private Sub DcProgetto_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        ' Without a valid date, focus goes back to Iddate, so the project can never be chosen
        ' before the date.
        If IsDate(Me.Iddate.Text) = False Then
            Me.Iddate.Focus()
            Exit Sub
        End If
        ' A project can be chosen only after a date that passes ControllaDate. The competence
        ' branch is reset so that leaving the combo recomputes it.
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        C_SedeCompetenzaDebito = 0


        With DcProgetto

            ' The project name is selected so that typing starts a new search text for F8.
            DcProgetto.Select(0, Len(DcProgetto.Text))
        End With
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            ' Enter with no project chosen keeps focus in the combo, so the branch step cannot be
            ' reached without a project.
            If IsNt(C_progetto_Debito) Then
                Exit Sub
            End If
            On Error Resume Next
            Call Carica_ContiDebito()
            ComboSede.Focus()
        End If
    End Sub
    Private Sub DcProgetto_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' sql has just been set without a where, so " where " is appended and GoTo skips the "
            ' and ". Typing "ab" gives: Select id,titolobreve from progetti where titolobreve like
            ' '%ab%' and (chiuso=0 or chiuso is null) order by titolobreve.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo Azzera
            End If
            sql = sql & vbCrLf & " and "
Azzera:
            sql = sql + vbCrLf + " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            ' The module-qualified calls are used here. Their list uses TitoloBreve as the shown
            ' text and id as the value.
            CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' The search replaces the list and its text, so the name of the project already chosen
            ' is shown again. Typed search text that matched nothing is therefore lost.
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
        ' F9 lists every project, closed ones included, without a text filter. F8 lists only open
        ' projects whose title contains the typed text.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then

            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If


    End Sub
    Private Sub DcProgetto_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

        If IsNt(C_progetto_Debito) = False Then


            ' A project above 10000001 takes its branch from Sede_progetto. Project 10000001 takes
            ' Id_SedeGlobale when no branch is set yet.
            If C_progetto_Debito > 10000001 Then
                C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            ElseIf C_progetto_Debito = 10000001 And IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
            End If

            ' The administrative branch is filled only when empty, so a branch the user chose
            ' earlier survives a change of project.
            If IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            Me.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

            ' The AppStarting cursor is shown while the lookups run and is reset to Default at the
            ' end of the block.
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ' The currency name is refreshed here because the Load path may have changed C_Valuta
            ' without updating DC_Valuta.
            If IsNt(C_Valuta) = False Then
                Me.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            End If
            On Error Resume Next
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' For project 10000001 the branch combo stays white and gets focus so the user can pick a
        ' branch. Other projects colour it &HC0FFFF and move on, because their branch comes from
        ' the project.
        If C_progetto_Debito = 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible = True Then
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()
            End If
        End If


    End Sub
    Private Sub DcDebito_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCDebito.Enter

        With DCDebito

            ' Selecting the whole account name on entry lets the first keystroke start a new
            ' choice.
            DCDebito.Select(0, Len(DCDebito.Text))
        End With
    End Sub
    Private Sub DcDebito_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCDebito.SelectionChangeCommitted


        ' Without a selected item, C_ContoDebito keeps its previous value.
        If DCDebito.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_ContoDebito = DCDebito.SelectedValue
        DCDebito.Text = DCDebito.GetItemText(DCDebito.SelectedItem)

        ' Moving focus runs DCDebito_Leave, which may send focus on to the contact combo instead
        ' of the description.
        Descrizione.Focus()
    End Sub
    Private Sub DcDebito_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCDebito.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Enter or Tab without an account keeps focus in the list. DCDebito_Leave still
            ' handles the case where focus leaves in another way.
            If IsNt(C_ContoDebito) = True Then
                Exit Sub
            End If
            Descrizione.Focus()
        End If
    End Sub
    Private Sub DCDebito_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCDebito.Leave

        ' Without an account, focus goes to the contact combo, whose Leave handler can then take
        ' the account from the contact's tipoanagrafica.
        If IsNt(C_ContoDebito) = True Then
            DataCombo2.Focus()
            Exit Sub
        End If

        If IsNt(C_ContoDebito) = False Then


            ' Variabile_passaggio and Variabile_passaggio1 are set here and read again by
            ' DataCombo2_Enter, so the contact list depends on this handler having run.
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)

            ' A badge account always gets the contact combo, where a contact is turned into its
            ' badge when the combo is left.
            If F_UsaBadge(C_ContoDebito) = True Then
                DataCombo2.Enabled = True
                DataCombo2.Focus()
                Exit Sub
            End If

            ' When IdContoLeggi returns False the account takes no contact: the contact is cleared
            ' and focus skips to the description.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                C_ContattoDebito = 0
                Descrizione.Enabled = True
                DataCombo2.Text = ""
                Descrizione.Focus()
                Exit Sub
            Else
                ' An account that takes a contact gets the enabled contact combo next.
                ' DataCombo2_Enter then loads the contacts filtered for this account.
                DataCombo2.Enabled = True
                ' sempre disponibile
                DataCombo2.Focus()
            End If


        End If

        If IsNt(C_ContoDebito) = False Then
            If F_UsaBadge(C_ContoDebito) = True Then
                DataCombo2.Focus()
            End If
        End If

    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter


        ' For a project above 10000001 the competence branch is taken again from the project on
        ' entry, so any branch typed or picked before is replaced. Focus passes on only when an
        ' administrative branch exists.
        If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then

            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito

            End If
            If IsNt(C_SedeAmmDebito) = False Then

                ' Only the administrative text is refreshed here. The competence combo keeps its
                ' text, which DcProgetto_Leave or the project selection has already set.
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If

        Else
            ' For project 10000001 or none, an empty competence branch defaults to Id_SedeGlobale.
            ' Focus stays in the combo so the user can pick another branch.
            If IsNt(C_SedeCompetenzaDebito) = True Then
                C_SedeCompetenzaDebito = Id_SedeGlobale

            End If
            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            Me.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

        End If

    End Sub
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted


        ' Without a selected item, the branch ids are left as they were.
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenzaDebito = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ' Picking a competence branch fills the administrative branch only when that one is still
        ' empty. A later change of competence branch does not carry over to it.
        If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito

        End If
        ' An empty branch id stops here, so focus stays in the combo until a real branch is
        ' picked.
        If IsNt(C_SedeCompetenzaDebito) = True Then
            Exit Sub
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

        ' The same routing is used after a project selection: admin branch next when it is in use,
        ' otherwise the debit account.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            DCDebito.Focus()

        End If

    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter or Tab confirms the current competence branch without a new selection and applies
        ' the same fallback and routing as SelectionChangeCommitted.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito

            End If
            If IsNt(C_SedeCompetenzaDebito) = True Then
                Exit Sub
            End If
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()

            End If
        End If


    End Sub
    Private Sub ComboSede_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then

        End If
    End Sub
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted


        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The administrative branch comes only from this selection or from the competence-branch
        ' fallback. Focus then goes straight to the debit account.
        C_SedeAmmDebito = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        DCDebito.Focus()

    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        With ComboSedeAmm


            ' Selecting the whole branch name on entry lets the first keystroke replace it.
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter or Tab always moves focus on to the debit account, even when no administrative
        ' branch is set.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_SedeAmmDebito) = True Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            End If
            DCDebito.Focus()
        End If
    End Sub
    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then

        End If
    End Sub
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Any runtime error in the checks, or raised from AggLgg_Debito and Salva_RigaDebito, ends
        ' at Errore_Rilevato.
        On Error GoTo Errore_Rilevato
        ' The date is tested first because CDate in the ControllaDate call below raises on text
        ' that is not a date.
        If IsDate(Me.Iddate.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' Each failed check moves focus to the control concerned and stops without writing
        ' anything.
        If IsNt(C_progetto_Debito) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' The counter account is required, because it becomes the account of the second ledger
        ' row.
        If IsNt(C_ContoAppoggio) Then
            DcCTransitorio.Focus()
            Exit Sub
        End If

        If IsNt(C_ContoDebito) Then
            DCDebito.Focus()
            Exit Sub
        End If
        ' Badge accounts also need N_BadgeDebito; a debit account alone is not enough for them.
        If (IsNt(C_ContoDebito) Or IsNt(N_BadgeDebito)) And F_UsaBadge(C_ContoDebito) Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If
        ' Now the date is checked against the chosen project. Iddate_KeyPress checked it only
        ' against 10000001.
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' IsNumeric rejects text such as "abc". The IsNt test also stops an empty field before the
        ' amount is written to the rows.
        If Not IsNumeric(V_Euro.Text) Or IsNt(V_Euro.Text) = True Then
            MsgBox(S_NonCompleto)
            V_Euro.Focus()
            Exit Sub
        End If

        If IsNt(C_Valuta) Then
            MsgBox(S_NonCompleto)
            DC_Valuta.Focus()
            Exit Sub
        End If


        ' For non-badge accounts, a contact is required when IdContoLeggi returns True for the
        ' account and its Conto_Collegato.
        If IsNt(C_ContoDebito) = False And F_UsaBadge(C_ContoDebito) = False Then
            ' The pair is set again here so IdContoLeggi tests the current account even when
            ' DCDebito_Leave last ran with another one.
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)

            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
                If IsNt(C_ContattoDebito) Then
                    ' The word "Seleziona" is put in the combo as a prompt. C_ContattoDebito stays
                    ' empty until a contact is actually chosen.
                    DataCombo2.Text = "Seleziona"
                    DataCombo2.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' The date must pass DataDefinitivaLeggi and DataDefinitivaProgetto for the chosen
        ' project. Either failure stops the save with S_WrongDate.
        If DataDefinitivaLeggi(Iddate.Text) Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If DataDefinitivaProgetto(Iddate.Text, C_progetto_Debito) Then

        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub

        End If
        If DataDefinitivaLeggi(Iddate.Text) Then

        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If


        ' The ledger rows are written first, then the working row in the per-PC table, then
        ' E_UpdateDataFattura. An error jumps to Errore_Rilevato, which shows the message and
        ' still closes the form through L0.
        Call AggLgg_Debito()
        ' Salva_RigaDebito reads the same form values as AggLgg_Debito but writes the per-PC
        ' working table, not partitadoppia.
        Call Salva_RigaDebito()
        Call Close_rrcd()

        ' E_UpdateDataFattura is called without arguments, so it works from whatever shared state
        ' it reads.
        Call E_UpdateDataFattura()

L0:
        Me.Close()
        Exit Sub
Errore_Rilevato:

        ' The error text is shown once. Resume L0 then clears the error and closes the form, so
        ' the dialog cannot be retried after a failed save.
        MsgBox(Err.Description)
        Resume L0

    End Sub
    ''' <summary>
    ''' Resets the entry to zero ids, zero amounts and empty dates, then refreshes each combo's text
    ''' from those zero ids so that no stale name stays visible.
    ''' </summary>
    Private Sub Azzera()
        C_ContattoDebito = 0
        DataCombo2.Text = ""
        Iddate.Text = ""
        ' The amounts are reset as the text "0,00", with a comma as the decimal separator, as
        ' FormatNumber shows them in the amount handlers.
        V_Valuta.Text = "0,00"
        V_Euro.Text = "0,00"
        C_Valuta = 0
        Numerotransazione_S.Text = ""
        ' The default description is fixed Italian text here, whatever language
        ' TraduciFormI_DiffCambiCorr applied.
        Descrizione.Text = "Differenza cambio"
        C_progetto_Debito = 0
        C_SedeAmmDebito = 0
        C_SedeCompetenzaDebito = 0

        N_BadgeDebito = ""

        DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
    End Sub
    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Closing without saving still runs I_DiffCambiCorr_FormClosed, which clears the globals
        ' that selected the transaction.
        Me.Close()
    End Sub
    Private Sub DC_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DC_Valuta.SelectionChangeCommitted


        ' Without a selected item, C_Valuta keeps its previous value.
        If DC_Valuta.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Valuta = DC_Valuta.SelectedValue
        DC_Valuta.Text = DC_Valuta.GetItemText(DC_Valuta.SelectedItem)
        ' Currencies above 1001 need a currency amount. 1001 goes straight to the euro amount,
        ' which is copied to the currency columns on save.
        If C_Valuta > 1001 Then
            V_Valuta.Focus()
        ElseIf C_Valuta = 1001 Then
            V_Euro.Focus()
        End If


    End Sub
    Private Sub DC_Valuta_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DC_Valuta.Enter

        With DC_Valuta

            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DC_Valuta_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DC_Valuta.KeyPress
        ' Tab always goes to the currency amount, whatever the currency. Only Enter follows the
        ' rule that skips the currency amount for 1001.
        If Asc(e.KeyChar) = 9 Then
            V_Valuta.Focus()
            Exit Sub
        End If
        If Asc(e.KeyChar) = 13 Then
            If IsNt(C_Valuta) = False Then
                If C_Valuta > 1001 Then
                    V_Valuta.Focus()
                ElseIf C_Valuta = 1001 Then
                    V_Euro.Focus()
                End If
            End If
        End If


    End Sub
    Private Sub Descrizione_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter


        With Descrizione

            ' Selecting the whole description on entry lets a typed text replace the default
            ' "Differenza Cambio".
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Descrizione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Or KeyAscii = 13 Then
            ' An empty description keeps focus here. Command1_Click stops on an empty description
            ' too.
            If IsNt(Descrizione.Text) = False Then
                DcCTransitorio.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Apertura()

        ' Loads transaction N_transizione of branch Sede_Passaggio. The first query reads the row
        ' that is not on an exchange-difference account: date, currency, description, project,
        ' debit account, contact, branches, badge and amounts. The second query reads only the
        ' account of the exchange-difference row into C_ContoAppoggio.
        Replicate = False
        ' Only the transaction number is shown here. The With block does not touch rrcd1.
        With rrcd1

            Numerotransazione_S.Text = N_transizione
        End With
        With rrcd1

            ' With hypothetical values N_transizione 120 and Sede_Passaggio 3, the query reads the
            ' rows of transaction 120 in branch 3 whose account is neither Id_contoDiffCambioA nor
            ' Id_contoDiffCambioP.
            sql = "select * from partitadoppia"
            sql = sql & vbCrLf & "WHERE not "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioA
            sql = sql & vbCrLf & "or "
            sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioP
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & "and  "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "numerotransazione=" & N_transizione
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & "and  "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "idsede=" & Sede_Passaggio
            sql = sql & vbCrLf & ")"
            ' When several rows match, the one read first is the one with the smallest
            ' europrelievi, then the smallest importoprelievi.
            sql = sql & vbCrLf & " ORDER BY  europrelievi, importoprelievi "
            On Error GoTo Errore_Rilevato
            ' Cursor type 3 is adOpenStatic and lock type 3 is adLockOptimistic. Only the first
            ' row is read, and the set is closed at once.
            .Open(sql, cn, 3, 3)
            If .EOF = False Then
                Iddate.Text = .Fields("DataTransazione").Value
                C_Valuta = .Fields("IdValuta").Value
                Descrizione.Text = .Fields("Description").Value
                ' Check3 is set whenever a row is found. Salva_RigaDebito writes definito True
                ' from this check box.
                Check3.CheckState = System.Windows.Forms.CheckState.Checked
                C_progetto_Debito = .Fields("idProgettoRendiconto").Value
                C_ContoDebito = .Fields("idconto").Value
                C_ContattoDebito = .Fields("idContatto").Value
                C_SedeAmmDebito = .Fields("idsedeamm").Value
                C_SedeCompetenzaDebito = .Fields("idsedecompetenza").Value
                If IsNt(.Fields("Badge").Value) = False Then
                    N_BadgeDebito = .Fields("Badge").Value
                End If
                ' The stored amounts go back into one signed pair of fields. A row with
                ' eurodepositi 12.50 shows 12.50, and a row with europrelievi 12.50 shows -12.50,
                ' which AggLgg_Debito turns back into the same columns on save.
                If .Fields("eurodepositi").Value > 0 Then
                    V_Valuta.Text = .Fields("importodepositi").Value
                    V_Euro.Text = .Fields("eurodepositi").Value
                Else
                    V_Valuta.Text = .Fields("importoprelievi").Value * (-1)
                    V_Euro.Text = .Fields("europrelievi").Value * (-1)
                End If

            End If
            ' The same rrcd1 is closed here so it can be opened again for the second query below.
            .Close()

        End With

        With rrcd1

            sql = "select * from partitadoppia"
            sql = sql & vbCrLf & "WHERE  "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioA
            sql = sql & vbCrLf & "or "
            sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioP
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & "and  "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "numerotransazione=" & N_transizione
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & "and  "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "idsede=" & Sede_Passaggio
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " ORDER BY  europrelievi, importoprelievi "
            ' Only the account of the exchange-difference row is read. Dates and amounts stay as
            ' read from the first row.
            .Open(sql, cn, 3, 3)
            If .EOF = False Then
                C_ContoAppoggio = .Fields("idconto").Value
            End If
            .Close()

        End With
        ' The contact text is set first. When the row carries a badge, CaricaLikeValore then
        ' replaces it with the contact found by that badge.
        DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        If IsNt(N_BadgeDebito) = False Then
            DataCombo2.Text = CaricaLikeValore("contatti", "idcontatto", "badge", N_BadgeDebito)

        End If


        ' All combo texts are refreshed from the ids just read. The lists themselves were bound in
        ' Load before this call.
        DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
        DcCTransitorio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoAppoggio)
        DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)


        Exit Sub
Errore_Rilevato:
        MsgBox(Err.Description)
        ' An error shows its message and execution continues with the next statement, so the
        ' remaining fields are still filled.
        Resume Next
    End Sub
    Private Sub I_DiffCambiCorr_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' The translation runs first, so its default description is in place before Apertura
        ' overwrites it with the stored one.
        Call TraduciFormI_DiffCambiCorr()
        On Error Resume Next
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If


        N_BadgeDebito = ""
        N_BadgeDebito = P_Badge
        ' F_IdBadge turns the badge passed in P_Badge into a contact id, so that Carica_Badge can
        ' show that contact.
        C_ContattoDebito = F_IdBadge(N_BadgeDebito)
        Call Carica_ContiDebito()
        Call Carica_Badge()


        ' The project list is bound here, before the globals are copied, so DcProgetto.Text can
        ' then be set from the project id.
        CaricaCBProject(DcProgetto, True)

        On Error Resume Next
        ' The working values are reset and refilled from the globals ending in DC and from
        ' P_Badge. When Id_Progetto is set it overrides the project; otherwise project, branches
        ' and currency are cleared.
        C_ContoAppoggio = 0
        C_Valuta = 0
        C_ContoDebito = 0
        C_progetto_Debito = 0
        C_SedeCompetenzaDebito = 0
        C_SedeAmmDebito = 0
        C_ContattoDebito = 0
        C_Valuta = C_ValutaDC
        C_ContoDebito = C_ContoDebitoDC
        C_progetto_Debito = C_progetto_DebitoDC
        C_SedeCompetenzaDebito = C_SedeCompetenzaDebitoDC
        C_SedeAmmDebito = C_SedeAmmDebitoDC
        C_ContattoDebito = C_ContattoDebitoDC
        N_BadgeDebito = ""
        N_BadgeDebito = P_Badge
        C_ContattoDebito = F_IdBadge(N_BadgeDebito)
        ' A set Id_Progetto forces the project. Otherwise project, branches and currency taken
        ' from the globals ending in DC are dropped again.
        If IsNt(Id_Progetto) = False Then
            C_progetto_Debito = Id_Progetto
            C_Valuta = DC_Valuta.Text
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
        Else
            C_progetto_Debito = 0
            C_SedeCompetenzaDebito = 0
            C_SedeAmmDebito = 0
            C_Valuta = 0
        End If

        ' The fallback gives an administrative branch whenever the competence branch is set.
        If IsNt(C_SedeAmmDebito) = True Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito

        End If
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        On Error Resume Next
        If UsaSedeAmm() Then
            ' The administrative branch combo and its label are shown only when UsaSedeAmm returns
            ' True.
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False
        End If
        ' Both branch combos are bound to the same list of elencosedi, shown by Città, with idsede
        ' as value.
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        ' The currency list comes from StringaCaricaValute(1), shown by Descrizione, with id as
        ' value, matching the lookups on valute that use descrizione and id.
        CaricaCB(DC_Valuta, StringaCaricaValute(1), "Descrizione", "id")


        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
        End If
        ' The counter account list holds only the two exchange-difference accounts,
        ' Id_contoDiffCambioA and Id_contoDiffCambioP.
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "
        TblInput = TblInput & " ("
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP
        TblInput = TblInput & " )"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        ' The counter list shows name plus report code with idconto as value, which
        ' DcCTransitorio_SelectionChangeCommitted reads into C_ContoAppoggio.
        CaricaCB(DcCTransitorio, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        ' The branch text is cleared and refilled only when a competence branch is set, so an
        ' empty branch does not leave a stale name.
        ComboSede.Text = ""
        If IsNt(C_SedeCompetenzaDebito) = False Then
            If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        End If
        ' Apertura runs last and overwrites the values set above with those stored on the
        ' transaction.
        Call Apertura()
        ' Focus starts on the date, the first step of the entry chain.
        Iddate.Focus()

    End Sub
    ''' <summary>
    ''' Rewrites the two double-entry rows of the transaction identified by Numerotransazione_S and
    ''' Sede_Passaggio. The first row is the one whose account is neither exchange-difference
    ''' account, and it gets the debit account. The second is the row on Id_contoDiffCambioA or
    ''' Id_contoDiffCambioP, and it gets C_ContoAppoggio. A missing row is added with AddNew rather
    ''' than skipped.
    ''' </summary>
    Private Sub AggLgg_Debito()
        ' The competence branch is refreshed from the project before writing, so it matches the
        ' branch later written for projects above 10000001.
        If IsNt(C_progetto_Debito) = False And C_progetto_Debito > 10000001 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
        End If
        ' Without a local handler, an error here passes up to Command1_Click's Errore_Rilevato,
        ' which shows it and closes the form.
        On Error GoTo 0
        sql = "select * from partitadoppia"
        sql = sql & vbCrLf & "WHERE  not "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioA
        sql = sql & vbCrLf & "or "
        sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioP
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "numerotransazione=" & Numerotransazione_S.Text
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & ")"
        With rrcd4
            ' Cursor type 3 is adOpenStatic and lock type 3 is adLockOptimistic. The first
            ' matching row is the one edited.
            .Open(sql, cn, 3, 3)

            If .EOF Then
                ' If no debit row matches, the values below fill a new record, and the key fields
                ' idsede and numerotransazione are set further down.
                .AddNew()
            End If


            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = C_ContoDebito
            ' IdGruppo and idprogetto are derived from the account just written, so they must come
            ' after idconto.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            ' The contact is set to 0 first, so the column is never left empty. It is then
            ' overwritten with C_ContattoDebito when one is set.
            .Fields("idcontatto").Value = 0
            ' From here up to the On Error GoTo 0 below, a failing field write is skipped and the
            ' row is still updated.
            On Error Resume Next
            If IsNt(C_ContattoDebito) = False Then
                .Fields("idcontatto").Value = C_ContattoDebito
            End If

            ' Accounts for which F_UsaBadge is True store the badge and a zero contact. Other
            ' accounts keep C_ContattoDebito.
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = N_BadgeDebito
                .Fields("idcontatto").Value = 0
            End If

            .Fields("IdValuta").Value = C_Valuta
            .Fields("definito").Value = True
            .Fields("Spunta").Value = False
            .Fields("Correzione").Value = False
            .Fields("IdCpagamento").Value = 0
            ' All four amount columns are zeroed before the new amount is written, so values left
            ' from the stored row cannot survive.
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' Example for a currency above 1001: V_Valuta 100,00 and V_Euro 12,50 go to
            ' importodepositi 100 and eurodepositi 12.50, and the sign checks below may then move
            ' both to the withdrawal side.
            If C_Valuta > 1001 Then
                .Fields("importodepositi").Value = V_Valuta.Text
                .Fields("eurodepositi").Value = V_Euro.Text


            Else
                ' For currency 1001 or lower only the euro amount is taken. For 1001 the currency
                ' columns are filled from the euro columns further down.
                .Fields("eurodepositi").Value = V_Euro.Text


            End If


            ' A negative amount moves to the opposite column as a positive value. Example: V_Euro
            ' "-12,50" gives eurodepositi -12.50, which becomes europrelievi 12.50 with
            ' eurodepositi 0. A positive 12.50 stays in eurodepositi.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)

                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If


            .Fields("idsede").Value = Sede_Passaggio
            .Fields("numerotransazione").Value = Numerotransazione_S.Text
            .Fields("idProgettoRendiconto").Value = C_progetto_Debito
            ' Projects with an id above 10000001 take their competence branch from F_SedeProgetto.
            ' Project 10000001 and lower use C_SedeCompetenzaDebito as set on the form.
            If .Fields("idProgettoRendiconto").Value > 10000001 Then
                .Fields("idsedecompetenza").Value = F_SedeProgetto(.Fields("idProgettoRendiconto").Value)
            Else
                .Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
            End If
            ' An empty administrative branch falls back to the competence branch, as everywhere
            ' else in the form.
            If IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            ' The branch written here is the one the form holds. The fallback above also keeps it
            ' for the counter row.
            .Fields("idsedeamm").Value = C_SedeAmmDebito
            On Error Resume Next
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = N_BadgeDebito
            End If
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' For currency 1001 the currency columns are copied from the euro columns after the
            ' sign flips, so both pairs end up equal.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("DValuta").Value = .Fields("importodepositi").Value * 0
            .Fields("AValuta").Value = .Fields("importoprelievi").Value * 0


            ' Error trapping is turned off again before the update, so a failed save goes up to
            ' Command1_Click's handler.
            On Error GoTo 0
            Cn_rcd1Update(rrcd4)
        End With
        ' rrcd4 is reused for the counter row, so it has to be closed before the second Open.
        Call Close_rrcd()
        ' The same filter with not removed selects the exchange-difference row of the same
        ' transaction and branch.
        sql = "select * from partitadoppia"
        sql = sql & vbCrLf & "WHERE   "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioA
        sql = sql & vbCrLf & "or "
        sql = sql & vbCrLf & "idconto = " & Id_contoDiffCambioP
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "numerotransazione=" & Numerotransazione_S.Text
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & ")"
        With rrcd4
            .Open(sql, cn, 3, 3)

            If .EOF Then

                ' A new counter row is added when none exists, so the transaction always ends with
                ' two rows.
                .AddNew()
            End If
            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            ' The counter row takes the account chosen in DcCTransitorio, and its contact is
            ' always 0.
            .Fields("idconto").Value = C_ContoAppoggio
            .Fields("idcontatto").Value = 0
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = N_BadgeDebito
                .Fields("idcontatto").Value = 0
            End If
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("IdValuta").Value = C_Valuta
            .Fields("definito").Value = True
            .Fields("Spunta").Value = False
            .Fields("Correzione").Value = False
            .Fields("IdCpagamento").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The currency amount is put on the withdrawal side for currencies above 1001.
            ' V_Valuta 100,00 gives importoprelievi 100, and -100,00 becomes importodepositi 100
            ' after the sign checks.
            If C_Valuta > 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = V_Valuta.Text
            Else
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
            End If
            ' The deposit columns are zeroed again so that only the withdrawal amount set above
            ' enters the sign checks.
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The counter row takes the euro amount on the withdrawal side, mirroring the debit
            ' row's deposit side. After the flips below, V_Euro 12.50 gives europrelievi 12.50
            ' here against eurodepositi 12.50 on the debit row. V_Euro -12.50 gives eurodepositi
            ' 12.50 here against europrelievi 12.50 there.
            .Fields("europrelievi").Value = V_Euro.Text
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If


            .Fields("idsede").Value = Sede_Passaggio
            .Fields("numerotransazione").Value = Numerotransazione_S.Text
            .Fields("idProgettoRendiconto").Value = C_progetto_Debito
            If .Fields("idProgettoRendiconto").Value > 10000001 Then
                .Fields("idsedecompetenza").Value = F_SedeProgetto(.Fields("idProgettoRendiconto").Value)
            Else
                .Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
            End If
            If IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            .Fields("idsedeamm").Value = C_SedeAmmDebito
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = N_BadgeDebito
            End If
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' For currency 1001 the currency columns copy the euro columns after the sign flips,
            ' as on the debit row.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("DValuta").Value = .Fields("importodepositi").Value * 0
            .Fields("AValuta").Value = .Fields("importoprelievi").Value * 0


            ' The counter row is updated with no local handler, so an error here also goes up to
            ' Command1_Click.
            Cn_rcd1Update(rrcd4)
        End With

L0:
        On Error Resume Next
        ' Errors are ignored while closing, so P_AggiornaLoco still runs when rrcd4 is already
        ' closed.
        rrcd4.Close()
        ' Runs after both rows are written, with the same transaction number and branch that
        ' identify them.
        CreaViewes_14.P_AggiornaLoco(Numerotransazione_S.Text, Sede_Passaggio)
        Exit Sub
Errore_Rilevato2:
        MsgBox(Err.Description)
        Resume L0

    End Sub
    Private Sub I_DiffCambiCorr_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' The globals that selected this transaction are cleared on close, so they no longer point
        ' at it once the dialog is gone.
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        ' Back_Form runs after the globals have been cleared, so whatever it shows next no longer
        ' sees this transaction.
        Back_Form()

    End Sub
    Private Sub Iddate_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter

        With Iddate

            ' Selecting the whole date on entry lets a new date replace the old one.
            Iddate.Select(0, Len(Iddate.Text))
        End With
    End Sub
    Private Sub Iddate_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' An empty date keeps focus here without any message.
            If IsNt(Iddate.Text) Then
                Exit Sub
            End If
            Val_Data = Iddate.Text

            ' Formatta_data rewrites Val_Data and sets valida. A rejected entry stays selected for
            ' retyping.
            Call Formatta_data(Val_Data, valida)
            ' An entry rejected by Formatta_data but with a value left in Val_Data stays selected,
            ' and no date check runs.
            If valida = False And IsNt(Val_Data) = False Then
                With Iddate

                    Iddate.Select(0, Len(Iddate.Text))
                End With
            Else
                If valida = True Then
                    ' Only an accepted date replaces the typed text. The ControllaDate check below
                    ' then converts Iddate.Text with CDate.
                    Iddate.Text = Val_Data
                End If
                ' No project is chosen yet at this point, so the date is checked against project
                ' 10000001.
                If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Iddate.Focus()
                Else
                    DcProgetto.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DcCTransitorio_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcCTransitorio.Enter


        With DcCTransitorio

            ' Selecting the whole account name on entry lets the first keystroke replace it.
            DcCTransitorio.Select(0, Len(DcCTransitorio.Text))
        End With
    End Sub
    Private Sub DcCTransitorio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcCTransitorio.SelectionChangeCommitted


        ' Without a selected item, C_ContoAppoggio keeps its previous value.
        If DcCTransitorio.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_ContoAppoggio = DcCTransitorio.SelectedValue
        DcCTransitorio.Text = DcCTransitorio.GetItemText(DcCTransitorio.SelectedItem)
        ' Focus moves on to the currency only once a counter account is held.
        If IsNt(C_ContoAppoggio) = False Then
            DC_Valuta.Focus()
        End If


    End Sub
    Private Sub DcCTransitorio_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCTransitorio.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            ' Enter or Tab with no counter account keeps focus here. Command1_Click also stops on
            ' an empty counter account.
            If IsNt(C_ContoAppoggio) = False Then

                DC_Valuta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the working row into the per-PC table named "InserimentoProgetto" followed by
    ''' Controlla_stringa(NomePc). The row is keyed by transaction number and branch, and a missing
    ''' row is added with that key. Nothing is written when Numerotransazione_S is empty.
    ''' </summary>
    Sub Salva_RigaDebito()



        If IsNt(Numerotransazione_S.Text) Then
            Exit Sub
        End If

        ' Without a branch, the row is keyed on Id_SedeGlobale instead.
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If


        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)

        ' The table name and the values are concatenated into the SQL, so the table must exist
        ' under the name built from NomePc.
        sql = "select * from " & NomeTabella & " where numerotransazione" & "  = " & Numerotransazione_S.Text & " and idsede = " & Sede_Passaggio
        ' The keyset cursor and optimistic lock allow the edit and the Update below on the same
        ' record.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If

            .Fields("idsedeamm").Value = C_SedeAmmDebito
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoDebito
            ' The working row always gets contact 0, whatever contact or badge was chosen on the
            ' form.
            .Fields("idContatto").Value = 0


            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_Valuta
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0

            ' The working row keeps the amounts on the withdrawal side and the exchange-difference
            ' account in idcontocp.
            .Fields("importoprelievi").Value = V_Valuta.Text
            ' The values are written as shown in the text boxes. Their sign is kept, so a negative
            ' euro amount is stored as a negative withdrawal.
            .Fields("europrelievi").Value = V_Euro.Text


            If .Fields("importodepositi").Value < 0 Or .Fields("eurodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If


            .Fields("Ref_Nr").Value = ""

            .Fields("idprogetto").Value = C_progetto_Debito

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            ' definito is first set to 0 and becomes True only when Check3 is checked.
            .Fields("definito").Value = 0
            ' Check3 is checked and disabled in the designer, and Apertura checks it again, so
            ' definito is written True.
            If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
                .Fields("definito").Value = True
            End If

            .Fields("idsede").Value = Sede_Passaggio
            .Fields("idprogettoadmin").Value = 0
            .Fields("idProgettoRendiconto").Value = C_progetto_Debito
            ' The counter account is kept in idcontocp, and IDContattoCp is set to 0 below.
            .Fields("idcontocp").Value = C_ContoAppoggio
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("IDContattoCp").Value = 0
            .Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
            ' The record is updated and closed inside this method, so rrcd1 is closed again before
            ' any other use.
            .Update()
            .Close()

        End With
    End Sub
    ''' <summary>
    ''' Loads every contact, unfiltered, into the contact combo, and returns early without a debit
    ''' account. The shown text comes from the contact id and is then replaced by the contact found
    ''' through N_Badge when that global is set.
    ''' </summary>
    Private Sub Carica_Badge()
        If IsNt(C_ContoDebito) Then
            Exit Sub
        End If
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà + ' ' + Badge as NomeSocietà From contatti"

        sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + contatti.Badge"


        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        If IsNt(C_ContattoDebito) = False Then
            DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + contatti.Badge", "idcontatto", C_ContattoDebito)
        End If
        If IsNt(N_Badge) Then
        Else
            ' This reads the global N_Badge, not N_BadgeDebito, so it depends on what the caller
            ' left in N_Badge.
            DataCombo2.Text = CaricaLikeValore("contatti", "idcontatto", "badge", N_Badge)
        End If
    End Sub
    Private Sub TraduciFormI_DiffCambiCorr()
        ' Errors are ignored, so a failing label assignment does not stop the rest of the
        ' translation.
        On Error Resume Next

        ' Case Else covers every language code not listed and sets the Italian texts.
        Select Case Id_LinguaClient
            Case "EN"

                ' This is only the default description; Apertura replaces it with the stored one.
                Me.Descrizione.Text = "Exchange difference"
                Me.Label14.Text = "Debit"
                Me.Label22.Text = "Branch"
                Me.Label1.Text = "Date"
                Me.Label12.Text = "Deb/Creditor"
                Me.Label24.Text = "Only B.Items Project A---->Z"
                Me.Label25.Text = "View: Digit B.Items"
                Me.Label26.Text = "Rkd Nr."
                Me.Label27.Text = "Fixed exchange"
                Me.Label28.Text = "Clear filters"
                Me.Label2.Text = "Project"
                Me.Label30.Text = "C/Account"
                Me.Label4.Text = "Currency"
                Me.Label5.Text = "Description"
                Me.Label6.Text = "Amount Curr"
                Me.Label8.Text = "EUR +/-"
                Me.Label21.Text = "Exchange difference - Amend"
                Me.Label10.Text = "Field"
                Me.Label21.Text = "Exchange difference - Amend"

            Case "ES"

                Me.Descrizione.Text = "Diferencia de cambio"
                Me.Label14.Text = "Débito"
                Me.Label22.Text = "Rama"
                Me.Label1.Text = "Fecha"
                Me.Label12.Text = "Deb/Acreedor"
                Me.Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
                Me.Label25.Text = "Ver: Dígito B.Artículos"
                Me.Label26.Text = "Rkd Nº."
                Me.Label27.Text = "Cambio fijo"
                Me.Label28.Text = "Limpiar Filtros"
                Me.Label2.Text = "Proyecto"
                Me.Label30.Text = "C/Cuenta"
                Me.Label4.Text = "Moneda"
                Me.Label5.Text = "Descripción"
                Me.Label6.Text = "Monto Curr"
                Me.Label8.Text = "EUR +/-"
                Me.Label21.Text = "Diferencia de cambio - Enmendar"
                Me.Label10.Text = "Oficina cargado"
                Me.Label21.Text = "Diferencia de cambio - Enmendar"

            Case "PO"

                Me.Descrizione.Text = "Diferença de câmbio"
                Me.Label14.Text = "Débito"
                Me.Label22.Text = "Filial"
                Me.Label1.Text = "Data"
                Me.Label12.Text = "Cre/Devedores"
                Me.Label24.Text = "Somente B.Items Projeto A---->Z"
                Me.Label25.Text = "Visualizar: Dígito B.Itens"
                Me.Label26.Text = "Rkd Nr."
                Me.Label27.Text = "Câmbios fixo"
                Me.Label28.Text = "Limpar filtros"
                Me.Label2.Text = "Projeto"
                Me.Label30.Text = "C/Quenta"
                Me.Label4.Text = "Moeda"
                Me.Label5.Text = "Descrição"
                Me.Label6.Text = "Montante Curr"
                Me.Label8.Text = "EUR +/-"
                Me.Label21.Text = "Diferença de câmbio - Correcção"
                Me.Label10.Text = "Filial debitado"
                Me.Label21.Text = "Diferença de câmbio - Correcção"

            Case "FR"

                Me.Descrizione.Text = "L'écart de change"
                Me.Label14.Text = "Donner"
                Me.Label22.Text = "Branche"
                Me.Label1.Text = "Date"
                Me.Label12.Text = "Déb/Créancier"
                Me.Label24.Text = "Uniquement le projet B.Items A---->Z"
                Me.Label25.Text = "Vue :Chiffre B.Items"
                Me.Label26.Text = "Numéro de série"
                Me.Label27.Text = "Changer fixe"
                Me.Label28.Text = "Effacer les filtres"
                Me.Label2.Text = "Projet"
                Me.Label30.Text = "C/Conte"
                Me.Label4.Text = "Devise"
                Me.Label5.Text = "Description"
                Me.Label6.Text = "Montant Curr"
                Me.Label8.Text = "EUR +/-"
                Me.Label21.Text = "L'écart de change - Correction"
                Me.Label10.Text = "Branche débité"
                Me.Label21.Text = "L'écart de change - Correction"

            Case Else

                Me.Descrizione.Text = "Differenza Cambio"
                Me.Label14.Text = "Dare"
                Me.Label22.Text = "Sede"
                Me.Label1.Text = "Data"
                Me.Label12.Text = "Fornitore"
                Me.Label24.Text = "Solo B.Items Progetto A---->Z"
                Me.Label25.Text = "Visualizza: Digit B.Items"
                Me.Label26.Text = "Rkd Nr."
                Me.Label27.Text = "Cambio Fisso"
                Me.Label28.Text = "Elimina Filtri"
                Me.Label2.Text = "Progetto"
                Me.Label30.Text = "C/Partita"
                Me.Label4.Text = "Valuta"
                Me.Label5.Text = "Descrizione"
                Me.Label6.Text = "Imp. Valuta"
                Me.Label8.Text = "Euro +/-"
                Me.Label21.Text = "Differenza Cambio - Correzione"
                Me.Label10.Text = "Field"
                Me.Label21.Text = "Differenza Cambio - Correzione"

        End Select
    End Sub
End Class
