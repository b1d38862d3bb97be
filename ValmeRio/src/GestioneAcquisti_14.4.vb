' Code-behind for a purchase-entry form that walks the user through the fields in a fixed order,
' each handler moving focus on and enabling the next control once its value is set. A contact
' selection enables Frame1 and Frame3 and leads to the project combo. The project decides which
' currencies and sites are shown, and must be set before the currency combo and the report-date
' checks will proceed. The budget-line account sets the budget figures, and three further combos
' pick the counterpart, tax and VAT accounts. State moves between handlers through shared
' variables such as C_Contatto, Cd_Progetto, Cd_conto, C_SedeCompetenza, sql and Stringa.
Partial Friend Class GestioneAcquisti_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the committed contact id and resets the combo text to the item's display text, so the
    ''' combo shows the name rather than the bound value. If IsNt accepts the id, it derives the
    ''' badge number and two account ids from it, unlocks Frame1 and Frame3, and moves on to the
    ''' project combo.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        ' This event can fire with no bound value. Leaving here keeps the previous C_Contatto
        ' unchanged.
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        If Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
            Id_Badge = C_Contatto
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
            Frame1.Enabled = True
            Frame3.Enabled = True
            DCProgetto.Focus()
        End If
    End Sub
    Private Sub DataCombo1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        ' F3 without Shift clears Id_Fornitore to 0, opens the "anagrafica" form and hides this
        ' one. The cursor shows AppStarting only while that form loads.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        With DataCombo1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Enter repeats the derivation in the selection handler but uses whatever C_Contatto
        ' already holds. Pressing Enter without committing a new selection therefore reapplies the
        ' last committed contact.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Contatto) Then
                N_Badge = F_Badge(C_Contatto)
                Id_Badge = C_Contatto
                Variabile_passaggio = C_Contatto
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                Frame1.Enabled = True
                Frame3.Enabled = True
                DCProgetto.Focus()
            End If
        End If
    End Sub
    Private Sub CampoDes_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CampoDes.Enter
        With CampoDes
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Tab keeps focus on the description. Enter requires text, cuts it to 60 characters, writes
    ''' the cut value back to the box, and then enables and focuses Ref_Nr.
    ''' </summary>
    Private Sub CampoDes_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CampoDes.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then
            CampoDes.Focus()
        ElseIf KeyAscii = 13 Then '----Campo Obbligatorio Enter
            If IsNt(CampoDes.Text) Then
                GoTo cancel
            End If
            Cd_descrizione = CampoDes.Text
            ' Example: a 75-character description keeps characters 1 to 60, and the other 15 are
            ' dropped from both the variable and the box.
            If Len(Cd_descrizione) > 60 Then
                Cd_descrizione = Mid(Cd_descrizione, 1, 60)
            End If
            CampoDes.Text = Mid(Cd_descrizione, 1, 60)
            Ref_Nr.Enabled = True
            Ref_Nr.Focus()

        End If
' Common exit for every path. The key is passed back unchanged, and it is only marked handled if
' KeyAscii was set to 0, which no branch here does.
cancel:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Trims the stored description to 60 characters on leaving without touching the box, so
    ''' Cd_descrizione stays within the limit even when Enter was never pressed.
    ''' </summary>
    Private Sub CampoDes_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CampoDes.Leave
        On Error Resume Next
        If Len(Cd_descrizione) = 0 Then Exit Sub
        Cd_descrizione = Mid(Cd_descrizione, 1, 60)
    End Sub

    Private Sub DataCombo4_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
        ' The currency list depends on the project's site, so entering this combo without a
        ' project sends focus back to DCProgetto.
        If IsNt(Cd_Progetto) Then
            DCProgetto.Focus()
            Exit Sub
        End If
        ' The competence site comes from the project. Both site boxes are refreshed by name, and
        ' the currency query is built for that site before the combo is loaded with "descrizione"
        ' as text and "id" as value.
        C_SedeCompetenza = Sede_progetto(Cd_Progetto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        sql = StringaCaricaValute(C_SedeCompetenza)
        ' From here on, errors while loading or selecting are ignored, so the text selection still
        ' runs if CaricaCB fails.
        On Error Resume Next
        CaricaCB(DataCombo4, sql, "descrizione", "id")
        DataCombo4.Select(0, Len(DataCombo4.Text))
    End Sub
    ''' <summary>
    ''' Stores the committed currency id. A currency that passes IsNt unlocks Eurodepositi and moves
    ''' there; otherwise focus stays on the currency combo.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        If Not IsNt(C_Valuta) Then
            Eurodepositi.Enabled = True
            Eurodepositi.Focus()
        Else
            DataCombo4.Focus()
        End If
    End Sub

    Private Sub DataCombo4_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        ' Enter follows the same rule using the C_Valuta already stored.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Valuta) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                DataCombo4.Focus()
            End If
        Else

        End If
    End Sub
    Private Sub DataReport_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
        ' An empty report date defaults to the purchase date before the text is selected for
        ' overwrite.
        If IsNt(DataReport.Text) Then
            DataReport.Text = DataAcquisti.Text
        End If
        With DataReport
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Tab skips straight to the budget-line combo with no checks. Enter runs the full validation:
    ''' the text is formatted, both dates must parse, a project must be set, ControllaDate must
    ''' accept the pair for the project and site, and only then does focus move on.
    ''' </summary>
    Private Sub DataReport_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim Errore As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataFormattata As String
        If KeyAscii = 9 Then
            DCBItemBLine.Focus()
        ElseIf KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(DataReport.Text) Then GoTo cancel
            DataFormattata = DataReport.Text
            ' Formatta_data works on DataFormattata and sets Errore. When Errore stays False the
            ' text is reselected and focus kept. When it is True the formatted string replaces the
            ' typed text.
            Formatta_data(DataFormattata, Errore)
            If Errore = False Then
                With DataReport
                    .Select(0, Len(.Text))
                End With
                DataReport.Focus()
                GoTo cancel
            Else
                DataReport.Text = DataFormattata
            End If
            ' A copy of the project id taken after the date is formatted. It is tested at the
            ' empty-project check below.
            I_progetto = Cd_Progetto

            If Not IsDate(DataAcquisti.Text) Or IsNt(DataAcquisti.Text) Then
                MsgBox(S_WrongDate())
                DataAcquisti.Focus()
                Errore_Dati = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
                GoTo cancel
            End If
            If Not IsDate(DataReport.Text) Or IsNt(DataReport.Text) Then
                MsgBox(S_WrongDate())
                DataReport.Focus()
                Errore_Dati = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
                GoTo cancel
            End If
            If IsNt(I_progetto) Then
                GoTo cancel
            End If

            ' A failed check resets the project combo's text to "Seleziona" and returns focus to
            ' the purchase date, so the user goes back over date and project.
            If Not ControllaDate(CDate(DataAcquisti.Text), CDate(DataReport.Text), Cd_Progetto, C_SedeCompetenza) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                DCProgetto.Text = "Seleziona"
                DataAcquisti.Focus()
                GoTo cancel
            End If
            ' The project-validity check only warns. Focus moves on to the budget line either way.
            If Not DataValiditaProgetto(CDate(DataReport.Text), Cd_Progetto) Then MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
            DCBItemBLine.Focus()
        End If

cancel:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DCBItemBLine_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCBItemBLine.Enter
        With DCBItemBLine
            ' Selects the whole text on entry so typing replaces it.
            DCBItemBLine.Select(0, Len(DCBItemBLine.Text))
        End With
    End Sub
    ''' <summary>
    ''' Reads the Conti row whose id is in Cd_conto and sets C_spese from IdGruppoCoge. S_budget is
    ''' zeroed, and for Idmastro 4 it shows FirstBudget plus Revisions, with a null in either
    ''' counted as 0.
    ''' </summary>
    Private Sub CaricaParametri()
        ' The early exit tests C_Conto, while the query below uses Cd_conto.
        If IsNt(C_Conto) Then
            Exit Sub
        End If
        TblInput = "select * from Conti where idconto = "
        TblInput = TblInput & Cd_conto
        ' Errors show their description and resume at the next line. A failed Open therefore still
        ' reaches the EOF test and Close, each of which may report again.
        On Error GoTo canc
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            C_spese = rrcd0.Fields("IdGruppoCoge").Value
            S_budget.Text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then
                Dim Somma As Double
                Somma = 0
                If Not IsDBNull(rrcd0.Fields("FirstBudget").Value) Then
                    Somma = rrcd0.Fields("FirstBudget").Value
                End If
                If Not IsDBNull(rrcd0.Fields("Revisions").Value) Then
                    Somma = Somma + rrcd0.Fields("Revisions").Value
                End If
                ' Example: FirstBudget 1000 and Revisions 250.5 give 1250.5, shown with two
                ' decimals. A null Revisions gives 1000.
                S_budget.Text = FormatNumber(Somma, 2)
            End If
        End If
        rrcd0.Close()

        Exit Sub
