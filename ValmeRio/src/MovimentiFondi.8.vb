' Builds a summary query that totals ledger movements by project and report account, runs it, and
' shows the result in DataGridCBL4. The method puts the query text together in the shared SQL
' variable in this order: a fixed SELECT with joins, then a bracketed group of account
' alternatives chosen by checkboxes and joined by Or, then And filters taken from the project,
' site, currency, date, amount and text fields. A UNION row of project charges is added when
' CheckCBL68 is ticked. PosL marks where the filter text begins, and every InStr search starts
' there, so only the filter text decides whether a clause opens a group or is joined to the one
' before it. The query runs on the connection opened by Apri_Cs and is loaded into Elenco4. That
' table is bound to the grid, the connection is closed by Cs_close, and then the grid is formatted
' and Calcola_totaliCBL is called.
Partial Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. Every input comes from form controls and shared values (C_Progetto,
    ''' C_SedeComp, C_SedeAmm, C_Valuta, PosDgv1, PosStart1), and the result is left in Elenco4 and
    ''' the grid.
    ''' </summary>
    Private Sub RidimensionaCBLGroupA()
        On Error Resume Next
        ' This GoTo replaces the Resume Next set on the line before, so any failure while building
        ' or running the query jumps to errore.
        On Error GoTo errore
        ' SQL is rebuilt from scratch here. For each project and account group, Euro is deposits
        ' minus withdrawals and Report is DareRendiconto minus AvereRendiconto.
        SQL = "SELECT "
        SQL = SQL & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        SQL = SQL & vbCrLf & " C.contoreport,"
        SQL = SQL & vbCrLf & " C.Nomeconto,"
        SQL = SQL & vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro"
        SQL = SQL & vbCrLf & ", sum(P.DareRendiconto-P.AvereRendiconto) as Report"
        SQL = SQL & vbCrLf & " FROM " & NomeContabilità & "  AS P"
        SQL = SQL & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        ' This is a LEFT JOIN, so entries with no report project are kept and are grouped under an
        ' empty project title.
        SQL = SQL & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        SQL = SQL & vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"

        ' PosL is the length before " WHERE " is appended. Searches that start here never see the
        ' SELECT text, for example the "(" in sum(.
        PosL = Len(SQL)

        SQL = SQL & vbCrLf & " WHERE "
        ' Primo starts at 0, which means the next clause opens a group with " (". Once a search
        ' finds earlier filter text, Primo becomes -1 (join the clause with Or or and) and is
        ' never reset.
        Dim Primo As Double = 0

        'INCLUDO // ESCLUDO PROGETTO DI FINANZIAMENTO
        If CheckCBL70.CheckState <> CheckState.Checked Or CheckCBL74.CheckState = CheckState.Checked Then
            ' The account alternatives are built only when CheckCBL70 is clear or CheckCBL74 is
            ' ticked. Otherwise the Else branch restricts the rows directly to the report project.
            For i = 0 To 44
                ' CaricaCBLFiltri is called with PosL and each index from 0 to 44 in turn. Any
                ' text it adds is seen by the searches below.
                CaricaCBLFiltri(PosL, i)
            Next

            If CheckCBL69.CheckState = CheckState.Checked Then

                If InStr(PosL, SQL, "P.IDConto =", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "P.IDConto =", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "Or", vbTextCompare) > 0 Then Primo = -1

                Select Case Primo
                    Case -1
                        SQL = SQL & vbCrLf & " Or"
                    Case Else
                        SQL = SQL & vbCrLf & " ("
                End Select

                SQL = SQL & vbCrLf & "  ("
                SQL = SQL & vbCrLf & " idmastro = 1"
                SQL = SQL & vbCrLf & ")"
            End If

            If CheckCBL76.CheckState = CheckState.Checked Then

                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "P.IDConto =", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "Or", vbTextCompare) > 0 Then Primo = -1

                Select Case Primo
                    Case -1
                        SQL = SQL & vbCrLf & " Or"
                    Case Else
                        SQL = SQL & vbCrLf & " ("
                End Select

                SQL = SQL & vbCrLf & "  ("
                ' The inner Or stays inside its own brackets, so it cannot escape the And filters
                ' added later.
                SQL = SQL & vbCrLf & " (C.idgruppi like 'C.IV.2%' or C.idgruppi like 'C.IV.3%') and idmastro = 3 "
                SQL = SQL & vbCrLf & ")"
            End If

            If CheckCBL75.CheckState = CheckState.Checked Then

                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "P.IDConto =", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "Or", vbTextCompare) > 0 Then Primo = -1

                Select Case Primo
                    Case -1
                        SQL = SQL & vbCrLf & " Or"
                    Case Else
                        SQL = SQL & vbCrLf & " ("
                End Select

                SQL = SQL & vbCrLf & "  ("
                SQL = SQL & vbCrLf & " C.idgruppi like 'C.IV.1%'  and idmastro = 3 "
                SQL = SQL & vbCrLf & ")"
            End If

            '####################################################
            If CheckCBL74.CheckState = CheckState.Checked Then


                If InStr(PosL, SQL, "P.IDConto =", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "Or", vbTextCompare) > 0 Then Primo = -1
                If InStr(PosL, SQL, "(", vbTextCompare) > 0 Then Primo = -1


                Select Case Primo
                    Case -1
                        SQL = SQL & vbCrLf & " Or"
                    Case Else
                        SQL = SQL & vbCrLf & " ("
                End Select

                ' Keeps entries on the F_ContoInvii account only when their transaction, in the
                ' same idsede, appears in none of the three transaction-number columns of
                ' partitadoppiacollegate.
                SQL = SQL & vbCrLf & " (P.idconto = " & F_ContoInvii()
                SQL = SQL & vbCrLf & " and not exists (select PP.numerotransazione from partitadoppiacollegate PP  "
                SQL = SQL & vbCrLf & " where (pp.numerotransazione = p.numerotransazione"
                SQL = SQL & vbCrLf & " or pp.numerotransazione1 = p.numerotransazione"
                SQL = SQL & vbCrLf & " or pp.numerotransazione2 = p.numerotransazione"
                SQL = SQL & vbCrLf & ") and (pp.idsede = p.idsede)"
                SQL = SQL & vbCrLf & ")"

                ' When F_ContoTransfers gives a value, transactions that touch the transfers
                ' account or a transitory account in the same site are also dropped. Each
                ' transitory id is added only if it is set.
                If Not IsNt(F_ContoTransfers()) Then
                    SQL = SQL & vbCrLf & " and not exists (select PPP.idconto from partitadoppia PPP  "
                    SQL = SQL & vbCrLf & " where ppp.numerotransazione = p.numerotransazione"
                    SQL = SQL & vbCrLf & " and ppp.idsede = p.idsede"
                    SQL = SQL & vbCrLf & " and ("

                    If Not IsNt(F_ContoTransfers()) Then
                        ' This repeats the outer test, so the list inside the brackets always
                        ' starts with an account test and never with "or".
                        SQL = SQL & vbCrLf & "  PPP.idconto= " & F_ContoTransfers()
                    End If
                    If Not IsNt(F_IdContoTransitorio()) Then
                        SQL = SQL & vbCrLf & " or PPP.idconto= " & F_IdContoTransitorio()
                    End If
                    If Not IsNt(F_IdContoTransitorioE()) Then
                        SQL = SQL & vbCrLf & " or PPP.idconto= " & F_IdContoTransitorioE()
                    End If

                    SQL = SQL & vbCrLf & ")"
                    SQL = SQL & vbCrLf & ")"
                End If

                ' Closes the bracket opened at the start of the CheckCBL74 alternative.
                SQL = SQL & vbCrLf & ")"

            End If

        Else
            SQL = SQL & vbCrLf & " ("
            SQL = SQL & vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
        End If

        ' Closes the group opened by the first alternative or by the Else branch, so the Or
        ' alternatives form one unit before the And filters.
        SQL = SQL & vbCrLf & " )"

        If CheckCBL1_45.CheckState = CheckState.Checked Then

            ' " WHERE " is always appended after PosL, so this search always succeeds and every
            ' filter from here on is joined with and.
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"
                Case Else
                    SQL = SQL & vbCrLf & " WHERE "
            End Select
            ' Drops whole transactions (matched on numerotransazione and idsede) that have any
            ' entry on the opening account or on either closing account.
            SQL = SQL & vbCrLf & " (NOT EXISTS"
            SQL = SQL & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            SQL = SQL & vbCrLf & "  WHERE"
            SQL = SQL & vbCrLf & " (B.numerotransazione = P.numerotransazione"
            SQL = SQL & vbCrLf & " and B.idsede = P.idsede)"
            SQL = SQL & vbCrLf & " and ("
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
            SQL = SQL & vbCrLf & " or"
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SQL = SQL & vbCrLf & " or"
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SQL = SQL & vbCrLf & "))) "
        End If

        ' Each optional selection adds one equality test. A value that IsNt treats as empty adds
        ' nothing, and a set value is concatenated into the text as it stands.
        If Not IsNt(C_Progetto) Then
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"

                Case Else
                    SQL = SQL & vbCrLf & " WHERE "

            End Select
            SQL = SQL & vbCrLf & " ("
            SQL = SQL & vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
            SQL = SQL & vbCrLf & ")"
        End If

        If Not IsNt(C_SedeComp) Then
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"

                Case Else
                    SQL = SQL & vbCrLf & " WHERE "

            End Select
            SQL = SQL & vbCrLf & " ("
            SQL = SQL & vbCrLf & " P.IDsedecompetenza = " & C_SedeComp
            SQL = SQL & vbCrLf & ")"
        End If

        If Not IsNt(C_SedeAmm) Then
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"

                Case Else
                    SQL = SQL & vbCrLf & " WHERE "

            End Select
            SQL = SQL & vbCrLf & " ("
            SQL = SQL & vbCrLf & " P.IDsedeamm = " & C_SedeAmm
            SQL = SQL & vbCrLf & ")"
        End If

        If Not IsNt(C_Valuta) Then
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"

                Case Else
                    SQL = SQL & vbCrLf & " WHERE "

            End Select
            SQL = SQL & vbCrLf & " ("
            SQL = SQL & vbCrLf & " P.IDValuta = " & C_Valuta
            SQL = SQL & vbCrLf & ")"
        End If

        ' With both dates set, rows of mastro 2 and 3 are taken cumulatively up to DataFine, while
        ' mastro 1 and 4 are taken only within DataInizio to DataFine.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Stringa = ""
            Select Case Primo
                Case -1
                    Stringa = Stringa & " and ("
                Case Else
                    Stringa = Stringa & " WHERE ("
            End Select

            ' If the start date is after F_DataBilancio and CheckCBL10 is clear, the cumulative
            ' part begins the day after that date instead of at the earliest entry.
            If DataInizio.Text > F_DataBilancio() And CheckCBL10.CheckState <> CheckState.Checked Then


                ' DateSerial normalises the overflowing day. For example, day 31 of a 31-day month
                ' plus one becomes day 1 of the next month, and after the last month it moves into
                ' the next year.
                Dim DataBilancio As Date = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)

                Stringa = Stringa & "  ((datatransazione between " & StringaData(DataBilancio) & " and  " & StringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) ) "
            Else
                Stringa = Stringa & "  ((datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) )  "
            End If

            ' Mastro 1 and 4 rows are limited to the entered period.
            Stringa = Stringa & " or ((datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  " & StringaData(CDate(DataFine.Text)) & ") and (c.idmastro = 1 or c.idmastro = 4)) "

            Stringa = Stringa & ")"


            ' Stringa has no leading line break, so it continues on the same line as the last
            ' clause.
            SQL = SQL & Stringa

        Else

            ' With only an end date, a single range applies to all accounts, using the same
            ' balance-date rule.
            If Not IsNt(DataFine.Text) Then
                If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
                Select Case Primo
                    Case -1
                        SQL = SQL & vbCrLf & " and"
                    Case Else
                        SQL = SQL & vbCrLf & " WHERE "
                End Select
                If DataFine.Text > F_DataBilancio() And CheckCBL10.CheckState <> CheckState.Checked Then


                    Dim DataBilancio As Date = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)

                    SQL = SQL & vbCrLf & "  (datatransazione between " & StringaData(DataBilancio) & " and  " & StringaData(CDate(DataFine.Text)) & ") "
                Else
                    SQL = SQL & vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
                End If
            End If

        End If

        If Not IsNt(Europrelievi.Text) Then
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"
                Case Else
                    SQL = SQL & vbCrLf & " WHERE "
            End Select
            ' For example, a value read as 12.5 gives SVal 1250. The entry is selected when any
            ' one of the four euro or original-currency deposit or withdrawal columns, each times
            ' 100, equals it. Text that CDbl cannot read jumps to errore.
            SVal = ((CDbl(Europrelievi.Text) + 0) * 100)

            SQL = SQL & vbCrLf & "  (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & vbNullString & ""
            SQL = SQL & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If

        If Not IsNt(Text1.Text) Then
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
            Select Case Primo
                Case -1
                    SQL = SQL & vbCrLf & " and"
                Case Else
                    SQL = SQL & vbCrLf & " WHERE "
            End Select
            ' Matches the text anywhere in the description or Ref_Nr. Single quotes are doubled so
            ' the typed text stays inside the string literal.
            SQL = SQL & vbCrLf & "  (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
        End If

        ' Groups by exactly the three non-aggregated columns of the SELECT.
        SQL = SQL & vbCrLf & " GROUP BY "
        SQL = SQL & vbCrLf & " C.contoreport,"
        SQL = SQL & vbCrLf & " C.Nomeconto,"
        SQL = SQL & vbCrLf & " Progetti.TitoloBreve"

        If CheckCBL68.CheckState = CheckState.Checked Then

            ' The added row per project uses the fixed labels 'ZZ Oneri' and 'Oneri Progetto' in
            ' place of account columns.
            SQL = SQL & vbCrLf & " UNION "
            SQL = SQL & vbCrLf & "  SELECT"
            SQL = SQL & vbCrLf & " Progetti.TitoloBreve as Progetto,"
            SQL = SQL & vbCrLf & " 'ZZ Oneri' as contoreport,"
            SQL = SQL & vbCrLf & " 'Oneri Progetto' as Nomeconto,"
            SQL = SQL & vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro"
            SQL = SQL & vbCrLf & ", sum(P.DareRendiconto-P.AvereRendiconto) as Report"
            SQL = SQL & vbCrLf & " FROM " & NomeContabilità & "  AS P"
            SQL = SQL & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
            SQL = SQL & vbCrLf & " INNER JOIN conti  ON P.Idconto = conti.idconto"
            ' This part joins on P.idprogetto, not the idprogettorendiconto column used above.
            ' Because it is an INNER JOIN, entries without a project are left out.
            SQL = SQL & vbCrLf & " INNER JOIN Progetti  ON P.idprogetto = Progetti.ID"

            If Not IsNt(C_Progetto) Then
                SQL = SQL & vbCrLf & " where ("
                SQL = SQL & vbCrLf & " P.IDprogetto = " & C_Progetto
                SQL = SQL & vbCrLf & ")"
            End If

            ' Primo is already -1 by this point, so the mastro 4 test is appended with and.
            If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
                Select Case Primo
                    Case -1
                    SQL = SQL & vbCrLf & " and conti.idmastro = 4"

                Case Else
                    SQL = SQL & vbCrLf & " WHERE conti.idmastro = 4"
                End Select

                ' These dates use no balance-date split. Both dates give a between range, a start
                ' date alone gives >=, and an end date alone gives a strict upper bound.
                If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

                    If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
                    Select Case Primo
                        Case -1
                            SQL = SQL & vbCrLf & " and"
                        Case Else
                            SQL = SQL & vbCrLf & " WHERE "
                    End Select
                SQL = SQL & vbCrLf & "  (datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  " & StringaData(CDate(DataFine.Text)) & ") "
                Else
                    If Not IsNt(DataInizio.Text) Then

                        If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
                        Select Case Primo
                            Case -1
                                SQL = SQL & vbCrLf & " and"
                            Case Else
                                SQL = SQL & vbCrLf & " WHERE "
                        End Select
                    SQL = SQL & vbCrLf & "  (datatransazione >= " & StringaData(CDate(DataInizio.Text)) & ") "
                Else
                    If Not IsNt(DataFine.Text) Then
                        If InStr(PosL, SQL, "WHERE", vbTextCompare) > 0 Then Primo = -1
                            Select Case Primo
                                Case -1
                                SQL = SQL & vbCrLf & " and"
                                Case Else
                                SQL = SQL & vbCrLf & " WHERE "
                            End Select
                        SQL = SQL & vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "

                    End If
                End If
                End If

            ' Grouping by project alone is enough, because the other two text columns are
            ' constants.
            SQL = SQL & vbCrLf & " GROUP BY "
            SQL = SQL & vbCrLf & " Progetti.TitoloBreve"

        End If


        ' In a UNION this ORDER BY sorts the combined rows, not only the first SELECT.
        SQL = SQL & vbCrLf & " ORDER BY "
        SQL = SQL & vbCrLf & " Progetti.TitoloBreve,"
        SQL = SQL & vbCrLf & " C.contoreport,"
        SQL = SQL & vbCrLf & " C.Nomeconto"

        DataGridCBL4.Visible = True

        Dim CsAperta As Boolean = False
        Apri_Cs()
        Elenco4 = New DataTable

        ' cs is opened by Apri_Cs just above. It is closed by Cs_close after the grid has
        ' been bound, or in errore if the query fails first.
        Command04 = cs.CreateCommand
        ' CsAperta becomes true only once Command04 exists, so errore calls Cs_close only when
        ' both the connection and the command are there.
        CsAperta = True
        Command04.CommandText = SQL

        ' Keeps the exact query text that was run in StringaExportDataGrid4.
        StringaExportDataGrid4 = Command04.CommandText
        Elenco4.Clear()
        ' All rows are read into Elenco4 here. The grid is bound to this table, so the connection
        ' can be closed afterwards.
        Elenco4.Load(Command04.ExecuteReader())
        Command04.Dispose()

        DataGridCBL4.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource(Elenco4, Nothing)
        DataGridCBL4.ReadOnly = False

        DataGridCBL4.DataSource = bindingSource1

        If DataGridCBL4.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGridCBL4.Columns
                ' Wraps each existing header in an auto-filter header cell and sets a 10.2-pixel
                ' font on the cells.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGridCBL4.AutoResizeColumns()
        DataGridCBL4.AutoResizeRows()
        Cs_close(cs, Command04)
        CsAperta = False

        DataGridCBL4.Refresh()
        DataGridCBL4.ReadOnly = True

        ' Resume Next replaces the errore handler. From here on, a missing column or row index
        ' just leaves that setting undone.
        On Error Resume Next
        For i = 0 To DataGridCBL4.Columns.Count - 1
            DataGridCBL4.Columns(i).ReadOnly = True
        Next


        ' Column positions follow the SELECT: 0 Progetto, 1 contoreport, 2 Nomeconto, 3 Euro, 4
        ' Report.
        DataGridCBL4.Columns(0).Width = 180
        DataGridCBL4.Columns(1).Visible = True
        DataGridCBL4.Columns(2).Visible = True
        DataGridCBL4.Columns(1).Width = 85
        DataGridCBL4.Columns(2).Width = 220
        DataGridCBL4.Columns(3).Width = 120

        ' This loop overrides the width of 120 just given to column 3. With the format, 1234.5
        ' shows as 1,234.50, using the current culture's separators.
        For i = 3 To 4

            DataGridCBL4.Columns(i).DefaultCellStyle.Format = ("#,##0.00")

            DataGridCBL4.Columns(i).Width = 95


            DataGridCBL4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        On Error Resume Next
        ' Clears the default selection, then restores the previous scroll position and selected
        ' row when PosDgv1 is set. An empty grid or an out-of-range index is skipped.
        DataGridCBL4.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGridCBL4.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridCBL4.Rows(DataGridCBL4.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCBL4.Rows(0).Selected = False
            DataGridCBL4.Rows(PosDgv1).Selected = True
        End If

        Call Calcola_totaliCBL()
        Exit Sub
errore:
        ' Shows the error, then closes the connection only if it was opened.
        MsgBox(Err.Description)
        If CsAperta Then Cs_close(cs, Command04)
    End Sub

End Class
