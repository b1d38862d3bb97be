' Event handlers for a Windows form that take the user through an entry date, a project, its
' seats, a contact and the linked accounts. Each choice is kept in shared variables such as
' PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_Contatto, PD_Conto, PD_ContoBanca and PD_ContoRicavo.
' Selection and key handlers store the chosen id, show its label through CaricaValore and move
' focus to the next control, so the intended order is date, project, seat, contact, then revenue
' and bank accounts. The F7, F8 and F9 keys refill a combo from an SQL string through CaricaCB or
' CaricaCB2, then restore the text of the current id. CaricaParametri reads the chosen account
' from Conti over the shared connection cn and fills the budget and spent-amount fields.
Imports ADODB
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves the account for the contact just left. When the account uses badges, only the
    ''' contact and account labels are refreshed. Otherwise the account is taken from the contact's
    ''' anagraphic type and the budget fields are reloaded.
    ''' </summary>
    Private Sub DcContatti_Leave(sender As Object, e As EventArgs) Handles DcContatti.Leave
        If IsNt(PD_Contatto) Then
            Exit Sub
        End If
        ' An empty account is set to 0, so the badge checks below get 0 rather than an empty
        ' value.
        If IsNt(PD_Conto) Then
            PD_Conto = 0
        End If
        If Not IsNt(PD_Conto) Then
            ' When badges apply, the handler ends here. The lookup below therefore runs only for
            ' accounts without badges, or when PD_Conto still tests as empty.
            If F_UsaBadge(PD_Conto) Then
                If Not IsNt(PD_Contatto) Then
                    N_Badge = ""
                    N_Badge = F_Badge(PD_Contatto)
                    DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                    On Error Resume Next
                End If
                Exit Sub
            End If
        End If

        If Not F_UsaBadge(PD_Conto) Then
            TblInput = "SELECT "
            TblInput += vbCrLf & "tipoanagrafica.IdTipoAnagrafica"
            TblInput += vbCrLf & ", tipoanagrafica.TipoAnagrafe"
            TblInput += vbCrLf & ",  tipoanagrafica.IDConto"
            TblInput += vbCrLf & ",  tipoanagrafica.idconto1"
            TblInput += vbCrLf & ",  contatti.IdContatto  "
            TblInput += vbCrLf & " FROM contatti "
            TblInput += vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
            TblInput += vbCrLf & " where idcontatto = " & PD_Contatto
            ' rrcd21 is a shared recordset. Both outcomes close it, so a later Open on it does not
            ' fail on an already open recordset.
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                ' The account comes from the idconto of the contact's type, not of the contact
                ' itself.
                PD_Conto = rrcd21!idconto
                rrcd21.Close()
                ' CaricaParametri must come after the Close and the new PD_Conto, because it reads
                ' Conti for that account.
                CaricaParametri()
                If Not IsNt(PD_Conto) Then DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            Else
                rrcd21.Close()
            End If
        Else
            ' Reached only when F_UsaBadge holds but the earlier badge branch was skipped because
            ' PD_Conto tested as empty.
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
            CaricaParametri()
            If Not IsNt(PD_Contatto) Then
                Saldo1.Text = FormatNumber(Speso_budget(PD_Contatto, 0, 0, 0, 0), 2, TriState.False)
            Else
                If Not IsNt(PD_ProgR) Then Saldo1.Text = FormatNumber(Speso_budget(0, PD_Conto, PD_ProgR, 0, 0), 2, TriState.False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the Partitario form for the current contact, passing the contact through Id_Fornitore,
    ''' which is set before LoadForm.
    ''' </summary>
    Private Sub ComBudget14_Click(eventSender As Object, eventArgs As EventArgs) Handles ComBudget14.Click
        If IsNt(PD_Contatto) Then
            Exit Sub
        End If
        Id_Fornitore = PD_Contatto
        LoadForm("Partitario", False)
    End Sub
    ''' <summary>
    ''' Fills S_budget and Saldo1 for PD_Conto. Only accounts with Idmastro 4 get a budget:
    ''' FirstBudget plus Revisions, with a null part counted as zero. For example, 1000 with null
    ''' revisions shows 1000.00, and 1000 with 250.5 shows 1250.50, with group separators set by the
    ''' culture.
    ''' </summary>
    Sub CaricaParametri()
        Dim SaldoDare As Double

        If IsNt(PD_Conto) Then Exit Sub

        TblInput = "select * FROM Conti where idconto = " & PD_Conto
        ' Any error shows its message and resumes at the next statement, so a failed Open still
        ' reaches the EOF test and Close.
        On Error GoTo L0
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ' S_budget is reset only when the account row exists. With no row, it keeps its
            ' previous value.
            S_budget.Text = 0
            If rrcd0!Idmastro = 4 Then
                SaldoDare = 0
                If Not IsDBNull(rrcd0!FirstBudget) Then SaldoDare = rrcd0!FirstBudget
                If Not IsDBNull(rrcd0!Revisions) Then SaldoDare = SaldoDare + rrcd0!Revisions
                ' TriState.False drops the leading zero, so 0.75 shows as .75.
                S_budget.Text = FormatNumber(SaldoDare, 2, TriState.False)
            End If
        End If
        rrcd0.Close()
        ' The spent amount is computed per contact when one is set, else per account and project.
        ' With neither set, Saldo1 is left unchanged.
        If Not IsNt(PD_Contatto) Then
            Saldo1.Text = FormatNumber(Speso_budget(PD_Contatto, 0, 0, 0, 0), 2, TriState.False)
        Else
            If Not IsNt(PD_ProgR) Then Saldo1.Text = FormatNumber(Speso_budget(0, PD_Conto, PD_ProgR, 0, 0), 2, TriState.False)
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub DcProgettoIDP_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoIDP.SelectionChangeCommitted
        If DcProgettoIDP.SelectedValue Is Nothing Then Exit Sub
        PD_ProgR = DcProgettoIDP.SelectedValue
        DcProgettoIDP.Text = DcProgettoIDP.GetItemText(DcProgettoIDP.SelectedItem)
        Frame4IDP.Enabled = True
        ' Ids above 10000001 carry their own seat from Sede_progetto and require the entry date to
        ' pass ControllaDate. For example, 10000002 takes this branch and 10000001 does not.
        If PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)

            ComboSedeIDP.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            ' A failed date check exits before CaricaIDP_Conti, so the account list is not
            ' reloaded for this project.
            If ControllaDate(CDate(IddateIDP.Text), CDate(IddateIDP.Text), PD_ProgR, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                IddateIDP.Focus()
                Exit Sub
            End If
            ' With UsaSedeAmm the user picks the administrative seat. Otherwise it defaults to the
            ' global seat and focus skips to the contact.
            If UsaSedeAmm() Then
                ComboSedeAmmIDP.Focus()
            Else
                If IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Id_SedeGlobale
                End If
                ComboSedeAmmIDP.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                IDPDcContatto.Focus()
            End If
        Else
            ' For other projects without a seat, the seat combo is enabled so the user can choose
            ' one.
            If IsNt(PD_SedeCom) Then
                ComboSedeIDP.Enabled = True
                ComboSedeIDP.Focus()
            Else
                ComboSedeIDP.Enabled = True
                If UsaSedeAmm() Then
                    ComboSedeAmmIDP.Focus()
                Else
                    If IsNt(PD_SedeAmm) Then
                        PD_SedeAmm = Id_SedeGlobale
                    End If
                    ComboSedeAmmIDP.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                    IDPDcContatto.Focus()
                End If
            End If
        End If
        CaricaIDP_Conti()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Guards the project combo: focus returns to the date field until it holds a date that
    ''' Formatta_data accepts and DataDefinitivaLeggi allows.
    ''' </summary>
    Private Sub DcProgettoIDP_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcProgettoIDP.Enter
        If Not IsDate(IddateIDP.Text) Then
            IddateIDP.Focus()
            Exit Sub
        End If
        Val_Data = IddateIDP.Text
        ' Formatta_data sets valida and may rewrite Val_Data, which is written back to the field
        ' when valid.
        Formatta_data(Val_Data, valida)
        If valida = False And Not IsNt(Val_Data) Then
            With IddateIDP
                .Select(0, Len(.Text))
            End With
            IddateIDP.Focus()
            Exit Sub
        ElseIf valida Then
            IddateIDP.Text = Val_Data
            If DataDefinitivaLeggi(CDate(IddateIDP.Text)) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                IddateIDP.Focus()
                Exit Sub
            End If
            DcProgettoIDP.Focus()
        End If
        ' Selecting all the text lets typing replace the current project name.
        With DcProgettoIDP
            DcProgettoIDP.Select(0, Len(DcProgettoIDP.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter and Tab are swallowed and move focus like a committed selection, but without the seat
    ''' lookup, date check or CaricaIDP_Conti. For ids at or below 10000001 with a known seat, focus
    ''' goes straight to the contact.
    ''' </summary>
    Private Sub DcProgettoIDP_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcProgettoIDP.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            Frame4IDP.Enabled = True
            If PD_ProgR > 10000001 Then
                If UsaSedeAmm() Then
                    ComboSedeAmmIDP.Focus()
                Else
                    If IsNt(PD_SedeAmm) Then
                        PD_SedeAmm = Id_SedeGlobale
                    End If
                    ComboSedeAmmIDP.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                    IDPDcContatto.Focus()
                End If
            Else

                If IsNt(PD_SedeCom) Then
                    ComboSedeIDP.Enabled = True
                    ComboSedeIDP.Focus()
                Else
                    IDPDcContatto.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' F8 lists open projects (chiuso 0 or null) whose short title contains the typed text. F9
    ''' lists every project, closed ones included. Both then show the title of PD_ProgR again.
    ''' </summary>
    Private Sub DcProgettoIDP_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProgettoIDP.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql += vbCrLf & " where "
            sql += vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgettoIDP.Text) & "%' "
            sql += vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgettoIDP, sql, "TitoloBreve", "id")
            ' From here on, any error in the rest of the handler is ignored, including errors in
            ' the F9 block.
            On Error Resume Next
            DcProgettoIDP.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With DcProgettoIDP
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql += vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgettoIDP, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgettoIDP.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With DcProgettoIDP
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' On leaving the project, sets the commercial seat and reloads the currency combo. The seat
    ''' defaults to the global one, but ids above 10000001 always take the project's own seat.
    ''' </summary>
    Private Sub DcProgettoIDP_Leave(eventSender As Object, eventArgs As EventArgs) Handles DcProgettoIDP.Leave

        If IsNt(PD_ProgR) Then Exit Sub

        If IsNt(PD_SedeCom) Then PD_SedeCom = Id_SedeGlobale

        If PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If

        ComboSedeIDP.Text = CaricaValore("Elencosedi", "città", "idSede", PD_SedeCom)
        ' The AppStarting cursor shows while the currency list loads.
        Cursor = Cursors.AppStarting
        sql = StringaDcValute()
        CaricaCB(IDPDcValute, sql, "descrizione", "id")
        On Error Resume Next
        Cursor = Cursors.Default
    End Sub

    Private Sub DCBItem2IDP_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem2IDP.SelectionChangeCommitted
        If DCBItem2IDP.SelectedValue Is Nothing Then Exit Sub
        PD_ContoBanca = DCBItem2IDP.SelectedValue
        DCBItem2IDP.Text = DCBItem2IDP.GetItemText(DCBItem2IDP.SelectedItem)
        DescriptionIDP.Focus()
    End Sub
    ''' <summary>
    ''' Defaults the revenue account to F_ContoProventiDonazioni when none is set. Both statements
    ''' after Then belong to the single-line If, so the label is refreshed only in that case.
    ''' </summary>
    Private Sub DCBItem2IDP_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCBItem2IDP.Enter
        If IsNt(PD_ContoRicavo) Then PD_ContoRicavo = F_ContoProventiDonazioni() : DcBitem1IDP.Text = CaricaValore("Conti", "nomeconto", "idconto", PD_ContoRicavo)

        With DCBItem2IDP
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Delete clears the bank account. F7 lists the banks of the commercial seat. F8 searches bank
    ''' accounts in Idmastro 3, under groups starting with C.IV., by name, report code or both. F9
    ''' loads the list from StringaBancaHq(1).
    ''' </summary>
    Private Sub DCBITEM2IDP_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem2IDP.KeyUp
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            PD_ContoBanca = 0
            DCBItem2IDP.Text = ""
        End If
        If e.KeyCode = Keys.F7 And e.Shift = 0 Then
            sql = StringaBancaLoco(PD_SedeCom, 0)
            CaricaCB(DCBItem2IDP, sql, "NomeConto", "idconto")
            On Error Resume Next
            If Not IsNt(PD_ContoBanca) Then DCBItem2IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        End If
        If e.KeyCode = Keys.F8 And e.Shift = 0 Then
            sql = "select "
            sql += vbCrLf & " conti.IdConto, "
            sql += vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql += vbCrLf & " from conti "
            sql += vbCrLf & " where "
            sql += vbCrLf & " IdMastro = 3 and IdGruppi like 'C.IV.%' "
            sql += vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(DCBItem2IDP.Text) & "%' "
            sql += vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(DCBItem2IDP.Text) & "%' "
            sql += vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(DCBItem2IDP.Text) & "%') "
            sql += vbCrLf & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
            CaricaCB2(DCBItem2IDP, sql, "nomeconto", "idconto")
            On Error Resume Next
            If Not IsNt(PD_ContoBanca) Then DCBItem2IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        End If

        If e.KeyCode = Keys.F9 And e.Shift = 0 Then
            sql = "select "
            sql += vbCrLf & " conti.IdConto, "
            sql += vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql += vbCrLf & " from conti "
            sql += vbCrLf & " where "
            sql += vbCrLf & "( "
            sql += vbCrLf & "" & StringaFinCashItalia()
            If Not IsNt(F_ContoInvii()) Then sql += " or conti.idconto = " & F_ContoInvii()
            sql += ")  "
            sql += vbCrLf & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "

            sql = StringaBancaHq(1)

            CaricaCB(DCBItem2IDP, sql, "NomeConto", "idconto")
            On Error Resume Next
            If Not IsNt(PD_ContoBanca) Then DCBItem2IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        End If
    End Sub
    ''' <summary>
    ''' Enter and Tab are swallowed, and focus stays here until a bank account is chosen.
    ''' </summary>
    Private Sub DCBItem2IDP_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCBItem2IDP.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            If IsNt(PD_ContoBanca) Then Exit Sub

            DescriptionIDP.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Stores the revenue account and moves to the bank combo, whose Enter handler then keeps this
    ''' choice instead of the default.
    ''' </summary>
    Private Sub DCBItem1IDP_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBitem1IDP.SelectionChangeCommitted
        If DcBitem1IDP.SelectedValue Is Nothing Then Exit Sub
        PD_ContoRicavo = DcBitem1IDP.SelectedValue
        DcBitem1IDP.Text = DcBitem1IDP.GetItemText(DcBitem1IDP.SelectedItem)
        DCBItem2IDP.Focus()
    End Sub

End Class