canc:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub DCBItemBLine_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItemBLine.SelectionChangeCommitted
        If DCBItemBLine.SelectedValue Is Nothing Then Exit Sub
        ' Stores the committed account and refreshes the budget parameters. Unlike the Enter path,
        ' it does not update Saldo1.
        Cd_conto = DCBItemBLine.SelectedValue
        DCBItemBLine.Text = DCBItemBLine.GetItemText(DCBItemBLine.SelectedItem)
        DCBItemBLine.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        If Not IsNt(Cd_conto) Then
            CaricaParametri()
            CampoDes.Enabled = True
            CampoDes.Focus()
        Else
            DCBItemBLine.Enabled = True
            DCBItemBLine.Focus()
        End If
    End Sub
    Private Sub DCBItemBLine_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemBLine.KeyPress
        ' Enter or Tab sets S_budget to "0,00" first, so an account that is not Idmastro 4 shows
        ' zero. It then reloads the parameters, and Saldo1 shows the amount Speso_budget returns
        ' for this account and project, to two decimals.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(Cd_conto) Then
                S_budget.Text = "0,00"
                If Not IsNt(Cd_conto) Then
                    CaricaParametri()
                    Saldo1.Text = FormatNumber(Speso_budget(0, Cd_conto, Cd_Progetto, 0, 0), 2)
                End If
                CampoDes.Enabled = True
                CampoDes.Focus()
            Else
                DCBItemBLine.Enabled = True
                DCBItemBLine.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shift+F, Shift+B and Shift+R reload the budget-line combo with different account lists, then
    ''' show the current Cd_conto's label in the matching format. Each list leaves out accounts
    ''' whose IdChiave ends in ".0" or ".00".
    ''' </summary>
    Private Sub DCBItemBLine_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItemBLine.KeyUp

        '--Se scelgo F tutti i conti
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            ' Shift+F lists the project's accounts with idmastro below 5, labelled name then
            ' report code and ordered by name. It runs only when a project is set.
            Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"
            If Not IsNt(Cd_Progetto) Then
                sql = "select "
                sql = sql & vbCrLf & " IdConto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + contoreport as nomeconto,"
                sql = sql & vbCrLf & " IdProgetto,"
                sql = sql & vbCrLf & " IdGruppoCoge,"
                sql = sql & vbCrLf & " conti.IDTipoConto, "
                sql = sql & vbCrLf & " conti.idmastro,  "
                sql = sql & vbCrLf & " gruppicoge.budgetitem"
                sql = sql & vbCrLf & " from conti "
                sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
                sql = sql & vbCrLf & " WHERE "
                ' The project id and the IdChiave filter are joined into the text inside one pair
                ' of parentheses, giving "(conti.idprogetto = P and not ... )".
                sql = sql & vbCrLf & " (conti.idprogetto = " & Cd_Progetto & Stringa & ")"
                sql = sql & vbCrLf & " and  conti.idmastro<5"
                sql = sql & vbCrLf & " ORDER BY  NomeConto "
                'ComboBox
                CaricaCB(DCBItemBLine, sql, "NomeConto", "idconto")
                ' From here the label lookup ignores errors.
                On Error Resume Next
            End If
            If Not IsNt(Cd_conto) Then
                DCBItemBLine.Text = CaricaValore("conti", "NomeConto + ' ' + contoreport", "idconto", Cd_conto)
            End If
        End If
        '--Se scelgo b tutti i conti
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            If Not IsNt(Cd_Progetto) Then
                Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"
                sql = "select "
                sql = sql & vbCrLf & " IdConto, "
                sql = sql & vbCrLf & " contoreport + ' ' + NomeConto as nomeconto,"
                sql = sql & vbCrLf & " contoreport,"
                sql = sql & vbCrLf & " IdProgetto,"
                sql = sql & vbCrLf & " IdGruppoCoge,"
                sql = sql & vbCrLf & " conti.IDTipoConto, "
                sql = sql & vbCrLf & " conti.idmastro,  "
                sql = sql & vbCrLf & " gruppicoge.budgetitem"
                sql = sql & vbCrLf & " from conti "
                sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
                sql = sql & vbCrLf & " WHERE "
                sql = sql & vbCrLf & " (conti.idprogetto = " & Cd_Progetto & Stringa & ")"
                sql = sql & vbCrLf & " ORDER BY contoreport + ' ' + NomeConto "
                'ComboBox
                CaricaCB(DCBItemBLine, sql, "NomeConto", "idconto")
                On Error Resume Next
            End If
            If Not IsNt(Cd_conto) Then
                ' The label expression matches the code-first format of this list so the text
                ' agrees with its items.
                DCBItemBLine.Text = CaricaValore("conti", "contoreport + ' ' + NomeConto", "idconto", Cd_conto)
            End If
        End If
        '---------
        '--Se scelgo r tutti i conti
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"
            sql = "select "
            sql = sql & vbCrLf & " IdConto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + contoreport as nomeconto,"
            sql = sql & vbCrLf & " contoreport,"
            sql = sql & vbCrLf & " IdProgetto,"
            sql = sql & vbCrLf & " IdGruppoCoge,"
            sql = sql & vbCrLf & " conti.IDTipoConto, "
            sql = sql & vbCrLf & " conti.idmastro,  "
            sql = sql & vbCrLf & " gruppicoge.budgetitem"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            sql = sql & vbCrLf & " WHERE ((conti.idprogetto = 10000001)"
            If Not IsNt(Cd_Progetto) Then
                ' The "or" branch is added only with a project. With project 7 the clause reads
                ' WHERE ((idprogetto = 10000001) or (idprogetto = 7 and not idmastro=5)) followed
                ' by the IdChiave filter; without one it is just ((idprogetto = 10000001)) plus
                ' the filter.
                sql = sql & vbCrLf & " or  (conti.idprogetto = " & Cd_Progetto
                sql = sql & vbCrLf & " and  not conti.idmastro=5)"
            End If
            sql = sql & vbCrLf & ") " & Stringa
            sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' + contoreport "
            'ComboBox
            CaricaCB(DCBItemBLine, sql, "NomeConto", "idconto")
            On Error Resume Next
            If Not IsNt(Cd_conto) Then
                DCBItemBLine.Text = CaricaValore("conti", "NomeConto + ' ' + contoreport", "idconto", Cd_conto)
            End If
        End If
        '---------
    End Sub

    ''' <summary>
    ''' Loads the competence and administrative site combos from one city-ordered query. It then
    ''' shows the names for C_SedeCompetenza, set to 0 when IsNt flags it, and for C_SedeAmm.
    ''' </summary>
    Private Sub CaricaDcSedi()
        If IsNt(C_SedeCompetenza) Then
            C_SedeCompetenza = 0
        End If

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "

        sql = sql & vbCrLf & " ORDER BY città"
        'use a ComboBox
        CaricaCB(DCSede, sql, "Città", "idsede")
        CaricaCB(DCSedeAmm, sql, "Città", "idsede")

        On Error Resume Next
        On Error Resume Next

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    End Sub
    ''' <summary>
    ''' Stores the committed counterpart account. Moving to Acconti depends on C_Conto passing IsNt,
    ''' not on the value just stored.
    ''' </summary>
    Private Sub DCbItemB_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItemB.SelectionChangeCommitted
        If DCBItemB.SelectedValue Is Nothing Then Exit Sub
        C_contoCp = DCBItemB.SelectedValue
        DCBItemB.Text = DCBItemB.GetItemText(DCBItemB.SelectedItem)
        If Not IsNt(C_Conto) Then
            Acconti.Focus()
        End If
    End Sub
    Private Sub DCbItemB_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCBItemB.Enter
        ' The account list is reloaded on every entry. An empty counterpart id is replaced by 0
        ' before its label is looked up and selected.
        CaricaConti()
        If IsNt(C_contoCp) Then
            C_contoCp = 0
        End If
        DCBItemB.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
        With DCBItemB
            DCBItemB.Select(0, Len(DCBItemB.Text))
        End With
    End Sub
    Private Sub DCbItemB_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemB.KeyPress
        ' Enter moves to Acconti only once a counterpart account is held.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_contoCp) Then
                Acconti.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the committed tax account and moves to Acconti1 if it passes IsNt.
    ''' </summary>
    Private Sub DCBItemTax_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItemTax.SelectionChangeCommitted
        If DCBItemTax.SelectedValue Is Nothing Then Exit Sub
        C_ContoCp1 = DCBItemTax.SelectedValue
        DCBItemTax.Text = DCBItemTax.GetItemText(DCBItemTax.SelectedItem)
        If Not IsNt(C_ContoCp1) Then
            Acconti1.Focus()
        End If
    End Sub
    Private Sub DCBItemTax_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCBItemTax.Enter
        ' Reloads the accounts on entry, as the counterpart combo does, and sets an empty tax
        ' account to 0 before showing its label.
        CaricaConti()
        If IsNt(C_ContoCp1) Then
            C_ContoCp1 = 0
        End If
        DCBItemTax.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCp1)
        With DCBItemTax
            DCBItemTax.Select(0, Len(DCBItemTax.Text))
        End With
    End Sub
    Private Sub DCBItemTax_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemTax.KeyPress
        ' Enter moves to Acconti1 only once a tax account is held.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_ContoCp1) Then
                Acconti1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the committed VAT account and moves to Acconti2 if it passes IsNt.
    ''' </summary>
    Private Sub DCBItemVat_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItemVat.SelectionChangeCommitted
        If DCBItemVat.SelectedValue Is Nothing Then Exit Sub
        C_contoCp2 = DCBItemVat.SelectedValue
        DCBItemVat.Text = DCBItemVat.GetItemText(DCBItemVat.SelectedItem)
        If Not IsNt(C_contoCp2) Then
            Acconti2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Unlike the counterpart and tax combos, this one does not call CaricaConti on entry. It only
    ''' sets an empty id to 0 and shows that account's label.
    ''' </summary>
    Private Sub DCBItemVat_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCBItemVat.Enter
        If IsNt(C_contoCp2) Then
            C_contoCp2 = 0
        End If

        DCBItemVat.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp2)
        With DCBItemVat
            DCBItemVat.Select(0, Len(DCBItemVat.Text))
        End With
    End Sub
    Private Sub DCBItemVat_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemVat.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter with no VAT account sends focus back to the counterpart combo. Otherwise it
            ' moves on to Acconti2.
            If IsNt(C_contoCp2) Then
                DCBItemB.Focus()
                Exit Sub
            End If

            If Not IsNt(C_contoCp2) Then
                Acconti2.Focus()
            End If
        End If
    End Sub
End Class
