' Part of a form that moves one transaction's account references from Id_conto to Id_Conto_Nuovo,
' and handles the combo boxes that pick the new sites, the list filters and the new contact. These
' pieces share form-level fields rather than parameters: the account, group, contact, site and
' badge values set by the combo handlers, plus the connection cn and the sql buffer. Id_conto and
' Id_Conto_Nuovo must both hold the intended accounts before CorreggiTabelle runs, because it
' reads them directly. With the keyboard, Enter or Tab moves focus from DataCombo2 to DataCombo4
' and then to Command1.
Imports ADODB
Partial Friend Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rewrites every reference to Id_conto as Id_Conto_Nuovo in the payee, pay-envelope and
    ''' head-office transfer tables for the transaction identified by numero and sede. Rows pointing
    ''' at other accounts are left alone, because each update also filters on the old account.
    ''' </summary>
    Private Sub CorreggiTabelle(ByRef numero As Double, ByRef sede As Double)
        Dim RsT As New ADODB.Recordset
        ' Any statement that fails stops the move and the error is shown, so the later tables
        ' are not rewritten after an earlier update or read fails.
        On Error GoTo errore
        ' The head table holds no account, so it is read only to find the payee key that the
        ' detail rows are filtered by.
        sql = "select * from percipientitesta  "
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsedelocale = " & sede
        RsT.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Only the first matching head row is used; if several heads shared this transaction and
        ' site, the details of the others would keep the old account.
        If Not RsT.EOF Then
            ' The detail rows carry no transaction number, so the head's IdPercipienti is what
            ' ties them to this transaction.
            sql = "update percipientidettaglio set idconto =  " & Id_Conto_Nuovo
            sql = sql & vbCrLf & " where  idconto = " & Id_conto
            sql = sql & vbCrLf & " and  idpercipienti = " & RsT!IdPercipienti
            EseguiSqlComm(sql)
        End If
        RsT.Close()
        ' The IRPEF and payment rows carry the transaction and site themselves, so they are
        ' updated directly, with or without a matching head.
        sql = "update percipientiirpef set idconto =  " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsede = " & sede
        sql = sql & vbCrLf & " and  idconto = " & Id_conto
        EseguiSqlComm(sql)
        sql = "update percipientitestapagamento set idconto =  " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsede = " & sede
        sql = sql & vbCrLf & " and  idconto = " & Id_conto
        EseguiSqlComm(sql)
        ' Same pattern as the payee tables: the IdBusta of the first bustetesta row selects the
        ' detail and IRPEF rows.
        sql = "select * from bustetesta  "
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsedelocale = " & sede
        RsT.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RsT.EOF Then
            sql = "update bustedettaglio set idconto =  " & Id_Conto_Nuovo
            sql = sql & vbCrLf & " where  idconto = " & Id_conto
            sql = sql & vbCrLf & " and  idbusta = " & RsT!IdBusta
            EseguiSqlComm(sql)
            sql = "update bustepagairpef set idconto =  " & Id_Conto_Nuovo
            sql = sql & vbCrLf & " where  idconto = " & Id_conto
            sql = sql & vbCrLf & " and  idbusta = " & RsT!IdBusta
            EseguiSqlComm(sql)
        End If
        RsT.Close()
        RsT = Nothing
        ' Runs even when no bustetesta row was found.
        sql = "update bustetestapagamento set idconto =  " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsede = " & sede
        sql = sql & vbCrLf & " and  idconto = " & Id_conto
        EseguiSqlComm(sql)
        ' Each of the three account columns in Transfershq gets its own update. A row that uses
        ' the old account in both the bank and expense columns has both changed, and the other
        ' columns are left untouched.
        sql = "update Transfershq set idcontobanca =  " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsede1 = " & sede
        sql = sql & vbCrLf & " and  idcontobanca = " & Id_conto
        EseguiSqlComm(sql)
        sql = "update Transfershq set idcontospese =  " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsede1 = " & sede
        sql = sql & vbCrLf & " and  idcontospese = " & Id_conto
        EseguiSqlComm(sql)
        sql = "update Transfershq set idcontodc =  " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " where numerotransazione = " & numero
        sql = sql & vbCrLf & " and idsede1 = " & sede
        sql = sql & vbCrLf & " and  idcontodc = " & Id_conto
        EseguiSqlComm(sql)
        Exit Sub
' Updates already executed stay in the database; nothing here rolls them back.
errore:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Chooses the new site of competence. The site picked in the list is used only when C_Progetto
    ''' is 10000001; for any other project Sede_progetto(C_Progetto) sets it and the selection is
    ''' ignored.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing = True Then Exit Sub
        If C_Progetto = 10000001 Then
            C_SedeCompetenza_Nuova = DataCombo2.SelectedValue
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Else
            C_SedeCompetenza_Nuova = Sede_progetto(C_Progetto)
        End If
        DCBItem.Focus()
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Enter (13) or Tab (9) moves to the administrative-site combo.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then DataCombo4.Focus()
    End Sub
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing = True Then Exit Sub
        ' The administrative site is taken from the list with no dependence on the project.
        C_SedeAmm_Nuova = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        DCBItem.Focus()
    End Sub
    Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        ' Enter or Tab jumps to Command1, which ends the keyboard path through the site combos.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then Command1.Focus()
    End Sub
    Private Sub DataCombo7_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo7.SelectionChangeCommitted
        If DataCombo7.SelectedValue Is Nothing = True Then Exit Sub
        ' Errors in the assignment or text copy are ignored, so Ridimensiona still runs with
        ' whatever Id_FiltraI ended up holding.
        On Error Resume Next
        Id_FiltraI = DataCombo7.SelectedValue
        DataCombo7.Text = DataCombo7.GetItemText(DataCombo7.SelectedItem)

        Ridimensiona()
    End Sub
    Private Sub DataCombo7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo7.Enter
        With DataCombo7
            ' Selects all text on entry, so typing replaces the current filter instead of
            ' appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataCombo7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo7.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then

        End If
        ' Ridimensiona runs on every key press whenever IsNt reports False for the current filter
        ' value.
        If IsNt(Id_FiltraI) = False Then Ridimensiona()
    End Sub
    Private Sub DataCombo7_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo7.KeyUp
        ' Delete without Shift clears the filter to 0 and refreshes the form.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_FiltraI = 0
            Ridimensiona()
        End If
    End Sub
    Private Sub DataCombo6_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo6.SelectionChangeCommitted
        If DataCombo6.SelectedValue Is Nothing = True Then Exit Sub
        On Error Resume Next
        Id_FiltraA = DataCombo6.SelectedValue
        DataCombo6.Text = DataCombo6.GetItemText(DataCombo6.SelectedItem)

        Ridimensiona()
    End Sub
    Private Sub DataCombo6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo6.Enter
        DataCombo6.Refresh()
    End Sub
    Private Sub DataCombo6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo6.KeyPress
        ' Unlike DataCombo7, this filter is reapplied only on Enter or Tab.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then Ridimensiona()
    End Sub
    Private Sub DataCombo6_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo6.KeyUp
        ' Delete without Shift resets Id_FiltraA to 0 and reapplies, matching DataCombo7.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_FiltraA = 0
            Ridimensiona()
        End If
    End Sub
    Private Sub DataCombo5_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo5.SelectionChangeCommitted
        If DataCombo5.SelectedValue Is Nothing = True Then
            Exit Sub
        Else
            ' The new contact is stored before any checks, and the later branches may reset it to
            ' 0.
            Id_Contatto_Nuovo = DataCombo5.SelectedValue
            DataCombo5.Text = DataCombo5.GetItemText(DataCombo5.SelectedItem)
            If IsNt(Id_Contatto_Nuovo) = False Then
                ' When the old account uses badges, the badge is cleared and the contact is kept
                ' without looking up its account.
                If F_UsaBadge(Id_conto) = True Then
                    N_Badge = ""
                    Command2.Focus()
                    Exit Sub
                End If
                ' When only the new account uses badges, the contact is turned into a badge number
                ' and Id_Contatto_Nuovo is reset to 0. The later steps therefore never run with a
                ' badge contact.
                If F_UsaBadge(Id_Conto_Nuovo) = True And F_UsaBadge(Id_conto) = False Then
                    N_Badge = ""
                    N_Badge = F_Badge(Id_Contatto_Nuovo)
                    Id_Contatto_Nuovo = 0
                    Command2.Focus()
                    Exit Sub
                End If
                ' IdContoLeggi receives the new account and group through the shared
                ' Variabile_passaggio fields, not as direct arguments.
                Variabile_passaggio = Id_Conto_Nuovo
                Variabile_passaggio1 = Id_Gruppo_Nuovo
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                    N_Badge = ""
                    If F_UsaBadge(Id_Conto_Nuovo) = True And F_UsaBadge(Id_conto) = False Then N_Badge = F_Badge(Id_Contatto_Nuovo)
                    Id_Contatto_Nuovo = 0
                    Command2.Focus()
                    Exit Sub
                Else
                    ' Reads the contact's registry type to get its default account (idconto) and
                    ' group (idconto1).
                    tblinput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & " tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & Id_Contatto_Nuovo & ";"
                    rrcd21.Open(tblinput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd21.EOF Then
                        ' These values overwrite the new account and group the user chose. If the
                        ' contact has no matching type row, the earlier values stay.
                        Id_Conto_Nuovo = rrcd21!idconto
                        Id_Gruppo_Nuovo = rrcd21!idconto1
                    End If
                    rrcd21.Close()
                    Command2.Focus()
                End If
            Else
                ' When IsNt reports True for the selection, both the contact and the badge are
                ' cleared.
                Id_Contatto_Nuovo = 0
                N_Badge = ""
            End If
        End If
    End Sub
    Private Sub DataCombo5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo5.Enter
        ' The full check runs only when the new account and new group are both set; otherwise the
        ' else branch just reloads the displayed texts.
        If IsNt(Id_Conto_Nuovo) = False And IsNt(Id_Gruppo_Nuovo) = False Then
            ' Converts a pending contact into a badge only when one is set. With contact 0 this
            ' branch does nothing, so the texts are not reloaded.
            If F_UsaBadge(Id_Conto_Nuovo) = True And F_UsaBadge(Id_conto) = False Then
                If Id_Contatto_Nuovo <> 0 Then
                    N_Badge = ""
                    N_Badge = F_Badge(Id_Contatto_Nuovo)
                    Id_Contatto_Nuovo = 0
                End If
            Else
                ' Entering the combo while the old account uses badges sends focus straight on to
                ' Command2.
                If F_UsaBadge(Id_conto) = True Then
                    N_Badge = ""
                    Command2.Focus()
                    Exit Sub
                End If
                Variabile_passaggio = Id_Conto_Nuovo
                Variabile_passaggio1 = Id_Gruppo_Nuovo
                ' If IdContoLeggi rejects the new account and group, the contact text is blanked
                ' and focus moves away.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                    DataCombo5.Text = ""
                    Command2.Focus()
                    Exit Sub
                Else
                    ' Reloads every related combo from the database by its stored id. This keeps
                    ' the displayed texts in step with the current field values, including any
                    ' account set by the contact lookup.
                    DataCombo5.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Contatto_Nuovo)
                    DataCombo1.Text = CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)
                    DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
                    ' The column argument is an expression, so the text shown is the account name
                    ' and its report code joined by a space.
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)
                    If IsNt(Id_Valuta) = False Then
                        C_Valuta = Id_Valuta
                        DCValute.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
                    End If
                    With DataCombo5
                        .Select(0, Len(.Text))
                    End With
                End If
            End If
        Else
            ' Same reload as the accepted branch, done without the badge or IdContoLeggi checks.
            DataCombo5.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Contatto_Nuovo)
            DataCombo1.Text = CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)
            DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)
            If IsNt(Id_Valuta) = False Then
                C_Valuta = Id_Valuta
                DCValute.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
            End If
            With DataCombo5
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
End Class
