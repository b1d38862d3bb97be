' Handles the keyboard and selection events of two combo boxes on this form: the account list
' BPNDCBItem and the project list BPNDcProgetto. F8 on the account combo builds a query on conti
' from the typed text, the CheckFC box and three option buttons, then reloads the list. Choosing
' or confirming an account stores its id in C_Conto. When a row id is held in C_riga, the account
' is also written into that row of the TempLggBusta table suffixed with NomePc. Choosing a project
' sets C_ProgettoRendiconto, which every F8 query reads, and decides C_Stato and where focus goes
' next.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
#If Win32 Then
Imports ADODB
#End If
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region


    ''' <summary>
    ''' Delete clears the account, F8 reloads the list filtered by the typed text, and F9 calls
    ''' BPNCaricaDcBitem; F9 is tested after the Select Case because the Select has no F9 case.
    ''' </summary>
    Private Sub BPNDCBItem_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BPNDCBItem.KeyUp
        Select Case e.KeyValue
            Case System.Windows.Forms.Keys.Delete
                ' Clears both the stored account id and the visible text, so no earlier choice
                ' lingers in the combo.
                C_Conto = 0
                BPNDCBItem.Text = ""

            Case System.Windows.Forms.Keys.F8
                ' Doubling single quotes keeps a typed apostrophe from closing the SQL literal, so
                ' Dell'Acqua becomes Dell''Acqua inside the LIKE patterns below.
                Dim Filtro As String = Replace(BPNDCBItem.Text, "'", "''")
                ' Eight query shapes: unchecked CheckFC keeps only IdMastro = 4, while checked
                ' CheckFC keeps IdMastro 2 to 4, drops accounts listed in tipoanagrafica and drops
                ' IdGruppi starting with C.IV.; inside each half, the option buttons choose the
                ' project filter and the sort order.
                If CheckFC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    ' BPNOption12 builds exactly the same query as the final Else branch of this
                    ' half.
                    If BPNOption12.Checked = True Then
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " (idprogetto = 10000001) "
                        ' With a project chosen, accounts of project 10000001 and of the chosen
                        ' project both appear; with none, only 10000001 is searched.
                        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                            sql = sql & vbCrLf & " or "
                            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        End If
                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        ' The filter is matched anywhere in either column, so typing "cassa" finds
                        ' every account whose NomeConto or ContoReport contains it.
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                    ElseIf BPNOption10.Checked = True Then
                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        ' BPNOption10 is the only variant that puts ContoReport first, both in the
                        ' shown text and in the ORDER BY.
                        sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        ' BPNOption10 and BPNOption11 search a single project: the chosen one, or
                        ' 10000001 when none is set, never both.
                        sql = sql & vbCrLf & " idprogetto =  "
                        If IsNothing.IsNt(C_ProgettoRendiconto) Then
                            sql = sql & vbCrLf & " 10000001"
                        Else
                            ' The id is appended without a line break, giving "idprogetto =  "
                            ' followed by the number; the SQL stays valid either way.
                            sql = sql & C_ProgettoRendiconto
                        End If
                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                        sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
                    ElseIf BPNOption11.Checked = True Then

                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " idprogetto =  "
                        If IsNothing.IsNt(C_ProgettoRendiconto) Then
                            sql = sql & vbCrLf & " 10000001"
                        Else
                            sql = sql & C_ProgettoRendiconto
                        End If

                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                    Else

                        sql = "SELECT  "
                        sql = sql & vbCrLf & " Idconto, "
                        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                        sql = sql & vbCrLf & " From conti "
                        sql = sql & vbCrLf & " where ("
                        sql = sql & vbCrLf & " (idprogetto = 10000001) "

                        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                            sql = sql & vbCrLf & " or "
                            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        End If
                        sql = sql & vbCrLf & " )"
                        sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                    End If

                ElseIf BPNOption12.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                    End If
                    sql = sql & vbCrLf & " )"
                    ' NOT EXISTS removes any account whose id appears in tipoanagrafica, whatever
                    ' else that row holds.
                    sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                    sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                    sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                    sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                    sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                ElseIf BPNOption10.Checked = True Then

                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNothing.IsNt(C_ProgettoRendiconto) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & C_ProgettoRendiconto
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                    sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                    sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                    sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                    sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                    sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

                ElseIf BPNOption11.Checked = True Then

                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNothing.IsNt(C_ProgettoRendiconto) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & C_ProgettoRendiconto
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                    sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                    sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                    sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                    sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                Else

                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    If Not IsNothing.IsNt(C_ProgettoRendiconto) Then

                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                    End If

                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
                    sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                    sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                    sql = sql & vbCrLf & " AND (NomeConto like '%" & Filtro & "%'"
                    sql = sql & vbCrLf & "       OR ContoReport like '%" & Filtro & "%')"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                End If
                ' The display and value column names passed here must match the NomeC and Idconto
                ' aliases used in every SELECT above.
                CaricaCB2(BPNDCBItem, sql, "NomeC", "Idconto")
                ' From here to the end of the handler, runtime errors are skipped, so a failure
                ' while restoring the text leaves the reloaded list in place.
                On Error Resume Next
                ' Puts back the name of the account held in C_Conto, replacing the filter text
                ' typed before F8.
                BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        End Select

        If e.KeyValue = Windows.Forms.Keys.F9 Then
            BPNCaricaDcBitem()
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen account. If a row is being edited, it writes the account into that row,
    ''' then moves focus depending on CheckFC and F_UsaContatto.
    ''' </summary>
    Private Sub BPNDCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNDCBItem.SelectionChangeCommitted
        If BPNDCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' SelectedValue comes from the Idconto value column bound by CaricaCB2; Option Strict Off
        ' allows the implicit conversion from Object.
        C_Conto = BPNDCBItem.SelectedValue
        BPNDCBItem.Text = BPNDCBItem.GetItemText(BPNDCBItem.SelectedItem)

        ' Stops here when IsNothing.IsNt reports the stored id as empty.
        If IsNothing.IsNt(C_Conto) Then
            Exit Sub
        End If

        ' A row id in C_riga means the account edits that existing row of the temp table rather
        ' than starting a new entry.
        If IsNothing.IsNt(C_riga) = False Then

            If CheckFC.CheckState = CheckState.Checked Then

                ' With CheckFC checked, if F_UsaContatto is True for this account, focus goes to
                ' DcCreditore before the UPDATE runs, so the row keeps its old account for now.
                If ValutaIdeale.F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
                ' The table name is built by suffixing NomePc, so this statement only touches the
                ' TempLggBusta copy named for that value.
                sql = "UPDATE TempLggBusta" & NomePc & " "
                sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
                cn.Execute(sql)
                AggiornaBLines()
                ' Repeats the same F_UsaContatto test after the row has been updated and
                ' AggiornaBLines has run.
                If ValutaIdeale.F_UsaContatto(C_Conto) = True Then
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

                ' Both ids are reset after the row update, so the next selection cannot overwrite
                ' the same row again; the text is then reloaded for id 0.
                C_Conto = 0
                C_riga = 0
                BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                Exit Sub
            End If
        End If

        ' Reached when no row is being edited, or when CheckFC is checked and F_UsaContatto stayed
        ' False.
        BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        If IsNothing.IsNt(C_Conto) = False Then
            ' The next step depends on CheckFC: unchecked goes to Button2; checked goes to
            ' DcCreditore or Descrizione, depending on F_UsaContatto.
            BPNCaricaSaldo()
            If CheckFC.CheckState <> CheckState.Checked Then
                Button2.Focus()
            Else
                If ValutaIdeale.F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
                Descrizione.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Account picking requires both date fields to hold valid dates; otherwise focus returns to
    ''' the first invalid one. Runtime errors in this handler are skipped.
    ''' </summary>
    Private Sub BPNDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDCBItem.Enter
        On Error Resume Next

        ' An empty or non-date BPNData sends focus back there before BPNDataBusta is checked, so
        ' the two dates are validated in that order.
        If VB.IsDate(BPNData.Text) = False Then
            BPNData.Focus()
            Exit Sub
        End If

        If VB.IsDate(BPNDataBusta.Text) = False Then
            BPNDataBusta.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_Conto) = False Then
            BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            ' The placeholder text is shown when no account is stored.
            BPNDCBItem.Text = "Seleziona"
        End If

        With BPNDCBItem
            ' Selecting the whole text lets the first typed character replace it, so F8 then
            ' filters on fresh input.
            .Select(0, VB.Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Return or Tab confirms the account already held in C_Conto, without reading the combo's
    ''' selection. It uses the same row-update and focus rules as SelectionChangeCommitted, except
    ''' that BPNCaricaSaldo is not called.
    ''' </summary>
    Private Sub BPNDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNDCBItem.KeyPress

        ' Keys.Return and Keys.Tab equal the character codes 13 and 9, so comparing Asc of the
        ' typed character against them works.
        If VB.Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or VB.Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            ' Marking the key handled keeps the combo from processing the Return or Tab itself.
            e.Handled = True

            If IsNothing.IsNt(C_riga) = False Then

                If CheckFC.CheckState = CheckState.Checked Then

                    If ValutaIdeale.F_UsaContatto(C_Conto) = True Then

                        DcCreditore.Focus()
                        Exit Sub
                    End If
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                    sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
                    cn.Execute(sql)
                    AggiornaBLines()

                    If ValutaIdeale.F_UsaContatto(C_Conto) = True Then
                        DcCreditore.Focus()
                        Exit Sub
                    End If
                Else

                    ' Unlike the checked branch, this branch always writes the account to the row,
                    ' whatever F_UsaContatto would return.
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

            ' With no row being edited, only focus changes here; nothing is written to the temp
            ' table.
            If CheckFC.CheckState <> CheckState.Checked Then
                Button2.Focus()
            Else

                If ValutaIdeale.F_UsaContatto(C_Conto) = True Then
                    DcCreditore.Focus()
                    Exit Sub
                End If
                Descrizione.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen project in C_ProgettoRendiconto, which later F8 queries on the account
    ''' combo read. It then sets C_Stato and moves focus.
    ''' </summary>
    Private Sub BPNDcProgetto_SelectionChangemitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNDcProgetto.SelectionChangeCommitted

        If BPNDcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_ProgettoRendiconto = BPNDcProgetto.SelectedValue
        BPNDcProgetto.Text = BPNDcProgetto.GetItemText(BPNDcProgetto.SelectedItem)

        ' With CheckLoco checked, a missing state or state 1 is replaced by F_StatoSede for
        ' C_SedeCompetenza; the user then confirms it in DcStati, and the temp table is not
        ' updated on this path.
        If CheckLoco.Checked = True Then
            If IsNothing.IsNt(C_Stato) = True Or C_Stato = 1 Then
                C_Stato = F_StatoSede(C_SedeCompetenza)
            End If
            DcStati.Focus()
        Else
            ' Without CheckLoco, the state is forced to 1 and its DescStato text is shown.
            C_Stato = 1
            DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            ' A project id above 10000001 goes on to BPNField or BPNDcValuta, depending on
            ' UsaSedeAmm; 10000001 itself, or no project, goes to BPNComboSede.
            If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                If UsaSedeAmm() Then
                    BPNField.Focus()
                Else
                    BPNDcValuta.Focus()
                End If
            Else
                BPNComboSede.Focus()
            End If
            ' The UPDATE has no WHERE clause, so every row of this machine's TempLggBusta table
            ' gets the same idStato.
            cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
        End If
    End Sub

    ''' <summary>
    ''' Return or Tab repeats the SelectionChangeCommitted logic for the project already stored.
    ''' Unlike that handler, it stops early when C_ProgettoRendiconto is empty.
    ''' </summary>
    Private Sub BPNDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNDcProgetto.KeyPress
        ' Character codes 13 and 9 are the same Return and Tab keys tested by name in the account
        ' combo's KeyPress.
        If VB.Asc(e.KeyChar) = 13 Or VB.Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If IsNothing.IsNt(C_ProgettoRendiconto) = True Then
                Exit Sub
            End If

            If CheckLoco.Checked = True Then
                If IsNothing.IsNt(C_Stato) = True Or C_Stato = 1 Then
                    C_Stato = F_StatoSede(C_SedeCompetenza)
                End If

                DcStati.Focus()
            Else
                C_Stato = 1
                DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
                If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                    If UsaSedeAmm() Then
                        BPNField.Focus()
                    Else
                        BPNDcValuta.Focus()
                    End If
                Else
                    BPNComboSede.Focus()
                End If
                ' As in the selection handler, this writes C_Stato to every row of the temp table,
                ' and only when CheckLoco is unchecked.
                cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
            End If
        End If
    End Sub
End Class
