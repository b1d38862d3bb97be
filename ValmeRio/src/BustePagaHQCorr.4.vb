' Handles keyboard and selection events for the account combo BPNDCBItem and the project combo
' BPNDcProgetto. F8 builds a query over the conti table and loads the combo with CaricaCB2. The
' query's filter depends on CheckFC and on which of BPNOption10, 11 or 12 is checked. Picking an
' account stores its id in C_Conto, and when C_riga is set it writes that id into the matching row
' of the per-machine TempLggBusta table before refreshing with AggiornaBLines. The project
' handlers set C_ProgettoRendiconto and C_Stato, and the F8 query reads C_ProgettoRendiconto, so
' choosing a project first changes which accounts a search returns.
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delete clears the chosen account and the text, F8 reloads the list from the typed text, and
    ''' F9 hands off to BPNCaricaDcBitem. Any other key does nothing.
    ''' </summary>
    Private Sub BPNDCBItem_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BPNDCBItem.KeyUp
        If e.KeyValue = System.Windows.Forms.Keys.Delete Then
            C_Conto = 0
            BPNDCBItem.Text = ""
        Else
            If e.KeyValue = System.Windows.Forms.Keys.F8 Then
                ' With CheckFC unchecked, every branch keeps only IdMastro = 4. When it is
                ' checked, the branches instead drop accounts listed in tipoanagrafica and those
                ' whose IdGruppi starts with 'C.IV.', and keep idMastro 2 through 4.
                If CheckFC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    ' Option12 and the final Else branch build identical queries: rows of project
                    ' 10000001, plus rows of the chosen project when IsNt returns False for
                    ' C_ProgettoRendiconto. Options 10 and 11 match a single project instead.
                    If BPNOption12.Checked Then


                        ' For example, with C_ProgettoRendiconto = 10000005 and the text "aff",
                        ' the filter becomes (idprogetto = 10000001) or (idprogetto = 10000005),
                        ' and NomeConto or ContoReport must contain "aff".
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " (idprogetto = 10000001) "
                        If IsNt(C_ProgettoRendiconto) = False Then
                            sql = sql & vbCrLf & " or "
                            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        ' Doubling each single quote keeps a typed apostrophe inside the SQL
                        ' literal, so "l'anno" is sent as 'l''anno'. The %...% pattern matches the
                        ' text anywhere in either column, and an empty text matches every row that
                        ' passes the other filters.
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                    ElseIf BPNOption10.Checked Then

                        ' Option10 matches one project only: the chosen one, or 10000001 when none
                        ' is set. It puts ContoReport before NomeConto both in the displayed NomeC
                        ' and in the sort order.
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " idprogetto =  "
                        If IsNt(C_ProgettoRendiconto) = True Then
                            sql = sql & vbCrLf & " 10000001"
                        Else
                            ' The id is appended with no line break, straight after "idprogetto =
                            ' ", giving for example "idprogetto =  10000005".
                            sql = sql & C_ProgettoRendiconto
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

                    ElseIf BPNOption11.Checked Then

                        ' Option11 uses the same single-project filter as Option10, but it shows
                        ' and sorts by NomeConto first.
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " idprogetto =  "
                        If IsNt(C_ProgettoRendiconto) = True Then
                            sql = sql & vbCrLf & " 10000001"
                        Else
                            sql = sql & C_ProgettoRendiconto
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                    Else
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " (idprogetto = 10000001) "
                        If IsNt(C_ProgettoRendiconto) = False Then
                            sql = sql & vbCrLf & " or "
                            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        End If

                        sql = sql & vbCrLf & " )"

                        sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                    End If


                Else
                    If BPNOption12.Checked Then

                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " (idprogetto = 10000001) "
                        If IsNt(C_ProgettoRendiconto) = False Then
                            sql = sql & vbCrLf & " or "
                            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        End If

                        sql = sql & vbCrLf & " )"
                        ' NOT EXISTS removes any account whose id appears in tipoanagrafica.
                        sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                        sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                        sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


                    ElseIf BPNOption10.Checked Then

                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " idprogetto =  "
                        If IsNt(C_ProgettoRendiconto) = True Then
                            sql = sql & vbCrLf & " 10000001"
                        Else
                            sql = sql & C_ProgettoRendiconto
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                        sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                        sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

                    ElseIf BPNOption11.Checked Then

                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " idprogetto =  "
                        If IsNt(C_ProgettoRendiconto) = True Then
                            sql = sql & vbCrLf & " 10000001"
                        Else
                            sql = sql & C_ProgettoRendiconto
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                        sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                        sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


                    Else
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " (idprogetto = 10000001) "
                        If IsNt(C_ProgettoRendiconto) = False Then
                            sql = sql & vbCrLf & " or "
                            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                        sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                        sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BPNDCBItem.Text, "'", "''") & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


                    End If

                End If

                ' Every branch selects Idconto and NomeC, so this single call works with whichever
                ' query was built. NomeC is the display column and Idconto is the value column.
                CaricaCB2(BPNDCBItem, sql, "NomeC", "Idconto")

                ' From here on, run-time errors are skipped. If the lookup fails, the combo text
                ' is not reassigned.
                On Error Resume Next
                ' Replaces the search text with the name of the account still held in C_Conto,
                ' looked up by id.
                BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If
            If e.KeyValue = System.Windows.Forms.Keys.F9 Then
                BPNCaricaDcBitem()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Commits a pick by storing the id in C_Conto and showing the item's text. If a row is being
    ''' edited (C_riga set), it writes the account to that row. Then it either stops for contact
    ''' entry or, with CheckFC unchecked, resets the state for the next row.
    ''' </summary>
    Private Sub BPNDCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPNDCBItem.SelectionChangeCommitted

        If BPNDCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The Nothing check above ensures CDbl receives a value from the bound Idconto column.
        C_Conto = CDbl(BPNDCBItem.SelectedValue)
        BPNDCBItem.Text = BPNDCBItem.GetItemText(BPNDCBItem.SelectedItem)

        If IsNt(C_Conto) = True Then Exit Sub

        ' A set C_riga means an existing row of the temp table is being edited rather than a new
        ' entry being made.
        If IsNt(C_riga) = False Then
            If CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' When F_UsaContatto is True, focus moves to DcCreditore before any update, so on
                ' this path the row keeps its old IdConto.
                If F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
                ' The table name ends with NomePc, so each machine updates its own copy. The row
                ' is chosen by IdTransazione = C_riga.
                sql = "UPDATE TempLggBusta" & NomePc & " "
                sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                sql = sql & vbCrLf & " Where IdTransazione =" & C_riga

                cn.Execute(sql)

                AggiornaBLines()
                If F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
            Else
                ' With CheckFC unchecked, the row is updated, the lines are refreshed and resized,
                ' and then C_Conto and C_riga are cleared so the next pick starts a new entry.
                sql = "UPDATE TempLggBusta" & NomePc & " "
                sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                sql = sql & vbCrLf & " Where IdTransazione =" & C_riga

                cn.Execute(sql)
                AggiornaBLines()
                BPNRidimensiona()

                C_Conto = 0
                C_riga = 0

                ' C_Conto is now 0, so the text shows whatever CaricaValore returns for id 0.
                BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                Exit Sub
            End If

        End If

        ' Reached when no row is being edited. It loads the balance, then moves focus to Button2
        ' when CheckFC is not checked. Otherwise it moves to DcCreditore for accounts that use a
        ' contact, and to Descrizione for the rest.
        If IsNt(C_Conto) = False Then
            BPNCaricaSaldo()
            If CheckFC.CheckState <> System.Windows.Forms.CheckState.Checked Then
                Button2.Focus()
            Else
                If F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
                Descrizione.Focus()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Both date boxes must hold valid dates before an account can be chosen. Focus returns to the
    ''' first invalid one.
    ''' </summary>
    Private Sub BPNDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDCBItem.Enter

        On Error Resume Next
        If IsDate(BPNData.Text) = False Then BPNData.Focus() : Exit Sub
        If IsDate(BPNDataBusta.Text) = False Then BPNDataBusta.Focus() : Exit Sub

        If IsNt(C_Conto) = False Then
            BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            ' With no account set, the box shows the prompt "Seleziona".
            BPNDCBItem.Text = "Seleziona"
        End If

        ' Selecting all the text lets the first typed character replace it.
        With BPNDCBItem
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the account already in C_Conto, following the same row logic
    ''' as SelectionChangeCommitted. It does not read the combo's selected value and does not call
    ''' BPNCaricaSaldo.
    ''' </summary>
    Private Sub BPNDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNDCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Marking the key handled stops the control's default processing of Enter and Tab.
            e.Handled = True
            If IsNt(C_riga) = False Then
                If CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If F_UsaContatto(C_Conto) = True Then
                        DcCreditore.Focus()
                        Exit Sub
                    End If
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                    sql = sql & vbCrLf & " Where IdTransazione =" & C_riga

                    cn.Execute(sql)
                    AggiornaBLines()
                    If F_UsaContatto(C_Conto) = True Then
                        DcCreditore.Focus()
                        Exit Sub
                    End If
                Else

                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                    sql = sql & vbCrLf & " Where IdTransazione =" & C_riga

                    cn.Execute(sql)
                    AggiornaBLines()
                    BPNRidimensiona()

                    C_Conto = 0
                    C_riga = 0

                    BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                    Exit Sub
                End If

            End If

            ' With no row being edited, only the focus moves, using the same rule as the selection
            ' handler.
            If CheckFC.CheckState <> System.Windows.Forms.CheckState.Checked Then
                Button2.Focus()
            Else
                If F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
                Descrizione.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen project in C_ProgettoRendiconto, which the F8 queries read.
    ''' </summary>
    Private Sub BPNDcProgetto_SelectionChangemitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPNDcProgetto.SelectionChangeCommitted


        If BPNDcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_ProgettoRendiconto = CDbl(BPNDcProgetto.SelectedValue)
        BPNDcProgetto.Text = BPNDcProgetto.GetItemText(BPNDcProgetto.SelectedItem)

        ' With CheckLoco checked, C_Stato is replaced by F_StatoSede(C_SedeCompetenza) only when
        ' it is unset or 1, and the user then picks the state in DcStati.
        If CheckLoco.Checked Then
            If IsNt(C_Stato) = True Or C_Stato = 1 Then
                C_Stato = F_StatoSede(C_SedeCompetenza)
            End If
            DcStati.Focus()

        Else
            ' Otherwise C_Stato is forced to 1 and its description is shown in DcStati.
            C_Stato = 1
            DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

            ' A project id above 10000001 moves focus on to BPNField or BPNDcValuta, depending on
            ' UsaSedeAmm. An id of 10000001 itself, anything lower, or no project sends focus to
            ' BPNComboSede.
            If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                If UsaSedeAmm() = True Then
                    BPNField.Focus()
                Else
                    BPNDcValuta.Focus()
                End If
            Else
                BPNComboSede.Focus()
            End If

            ' The update has no WHERE clause, so every row of this machine's temp table gets
            ' idStato = 1.
            cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
        End If

    End Sub
    ''' <summary>
    ''' Keyboard version of the project selection. Unlike the selection handler, it reads the stored
    ''' C_ProgettoRendiconto rather than the combo's value, and it stops when no project is set,
    ''' leaving C_Stato unchanged.
    ''' </summary>
    Private Sub BPNDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNDcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_ProgettoRendiconto) = True Then Exit Sub
            If CheckLoco.Checked Then

                If IsNt(C_Stato) = True Or C_Stato = 1 Then
                    C_Stato = F_StatoSede(C_SedeCompetenza)
                End If

                DcStati.Focus()


            Else
                C_Stato = 1
                DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

                If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                    If UsaSedeAmm() = True Then
                        BPNField.Focus()
                    Else
                        BPNDcValuta.Focus()
                    End If
                Else
                    BPNComboSede.Focus()
                End If

                cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
            End If
        Else
            ' Keys other than Enter and Tab are passed through without action.
            Exit Sub
        End If

    End Sub

End Class
