' Handles the keyboard and selection events of a double-entry posting form, so that picking a
' supplier, currency or project fills the dependent account, group, budget and balance fields and
' moves focus to the next input. The handlers share form-level state (C_fornitore, C_Conto,
' C_IdGruppo, C_Progetto, C_valuta, C_valutaF, C_Sede) with the rest of the class. Each handler
' reads these values, runs ADO queries on the shared connection cn through the reusable recordsets
' rrcd21 and rrcd0, and writes the results back into them. The focus chain expects a project
' first, then a currency, then the account. Carica_Conti and CaricaDcBItem rebuild the counterpart
' and item account combos from the current project and the option buttons.
Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On Enter, derives the ledger account and group for the chosen supplier, unless the account
    ''' uses badges, in which case only the badge number is looked up.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' C_Conto is forced to 0 when IsNt holds for it, so F_UsaBadge always receives a
            ' value.
            If IsNt(C_Conto) Then
                C_Conto = 0
            End If
            If F_UsaBadge(C_Conto) Then
                N_Badge = F_Badge(C_fornitore)
                Description.Focus()
            Else
                If Not IsNt(C_fornitore) Then
                    sql = "SELECT tipoanagrafica.IdTipoAnagrafica,"
                    sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
                    sql = sql & vbCrLf & " tipoanagrafica.IDConto, "
                    sql = sql & vbCrLf & " tipoanagrafica.idconto1, "
                    sql = sql & vbCrLf & " contatti.IdContatto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " contatti "
                    sql = sql & vbCrLf & " INNER JOIN tipoanagrafica "
                    sql = sql & vbCrLf & " ON contatti.IdTipoAnagrafica = "
                    sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica  "
                    sql = sql & vbCrLf & " where idcontatto = "
                    ' The supplier id is concatenated straight into the SQL text, so C_fornitore
                    ' must hold a numeric id for the query to parse.
                    sql = sql & C_fornitore
                    ' Fields are read only when C_fornitore matches a contatti row joined to a
                    ' tipoanagrafica.
                    rrcd21.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd21.EOF Then
                        C_Conto = rrcd21.Fields("idconto").value
                        C_IdGruppo = rrcd21.Fields("idconto1").value
                    End If
                    ' Close_rrcd is called after every Open of rrcd21 so that the same recordset
                    ' object can be opened again further down.
                    Close_rrcd()
                End If
                Description.Focus()
                ' Same lookup as above, run again; this pass also shows the account label in
                ' DCBItem and re-enables Description.
                If Not IsNt(C_fornitore) Then
                    sql = "SELECT tipoanagrafica.IdTipoAnagrafica,"
                    sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
                    sql = sql & vbCrLf & " tipoanagrafica.IDConto, "
                    sql = sql & vbCrLf & " tipoanagrafica.idconto1, "
                    sql = sql & vbCrLf & " contatti.IdContatto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " contatti "
                    sql = sql & vbCrLf & " INNER JOIN tipoanagrafica "
                    sql = sql & vbCrLf & " ON contatti.IdTipoAnagrafica = "
                    sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica  "
                    sql = sql & vbCrLf & " where idcontatto = "
                    sql = sql & C_fornitore
                    rrcd21.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd21.EOF Then
                        C_Conto = rrcd21.Fields("idconto").value
                        C_IdGruppo = rrcd21.Fields("idconto1").value
                        ' The label is the account name and report code joined by a space, the
                        ' same expression CaricaDcBItem uses after it refills the list.
                        DCBItem.Text = CaricaValore("conti",
                                                    "nomeconto + ' ' + contoreport",
                                                    "idconto", C_Conto)
                    End If
                    Close_rrcd()
                    Description.Enabled = True
                    Description.Focus()
                ElseIf Not IsNt(C_fornitore) And IsNt(C_Conto) Then
                    ' Resolves the account from the supplier and then loads budget figures from
                    ' the Conti row for that account.
                    TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &
                           " tipoanagrafica.IDConto, " &
                           " tipoanagrafica.idconto1, " &
                           " contatti.IdContatto " & _
                           " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " &
                           " where idcontatto = " & C_fornitore

                    rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If Not rrcd21.EOF Then
                        C_Conto = rrcd21.Fields("idconto").value
                        C_IdGruppo = rrcd21.Fields("idconto1").value
                        Close_rrcd()
                        TblInput = "select * from Conti where idconto = "
                        TblInput = TblInput & C_Conto
                        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        ' MoveFirst assumes the account id read from tipoanagrafica exists in
                        ' Conti.
                        rrcd0.MoveFirst()
                        C_Progetto = rrcd0.Fields("idprogetto").value
                        ' The budget is reset to 0 first, so accounts whose Idmastro is not 4 show
                        ' zero rather than a stale figure.
                        S_budget.Text = 0
                        If rrcd0.Fields("Idmastro").value = 4 Then
                            S_budget.Text = FormatNumber(Valore_budget(rrcd0.Fields("idprogetto").value,
                                                                       rrcd0.Fields("idconto").value), 2)
                        End If
                        ' The spent amount is taken per supplier when one is set; only when there
                        ' is no supplier is it computed per account within the project.
                        If Not IsNt(C_fornitore) Then
                            Saldo1.Text = FormatNumber(Speso_budget(C_fornitore, 0, 0), 2)
                        ElseIf Not IsNt(C_Progetto) Then
                            Saldo1.Text = FormatNumber(Speso_budget(0,
                                                                    C_Conto,
                                                                    C_Progetto), 2)
                        End If
                        rrcd0.Close()
                        If Not IsNt(C_Conto) Then
                            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                        End If
                        Description.Enabled = True
                        Description.Focus()
                    End If
                Else
                    ' With no supplier, the supplier is reset to 0 and the user can still continue
                    ' to Description.
                    Close_rrcd()
                    C_fornitore = 0
                    Description.Enabled = True
                    Description.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects the whole text when the combo gets focus, so typing replaces the current currency
    ''' name.
    ''' </summary>
    Private Sub DataCombo3_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo3.Enter

        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        ' SelectionChangeCommitted can fire with no bound value; returning here leaves C_valutaF
        ' unchanged.
        If DataCombo3.SelectedValue Is Nothing Then : Exit Sub : End If

        C_valutaF = DataCombo3.SelectedValue
        ' The visible text is set from the item's display member, so the combo shows the name
        ' rather than the key.
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        If Not IsNt(C_valutaF) Then
            Saldo_BancaF()
        Else
            DataCombo3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter only recomputes the bank balance from C_valutaF as it was last set by
    ''' SelectionChangeCommitted; typed text is not parsed here.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_valutaF) Then
                Saldo_BancaF()
            Else
                DataCombo3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' A project must be chosen before the currency, so focus is sent back to DcProgetto when
    ''' C_Progetto is unset.
    ''' </summary>
    Private Sub DataCombo4_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo4.Enter
        ' seleziona il testo all'interno della casella
        If IsNt(C_Progetto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Cash and bank balances are refreshed on every entry, so they reflect postings made since
        ' the last visit.
        Saldo_Cassa1.Text = Saldo_Cassa()
        Saldo_Banca1.Text = Saldo_Banca()

        sql = "select * from progetti where id ="
        sql = sql & C_Progetto
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The site is taken from the project row only when none is set yet, so a site the user
        ' already picked is kept.
        If IsNt(C_Sede) Then
            C_Sede = rrcd0.Fields("idsede").value
        End If
        rrcd0.Close()
        If Not IsNt(C_Sede) Then
            ComboSede.Text = CaricaValore("elencosedi", "città",
                                         "idsede", C_Sede)
        End If
        With DataCombo4
            ' Shows the current C_valuta description and selects it all, so typing replaces it.
            DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_valuta)
            DataCombo4.Select(0, Len(DataCombo4.Text))
        End With

    End Sub
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then : Exit Sub : End If

        ' Storing the new currency before recomputing matters because Saldo_Cassa and Saldo_Banca
        ' are called with no arguments.
        C_valuta = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        If Not IsNt(C_valuta) Then
            Saldo_Cassa1.Text = Saldo_Cassa()
            Saldo_Banca1.Text = Saldo_Banca()
            ' Account is enabled only once a currency is set, keeping the project, currency,
            ' account order.
            Account.Enabled = True
            Account.Focus()
        Else
            DataCombo4.Focus()
        End If

    End Sub
    Private Sub DataCombo4_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        ' Enter repeats the SelectionChangeCommitted logic using the currency already stored in
        ' C_valuta.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_valuta) Then
                Saldo_Cassa1.Text = Saldo_Cassa()
                Saldo_Banca1.Text = Saldo_Banca()
                Account.Enabled = True
                Account.Focus()
            Else
                DataCombo4.Focus()
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Fills the counterpart combo DcBitemCp, then checks that the current item account still
    ''' belongs to the project.
    ''' </summary>
    Private Sub Carica_Conti()
        ' With On Error Resume Next, a failing query or lookup skips to the next statement, so the
        ' combos may be left partly filled without any message.
        On Error Resume Next

        sql = "select conti.idconto, "
        sql = sql & vbCrLf & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto,"
        sql = sql & vbCrLf & " conti.IdProgetto,"
        sql = sql & vbCrLf & " conti.IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro"
        sql = sql & vbCrLf & " from  conti "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & "   ( "
        ' Candidate accounts are those with idmastro 3 whose idgruppi starts with C.IV, any
        ' account referenced by tipoanagrafica, and the optional special accounts appended below.
        sql = sql & vbCrLf & "           (idmastro = 3 and idgruppi like 'C.IV%')"
        sql = sql & vbCrLf & "           or exists (select idconto from tipoanagrafica T where t.idconto=conti.idconto)"
        ' Optional account ids are appended only when IsNt is false for them, so an unset setting
        ' adds no clause instead of an incomplete "idconto =" comparison.
        If IsNt(Id_ContoAnticipazioni()) = False Then
            sql = sql & vbCrLf & "       or (idconto = " & Id_ContoAnticipazioni() & ")"
        End If
        If IsNt(Id_contoSopravvenienzeAttive()) = False Then
            sql = sql & vbCrLf & "       or  (idconto = " & Id_contoSopravvenienzeAttive() & ")"
        End If
        sql = sql & vbCrLf & "           or  (idgruppocoge =" & IdGruppoLeggiRecupero() & ")"
        sql = sql & vbCrLf & "   )"
        ' Report codes ending in ".0" are excluded, both here and in CaricaDcBItem.
        sql = sql & vbCrLf & " and not (contoreport like '%.0')"
        sql = sql & vbCrLf & " and NOT("
        ' These three ids and the closing ones at the end are concatenated without a check, so
        ' each function must return a number for the NOT list to parse.
        sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
        If IsNt(Id_ContoIntroiti()) = False Then
            sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
        End If
        If IsNt(F_DareIntroitiDonor()) = False Then
            sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
        End If
        If IsNt(F_AvereIntroitiDonor()) = False Then
            sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
        End If
        If IsNt(F_AvereIntroitiLocoDonor()) = False Then
            sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
        End If
        If IsNt(F_ContoTransfersDaLoco()) = False Then
            sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
        End If
        If IsNt(F_ContoInviiDaloco()) = False Then
            sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
        End If
        sql = sql & vbCrLf & " or idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " order by conti.NomeConto + ' ' +  conti.contoreport        "

        CaricaCB(DcBitemCp, sql, "nomeconto", "idconto")
        ' C_Conto is cleared when its linked project is neither the current one nor 10000001, the
        ' same shared value CaricaDcBItem always includes. For example, with C_Progetto 25 and an
        ' account linked to 30, the account is dropped.
        If Progetto_Collegato(C_Conto) <> C_Progetto _
            And Progetto_Collegato(C_Conto) <> 10000001 Then
            C_Conto = 0
        End If
        ' The combo texts are restored by looking up the names of the stored ids, because CaricaCB
        ' rebuilt the lists.
        If Not IsNt(C_contoCp) Then
            DcBitemCp.Text = CaricaValore("conti", "nomeconto", "idconto", C_contoCp)
        End If


        If Not IsNt(C_Conto) Then
            DCBItem.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
        End If

        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds the item account list in DCBItem according to which option button is checked, then
    ''' shows the current C_Conto again.
    ''' </summary>
    Private Sub CaricaDcBItem()

        ' Option1_2 and the fallback branch list accounts of project 10000001 plus, when set, the
        ' current project; with C_Progetto 25 the filter becomes (idprogetto = 10000001) or
        ' (idprogetto = 25).
        If Option1_2.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option1_0.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_Progetto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option1_1.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_Progetto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If

        CaricaCB(DCBItem, sql, "nomeconto", "idconto")
        ' The text is always built as name plus report code, even under Option1_0 where the list
        ' items put the report code first.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
    End Sub

End Class
