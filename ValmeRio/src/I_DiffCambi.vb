' Records a currency-exchange difference as a double-entry posting. The user fills the date,
' project, branch fields, debit account, contact or badge, description, contra account, currency
' and amounts; each control's Enter, KeyPress, Leave and SelectionChangeCommitted handlers pass
' focus along that chain and keep the private ids below in step with the combos. Command1_Click
' then checks the inputs and calls AggLgg_Debito and Salva_RigaDebito, in that order. It then adds
' a partitadoppiaCollegate record, runs the rate procedure and resets the form. The form reads its
' starting values from the *DC globals and ImportoDiffCambi, and clears shared globals when it
' closes.
#Region "Imports"
Imports ADODB
#End Region

''' <summary>
''' Form class whose state lives in the private id fields below. Display text in the combos is
''' rebuilt from those ids, so an id and its combo text can drift apart until the next lookup.
''' </summary>
Friend Class I_DiffCambi
#Region "Dichiarazioni"
	''' <summary>
	''' Id of the debit account chosen in DCDebito. Many handlers branch on whether F_UsaBadge
	''' reports it as a badge account.
	''' </summary>
	Private C_ContoDebito As Double
	''' <summary>
	''' Id of the selected project. It decides which accounts Carica_ContiDebito lists and, when
	''' above 10000001, where the branch of competence comes from.
	''' </summary>
	Private C_progetto_Debito As Double
	''' <summary>
	''' Id of the contra account picked in DcCTransitorio. AggLgg_Debito writes the second posting
	''' row to it.
	''' </summary>
	Private C_ContoAppoggio As Double
	''' <summary>
	''' Currency id from DC_Valuta. 1001 and values above 1001 take different focus paths and amount
	''' rules.
	''' </summary>
	Private C_Valuta As Double
	''' <summary>
	''' Badge text of the debit party. For badge accounts this is stored instead of a contact id,
	''' and C_ContattoDebito is set back to 0.
	''' </summary>
	Private N_BadgeDebito As String
	''' <summary>
	''' Branch of competence. For projects above 10000001 it is taken from the project; otherwise it
	''' comes from Id_SedeGlobale or from the user.
	''' </summary>
	Private C_SedeCompetenzaDebito As Double
	''' <summary>
	''' Validity flag that Formatta_data sets while Iddate is checked.
	''' </summary>
	Private valida As Boolean
	''' <summary>
	''' Administrative branch. Whenever it is unset, the code copies the branch of competence into
	''' it.
	''' </summary>
	Private C_SedeAmmDebito As Double
	Dim DComodo As Date
	''' <summary>
	''' Contact id picked in DataCombo2. It is only kept for accounts that do not use badges.
	''' </summary>
	Private C_ContattoDebito As Double
	Private Valore As String
