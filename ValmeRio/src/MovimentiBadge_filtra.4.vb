' Works out badge account balances for a filter form and lets the user correct or tick
' transactions in its grid. Calcola_totaliSaldi and Calcola_totaliBiB1 each build one aggregate
' SQL query over partitadoppia from the form's filter controls and shared filter values, open it
' in rrcd2 on cn, and show deposits minus withdrawals in euro and local currency in s_euro and
' s_locale. Both reset the shared Ricevuto, Pagato and Saldo fields before summing, so a previous
' run's totals never carry over. The grid handlers write the Spunta tick straight to the table
' named by NomeContabilità, or hand the double-clicked transaction to Correggi_Contabilità through
' N_transizione and Sede_Passaggio.
Imports ADODB

Partial Friend Class MovimentiBadge_filtra
	Inherits System.Windows.Forms.Form

    Private Sub Calcola_totaliSaldi()
        On Error GoTo ErrSaldi
        ' Both labels are set to 0.00 before asking the user, so answering No or having an empty
        ' grid leaves zeros rather than an old balance.
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)

        If MsgBox(S_AskBalances, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNt(DataGridSaldi.Rows.Count) Then Exit Sub


        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0
        Saldo_euro = 0
        Saldo_locale = 0

        ' The joins with contatti and tipoanagrafica keep only movements whose badge matches a
        ' contact with a registry type, and the WHERE clause drops rows with no badge. Every later
        ' filter is added as an "and" condition after this WHERE.
        sql = " SELECT  "
        sql = sql & vbCrLf & "  sum(P.ImportoDepositi) as ImportoDepositi, "
        sql = sql & vbCrLf & "  sum(P.ImportoPrelievi) as importoprelievi,"
        sql = sql & vbCrLf & "  sum( P.EuroDepositi) as Eurodepositi,"
        sql = sql & vbCrLf & "  sum( P.EuroPrelievi) as Europrelievi"
        sql = sql & vbCrLf & "  FROM partitadoppia as P "
        sql = sql & vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = p.IdConto "
        sql = sql & vbCrLf & "  INNER JOIN contatti "
        sql = sql & vbCrLf & "  ON  P.badge = contatti.badge "

        sql = sql & vbCrLf & "  INNER JOIN tipoanagrafica "
        sql = sql & vbCrLf & "  ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "
        sql = sql & vbCrLf & "  where not P.badge is null"


        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  and  IDprogettorendiconto =  " & C_Progetto

        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & " ) "
        End If
        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  (  "
            sql = sql & vbCrLf & "  P.idsedeamm = " & C_SedeAmm
            sql = sql & vbCrLf & " ) "
        End If
        ' Check2 chooses which date column is filtered: datatransazione when ticked, DataReport
        ' otherwise. With both dates the range uses BETWEEN. With only an end date the condition
        ' is "<" against MinoreStringaData. With only a start date it is ">" against
        ' MaggioreStringaData.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then


            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & "  and datatransazione between "
            Else
                sql = sql & vbCrLf & "  and DataReport between "
            End If
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & "  and " & StringaData(CDate(DataFine.Text))
        Else


            'Data Fine
            If Not IsNt(DataFine.Text) Then
                sql = sql & vbCrLf & "  and "
                If Check2.CheckState = 1 Then
                    sql = sql & vbCrLf & "  datatransazione  "
                Else

                    sql = sql & vbCrLf & "  DataReport  "
                End If
                sql = sql & vbCrLf & " < " & MinoreStringaData(CDate(DataFine.Text))


            'Data Inizio
            ElseIf Not IsNt(DataInizio.Text) Then
                sql = sql & vbCrLf & "  and "
                If Check2.CheckState = 1 Then
                    sql = sql & vbCrLf & "  datatransazione  "
                Else

                    sql = sql & vbCrLf & "  DataReport  "
                End If
                sql = sql & vbCrLf & "   > " & MaggioreStringaData(CDate(DataInizio.Text))
            End If
        End If
        If Not IsNt(C_tipo) Then
            sql = sql & vbCrLf & "   And contatti.IdTipoAnagrafica = " & C_tipo
        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "   And  P.idValuta = " & C_Valuta
        End If

        ' With Check9 ticked, HAVING keeps the single sum row only when the net euro amount is not
        ' zero. If it is zero the query returns no row, EOF is true, and both balances stay 0.00.
        If Check9.CheckState = 1 Then
            sql = sql & vbCrLf & "  having SUM(P.EuroDepositi - P.EuroPrelievi)  <0 or SUM(P.EuroDepositi - P.EuroPrelievi)> 0 "
        End If
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' SUM yields NULL when no movement matches. Each NULL field is skipped, so that side of
        ' the balance stays at 0.
        If Not rrcd2.EOF Then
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
        ' The balance is received minus paid in each currency. For example, euro deposits of
        ' 1500.00 and withdrawals of 400.25 give a Saldo_euro of 1099.75, shown with two decimals.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale
        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        Exit Sub
ErrSaldi:
        ' The handler closes rrcd2 only if it is still open, so the next Open on the shared
        ' recordset does not fail. It then blanks both labels, so no partial total is displayed.
        If rrcd2.State <> ObjectStateEnum.adStateClosed Then rrcd2.Close()
        s_euro.Text = ""
        s_locale.Text = ""
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub
    Private Sub Calcola_totaliBiB1()
        ' With Resume Next, a failing statement is passed over and the method carries on. If the
        ' query fails, the labels keep the 0.00 set just below.
        On Error Resume Next
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)

        If MsgBox(S_AskBalances, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNt(DataGridSaldiBiB1.Rows.Count) Then Exit Sub

        ' A date that cannot be read would leave its condition out of the query, so no
        ' balance is shown instead.
        If DataIlleggibile() Then Exit Sub


        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0
        Saldo_euro = 0
        Saldo_locale = 0


        ' Unlike Calcola_totaliSaldi, this query reaches contibadge through conti and does not
        ' require a badge or contact. It is filtered only by Id_Progetto and the dates, always on
        ' datatransazione.
        sql = " SELECT  "
        sql = sql & vbCrLf & "  sum(P.ImportoDepositi) as ImportoDepositi, "
        sql = sql & vbCrLf & "  sum(P.ImportoPrelievi) as importoprelievi,"
        sql = sql & vbCrLf & "  sum( P.EuroDepositi) as Eurodepositi,"
        sql = sql & vbCrLf & "  sum( P.EuroPrelievi) as Europrelievi"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & "  partitadoppia P"
        sql = sql & vbCrLf & "  INNER JOIN conti ON P.IDConto = conti.IdConto "
        sql = sql & vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = conti.IdConto "
        sql = sql & vbCrLf & "  LEFT OUTER JOIN progetti ON P.IdProgettorendiconto = progetti.ID"
        ' The project filter is the only condition that can start the WHERE clause before the date
        ' conditions are added.
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If


        ' The three date branches test mutually exclusive combinations of DataInizio and DataFine,
        ' so at most one date condition is appended. Each branch checks whether "where" is already
        ' in the text: if it is, it joins its condition with " and "; if not, it writes " where "
        ' and jumps past the " and ".
        If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then


            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ok
            End If

            sql = sql & vbCrLf & " and "
ok:
            sql = sql & vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))

        End If
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then


            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ok1
            End If

            sql = sql & vbCrLf & " and "
