' Builds a per-project balance query over the ledger table named by NomeContabilità, runs it and
' shows the result in DataGridCBL4. The WHERE clause is built in two stages: first an Or-joined
' group of account selections (from CaricaCBLFiltri and several check boxes) or a plain project
' filter, then And-joined filters for closing entries, project, sedes, currency, dates, amount and
' text. An optional UNION adds a second row set per project for accounts with idmastro 4. After
' loading, the grid is formatted, its previous scroll position and selection are restored, and
' Calcola_totaliCBL is called. The method works on sql, PosL, Stringa, SVal, cs and Command04,
' which are declared outside it and shared with the form's other code.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Windows.Forms.ListBox

#End Region

Partial Class MovimentiFondi
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni"

#End Region

#Region "Subroutines"

    ''' <summary>
    ''' Each result row is one project title. Euro is the sum of euro deposits minus withdrawals,
    ''' and Report is the sum of DareRendiconto minus AvereRendiconto. contoreport and Nomeconto are
    ''' empty placeholders so the rows line up column for column with the optional UNION branch.
    ''' </summary>
    Sub RidimensionaCBLSaldoPr()

        On Error Resume Next

        ' From here any run-time error jumps to MyError, which shows the error text and ends the
        ' method.
        On Error GoTo MyError

        ' sql is rebuilt from scratch on each call, so filters from an earlier call never carry
        ' over.
        sql = "SELECT "

        sql += vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql += vbCrLf & " '' as contoreport,"
        sql += vbCrLf & " '' AS Nomeconto,"
        sql += vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro"
        sql += vbCrLf & ", sum(P.DareRendiconto-P.AvereRendiconto) as Report"

        sql += vbCrLf & " FROM " & NomeContabilità & "  AS P"

        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        ' Projects are matched on idprogettorendiconto, so a row counts for its reporting project;
        ' the UNION branch below joins on idprogetto instead.
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"

        sql += vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"

        ' PosL marks where the WHERE part starts, so the InStr checks below inspect only the
        ' conditions. Without it, the "(" in sum( and the "or" inside contoreport and Report would
        ' always be found, because vbTextCompare ignores case. The first group would then start
        ' with Or instead of an opening parenthesis.
        PosL = Len(sql)
        sql += vbCrLf & " WHERE "


        ' LISTINO

        Dim M As Double = 0
        ' M becomes -1 once any marker is found and is never reset, so every later test keeps
        ' choosing the joining branch. The account groups are built unless CheckCBL70 is checked
        ' without CheckCBL74; in that case the Else branch limits rows to C_Progetto only.
        If Not (CheckCBL70.CheckState = CheckState.Checked) Or CheckCBL74.CheckState = CheckState.Checked Then

            ' CaricaCBLFiltri is called once for each index 0 through 44 with the same PosL. Any
            ' "P.IDConto =", "(" or "Or" found after PosL, whatever added it, counts below as an
            ' already open group.
            For i = 0 To 44

                CaricaCBLFiltri(PosL, i)

            Next


            ' CheckCBL69 adds every account with idmastro 1.
            If CheckCBL69.CheckState = CheckState.Checked Then

                If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then M = -1

                ' With M = -1 the group is joined with Or inside the outer parenthesis that is
                ' already open. Otherwise this group opens the outer parenthesis, which the " )"
                ' after the branch closes. Each group also gets its own inner parentheses, so its
                ' internal and binds before the Or.
                Select Case M
                    Case Is = -1
                        sql += vbCrLf & " Or"
                    Case Else
                        sql += vbCrLf & " ("

                End Select
                sql += vbCrLf & "  ("


                sql += vbCrLf & " idmastro = 1"

                sql += vbCrLf & ")"

            End If

            ' Crediti Esercizio Precedente
            If CheckCBL76.CheckState = CheckState.Checked Then

                ' CheckCBL76 adds idmastro 3 accounts whose idgruppi starts with C.IV.2 or C.IV.3,
                ' using the same open-or-join choice.
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then M = -1


                Select Case M
                    Case Is = -1
                        sql += vbCrLf & " Or"
                    Case Else
                        sql += vbCrLf & " ("

                End Select
                sql += vbCrLf & "  ("

                'classificazione Crediti
                sql += vbCrLf & " (C.idgruppi like 'C.IV.2%' or C.idgruppi like 'C.IV.3%') and idmastro = 3 "

                sql += vbCrLf & ")"


            End If

            ' Crediti Esercizio Attuale

            If CheckCBL75.CheckState = CheckState.Checked Then
                ' CheckCBL75 does the same for idgruppi starting with C.IV.1. For example, with 76
                ' and 75 checked and no marker from CaricaCBLFiltri, the 76 group opens "(". That
                ' "(" sets M to -1 here, so this group is joined with Or.
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then M = -1


                Select Case M
                    Case Is = -1
                        sql += vbCrLf & " Or"
                    Case Else
                        sql += vbCrLf & " ("

                End Select
                sql += vbCrLf & "  ("

                'classificazione Crediti
                sql += vbCrLf & " C.idgruppi like 'C.IV.1%'  and idmastro = 3 "

                sql += vbCrLf & ")"

            End If

            ' Invii non imputati

            If CheckCBL74.CheckState = CheckState.Checked Then

                ' CheckCBL74 selects rows on the account returned by F_ContoInvii that are not
                ' tied to other transactions.
                If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then M = -1
                If InStr(PosL, sql, "(", vbTextCompare) > 0 Then M = -1

                Select Case M
                    Case Is = -1
                        sql += vbCrLf & " Or"
                    Case Else
                        sql += vbCrLf & " ("

                End Select

                sql += vbCrLf & " (P.idconto = " & F_ContoInvii()


                ' A row is excluded when partitadoppiacollegate has a record at the same idsede
                ' whose numerotransazione, numerotransazione1 or numerotransazione2 equals the
                ' row's transaction number.
                sql += vbCrLf & " and not exists (select PP.numerotransazione from partitadoppiacollegate PP  "
                sql += vbCrLf & " where (pp.numerotransazione = p.numerotransazione"
                sql += vbCrLf & " or pp.numerotransazione1 = p.numerotransazione"
                sql += vbCrLf & " or pp.numerotransazione2 = p.numerotransazione"
                sql += vbCrLf & ") and (pp.idsede = p.idsede)"
                sql += vbCrLf & ")"
                ' When a transfers account is defined, the row is also excluded if its
                ' transaction, at the same idsede, has any leg on the transfers account or on
                ' either transitorio account that is defined.
                If Not IsNt(F_ContoTransfers) Then
                    sql += vbCrLf & " and not exists (select PPP.idconto from partitadoppia PPP  "
                    sql += vbCrLf & " where ppp.numerotransazione = p.numerotransazione"
                    sql += vbCrLf & " and ppp.idsede = p.idsede"
                    sql += vbCrLf & " and ("
                    If Not IsNt(F_ContoTransfers) Then
                        sql += vbCrLf & "  PPP.idconto= " & F_ContoTransfers()
                    End If

                    If Not IsNt(F_IdContoTransitorio) Then
                        ' The transfers account is written first, so each later term can start
                        ' with or.
                        sql += vbCrLf & " or PPP.idconto= " & F_IdContoTransitorio()
                    End If

                    If Not IsNt(F_IdContoTransitorioE) Then
                        sql += vbCrLf & " or PPP.idconto= " & F_IdContoTransitorioE()
                    End If
                    sql += vbCrLf & ")"
                    sql += vbCrLf & ")"
                End If
                ' Closes the parenthesis opened with P.idconto above.
                sql += vbCrLf & ")"
            End If



        Else
            ' Only the project filter applies in this branch; the matching close is the " )"
            ' below.
            sql += vbCrLf & " ("
            sql += vbCrLf & " P.IDprogettorendiconto = " & C_Progetto

        End If

        ' Closes the outer parenthesis opened by whichever branch ran.
        sql += vbCrLf & " )"

        ' 21

        If CheckCBL1_45.CheckState = CheckState.Checked Then

            ' The WHERE written after PosL is always found here, so M is -1 and this and every
            ' later filter is joined with and.
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            ' CheckCBL1_45 drops every transaction that, at the same idsede, has any leg on the
            ' accounts given by Id_contoApertura, Id_contoChiusuraP or Id_contoChiusuraE.
            sql += vbCrLf & " (NOT EXISTS"
            sql += vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql += vbCrLf & "  WHERE"
            sql += vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & " and B.idsede = P.idsede)"
            sql += vbCrLf & " and ("
            sql += vbCrLf & " b.idconto = " & Id_contoApertura()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql += vbCrLf & "))) "

        End If

        ' 22

        If Not IsNt(C_Progetto) Then

            ' C_Progetto further limits rows to one reporting project; its value is written into
            ' the SQL text as it stands.
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("

            sql += vbCrLf & " P.IDprogettorendiconto = " & C_Progetto


            sql += vbCrLf & ")"

        End If

        ' 15

        If Not IsNt(C_SedeComp) Then


            ' Filters on IDsedecompetenza; the next two blocks do the same for IDsedeamm and
            ' IDValuta.
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("

            sql += vbCrLf & " P.IDsedecompetenza = " & C_SedeComp


            sql += vbCrLf & ")"

        End If

        ' 20

        If Not IsNt(C_SedeAmm) Then


            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("

            sql += vbCrLf & " P.IDsedeamm = " & C_SedeAmm


            sql += vbCrLf & ")"

        End If

        ' 19

        If Not IsNt(C_Valuta) Then


            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("

            sql += vbCrLf & " P.IDValuta = " & C_Valuta


            sql += vbCrLf & ")"

        End If

        ' 23

        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            ' With both dates, the period filter depends on the account type. Accounts with
            ' idmastro 2 or 3 accumulate from an earlier start, while accounts with idmastro 1 or
            ' 4 count only rows dated from DataInizio to DataFine.
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Stringa = ""

            Select Case M
                Case Is = -1
                    Stringa += " and ("
                Case Else
                    Stringa += " WHERE ("
            End Select

            ' If DataInizio falls after F_DataBilancio and CheckCBL10 is clear, idmastro 2–3
            ' accounts start the day after F_DataBilancio. Otherwise they take every row before
            ' the bound that MinoreStringaData builds from DataFine.
            If CDate(DataInizio.Text) > F_DataBilancio() And Not (CheckCBL10.CheckState = CheckState.Checked) Then
                ' DateSerial carries day overflow into the next month, so day 31 of a 31-day month
                ' plus one becomes day 1 of the following month, and of the next year in the last
                ' month.
                Dim dataqui As Date = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)

                Stringa += "  ((datatransazione between " & StringaData(dataqui) & " and  "
                Stringa += StringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) ) "

            Else

                Stringa += "  ((datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) )  "


            End If

            Stringa += " or ((datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  "
            Stringa += StringaData(CDate(DataFine.Text)) & ") and (c.idmastro = 1 or c.idmastro = 4)) "

            Stringa += ")"


            ' Stringa is built without line breaks and appended in one piece.
            sql += Stringa

        ElseIf Not IsNt(DataFine.Text) Then

            ' DataInizio without DataFine adds no date filter to this first query.
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select
            ' With only DataFine set, the rule covers every account and is decided by DataFine. If
            ' it is later than F_DataBilancio and CheckCBL10 is clear, rows run from the day after
            ' F_DataBilancio to DataFine; otherwise all rows before the DataFine bound are taken.
            If CDate(DataFine.Text) > F_DataBilancio() And Not (CheckCBL10.CheckState = CheckState.Checked) Then
                Dim dataqui As Date = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)

                sql += vbCrLf & "  (datatransazione between " & StringaData(dataqui) & " and  "
                sql += StringaData(CDate(DataFine.Text)) & ") "

            Else

                sql += vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "

            End If

        End If

        ' 24

        If Not IsNt(Europrelievi.Text) Then
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1
            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            ' The amount is compared in cents against all four amount columns, so it matches
            ' either direction and either currency column. For example, 12.50 in the current
            ' culture's format gives SVal 1250; CLng rounds the product to a whole number.
            SVal = CLng((CDbl(Europrelievi.Text) + 0) * 100)


            sql += vbCrLf & "  (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & ""
            sql += vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"

        End If

        ' 25

        If Not IsNt(Text1.Text) Then
            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1
            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and"
                Case Else
                    sql += vbCrLf & " WHERE "
            End Select

            ' The search text is matched as a substring of description or Ref_Nr; doubling each
            ' single quote keeps it inside the SQL literal.
            sql += vbCrLf & "  (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"

        End If

        ' Grouping by title alone folds every account into a single row per project.
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " Progetti.TitoloBreve"

        ' CheckCBL68 appends a second row set per project. It covers idmastro 4 accounts matched
        ' on idprogetto rather than idprogettorendiconto, with the fixed labels 'ZZ Oneri' and
        ' 'Oneri Progetto'.
        If CheckCBL68.CheckState = CheckState.Checked Then


            sql += vbCrLf & " UNION "
            sql += vbCrLf & "  SELECT"

            sql += vbCrLf & " Progetti.TitoloBreve as Progetto,"
            sql += vbCrLf & " 'ZZ Oneri' as contoreport,"
            sql += vbCrLf & " 'Oneri Progetto' as Nomeconto,"
            sql += vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro"
            sql += vbCrLf & ", sum(P.DareRendiconto-P.AvereRendiconto) as Report"

            sql += vbCrLf & " FROM " & NomeContabilità & "  AS P"

            sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
            sql += vbCrLf & " INNER JOIN conti  ON P.Idconto = conti.idconto"
            sql += vbCrLf & " INNER JOIN Progetti  ON P.idprogetto = Progetti.ID"


            If Not IsNt(C_Progetto) Then

                sql += vbCrLf & " where ("

                sql += vbCrLf & " P.IDprogetto = " & C_Progetto


                sql += vbCrLf & ")"

            End If

            If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

            Select Case M
                Case Is = -1
                    sql += vbCrLf & " and conti.idmastro = 4"
                Case Else
                    sql += vbCrLf & " WHERE conti.idmastro = 4"
            End Select


            ' This branch uses its own date rules with no balance-date adjustment. Both dates give
            ' an inclusive range, DataInizio alone gives a lower bound, and DataFine alone gives
            ' the MinoreStringaData bound.
            If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

                Select Case M
                    Case Is = -1
                        sql += vbCrLf & " and"
                    Case Else
                        sql += vbCrLf & " WHERE "
                End Select

                sql += vbCrLf & "  (datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  "
                sql += StringaData(CDate(DataFine.Text)) & ") "

            Else

                If Not IsNt(DataInizio.Text) Then

                    If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

                    Select Case M
                        Case Is = -1
                            sql += vbCrLf & " and"
                        Case Else
                            sql += vbCrLf & " WHERE "
                    End Select

                    sql += vbCrLf & "  (datatransazione >= " & StringaData(CDate(DataInizio.Text)) & ") "

                Else

                    If Not IsNt(DataFine.Text) Then

                        If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then M = -1

                        Select Case M
                            Case Is = -1
                                sql += vbCrLf & " and"
                            Case Else
                                sql += vbCrLf & " WHERE "
                        End Select

                        sql += vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "

                    End If


                End If
            End If


            sql += vbCrLf & " GROUP BY "
            sql += vbCrLf & " Progetti.TitoloBreve"

        End If

        ' ORDER BY follows the whole UNION, so both row sets are sorted together by project title.
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " Progetti.TitoloBreve"

        DataGridCBL4.Visible = True

        Apri_Cs()
        Elenco4 = New DataTable
        Command04 = cs.CreateCommand
        Command04.CommandText = sql
        ' The final SQL text is kept in StringaExportDataGrid4 for use outside this method.
        StringaExportDataGrid4 = Command04.CommandText
        Elenco4.Clear()
        ' Load reads every row into Elenco4 before the connection is closed, so closing it later
        ' does not empty the bound grid.
        Elenco4.Load(Command04.ExecuteReader)
        Command04.Dispose()
        DataGridCBL4.InitializeLifetimeService()

        Dim dataView = New BindingSource(Elenco4, Nothing)

        ' The grid is editable while it is bound and is set read-only again after loading.
        DataGridCBL4.ReadOnly = False
        DataGridCBL4.DataSource = dataView

        If (DataGridCBL4.DataSource IsNot Nothing) Then
            For Each dataColumn As DataGridViewColumn In DataGridCBL4.Columns
                ' Each header cell is replaced with an auto-filter cell built from the existing
                ' one.
                dataColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dataColumn.HeaderCell)
                dataColumn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGridCBL4.AutoResizeColumns()
        DataGridCBL4.AutoResizeRows()

        ' Cs_close receives both the connection and the command.
        Cs_close(cs, Command04)

        DataGridCBL4.Refresh()
        DataGridCBL4.ReadOnly = True

        ' From here errors are skipped instead of reaching MyError, so missing columns or an empty
        ' result do not stop the formatting, the selection restore or the totals.
        On Error Resume Next
        For i = 0 To DataGridCBL4.Columns.Count - 1
            DataGridCBL4.Columns(i).ReadOnly = True
        Next i

        DataGridCBL4.Columns(0).Width = 180
        ' Columns 1 and 2 are the empty contoreport and Nomeconto fields of the first query.
        DataGridCBL4.Columns(1).Visible = False
        DataGridCBL4.Columns(2).Visible = False

        DataGridCBL4.Columns(3).Width = 120

        ' Columns 3 and 4 are Euro and Report, shown with two decimals and thousands separators.
        For i = 3 To 4

            DataGridCBL4.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCBL4.Columns(i).Width = 95
            DataGridCBL4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Next

        On Error Resume Next


        ' On an empty result Rows(0) raises an error, which Resume Next skips.
        DataGridCBL4.Rows(0).Selected = False

        ' PosDgv1 and PosStart1, set outside this method, restore the previously selected row and
        ' scroll position; an out-of-range value is skipped by the error handling.
        If Not IsNt(PosDgv1) Then

            DataGridCBL4.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridCBL4.Rows(DataGridCBL4.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCBL4.Rows(0).Selected = False
            DataGridCBL4.Rows(PosDgv1).Selected = True


        End If

        ' Calcola_totaliCBL runs only after the grid is loaded and formatted.
        Calcola_totaliCBL()

        ' Exit Sub keeps normal flow out of MyError.
        Exit Sub

MyError:
        MsgBox(Err.Description)
    End Sub

#End Region

End Class