#End Region

    ''' <summary>
    ''' Rebuilds the DCDebito account list from the project and the sort option chosen by radio
    ''' buttons Option13 to Option15. Every branch leaves out accounts whose contoreport ends in
    ''' ".0".
    ''' </summary>
    Private Sub Carica_ContiDebito()
        ' Option13 and the default branch list project 10000001 plus the selected project. For
        ' example, with project 10000007 the filter becomes ((idprogetto = 10000001) or
        ' (idprogetto = 10000007)).
        If Option13.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option14.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            ' The project id is concatenated straight after "idprogetto =", so the result is, for
            ' example, "idprogetto =  10000007".
            If IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_progetto_Debito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option15.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_progetto_Debito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        ' CaricaCB is given the query plus the display and key column names. The handlers below
        ' read the chosen key back through DCDebito.SelectedValue.
        CaricaCB(DCDebito, sql, "NomeConto", "idconto")
        ' From here on, errors in this routine are skipped, so a failed name lookup leaves the
        ' combo text unchanged.
        On Error Resume Next
        ' Shows the current account's name again, because reloading the list does not restore the
        ' text.
        If Not IsNt(C_ContoDebito) Then
            DCDebito.Text = CaricaValore(
            "conti",
            "nomeconto + ' ' + contoreport",
            "idconto",
            C_ContoDebito
            )
        End If
    End Sub

    ''' <summary>
    ''' F8 searches contacts by the text typed so far, then applies the same account and badge rules
    ''' as the Enter key handler.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        ' Shift is read as a Boolean and compared to 0, so the search runs only when Shift is not
        ' held.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text is matched against the company name, the badge, or both joined with a
            ' space. Each copy passes through Controlla_Likestringa first.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            ' Error skipping starts here and lasts to the end of the handler, which includes the
            ' recordset opens further down.
            On Error Resume Next
            DataCombo2.Text = CaricaValore(
            "contatti",
            "nomesocietà",
            "idcontatto",
            C_ContattoDebito
            )

            ' An empty branch: with no selection after the search, nothing else happens.
            If DataCombo2.SelectedValue Is Nothing Then

            Else
                ' Takes the chosen contact and puts its formatted item text back into the combo.
                C_ContattoDebito = DataCombo2.SelectedValue
                DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
                ' Turns the contact into a badge number through the shared Id_Badge global before
                ' the account checks run.
                If Not IsNt(C_ContattoDebito) Then
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If
                ' With a badge account, only the badge is kept and the contact id is cleared,
                ' because AggLgg_Debito writes a badge and contact 0 for such accounts.
                If Not IsNt(C_ContoDebito) Then
                    If F_UsaBadge(C_ContoDebito) = True Then
                        If Not IsNt(C_ContattoDebito) Then
                            Id_Badge = C_ContattoDebito
                            N_BadgeDebito = F_Badge(Id_Badge)
                        End If
                        C_ContattoDebito = 0
                        Exit Sub
                    End If
                Else

                    ' With no account yet, the debit account is taken from the contact's
                    ' tipoanagrafica row, using its IDConto column. The handler stops after
                    ' filling DCDebito.
                    TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
                    " tipoanagrafica.IDConto, " &
                    " tipoanagrafica.idconto1, " &
                    " contatti.IdContatto " &
                    " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito & ";"
                    ' rrcd21 is a shared recordset, so it is closed on both the found and the
                    ' not-found path before the handler leaves.
                    rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd21.EOF = False Then
                        ' Only the first matching row is used. If the contact has no
                        ' tipoanagrafica row, C_ContoDebito keeps its earlier value.
                        C_ContoDebito = rrcd21.Fields("idconto").Value
                        rrcd21.Close()
                        If Not IsNt(C_ContoDebito) Then
                            DCDebito.Text = CaricaValore(
                            "conti",
                            "nomeconto + ' ' + contoreport",
                            "idconto",
                            C_ContoDebito
                            )
                        End If
                    Else
                        rrcd21.Close()
                    End If
                    ' Leaving here means the code below only runs when an account was already set
                    ' and is not a badge account.
                    Exit Sub
                End If

                ' Same lookup as above, for a contact without an account. Here rrcd21 is closed
                ' after the optional DCDebito refresh.
                If Not IsNt(C_ContattoDebito) And IsNt(C_ContoDebito) Then
                    TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
                    " tipoanagrafica.IDConto, " &
                    " tipoanagrafica.idconto1, " &
                    " contatti.IdContatto " &
                    " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito
                    rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd21.EOF = False Then
                        C_ContoDebito = rrcd21.Fields("idconto").Value
                        If Not IsNt(C_ContoDebito) Then
                            DCDebito.Text = CaricaValore(
                            "conti",
                            "nomeconto + ' ' + contoreport",
                            "idconto",
                            C_ContoDebito
                            )
                        End If
                    End If
                    rrcd21.Close()
                    Descrizione.Focus()
                Else
                    ' Closes rrcd21 even though this path did not open it; any error from that is
                    ' skipped.
                    rrcd21.Close()

                    ' Repeats the badge rule so a contact chosen for a badge account still turns
                    ' into its badge text.
                    If F_UsaBadge(C_ContoDebito) = True Then
                        If Not IsNt(C_ContattoDebito) Then
                            Id_Badge = C_ContattoDebito
                            N_BadgeDebito = F_Badge(Id_Badge)
                        End If
                        C_ContattoDebito = 0
                        Exit Sub
                    End If
                End If
                Descrizione.Enabled = True
                Descrizione.Focus()
            End If
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A committed pick stores the contact id and also fetches its Badge column into N_BadgeDebito,
    ''' so both stay available for the save.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        Else

            On Error Resume Next
            C_ContattoDebito = DataCombo2.SelectedValue
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
            On Error Resume Next
            ' Clears the badge first, so a failed lookup (errors skipped) leaves it empty rather
            ' than holding the previous contact's badge.
            N_BadgeDebito = ""
            N_BadgeDebito = CaricaValore(
            "contatti",
            "Badge",
            "idcontatto",
            C_ContattoDebito
            )
            Descrizione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On entry, shows what fits the current account: the badge holder for badge accounts,
    ''' otherwise a contact list narrowed to the account's type.
    ''' </summary>
    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            .Select(0, Len(.Text))
        End With
        ' When no debit account is set, the handler only selects the text.
        If Not IsNt(C_ContoDebito) Then
            ' Badge accounts show the contact that matches N_BadgeDebito and skip reloading the
            ' list.
            If F_UsaBadge(C_ContoDebito) = True Then
                If Not IsNt(N_BadgeDebito) Then
                    DataCombo2.Text = CaricaLikeValore(
                    "contatti",
                    "NomeSocietà + ' ' + contatti.Badge",
                    "Badge",
                    N_BadgeDebito
                    )
                End If
                Exit Sub
            Else
                ' IdContoLeggi uses the Variabile_passaggio pair set by DCDebito_Leave. If it
                ' returns false, no contact is used for this account and focus moves to
                ' Descrizione.
                If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    C_ContattoDebito = 0
                    Descrizione.Enabled = True
                    DataCombo2.Text = ""
                    Descrizione.Focus()
                    Exit Sub
                End If
            End If
            ' F_IdTipo's result is placed between FROM contatti and ORDER BY, so it must be SQL
            ' that fits at that spot.
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            sql = sql & F_IdTipo(C_ContoDebito)
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            ' Shows the current contact again after the list reload.
            If Not IsNt(C_ContattoDebito) Then
                DataCombo2.Text = CaricaValore(
                "contatti",
                "NomeSocietà + ' ' + contatti.Badge",
                "idcontatto",
                C_ContattoDebito
                )

            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter applies the same rules as the F8 search, for a selection made by typing or scrolling.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            On Error Resume Next
            ' With a badge account, converts the contact to its badge and clears the contact id,
            ' as DataCombo2_KeyUp does.
            If Not IsNt(C_ContoDebito) Then
                If F_UsaBadge(C_ContoDebito) = True Then
                    If Not IsNt(C_ContattoDebito) Then
                        Id_Badge = C_ContattoDebito
                        N_BadgeDebito = F_Badge(Id_Badge)
                    End If
                    C_ContattoDebito = 0
                    Exit Sub
                End If
            Else
                ' With no account, the account comes from the contact's tipoanagrafica row. rrcd21
                ' is closed on each path before exiting.
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
                    " tipoanagrafica.IDConto, " &
                    " tipoanagrafica.idconto1, " &
                    " contatti.IdContatto " &
                    " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito & ";"
                rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoDebito = rrcd21.Fields("idconto").Value
                    rrcd21.Close()
                    If Not IsNt(C_ContoDebito) Then
                        DCDebito.Text = CaricaValore(
                        "conti",
                        "nomeconto + ' ' + contoreport",
                        "idconto",
                        C_ContoDebito
                        )
                    End If
                Else
                    rrcd21.Close()
                End If
                Exit Sub
            End If

            ' Only reached when an account is already set and it is not a badge account.
            If Not IsNt(C_ContattoDebito) And IsNt(C_ContoDebito) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
                " tipoanagrafica.IDConto, " &
                " tipoanagrafica.idconto1, " &
                " contatti.IdContatto " &
                " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito
                rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoDebito = rrcd21.Fields("idconto").Value
                    If Not IsNt(C_ContoDebito) Then
                        DCDebito.Text = CaricaValore(
                        "conti",
                        "nomeconto + ' ' + contoreport",
                        "idconto",
                        C_ContoDebito
                        )
                    End If
                End If
                rrcd21.Close()
                Descrizione.Focus()
            Else
                ' On this path rrcd21 may not be open, so the close runs with errors skipped.
                On Error Resume Next
                rrcd21.Close()

                If F_UsaBadge(C_ContoDebito) = True Then
                    If Not IsNt(C_ContattoDebito) Then
                        Id_Badge = C_ContattoDebito
                        N_BadgeDebito = F_Badge(Id_Badge)
                    End If
                    C_ContattoDebito = 0
                    Exit Sub
                End If
            End If
            Descrizione.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Each sort option rebuilds the account list only for the button being checked, not for the
    ''' one being cleared.
    ''' </summary>
    Private Sub Option13_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option13.CheckedChanged
        If eventSender.Checked Then
            Carica_ContiDebito()
        End If
    End Sub

    Private Sub Option14_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option14.CheckedChanged
        If eventSender.Checked Then
            Carica_ContiDebito()
        End If
    End Sub

    Private Sub Option15_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option15.CheckedChanged
        If eventSender.Checked Then
            Carica_ContiDebito()
        End If
    End Sub
    ''' <summary>
    ''' Fills the euro amount from the currency amount when that is given and the euro box is empty.
    ''' Cambio receives the currency's display text, the amount and the date text.
    ''' </summary>
    Private Sub V_Euro_Enter(eventSender As Object, eventArgs As EventArgs) Handles V_Euro.Enter
        ' A euro value the user already typed is never recalculated here.
        If Not IsNt(V_Valuta.Text) And IsNt(V_Euro.Text) Then
            V_Euro.Text = Cambio((DC_Valuta.Text), CDbl(V_Valuta.Text), Iddate.Text)
        End If
        With V_Euro
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab formats the euro amount to two decimals (12.5 becomes 12.50) and enables and
    ''' focuses the save button.
    ''' </summary>
    Private Sub V_Euro_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles V_Euro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab (9) and Enter (13) are treated alike here.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Text that is not numeric is left as typed; Command1_Click refuses to save it later.
            If IsNumeric(V_Euro.Text) Then
                ControllaVirgola(V_Euro.Text)
                V_Euro.Text = FormatNumber(V_Euro.Text, 2)
            End If
            Command1.Enabled = True
            Command1.Focus()
        End If
        ' The key is written back unchanged. Handled is set only for a zero code, which this
        ' handler never produces, so every keystroke reaches the text box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub V_Valuta_Enter(eventSender As Object, eventArgs As EventArgs) Handles V_Valuta.Enter
        With V_Valuta
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Formats the currency amount like V_Euro_KeyPress does, then moves to V_Euro, whose Enter
    ''' handler can derive the euro value from it.
    ''' </summary>
    Private Sub V_Valuta_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles V_Valuta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(V_Valuta.Text) Then
                ControllaVirgola(V_Valuta.Text)
                V_Valuta.Text = FormatNumber(V_Valuta.Text, 2)
            End If
            V_Euro.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' A committed project pick reloads the account list for that project, works out both branch
    ''' fields, and decides where focus goes next.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        Else
            ' The id must be stored before Carica_ContiDebito, which builds its filter from
            ' C_progetto_Debito.
            C_progetto_Debito = DcProgetto.SelectedValue
            DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
            Carica_ContiDebito()
            ' Projects above 10000001 carry their own branch of competence. The administrative
            ' branch copies it only when it is still unset.
            If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then
                C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
                If IsNt(C_SedeAmmDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                    ComboSedeAmm.Text = CaricaValore(
                    "elencosedi",
                    "città",
                    "idsede",
                    C_SedeAmmDebito
                    )
                End If
                If Not IsNt(C_SedeCompetenzaDebito) Then
                    If IsNt(C_SedeAmmDebito) And Not IsNt(C_SedeCompetenzaDebito) Then
                        C_SedeAmmDebito = C_SedeCompetenzaDebito
                        ComboSedeAmm.Text = CaricaValore(
                        "elencosedi",
                        "città",
                        "idsede",
                        C_SedeAmmDebito
                        )
                    End If
                End If
                ' Both branch combos are refreshed from the ids because the code above may have
                ' changed them.
                ComboSede.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeCompetenzaDebito
                )

                ComboSedeAmm.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeAmmDebito
                )

                ' The tinted background marks a branch that comes from the project. The other path
                ' sets it back to white.
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                ' The administrative branch combo is shown and focused only when UsaSedeAmm allows
                ' it; otherwise focus goes straight to the debit account.
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Visible = True
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            Else
                ' Project 10000001 or lower, or no project: the branch of competence falls back to
                ' Id_SedeGlobale and stays open for editing.
                C_SedeCompetenzaDebito = Id_SedeGlobale
                If Not IsNt(C_SedeCompetenzaDebito) Then
                    If IsNt(C_SedeAmmDebito) And Not IsNt(C_SedeCompetenzaDebito) Then
                        C_SedeAmmDebito = C_SedeCompetenzaDebito
                        ComboSedeAmm.Text = CaricaValore(
                        "elencosedi",
                        "città",
                        "idsede",
                        C_SedeAmmDebito
                        )

                    End If
                End If
                ComboSede.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeCompetenzaDebito
                )

                ComboSedeAmm.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeAmmDebito
                )
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                ComboSede.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks that a valid date is entered before a project can be picked, sending focus back to
    ''' Iddate when it is not.
    ''' </summary>
    Private Sub DcProgetto_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcProgetto.Enter
        If IsDate(Iddate.Text) = False Then
            Iddate.Focus()
            Exit Sub
        End If
        ' ControllaDate gets the same date as both bounds, together with the current project and
        ' the global branch.
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
        Else
            ' Resets the branch of competence to 0 so the previous project's branch does not carry
            ' over into DcProgetto_Leave.
            C_SedeCompetenzaDebito = 0
            DcProgetto.Select(0, Len(DcProgetto.Text))
        End If
    End Sub
    ''' <summary>
    ''' Enter confirms an already stored project: it reloads the accounts and moves to the branch
    ''' combo. With no project set, Enter does nothing.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNt(C_progetto_Debito) Then
                Exit Sub
            Else
                On Error Resume Next
                Carica_ContiDebito()
                ComboSede.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' F8 filters open projects by the typed title. F9 reloads every project, closed ones included,
    ''' with no filter.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"
            ' sql was just set to a fixed string without "where", so this path always adds " where
            ' " and jumps over the " and ".
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AggContinua
            End If
            sql = sql & vbCrLf & " and "