ok1:
            sql = sql & vbCrLf & " datatransazione between " & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))


        End If

        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            ' Only an end date is given, so the start of the range is derived. When DataFine falls
            ' in a later year than F_DataBilancio, for example year N+1 against year N, the range
            ' starts at MinoreStringaData of F_DataBilancio. Otherwise it starts on 1 January of
            ' DataFine's year.
            If InStr(1, LCase(sql), "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "

                GoTo in3
            End If

            sql = sql & vbCrLf & " and "
in3:

            If Year(DataFine.Text) > Year(F_DataBilancio) Then

                sql = sql & vbCrLf & " (datatransazione between " & MinoreStringaData(CDate(F_DataBilancio))
                sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & " )"
            Else
                sql = sql & vbCrLf & " (datatransazione between " & StringaData(DateSerial(Year(DataFine.Text), 1, 1))
                sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & " )"
            End If


        End If

        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The handling is the same as in Calcola_totaliSaldi: NULL sums count as zero, and the
        ' balance is deposits minus withdrawals in each currency.
        If Not rrcd2.EOF Then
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
    End Sub

    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        ' Only clicks in the column named "spunta", compared case-insensitively, are handled.
        ' Clicks anywhere else in the grid do nothing.
        Dim nomecella As String = DataGrid1.Columns(e.ColumnIndex).Name
        If LCase(nomecella) <> "spunta" Then Exit Sub
        ' ControllaCheckCell supplies the value written to Spunta for the current row's
        ' idtransazione in the table named by NomeContabilità.
        Dim tmp As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        ' The first visible row and the current row are stored in PosStartR and PosDgvR before the
        ' update and before Ridimensiona runs.
        PosStartR = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgvR = DataGrid1.CurrentRow.Index
        sql = "update " & NomeContabilità & " set Spunta=" & tmp
        sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        EseguiSqlComm(sql)
        Ridimensiona()
    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick
        ' Corrections are only allowed when the grid shows the partitadoppia table. For any other
        ' table the user gets S_WarnNonCorrTempPD and nothing is opened.
        If LCase(NomeContabilità) <> "partitadoppia" Then
            MsgBox(S_WarnNonCorrTempPD)
            Exit Sub
        End If
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStartR = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgvR = DataGrid1.CurrentRow.Index

        Dim sql As Object
        Dim rc As New ADODB.Recordset
        If Not IsNt(DataGrid1.Rows.Count) Then
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub

            On Error Resume Next

            ' Loads every row that shares the clicked transaction number and site, meaning all the
            ' lines of one transaction. The number and site are also kept in N_transizione and
            ' Sede_Passaggio.
            sql = "SELECT * FROM " & NomeContabilità & " WHERE NumeroTransazione = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value & " And idsede = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value)
            rc.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Dim Importo_deposito, importo_prelievo, Euro_deposito, Euro_prelievo As Decimal

            If rc.EOF Then
                rc.Close()
                Exit Sub
            End If
            Do While rc.EOF = False

                ' Rows whose number differs from the grid value, formatted by FormatNumber with
                ' default digits, are skipped.
                If rc.Fields("numerotransazione").Value <> FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value, -1) Then
                    GoTo Salta
                End If
                ' Amount fields that are not numeric are set to 0 in the open recordset before
                ' being added, so the sums do not fail on empty values.
                If Not IsNumeric(rc.Fields("importodepositi").Value) Then
                    rc.Fields("importodepositi").Value = 0
                End If
                If Not IsNumeric(rc.Fields("importoprelievi").Value) Then
                    rc.Fields("importoprelievi").Value = 0
                End If
                If Not IsNumeric(rc.Fields("eurodepositi").Value) Then
                    rc.Fields("eurodepositi").Value = 0
                End If
                If Not IsNumeric(rc.Fields("europrelievi").Value) Then
                    rc.Fields("europrelievi").Value = 0
                End If


                Importo_deposito = Importo_deposito + rc.Fields("importodepositi").Value
                importo_prelievo = importo_prelievo + rc.Fields("importoprelievi").Value
                Euro_deposito = Euro_deposito + rc.Fields("eurodepositi").Value
                Euro_prelievo = Euro_prelievo + rc.Fields("europrelievi").Value

