' Computes badge account balances and manages the combo boxes that set the filter values those
' balances use. The combo handlers store the chosen key in shared fields (C_Progetto, C_Sede,
' C_SedeAmm, C_Contatto with P_Badge from F_Badge), Delete clears a field to 0 or an empty string,
' and Command7 resets them all. Calcola_totali and Calcola_totaliCB each ask for confirmation,
' stop when a date box is unreadable, sum deposits and withdrawals in one aggregate query, and
' show received minus paid in s_euro (Euro columns) and s_locale (Importo columns). Calcola_totali
' takes its table from NomeContabilità and its conditions from F_Filtra, while Calcola_totaliCB
' reads partitadoppia and builds its own WHERE from C_Conto, P_Badge, C_Progetto, C_Sede and the
' date boxes. Both reuse sql, rrcd2 and the accumulator fields, so each closes rrcd2 before
' returning.
Imports ADODB

Partial Friend Class MovimentiBadge_filtra
    Inherits System.Windows.Forms.Form

    Private Sub Calcola_totali()
        ' A runtime error moves on to the next statement instead of reaching the caller. Both
        ' boxes are set to zero before the prompt, so they show 0.00 in the regional format if the
        ' user answers No.
        On Error Resume Next
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)

        If MsgBox(S_AskBalances, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.Yes Then


            If IsNt(DataGrid1.Rows.Count) Then Exit Sub

            ' A date that cannot be read would leave its condition out of the query, so no
            ' balance is shown instead.
            If DataIlleggibile() Then Exit Sub

            ' These fields are not declared here and are shared with Calcola_totaliCB, so totals
            ' from an earlier run are cleared before summing.
            Ricevuto_euro = 0
            Pagato_euro = 0
            Ricevuto_locale = 0
            Pagato_locale = 0
            Saldo_euro = 0
            Saldo_locale = 0
            sql = " SELECT  "
            sql += vbCrLf & "  sum(P.ImportoDepositi) as ImportoDepositi, "
            sql += vbCrLf & "  sum(P.ImportoPrelievi) as importoprelievi,"
            sql += vbCrLf & "  sum( P.EuroDepositi) as Eurodepositi,"
            sql += vbCrLf & "  sum( P.EuroPrelievi) as Europrelievi"
            sql += vbCrLf & "  FROM "
            ' The table name is inserted as it stands. The inner join keeps only movements whose
            ' account appears in contibadge.
            sql += vbCrLf & "  " & NomeContabilità & " AS P "
            sql += vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = p.IdConto "
            ' These left joins keep movements that have no matching currency, project or office,
            ' and they add no sums. They only give the names V, Progetti, E, EE and EEE that the
            ' appended filter text can refer to.
            sql += vbCrLf & "  LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
            sql += vbCrLf & "  LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
            sql += vbCrLf & "  LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
            sql += vbCrLf & "  LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            sql += vbCrLf & "  LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
            ' The text from F_Filtra is appended unchanged, so it must be valid SQL after the
            ' joins, such as a WHERE clause or nothing at all.
            sql += vbCrLf & F_Filtra()

            ' Without GROUP BY, the aggregate returns one row even when nothing matches, and in
            ' that case its sums are NULL. Only fields for which IsNt is false are added to the
            ' totals.
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF = False Then
                If Not IsNt(rrcd2.Fields("eurodepositi").Value) Then
                    Ricevuto_euro += rrcd2.Fields("eurodepositi").Value
                End If
                If Not IsNt(rrcd2.Fields("europrelievi").Value) Then
                    Pagato_euro += rrcd2.Fields("europrelievi").Value
                End If
                If Not IsNt(rrcd2.Fields("importodepositi").Value) Then
                    Ricevuto_locale += rrcd2.Fields("importodepositi").Value
                End If
                If Not IsNt(rrcd2.Fields("importoprelievi").Value) Then
                    Pagato_locale += rrcd2.Fields("importoprelievi").Value
                End If
            End If
            rrcd2.Close()

            ' For example, Eurodepositi 1200.50 and Europrelievi 300 give Saldo_euro 900.5, shown
            ' as 900.50. The result is negative when withdrawals exceed deposits.
            Saldo_euro = Ricevuto_euro - Pagato_euro
            Saldo_locale = Ricevuto_locale - Pagato_locale

            s_euro.Text = FormatNumber(Saldo_euro, 2)
            s_locale.Text = FormatNumber(Saldo_locale, 2)
        End If

    End Sub
    Private Sub Calcola_totaliCB()
        ' Same flow as Calcola_totali, but the query joins partitadoppia to conti and contibadge
        ' and writes its conditions here instead of calling F_Filtra.
        On Error Resume Next
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)

        If MsgBox(S_AskBalances(), MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.Yes Then


            If IsNt(DataGridSaldiCB.Rows.Count) Then Exit Sub

            ' A date that cannot be read would leave its condition out of the query, so no
            ' balance is shown instead.
            If DataIlleggibile() Then Exit Sub

            Ricevuto_euro = 0
            Pagato_euro = 0
            Ricevuto_locale = 0
            Pagato_locale = 0
            Saldo_euro = 0
            Saldo_locale = 0
            sql = " SELECT  "
            sql += vbCrLf & "  sum(ImportoDepositi) as ImportoDepositi, "
            sql += vbCrLf & "  sum(ImportoPrelievi) as importoprelievi,"
            sql += vbCrLf & "  sum(EuroDepositi) as Eurodepositi,"
            sql += vbCrLf & "  sum(EuroPrelievi) as Europrelievi"
            sql += vbCrLf & " FROM partitadoppia "
            sql += vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
            sql += vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = conti.IdConto "
            sql += vbCrLf & "  left JOIN contatti ON contatti.badge = partitadoppia.badge "

            ' Each condition opens with " where " the first time and with " and " afterwards,
            ' decided by searching sql for "where". None of the fixed text above contains that
            ' word; a column or join that did would make the first condition start with "and".
            If IsNt(C_Conto) = False Then
                sql += vbCrLf & " where "
                sql += vbCrLf & " partitadoppia.IDCONTO = "
                ' The account id is appended unquoted, as a number.
                sql += CStr(C_Conto)
            End If
            If IsNt(P_Badge) = False Then
                If InStr(1, sql, "where") Then
                    sql += vbCrLf & " and "
                Else
                    sql += vbCrLf & " where "
                End If
                ' Single quotes are doubled, so a badge ab'c is sent as 'ab''c'.
                sql += vbCrLf & " (Partitadoppia.badge= '" & Replace(P_Badge, "'", "''") & "' "
                sql += vbCrLf & "  )"
            End If
            If IsNt(C_Progetto) = False Then
                If InStr(1, sql, "where") Then
                    sql += vbCrLf & " and "
                Else
                    sql += vbCrLf & " where "
                End If
                sql += vbCrLf & " idprogettorendiconto= " & C_Progetto
            End If
            If IsNt(C_Sede) = False Then
                If InStr(1, sql, "where") Then
                    sql += vbCrLf & " and "
                Else
                    sql += vbCrLf & " where "
                End If
                sql += vbCrLf & " idSedeCompetenza= " & C_Sede
            End If
            ' The three date branches exclude each other. With only a start date the query uses >
            ' MaggioreStringaData; with both dates it uses an inclusive BETWEEN of StringaData
            ' values; with only an end date it uses < MinoreStringaData. With neither, no date
            ' condition is added. CDate is reached only after DataIlleggibile has passed.
            If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = True Then
                If InStr(1, sql, "where") Then
                    sql += vbCrLf & " and "
                Else
                    sql += vbCrLf & " where "
                End If
                sql += vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
            End If
            If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
                If InStr(1, sql, "where") Then
                    sql += vbCrLf & " and "
                Else
                    sql += vbCrLf & " where "
                End If
                sql += vbCrLf & " datatransazione between " & StringaData(CDate(DataInizio.Text))
                sql += vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            End If
            If IsNt(DataInizio.Text) = True And IsNt(DataFine.Text) = False Then
                If InStr(1, sql, "where") Then
                    sql += vbCrLf & " and "
                Else
                    sql += vbCrLf & " where "
                End If
                sql += vbCrLf & " datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
            End If
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF = False Then
                If Not IsNt(rrcd2.Fields("eurodepositi").Value) Then
                    Ricevuto_euro = Ricevuto_euro + rrcd2.Fields("eurodepositi").Value
                End If
                If Not IsNt(rrcd2.Fields("europrelievi").Value) Then
                    Pagato_euro = Pagato_euro + rrcd2.Fields("europrelievi").Value
                End If
                If Not IsNt(rrcd2.Fields("importodepositi").Value) Then
                    Ricevuto_locale = Ricevuto_locale + rrcd2.Fields("importodepositi").Value
                End If
                If Not IsNt(rrcd2.Fields("importoprelievi").Value) Then
                    Pagato_locale = Pagato_locale + rrcd2.Fields("importoprelievi").Value
                End If
            End If
            rrcd2.Close()

            Saldo_euro = Ricevuto_euro - Pagato_euro
            Saldo_locale = Ricevuto_locale - Pagato_locale

            s_euro.Text = FormatNumber(Saldo_euro, 2)
            s_locale.Text = FormatNumber(Saldo_locale, 2)
        End If

    End Sub



    Private Sub Command7_Click(eventSender As Object, eventArgs As EventArgs) Handles Command7.Click
        ' The filter fields go back to 0 or an empty string, the same values the Delete handlers
        ' set. P_BadgeOri and N_Badge are cleared along with P_Badge, so no badge value survives
        ' the reset.
        If MsgBox(S_RemoveFilter(), MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.Yes Then

            C_Progetto = 0
            C_Sede = 0
            C_Valuta = 0
            C_Conto = 0
            C_Contatto = 0
            P_Badge = ""
            P_BadgeOri = ""
            N_Badge = ""
            C_SedeAmm = 0
            C_tipo = 0
            Europrelievi.Text = ""
            VisualizzaFiltri()
        End If

    End Sub


    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        ' SelectedValue is Nothing when no list item was committed, and then the previous
        ' C_Progetto stays.
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Progetto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        DCValute.Focus()
    End Sub

    Private Sub DataCombo1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Character code 13 is Enter.
        If Asc(e.KeyChar) = 13 Then
            DCValute.Focus()
        End If

    End Sub

    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Sede = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        DataCombo4.Focus()
    End Sub

    ''' <summary>
    ''' Despite its name, this runs when Command2 gains focus, which DataCombo2_KeyPress causes on
    ''' Enter or Tab. The combo text is then set from CaricaValore for the current C_Sede and fully
    ''' selected.
    ''' </summary>
    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles Command2.Enter
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        With DataCombo2
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo2_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Command2.Focus()

        End If
    End Sub

    Private Sub DataCombo2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        ' Only the stored key is reset; the combo's text is left to the control.
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = False Then
            C_Sede = 0

        End If
    End Sub

    Private Sub DataCombo4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' C_SedeAmm is not used by Calcola_totaliCB. Ridimensiona runs here and again on Enter or
        ' Tab.
        C_SedeAmm = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        Ridimensiona()

    End Sub

    Private Sub DataCombo4_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo4.Enter
        With DataCombo4
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataCombo4_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Ridimensiona()

        End If
    End Sub

    Private Sub DataCombo4_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo4.KeyUp
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = False Then
            C_SedeAmm = 0

        End If
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' Errors from converting SelectedValue or from F_Badge do not stop focus moving to
        ' DataCombo1.
        On Error Resume Next
        C_Contatto = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        P_Badge = F_Badge(C_Contatto)
        DataCombo1.Focus()

    End Sub

    Private Sub DataCombo3_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo3.Enter
        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo3_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' On Enter the badge is recomputed from the current contact. If IsNt holds for the
            ' contact or the combo, both are cleared, so P_Badge never keeps the badge of a
            ' contact that is no longer chosen.
            If IsNt(C_Contatto) = False And IsNt(DataCombo3) = False Then
                P_Badge = F_Badge(C_Contatto)
            Else
                C_Contatto = 0
                P_Badge = ""
            End If
            DataCombo1.Focus()
        End If

    End Sub

    Private Sub DataCombo3_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo3.KeyUp
        ' Delete clears both the contact and the badge that Calcola_totaliCB filters on.
        If eventArgs.Shift = False And eventArgs.KeyCode = Keys.Delete Then
            C_Contatto = 0
            P_Badge = ""

        End If
        ' F8 without Shift calls CaricaBadge.
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = False Then

            CaricaBadge()
        End If
    End Sub


    ''' <summary>True when a date box holds text that is not a date; the balance boxes are then
    ''' emptied.</summary>
    Private Function DataIlleggibile() As Boolean
        ' A box for which IsNt holds is not checked, so only filled boxes must pass IsDate.
        ' Emptying the balance boxes replaces the 0.00 the callers set, so no balance is
        ' displayed.
        If (IsNt(DataInizio.Text) = False And Not IsDate(DataInizio.Text)) Or (IsNt(DataFine.Text) = False And Not IsDate(DataFine.Text)) Then
            s_euro.Text = ""
            s_locale.Text = ""
            Return True
        End If
        Return False
    End Function

End Class