AggContinua:
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
            ' Only projects with chiuso = 0 or null are offered by the F8 search.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore(
            "progetti",
            "titolobreve",
            "id",
            C_progetto_Debito
            )
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' Unlike F8 and the list built in Load, F9 does not leave out closed projects.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore(
            "progetti",
            "titolobreve",
            "id",
            C_progetto_Debito
            )
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
    End Sub

    ''' <summary>
    ''' On leaving the project combo, fills both branch fields, refreshes the currency text, and
    ''' routes focus based on whether the project is 10000001.
    ''' </summary>
    Private Sub DcProgetto_Leave(eventSender As Object, eventArgs As EventArgs) Handles DcProgetto.Leave
        If Not IsNt(C_progetto_Debito) Then
            ' Above 10000001 the branch always comes from the project. At exactly 10000001 the
            ' global branch is used only if no branch is set yet.
            If C_progetto_Debito > 10000001 Then
                C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            ElseIf C_progetto_Debito = 10000001 And IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
            End If
            ' The administrative branch is only filled when empty, so a value the user picked
            ' earlier survives a project change.
            If IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            ComboSede.Text = CaricaValore(
            "elencosedi",
            "città",
            "idsede",
            C_SedeCompetenzaDebito
            )

            ComboSedeAmm.Text = CaricaValore(
            "elencosedi",
            "città",
            "idsede",
            C_SedeAmmDebito
            )
            ' The wait cursor covers the currency lookup and is reset once error skipping is on.
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            If Not IsNt(C_Valuta) Then

                DC_Valuta.Text = CaricaValore(
                "valute",
                "descrizione",
                "id",
                C_Valuta
                )

            End If
            On Error Resume Next
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' This check runs even when no project is set. Any value other than 10000001 takes the
        ' tinted path and skips ComboSede.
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
    Private Sub DcDebito_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCDebito.Enter
        With DCDebito
            .Select(0, Len(DCDebito.Text))
        End With
    End Sub
    ''' <summary>
    ''' Stores the chosen debit account; Descrizione takes focus next.
    ''' </summary>
    Private Sub DcDebito_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCDebito.SelectionChangeCommitted
        If DCDebito.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_ContoDebito = DCDebito.SelectedValue
            DCDebito.Text = DCDebito.GetItemText(DCDebito.SelectedItem)
            Descrizione.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on only once an account id is stored. Typing a name alone does not set
    ''' C_ContoDebito.
    ''' </summary>
    Private Sub DcDebito_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCDebito.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_ContoDebito) Then
                Exit Sub
            Else

                Descrizione.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the account combo decides whether a contact or badge is needed, and fills the
    ''' Variabile_passaggio pair that DataCombo2_Enter and IdContoLeggi read.
    ''' </summary>
    Private Sub DCDebito_Leave(eventSender As Object, eventArgs As EventArgs) Handles DCDebito.Leave
        If IsNt(C_ContoDebito) Then
            DataCombo2.Focus()
        Else
            If Not IsNt(C_ContoDebito) Then
                ' The pair holds the account and the result of Conto_Collegato for it. They must
                ' be set before DataCombo2 gets focus, because its Enter handler passes them to
                ' IdContoLeggi.
                Variabile_passaggio = C_ContoDebito
                Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
                ' Badge accounts always go on to DataCombo2 for a badge.
                If F_UsaBadge(C_ContoDebito) = True Then
                    DataCombo2.Enabled = True
                    DataCombo2.Focus()
                    GoTo Prosegvo
                End If
                ' When IdContoLeggi is false for this account no contact applies, so any contact
                ' is cleared and focus moves to the description.
                If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    C_ContattoDebito = 0
                    Descrizione.Enabled = True
                    DataCombo2.Text = ""
                    Descrizione.Focus()
                    GoTo Prosegvo
                Else
                    DataCombo2.Enabled = True
                    DataCombo2.Focus()
                End If
            End If
            ' Reached only after IdContoLeggi returned true. The badge test here repeats the one
            ' above.
            If Not IsNt(C_ContoDebito) Then
                If F_UsaBadge(C_ContoDebito) = True Then
                    DataCombo2.Focus()
                End If
            End If
        End If
Prosegvo:

    End Sub
    ''' <summary>
    ''' Entering the branch combo: for projects above 10000001 the branch is forced from the
    ''' project, and focus moves on at once, so the user cannot change it.
    ''' </summary>
    Private Sub ComboSede_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSede.Enter
        ' In VB And evaluates both sides, so the > 10000001 comparison runs even when IsNt reports
        ' no project.
        If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            If IsNt(C_SedeAmmDebito) And Not IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            ' Focus skips ahead only when an administrative branch is known; otherwise the user
            ' stays in ComboSede.
            If Not IsNt(C_SedeAmmDebito) Then

                ComboSedeAmm.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeAmmDebito
                )

                ' UsaSedeAmm decides whether the next stop is the administrative branch or the
                ' debit account.
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If
        Else

            ' Without a project-driven branch, the global branch is the default, and it is copied
            ' to the administrative branch if that is empty.
            If IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
                If IsNt(C_SedeAmmDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                End If
            End If
            ComboSede.Text = CaricaValore(
            "elencosedi",
            "città",
            "idsede",
            C_SedeCompetenzaDebito
            )
            ComboSedeAmm.Text = CaricaValore(
            "elencosedi",
            "città",
            "idsede",
            C_SedeAmmDebito
            )
        End If
    End Sub
    ''' <summary>
    ''' Stores the user's branch of competence and, when no administrative branch exists yet, uses
    ''' it for that as well.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted

        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_SedeCompetenzaDebito = ComboSede.SelectedValue
            ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
            ' A user pick here does not overwrite an administrative branch that was already set.
            If IsNt(C_SedeAmmDebito) And Not IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            If Not IsNt(C_SedeCompetenzaDebito) Then

                ComboSedeAmm.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeAmmDebito
                )

                ' Routes focus as ComboSede_Enter does.
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab applies the same default for the administrative branch as a committed
    ''' selection, then moves on.
    ''' </summary>
    Private Sub ComboSede_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Copies the branch of competence only when the administrative branch is empty.
            If IsNt(C_SedeAmmDebito) And Not IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            If Not IsNt(C_SedeCompetenzaDebito) Then
                On Error Resume Next

                ComboSedeAmm.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeAmmDebito
                )
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' F4 only leaves the handler; no key does anything else here.
    ''' </summary>
    Private Sub ComboSede_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles ComboSede.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And eventArgs.Shift = 0 Then
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Stores the administrative branch and moves to the debit account.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_SedeAmmDebito = ComboSedeAmm.SelectedValue
            ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
            DCDebito.Focus()
        End If
    End Sub

    Private Sub ComboSedeAmm_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboSedeAmm.Enter
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    ''' <summary>
    ''' Enter or Tab always moves to the debit account. The text is refreshed from the id only when
    ''' no administrative branch is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_SedeAmmDebito) Then

                ComboSedeAmm.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                C_SedeAmmDebito
                )

            End If
            DCDebito.Focus()
        End If
    End Sub

    ''' <summary>
    ''' F3 is tested but has an empty body, so this handler does nothing.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles ComboSedeAmm.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Save: checks the inputs in entry order, writes the two posting rows, the per-machine row and
    ''' a linked record, then resets the form and may close it.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        Dim Tempi As String
        Dim DComodo As Date
        ' Errors are skipped for the whole routine, so a failing write does not stop the steps
        ' after it.
        On Error Resume Next
        If IsDate(Iddate.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        ' Each missing input sends focus to its control and stops the save. The order is date,
        ' project, contra account, debit account, badge, description.
        If IsNt(C_progetto_Debito) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoAppoggio) Then
            DcCTransitorio.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoDebito) Then
            DCDebito.Focus()
            Exit Sub
        End If
        ' Badge accounts need a badge text before saving.
        If (IsNt(C_ContoDebito) = True Or IsNt(N_BadgeDebito) = True) And F_UsaBadge(C_ContoDebito) = True Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If
        ' The date is checked against the project and global branch again, because either may have
        ' changed since Iddate_KeyPress.
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        ' The euro amount must be numeric and not empty. The currency amount is not checked.
        If IsNumeric(V_Euro.Text) = False Or IsNt(V_Euro.Text) Then
            MsgBox(S_NonCompleto)
            V_Euro.Focus()
            Exit Sub
        End If
        If IsNt(C_Valuta) Then
            MsgBox(S_NonCompleto)
            DC_Valuta.Focus()
            Exit Sub
        End If
        ' Refreshes the Variabile_passaggio pair for a badge account with neither contact nor
        ' badge. This only sets values; it does not stop the save.
        If IsNt(C_ContattoDebito) = True And IsNt(N_BadgeDebito) = True And F_UsaBadge(C_ContoDebito) = True Then
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
        End If
        ' For non-badge accounts where IdContoLeggi is true, a contact is required. With none, the
        ' combo shows "Seleziona" and the save stops.
        If Not IsNt(C_ContoDebito) And F_UsaBadge(C_ContoDebito) = False Then
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                If IsNt(C_ContattoDebito) Then
                    DataCombo2.Text = "Seleziona"
                    DataCombo2.Focus()
                    Exit Sub
                End If
            End If
        End If


        ' DataDefinitivaLeggi must accept the date, otherwise the save stops with the wrong-date
        ' message.
        DComodo = CDate(Iddate.Text)
        If DataDefinitivaLeggi(DComodo) = True Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If DataDefinitivaLeggi(DComodo) = True Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' AggLgg_Debito must run first: it sets Numerotransazione_S and Sede_Passaggio, which
        ' Salva_RigaDebito and the linked record below read.
        AggLgg_Debito()
        Salva_RigaDebito()

        ' Adds a partitadoppiaCollegate record tagged with this form's name (up to 100 characters)
        ' and the new transaction number. The other three transaction columns stay 0.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            .AddNew()
            ' Strings.Left cuts the form name to at most 100 characters.
            .Fields("Form").Value = Strings.Left(Me.Name, 100)

            .Fields("numerotransazione").Value = 0
            .Fields("numerotransazione1").Value = 0
            .Fields("numerotransazione2").Value = 0
            .Fields("numerotransazione3").Value = 0
            ' If AggLgg_Debito left no number, numerotransazione stays 0.
            If IsNt(Numerotransazione_S.Text) = False Then
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
            End If
            ' Sede_Passaggio was set to the global branch inside AggLgg_Debito.
            .Fields("idsede").Value = Sede_Passaggio
            .Update()
            .Close()
        End With
        E_UpdateDataFattura()
        ' Runs the procedure whose name is "Sp_Rate_" followed by the ledger name, for example
        ' Sp_Rate_Partitadoppia when Load defaulted it.
        EseguiSqlComm("Sp_Rate_" & NomeContabilità)
LaAggiorna:

        ' Azzera clears the entry fields but keeps project and branch ids, so the next entry
        ' starts with them.
        Azzera()
        Tempi = "MovimentiFiltri_Pd"
        ' If any of the three listed forms is loaded, the *DC hand-over globals are cleared and
        ' this form closes; otherwise it stays open for another entry.
        If IsLd(Tempi) Then
            C_ContoDebitoDC = 0
            C_ContattoDebitoDC = 0
            Variabili.C_progetto_DebitoDC = 0
            C_ValutaDC = 0
            Call Close()
            Exit Sub
        End If
        Tempi = "movimentiBadge_filtra"
        If IsLd(Tempi) Then
            C_ContoDebitoDC = 0
            C_ContattoDebitoDC = 0
            Variabili.C_progetto_DebitoDC = 0
            C_ValutaDC = 0
            Call Close()
            Exit Sub
        End If
        Tempi = "movimenti_conto_1"
        If IsLd(Tempi) Then
            C_ContoDebitoDC = 0
            C_ContattoDebitoDC = 0
            Variabili.C_progetto_DebitoDC = 0
            C_ValutaDC = 0
            Call Close()
            Exit Sub
        End If
        Exit Sub
        MsgBox(Err.Description)
        Resume LaAggiorna
    End Sub

    ''' <summary>
    ''' Resets the per-entry inputs (contact, date, amounts, currency, transaction number,
    ''' description, badge) and shows the project and branches again from the ids it keeps.
    ''' </summary>
    Private Sub Azzera()
        C_ContattoDebito = 0
        DataCombo2.Text = ""
        Iddate.Text = ""
        V_Valuta.Text = "0,00"
        V_Euro.Text = "0,00"
        C_Valuta = 0
        Numerotransazione_S.Text = ""
        ' This fixed text replaces the translated default that TraduciFormI_DiffCambi put in
        ' Descrizione.
        Descrizione.Text = "Differenza cambio"
        N_BadgeDebito = ""
        ' Errors are skipped from here, so a failed lookup leaves that combo text as it was.
        On Error Resume Next
        DataCombo2.Text = CaricaValore(
        "contatti",
        "NomeSocietà + ' ' + Badge",
        "idcontatto",
        C_ContattoDebito
        )

        DcProgetto.Text = CaricaValore(
        "progetti",
        "titolobreve",
        "id",
        C_progetto_Debito
        )

        ComboSede.Text = CaricaValore(
        "elencosedi",
        "città",
        "idsede",
        C_SedeCompetenzaDebito
        )

        ComboSedeAmm.Text = CaricaValore(
        "elencosedi",
        "città",
        "idsede",
        C_SedeAmmDebito
        )

    End Sub

    ''' <summary>
    ''' Closing runs I_DiffCambi_FormClosed, which clears the shared globals.
    ''' </summary>
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Stores the currency. Ids above 1001 go to the currency amount, 1001 goes straight to the
    ''' euro amount, and lower ids leave focus where it is.
    ''' </summary>
    Private Sub DC_Valuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DC_Valuta.SelectionChangeCommitted
        If DC_Valuta.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Valuta = DC_Valuta.SelectedValue
            DC_Valuta.Text = DC_Valuta.GetItemText(DC_Valuta.SelectedItem)
            ' A currency above 1001 needs the foreign amount first, which V_Euro_Enter can then
            ' convert with Cambio.
            If C_Valuta > 1001 Then
                V_Valuta.Focus()
            Else
                If C_Valuta = 1001 Then
                    V_Euro.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DC_Valuta_Enter(eventSender As Object, eventArgs As EventArgs) Handles DC_Valuta.Enter
        With DC_Valuta
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Tab always goes to the currency amount. Enter enables both amount boxes and routes by
    ''' currency id, like a committed selection.
    ''' </summary>
    Private Sub DC_Valuta_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DC_Valuta.KeyPress
        If Asc(e.KeyChar) = 9 Then
            V_Valuta.Focus()
        ElseIf Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Valuta) Then
                If C_Valuta > 1001 Then
                    V_Euro.Enabled = True
                    V_Valuta.Enabled = True
                    V_Valuta.Focus()
                ElseIf C_Valuta = 1001 Then
                    V_Euro.Enabled = True
                    V_Valuta.Enabled = True
                    V_Euro.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub Descrizione_Enter(eventSender As Object, eventArgs As EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Tab or Enter moves on to the contra account only once a description is present.
    ''' </summary>
    Private Sub Descrizione_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Or KeyAscii = 13 Then
            If Not IsNt(Descrizione.Text) Then
                DcCTransitorio.Enabled = True
                DcCTransitorio.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Sets the shared Replicate flag to False when the form opens.
    ''' </summary>
    Private Sub Apertura()
        Replicate = False
    End Sub

    ''' <summary>
    ''' Builds the form: translates labels, loads every combo, then takes the starting ids from the
    ''' *DC globals passed in by the calling form and shows their text.
    ''' </summary>
    Private Sub I_DiffCambi_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load

        ' Runs before anything else so the later default texts are set over the translated ones.
        TraduciFormI_DiffCambi()
        On Error Resume Next
        ' When no ledger name is set, it defaults to Partitadoppia, which is later part of the
        ' procedure name run on save.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' The account list is built before the project is restored below, so it uses the field's
        ' value at this moment; a later project pick reloads it.
        Carica_ContiDebito()
        Carica_Badge()

        ' Both branch combos use the same elencosedi list, sorted by city.
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        ' StringaCaricaValute(1) provides the currency query; its display and key columns are
        ' Descrizione and id.
        CaricaCB(DC_Valuta, StringaCaricaValute(1), "Descrizione", "id")

        ' The first project list shows only projects with chiuso = 0 or null.
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti " &
             " where chiuso=0 or chiuso is null  ORDER BY Titolobreve",
             "TitoloBreve", "id")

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
        ' The contra account list holds only the two accounts that Id_contoDiffCambioA and
        ' Id_contoDiffCambioP return, joined to gruppicoge.
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
        TblInput = TblInput & " )"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        CaricaCB(DcCTransitorio, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' The ids are set to 0 before the *DC values are applied, so an earlier open of this form
        ' leaves nothing behind.
        C_ContoAppoggio = 0
        C_SedeAmmDebito = 0
        C_progetto_Debito = 0
        C_ContoDebito = 0
        ' Each *DC global replaces its field only when IsNt is false for it.
        If Not IsNt(C_ValutaDC) Then C_Valuta = C_ValutaDC
        If Not IsNt(C_ContoDebitoDC) Then C_ContoDebito = C_ContoDebitoDC
        ' The caller's project wins. Otherwise Id_Progetto is used; if neither is set, the project
        ' stays at 0.
        If Not IsNt(Variabili.C_progetto_DebitoDC) Then
            C_progetto_Debito = Variabili.C_progetto_DebitoDC
        ElseIf Not IsNt(Id_Progetto) Then
            C_progetto_Debito = Id_Progetto
        End If
        If Not IsNt(C_SedeCompetenzaDebitoDC) Then C_SedeCompetenzaDebito = C_SedeCompetenzaDebitoDC
        If Not IsNt(C_SedeAmmDebitoDC) Then C_SedeAmmDebito = C_SedeAmmDebitoDC
        If Not IsNt(C_ContattoDebitoDC) Then C_ContattoDebito = C_ContattoDebitoDC
        DcProgetto.Text = CaricaValore(
        "progetti",
        "titolobreve",
        "id",
        C_progetto_Debito
        )

        DC_Valuta.Text = CaricaValore(
        "valute",
        "descrizione",
        "id",
        C_Valuta
        )

        DCDebito.Text = CaricaValore(
        "conti",
        "NomeConto",
        "idconto",
        C_ContoDebito
        )

        DCDebito.Text = CaricaValore(
        "contatti",
        "Nomesocietà",
        "idcontatto",
        C_ContattoDebito
        )

        ' With a badge from Carica_Badge (P_BadgeOri), the matching contact's text and id are
        ' found through the badge.
        If Not IsNt(N_BadgeDebito) Then
            DataCombo2.Text = CaricaLikeValore(
            "contatti",
            "NomeSocietà + ' ' + contatti.Badge",
            "Badge",
            N_BadgeDebito
            )
            ' Here CaricaLikeValore returns the idcontatto column, which becomes the contact id.
            C_ContattoDebito = CaricaLikeValore(
                "contatti",
                "idcontatto",
                "Badge",
                N_BadgeDebito
                )
        End If
        On Error Resume Next
        ' UsaSedeAmm controls whether the administrative branch combo and its label are visible.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False
        End If
        On Error Resume Next
        If UsaSedeAmm = True Then
            ComboSedeAmm.Visible = True
        End If
        On Error Resume Next
        ' The branch text is cleared first, so a failed lookup below leaves it empty.
        ComboSede.Text = ""
        If Not IsNt(C_SedeCompetenzaDebito) Then
            If IsNt(C_SedeAmmDebito) And Not IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
        End If
        ComboSedeAmm.Text = CaricaValore(
        "elencosedi",
        "città",
        "idsede",
        C_SedeAmmDebito
        )

        ComboSede.Text = CaricaValore(
        "elencosedi",
        "città",
        "idsede",
        C_SedeCompetenzaDebito
        )

        ' Apertura sets Replicate to False.
        Apertura()
        V_Valuta.Text = 0
        V_Valuta.Text = 0
        ' The euro amount always starts at zero or below: ImportoDiffCambi = 30 gives -30, and -30
        ' stays -30.
        If ImportoDiffCambi < 0 Then
            V_Euro.Text = ImportoDiffCambi
        Else
            V_Euro.Text = (ImportoDiffCambi * -1)
        End If
        Iddate.Focus()
    End Sub

    ''' <summary>
    ''' Writes the two partitadoppia rows of the posting under one new transaction number. The first
    ''' row goes to the debit account, the second to the contra account, with the amounts on
    ''' opposite sides.
    ''' </summary>
    Private Sub AggLgg_Debito()

        Dim RsP As New ADODB.Recordset

        ' Projects above 10000001 get their branch of competence again just before writing.
        If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
        End If

        On Error Resume Next
        Dim NumeroTransazione As Double
        ' The value NumeroTransazione has after this call is shown to the user, put in
        ' Numerotransazione_S and stamped on both rows.
        AggiornaProgressivoPrimaNota(NumeroTransazione)
        Numerotransazione_S.Text = NumeroTransazione
        Sede_Passaggio = Id_SedeGlobale
        ' The user sees the new transaction number before the rows are written.
        MsgBox(S_InfoRcdNr() & NumeroTransazione)

        ' Opened only as an updatable partitadoppia recordset to add the two rows to.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("DataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' IdGruppo and idprogetto come from the account through Conto_Collegato and
        ' Progetto_Collegato, not from the form's project; the form's project goes to
        ' idProgettoRendiconto.
        rrcd4.Fields("idconto").Value = C_ContoDebito
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idcontatto").Value = 0
        If Not IsNt(C_ContattoDebito) Then rrcd4.Fields("idcontatto").Value = C_ContattoDebito
        ' For badge accounts the badge is written and the contact forced to 0, even if a contact
        ' was set above.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_BadgeDebito
            rrcd4.Fields("idcontatto").Value = 0
        End If
        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' Only currencies above 1001 carry a foreign amount; otherwise the importo columns start
        ' at 0.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = V_Valuta.Text
            rrcd4.Fields("importoprelievi").Value = 0
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        ' The debit row puts the euro amount on the deposit side first; the sign checks below move
        ' it if it is negative.
        rrcd4.Fields("eurodepositi").Value = V_Euro.Text
        rrcd4.Fields("europrelievi").Value = 0
        ' A negative amount moves to the other column as a positive value. For example,
        ' eurodepositi -40 becomes europrelievi 40 with eurodepositi 0.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        ' With the default from Load (V_Euro = -40), the debit row ends with europrelievi 40.
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        rrcd4.Fields("definito").Value = True
        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("IdCpagamento").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione
        rrcd4.Fields("idProgettoRendiconto").Value = C_progetto_Debito
        ' For projects above 10000001 the row's branch of competence comes from F_SedeProgetto;
        ' otherwise the form's value is used.
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else

            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
        End If

        ' An empty administrative branch takes the branch of competence, and the field keeps that
        ' value for the second row too.
        If IsNt(C_SedeAmmDebito) Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If

        rrcd4.Fields("idsedeamm").Value = C_SedeAmmDebito
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the importo columns copy the euro columns, after the sign flips, so
        ' both pairs match.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        Cn_rcd1Update(rrcd4)
        ' The second row goes to the contra account with the amounts on the withdrawal side, so it
        ' mirrors the debit row.
        rrcd4.AddNew()
        rrcd4.Fields("DataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The contra account comes from DcCTransitorio, which only lists the two accounts loaded
        ' in I_DiffCambi_Load.
        rrcd4.Fields("idconto").Value = C_ContoAppoggio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idcontatto").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_BadgeDebito
            rrcd4.Fields("idcontatto").Value = 0
        End If
        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("definito").Value = True
        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("IdCpagamento").Value = 0

        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' The foreign amount goes to importoprelievi for currencies above 1001, the reverse of the
        ' debit row.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = V_Valuta.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        ' With V_Euro = -40 the sign check below turns this into eurodepositi 40, balancing the
        ' debit row's europrelievi 40.
        rrcd4.Fields("europrelievi").Value = V_Euro.Text
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione
        rrcd4.Fields("idProgettoRendiconto").Value = C_progetto_Debito
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
        End If
        If IsNt(C_SedeAmmDebito) Then C_SedeAmmDebito = C_SedeCompetenzaDebito
        rrcd4.Fields("idsedeamm").Value = C_SedeAmmDebito
        ' The badge is written again for badge contra accounts, after the contact id was already
        ' set to 0 above.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_BadgeDebito
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Cn_rcd1Update is called once per row, right after that row's fields are filled.
        Cn_rcd1Update(rrcd4)
        Numerotransazione_S.Text = NumeroTransazione
        On Error Resume Next
        rrcd4.Close()

        ' P_AggiornaLoco runs once both rows exist, with the new number and the global branch.
        Call P_AggiornaLoco(NumeroTransazione, Id_SedeGlobale)
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Clears the shared globals this form used (transaction, branch, transfer, amount and original
    ''' badge), then calls Back_Form.
    ''' </summary>
    Private Sub I_DiffCambi_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        ImportoDiffCambi = 0
        P_BadgeOri = ""
        Call Back_Form()
    End Sub

    Private Sub Iddate_Enter(eventSender As Object, eventArgs As EventArgs) Handles Iddate.Enter
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab checks and normalizes the date, then moves to the project combo. An empty date
    ''' skips all checks.
    ''' </summary>
    Private Sub Iddate_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(Iddate.Text) Then
                GoTo savoy
            End If
            Val_Data = Iddate.Text
            ' Formatta_data works on Val_Data and sets valida. Only a valid result is copied back
            ' into the box.
            Formatta_data(Val_Data, valida)
            ' An invalid date that is not empty stays selected so it can be retyped.
            If valida = False And IsNt(Val_Data) = False Then
                With Iddate
                    .Select(0, Len(.Text))
                End With
            Else
                If valida = True Then Iddate.Text = Val_Data
                ' This check always uses project 10000001 and the global branch, whatever project
                ' is selected; DcProgetto_Enter checks again with the real project.
                If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    Iddate.Focus()
                Else
                    DcProgetto.Focus()
                End If
            End If
        End If
savoy:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub DcCTransitorio_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcCTransitorio.Enter
        With DcCTransitorio
            .Select(0, Len(DcCTransitorio.Text))
        End With
    End Sub
    ''' <summary>
    ''' Stores the contra account, then enables and focuses the currency combo.
    ''' </summary>
    Private Sub DcCTransitorio_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcCTransitorio.SelectionChangeCommitted
        If DcCTransitorio.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_ContoAppoggio = DcCTransitorio.SelectedValue
            DcCTransitorio.Text = DcCTransitorio.GetItemText(DcCTransitorio.SelectedItem)
            If Not IsNt(C_ContoAppoggio) Then
                DC_Valuta.Enabled = True
                DC_Valuta.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab enables the save button once a contra account is stored and moves to the
    ''' currency.
    ''' </summary>
    Private Sub DcCTransitorio_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcCTransitorio.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            If Not IsNt(C_ContoAppoggio) Then
                Command1.Enabled = True
                DC_Valuta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts or updates the row for this transaction in a per-machine table, keyed by transaction
    ''' number and branch. It needs the number AggLgg_Debito put in Numerotransazione_S.
    ''' </summary>
    Public Sub Salva_RigaDebito()
        '''''''''''''''''''''''''''''''''''''''''''''''''
        'CREA LINEA DI INSERIMENTO PARTITA DOPPIA
        '''''''''''''''''''''''''''''''''''''''''''''''''
        If IsNt(Numerotransazione_S.Text) Then Exit Sub
        ' If Sede_Passaggio is unset, the global branch is used.
        If IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
        ' The table name is "InserimentoProgetto" plus the machine name after Controlla_stringa.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' The number and branch are concatenated into the WHERE clause, so Numerotransazione_S
        ' must hold a number.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Numerotransazione_S.Text & " and idsede = " & Sede_Passaggio
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            ' No existing row means a new one keyed by number and branch. An existing row is
            ' overwritten field by field.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            ' The administrative branch here is whatever AggLgg_Debito left, which may be the copy
            ' of the branch of competence.
            .Fields("idsedeamm").Value = C_SedeAmmDebito
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoDebito
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_Valuta
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' Unlike the partitadoppia rows, both amounts are stored here as withdrawals, as
            ' entered, with no sign flip.
            .Fields("importoprelievi").Value = V_Valuta.Text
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
            .Fields("definito").Value = 0
            ' definito is True only when Check3 is ticked; otherwise 0.
            If Check3.CheckState = 1 Then
                .Fields("definito").Value = True
            End If
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("idprogettoadmin").Value = 0
            .Fields("idProgettoRendiconto").Value = C_progetto_Debito

            ' The contra account is kept on the same row as idcontocp, and IDContattoCp is 0.
            .Fields("idcontocp").Value = C_ContoAppoggio

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            ' Stores the branch of competence held in the field, not the F_SedeProgetto value
            ' AggLgg_Debito may have written on its rows.
            .Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
            .Update()

            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Fills DataCombo2 with every contact and shows the current one. A badge in P_BadgeOri takes
    ''' over as the debit badge.
    ''' </summary>
    Private Sub Carica_Badge()
        ' Each item shows company name and badge joined by a space, the same format the Enter and
        ' Leave lookups use.
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà + ' ' + Badge as NomeSocietà From contatti"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + contatti.Badge"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        If Not IsNt(C_ContattoDebito) Then
            DataCombo2.Text = CaricaValore(
            "contatti",
            "NomeSocietà + ' ' + contatti.Badge",
            "idcontatto",
            C_ContattoDebito
            )

        End If
        ' P_BadgeOri replaces N_BadgeDebito only when IsNt is false for it; I_DiffCambi_FormClosed
        ' clears it.
        If Not IsNt(P_BadgeOri) Then N_BadgeDebito = P_BadgeOri
        If Not IsNt(N_BadgeDebito) Then
            DataCombo2.Text = CaricaLikeValore(
            "contatti",
            "NomeSocietà + ' ' + contatti.Badge",
            "Badge",
            N_BadgeDebito
            )
        End If
    End Sub

    ''' <summary>
    ''' After the form appears, shows the caller's values straight from the *DC globals. For the
    ''' project this can differ from Load, which may have used Id_Progetto instead.
    ''' </summary>
    Private Sub I_DiffCambi_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        DC_Valuta.Text = CaricaValore(
        "valute",
        "descrizione",
        "id",
        C_ValutaDC
        )

        DcProgetto.Text = CaricaValore(
        "progetti",
        "titolobreve",
        "id",
        Variabili.C_progetto_DebitoDC
        )

        ComboSede.Text = CaricaValore(
        "elencosedi",
        "Città",
        "idsede",
        C_SedeCompetenzaDebitoDC
        )

        ComboSedeAmm.Text = CaricaValore(
        "elencosedi",
        "Città",
        "idsede",
        C_SedeAmmDebitoDC
        )

        DCDebito.Text = CaricaValore(
        "conti",
        "Nomeconto + ' ' + contoreport",
        "idconto",
        C_ContoDebitoDC
        )

        DataCombo2.Text = CaricaValore(
        "contatti",
        "NomeSocietà + ' ' + Badge",
        "idcontatto",
        C_ContattoDebitoDC
        )
    End Sub

    ''' <summary>
    ''' Leaving the contact combo applies the badge and account rules one last time, so a contact
    ''' typed without Enter or F8 is still handled.
    ''' </summary>
    Private Sub DataCombo2_Leave(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Leave

        ' Badge accounts keep only the badge text, clear the contact, show the account name again,
        ' and move to the description.
        If Not IsNt(C_ContoDebito) Then
            If F_UsaBadge(C_ContoDebito) = True Then
                If Not IsNt(C_ContattoDebito) Then
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If
                C_ContattoDebito = 0
                DCDebito.Text = CaricaValore(
                "conti",
                "nomeconto + ' ' + contoreport",
                "idconto",
                C_ContoDebito
                )

                Descrizione.Focus()
                Exit Sub
            End If
        Else
            ' With no account, the account comes from the contact's tipoanagrafica row, as in the
            ' Enter key handler.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
            " tipoanagrafica.IDConto, " &
            " tipoanagrafica.idconto1, " &
            " contatti.IdContatto " &
            " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito & ";"
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                C_ContoDebito = rrcd21.Fields("idconto").Value
                rrcd21.Close()
                If Not IsNt(C_ContoDebito) Then
                    DCDebito.Text = CaricaValore(
                    "conti",
                    "nomeconto + ' ' + contoreport",
                    "idconto",
                    C_ContoDebito
                    )

                End If
            Else
                rrcd21.Close()
            End If
            Exit Sub
        End If
        ' Reached only with a non-badge account already set, as in DataCombo2_KeyPress.
        If Not IsNt(C_ContattoDebito) And IsNt(C_ContoDebito) Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
            " tipoanagrafica.IDConto, " &
            " tipoanagrafica.idconto1, " &
            " contatti.IdContatto " &
            " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                C_ContoDebito = rrcd21.Fields("idconto").Value
                If Not IsNt(C_ContoDebito) Then
                    DCDebito.Text = CaricaValore(
                    "conti",
                    "nomeconto + ' ' + contoreport",
                    "idconto",
                    C_ContoDebito
                    )

                End If
            End If
            rrcd21.Close()
            Descrizione.Focus()
        Else
            ' Close_rrcd is used here where the other handlers call rrcd21.Close.
            Call Close_rrcd()

            If F_UsaBadge(C_ContoDebito) = True Then
                If Not IsNt(C_ContattoDebito) Then
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If
                C_ContattoDebito = 0
            Else

            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets label texts and the default description from Id_LinguaClient: EN, ES, PO and FR have
    ''' their own texts, and any other value gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormI_DiffCambi()
        On Error Resume Next
        ' The codes are compared exactly, so a code in another case falls to Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Descrizione.Text = "Exchange difference"
                Label1.Text = "Date"
                Label10.Text = "Field"
                Label12.Text = "Deb/Creditor"
                Label14.Text = "Debit"
                Label2.Text = "Project"
                Label21.Text = "Exchange difference"
                Label22.Text = "Branch"
                Label24.Text = "Only B.Items Project A---->Z"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Fixed exchange"
                Label28.Text = "Clear filters"
                Label30.Text = "C/Account"
                Label4.Text = "Currency"
                Label5.Text = "Description"
                Label6.Text = "Amount Curr"
                Label8.Text = "EUR +/-"
            Case "ES"
                Descrizione.Text = "Diferencia de cambio"
                Label1.Text = "Fecha"
                Label10.Text = "Oficina cargado"
                Label12.Text = "Deb/Acreedor"
                Label14.Text = "Débito"
                Label2.Text = "Proyecto"
                Label21.Text = "Diferencia de cambio"
                Label22.Text = "Rama"
                Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Rkd Nº."
                Label27.Text = "Cambio fijo"
                Label28.Text = "Limpiar Filtros"
                Label30.Text = "C/Cuenta"
                Label4.Text = "Moneda"
                Label5.Text = "Descripción"
                Label6.Text = "Monto Curr"
                Label8.Text = "EUR +/-"
            Case "PO"
                Descrizione.Text = "Diferença de câmbio"
                Label1.Text = "Data"
                Label10.Text = "Filial debitado"
                Label12.Text = "Cre/Devedores"
                Label14.Text = "Débito"
                Label2.Text = "Projeto"
                Label21.Text = "Diferença de câmbio"
                Label22.Text = "Filial"
                Label24.Text = "Somente B.Items Projeto A---->Z"
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Câmbios fixo"
                Label28.Text = "Limpar filtros"
                Label30.Text = "C/Quenta"
                Label4.Text = "Moeda"
                Label5.Text = "Descrição"
                Label6.Text = "Montante Curr"
                Label8.Text = "EUR +/-"

            Case "FR"
                Descrizione.Text = "L'écart de change"
                Label1.Text = "Date"
                Label10.Text = "Branche débité"
                Label12.Text = "Déb/Créancier"
                Label14.Text = "Donner"
                Label2.Text = "Projet"
                Label21.Text = "L'écart de change"
                Label22.Text = "Branche"
                Label24.Text = "Uniquement le projet B.Items A---->Z"
                Label25.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label26.Text = "Numéro de série"
                Label27.Text = "Changer fixe"
                Label28.Text = "Effacer les filtres"
                Label30.Text = "C/Conte"
                Label4.Text = "Devise"
                Label5.Text = "Description"
                Label6.Text = "Montant Curr"
                Label8.Text = "EUR +/-"

            ' The Italian fallback, used for any code not listed above.
            Case Else
                Descrizione.Text = "Differenza Cambio"
                Label1.Text = "Data"
                Label10.Text = "Field"
                Label12.Text = "Fornitore"
                Label14.Text = "Dare"
                Label2.Text = "Progetto"
                Label21.Text = "Differenza Cambio"
                Label22.Text = "Sede"
                Label24.Text = "Solo B.Items Progetto A---->Z"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Cambio Fisso"
                Label28.Text = "Elimina Filtri"
                Label30.Text = "C/Partita"
                Label4.Text = "Valuta"
                Label5.Text = "Descrizione"
                Label6.Text = "Imp. Valuta"
                Label8.Text = "Euro +/-"
        End Select
    End Sub


End Class