Salta:
                rc.MoveNext()
            Loop
            rc.Close()


            ' Four date checks run in turn: ControllaDate, DataDefinitivaLeggi,
            ' DataDefinitivaProgetto for the row's project, and DataDefinitivaProgetto with a
            ' fixed id. The first one that fails shows S_WrongDate and stops before any correction
            ' starts.
            If Not ControllaDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Exit Sub
            End If
            If Not DataDefinitivaLeggi(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Exit Sub
            End If

            If Not DataDefinitivaProgetto(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Exit Sub
            End If


            If Not DataDefinitivaProgetto(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value, 10000001) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Exit Sub
            End If


            ' Transaction number and site are copied again because Correggi_Contabilità reads them
            ' from these shared fields.
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            ' Only rows with an empty SezIva cell go on to Correggi_Contabilità. For other rows
            ' the double-click ends here without any message.
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value) Then
                Close_rrcd()
                Me.Cursor = Cursors.AppStarting
                ' Errore is cleared first, so its value afterwards reflects only this
                ' Correggi_Contabilità run. The form is hidden only when that run leaves Errore
                ' False.
                Errore = False
                Correggi_Contabilità()


                Me.Cursor = Cursors.Default


                If Errore Then
                    Exit Sub
                Else
                    Me.Hide()

                End If

            End If
        End If

    End Sub
End Class
