' Builds and runs a grouped SQL query over the ledger source named by NomeContabilità, then shows
' the result in DataGridCBL2. Each result row totals the local, euro and report amounts for one
' combination of project, competence sede, administrative sede, account and currency. The WHERE
' clause is assembled as text from form controls. Checked account categories form one Or group
' after the position PosL. Project, sede, currency, date, amount and text filters are then
' appended with and. An optional UNION adds Oneri Progetto totals; the rows are loaded into
' Elenco2 over the shared connection cs, bound, formatted, and the totals are recomputed.
Option Compare Text

Imports System
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Drawing.Printing
Imports System.Data.DataTable
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on members declared outside the method: it reads sql, PosL, NomeContabilità and the C_
    ''' filter values, and overwrites sql, Elenco2, Command02 and the grid's data source on every
    ''' call.
    ''' </summary>
    Private Sub RidimensionaCBLGroup()
        On Error Resume Next

        ' From here until the formatting section, any runtime error jumps to L0 and query building
        ' stops; for example, a DataInizio or DataFine text that CDate cannot read.
        On Error GoTo L0


        ' The ten select columns come in a fixed order, and the width and format settings after
        ' binding address them by these positions.
        sql = "SELECT "
        sql += vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql += vbCrLf & " EE.Città,"
        sql += vbCrLf & " EEE.Città,"
        sql += vbCrLf & " C.contoreport,"
        sql += vbCrLf & " C.Nomeconto,"
        sql += vbCrLf & " V.Descrizione,"
        sql += vbCrLf & " Sum(P.ImportoDepositi-P.ImportoPrelievi) as Valuta,"
        sql += vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro,"
        ' The rate is the local sum divided by the euro sum, so 1100 against 1000 gives 1.1; when
        ' the euro sum is zero the CASE yields 1 instead of dividing.
        sql += vbCrLf & " case when"
        sql += vbCrLf & " sum( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql += vbCrLf & " 1 else"
        sql += vbCrLf & " sum(P.ImportoDepositi-P.ImportoPrelievi)/ sum( P.EuroDepositi- P.EuroPrelievi)"
        sql += vbCrLf & " end as tasso"
        sql += vbCrLf & ", sum(P.DareRendiconto-P.AvereRendiconto) as Report"

        sql += vbCrLf & " FROM " & NomeContabilità & "  AS P"
        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        ' The account join is inner, so ledger rows whose IDConto has no match in conti are
        ' dropped. The currency, project and sede joins are outer and leave nulls in those
        ' columns.
        sql += vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"


        ' PosL is the length of the SELECT and FROM text. Every InStr(PosL, sql, ...) below scans
        ' only from here, so the parentheses of Sum( in the select list never count as an existing
        ' condition.
        PosL = Len(sql)


        ' Because WHERE is always written here, every later InStr search for WHERE after PosL
        ' finds it, and the flag then selects and.
        sql += vbCrLf & " WHERE "

        ' Declared Double but assigned True, so it holds 0 or -1. These values match Case False
        ' and Case True below. Nothing in this method resets it once it is set.
        Dim CboxPrimaVoltaWhere As Double = 0
        ' Holds the day after the balance date when economic accounts are to start there.
        Dim OldDataIniziale As Date

        ' Parsed as (CheckState = Checked) = False, so this branch runs when CheckCBL70 is not
        ' checked.
        If CheckCBL70.CheckState = CheckState.Checked = False Then

            ' CaricaCBLFiltri is called with PosL for indices 0 through 44 in turn; any text it
            ' appends after PosL is what the InStr checks below inspect.
            For i = 0 To 44

                CaricaCBLFiltri(PosL, i)

            Next

            ' Each category block follows one pattern. If a P.IDConto condition, a parenthesis or
            ' Or already follows PosL, the new group is joined with Or. Otherwise it opens the
            ' outer parenthesis that is closed after the End If below.
            If CheckCBL69.CheckState = CheckState.Checked Then ' attività
                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If

                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then 'or
                    CboxPrimaVoltaWhere = True
                End If

                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " Or"
                    Case False
                        sql += vbCrLf & " ("
                End Select
                sql += vbCrLf & "  ("
                sql += vbCrLf & " idmastro = 1"
                sql += vbCrLf & ")"

            End If

            If CheckCBL76.CheckState = CheckState.Checked Then ' bancafondi
                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then 'or
                    CboxPrimaVoltaWhere = True
                End If

                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If

                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " Or"
                    Case False
                        sql += vbCrLf & " ("
                End Select

                sql += vbCrLf & " ("
                ' LIKE with a trailing % matches any code that starts with C.IV.2 or C.IV.3, and
                ' only mastro 3 accounts qualify.
                sql += vbCrLf & " (C.idgruppi like 'C.IV.2%' or C.idgruppi like 'C.IV.3%') and idmastro = 3 "
                sql += vbCrLf & ")"


            End If
            If CheckCBL75.CheckState = CheckState.Checked Then ' cassafondi
                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If

                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then 'or
                    CboxPrimaVoltaWhere = True
                End If


                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " Or"
                    Case False
                        sql += vbCrLf & " ("
                End Select
                sql += vbCrLf & " ("
                ' The C.IV.1 prefix differs from the bank prefixes at the same position, so the
                ' cash and bank sets never share an account.
                sql += vbCrLf & " (C.idgruppi like 'C.IV.1%'  and idmastro = 3) "
                sql += vbCrLf & ")"


            End If

            If CheckCBL74.CheckState = CheckState.Checked Then ' invii

                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If

                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then 'or
                    CboxPrimaVoltaWhere = True
                End If

                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If

                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " Or"
                    Case False
                        sql += vbCrLf & " ("
                End Select


                ' A row qualifies when it is on the F_ContoInvii account and no
                ' partitadoppiacollegate row of the same sede names its transaction in any of the
                ' three transaction-number columns.
                sql += vbCrLf & " (P.idconto = " & F_ContoInvii()
                sql += vbCrLf & " and not exists (select PP.numerotransazione from partitadoppiacollegate PP  "
                sql += vbCrLf & " where (pp.numerotransazione = p.numerotransazione"
                sql += vbCrLf & " or pp.numerotransazione1 = p.numerotransazione"
                sql += vbCrLf & " or pp.numerotransazione2 = p.numerotransazione"
                sql += vbCrLf & ") and (pp.idsede = p.idsede)"
                sql += vbCrLf & ")" ' not exists e pp.numerotrans 

                ' Added only when IsNt(F_ContoTransfers) is False. It further drops transactions
                ' that, in the same sede, also post to the transfer account or to a transitory
                ' account whose id is available.
                If IsNt(F_ContoTransfers) = False Then

                    sql += vbCrLf & " and not exists (select PPP.idconto from partitadoppia PPP  "
                    sql += vbCrLf & " where ppp.numerotransazione = p.numerotransazione"
                    sql += vbCrLf & " and ppp.idsede = p.idsede"
                    sql += vbCrLf & " and ("

                    ' This repeats the outer test, so the transfer account always opens the list
                    ' and the transitory accounts follow with or.
                    If IsNt(F_ContoTransfers) = False Then
                        sql += vbCrLf & "  PPP.idconto= " & F_ContoTransfers()
                    End If

                    If IsNt(F_IdContoTransitorio) = False Then
                        sql += vbCrLf & " or PPP.idconto= " & F_IdContoTransitorio()
                    End If

                    If IsNt(F_IdContoTransitorioE) = False Then
                        sql += vbCrLf & " or PPP.idconto= " & F_IdContoTransitorioE()
                    End If


                    sql += vbCrLf & ")"

                    sql += vbCrLf & ")" ' not exists e ppp.iscontro

                End If
                ' Closes the parenthesis opened before P.idconto, so the whole sends condition
                ' stays a single operand of the surrounding Or.
                sql += vbCrLf & ")"

            End If ' check 74


            If CheckCBL69.CheckState = CheckState.Checked Then ' attività
                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If

                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " Or"
                    Case False
                        sql += vbCrLf & " ("
                End Select
                sql += vbCrLf & " ("
                sql += vbCrLf & "  idmastro = 1 "
                sql += vbCrLf & ")"


            End If


        Else

            ' With CheckCBL70 checked, the category filters are skipped and the outer group holds
            ' only the project condition. C_Progetto is concatenated as it stands, so it must
            ' already be valid SQL text.
            sql += vbCrLf & " ("
            sql += vbCrLf & " P.IDprogettorendiconto = " & C_Progetto


        End If


        ' Closes the outer group of the WHERE clause opened above.
        sql += vbCrLf & " )"
        ' The project, sede and currency filters each add one parenthesized equality joined with
        ' and. Their values go straight into the SQL text.
        If IsNt(C_Progetto) = False Then

            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If

            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("
            sql += vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
            sql += vbCrLf & ")"

        End If



        If IsNt(C_SedeComp) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If

            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("
            sql += vbCrLf & " P.IDsedecompetenza = " & C_SedeComp
            sql += vbCrLf & ")"

        End If


        If IsNt(C_SedeAmm) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If

            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("
            sql += vbCrLf & " P.IDsedeamm = " & C_SedeAmm
            sql += vbCrLf & ")"

        End If

        If IsNt(C_Valuta) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If

            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select

            sql += vbCrLf & " ("
            sql += vbCrLf & " P.IDValuta = " & C_Valuta
            sql += vbCrLf & ")"

        End If


        ' With both dates, economic accounts (mastro 2 and 3) and patrimonial accounts (mastro 1
        ' and 4) get different ranges, joined with or. Economic rows start the day after
        ' F_DataBilancio when DataInizio is later than it and CheckCBL10 is unchecked. Otherwise
        ' they take everything before the MinoreStringaData bound of DataFine. Patrimonial rows
        ' always run from DataInizio to DataFine.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If
            Stringa = ""
            Select Case CboxPrimaVoltaWhere
                Case True
                    Stringa += " and ("
                Case False
                    Stringa += " WHERE ("
            End Select

            If CDate(DataInizio.Text) > F_DataBilancio() And CheckCBL10.CheckState <> CheckState.Checked Then
                ' DateSerial carries a day overflow into the next month, so a balance date on day
                ' 31 of month 12 gives day 1 of month 1 of the following year.
                OldDataIniziale = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
                Stringa += "  ((datatransazione between " & StringaData(OldDataIniziale) & " and  " & StringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) ) "
            Else
                Stringa += "  ((datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) )  " 'conti economici      '(data <data report)
            End If
            Stringa += " or ((datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  " & StringaData(CDate(DataFine.Text)) & ") and (c.idmastro = 1 or c.idmastro = 4)) " 'patrimonio
            Stringa += ")"

            sql += Stringa


        Else
            ' With only DataFine, one condition covers all accounts, using the same balance-date
            ' rule as above. With only DataInizio, the main query gets no date filter.
            If IsNt(DataFine.Text) = False Then
                If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If


                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " and"
                    Case False
                        sql += vbCrLf & " WHERE "
                End Select

                If CDate(DataFine.Text) > F_DataBilancio() And CheckCBL10.CheckState <> CheckState.Checked Then
                    OldDataIniziale = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
                    sql += vbCrLf & "  (datatransazione between " & StringaData(OldDataIniziale) & " and  " & StringaData(CDate(DataFine.Text)) & ") "

                Else
                    sql += vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
                End If

            End If


        End If


        If CheckCBL1_45.CheckState = CheckState.Checked Then ''escludi chiusura apertura
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If


            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select
            ' A transaction is excluded as a whole when any of its rows in the same sede posts to
            ' the opening account or to either closing account, so every leg of such an entry
            ' drops out.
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
            sql += vbCrLf & ")))  "

        End If


        If IsNt(Europrelievi.Text) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If


            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select


            ' The amount is compared in hundredths against all four amount columns. Input that
            ' CDbl reads, under the current culture, as 12.5 gives SVal 1250, which matches a row
            ' whose euro or local deposit or withdrawal times 100 equals 1250.
            SVal = (CDbl(Europrelievi.Text) + 0#) * 100
            sql += vbCrLf & "  (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal
            sql += vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"


        End If

        If IsNt(Text1.Text) = False Then

            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If
            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and"
                Case False
                    sql += vbCrLf & " WHERE "
            End Select
            ' Matches the text anywhere in the description or the reference number. Single quotes
            ' are doubled, so input like l'anno stays inside the SQL literal.
            sql += vbCrLf & "  (P.description like '%" & Text1.Text.Replace("'", "''") & "%' or P.Ref_Nr like '%" & Text1.Text.Replace("'", "''") & "%' )"

        End If

        ' The grouping columns are exactly the non-aggregate select columns, so each output row
        ' sums one combination of account, currency, project and the two sedi.
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " C.contoreport,"
        sql += vbCrLf & " C.Nomeconto,"
        sql += vbCrLf & " V.Descrizione,"
        sql += vbCrLf & " Progetti.TitoloBreve,"
        sql += vbCrLf & " EE.Città,"
        sql += vbCrLf & " EEE.Città"


        ' When CheckCBL68 is checked, a UNION adds one row per project, sede pair and currency
        ' over mastro 4 accounts, labelled ZZ and Oneri Progetto. Its ten columns line up with the
        ' main select by position, and UNION also drops duplicate rows.
        If CheckCBL68.CheckState = CheckState.Checked Then  ' Oneri Progetto Anno Corrente

            sql += vbCrLf & " UNION"
            sql += vbCrLf & " SELECT "
            sql += vbCrLf & " Progetti.TitoloBreve as Progetto,"
            sql += vbCrLf & " EE.Città,"
            sql += vbCrLf & " EEE.Città,"
            sql += vbCrLf & " 'ZZ' as contoreport,"
            sql += vbCrLf & " 'Oneri Progetto' as nomeconto,"
            sql += vbCrLf & " V.Descrizione,"
            sql += vbCrLf & " Sum(P.ImportoDepositi-P.ImportoPrelievi) as Valuta,"
            sql += vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro,"
            sql += vbCrLf & " case when"
            sql += vbCrLf & " sum( P.EuroDepositi- P.EuroPrelievi) =0 then"
            sql += vbCrLf & " 1 else"
            sql += vbCrLf & " sum(P.ImportoDepositi-P.ImportoPrelievi)/ sum( P.EuroDepositi- P.EuroPrelievi)"
            sql += vbCrLf & " end as tasso"

            sql += vbCrLf & ", sum(P.DareRendiconto-P.AvereRendiconto) as Report"

            sql += vbCrLf & " FROM " & NomeContabilità & "  AS P"
            sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
            sql += vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            sql += vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
            ' The project join is inner here, so only rows linked to a project through
            ' idprogettorendiconto are summed.
            sql += vbCrLf & " INNER JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
            sql += vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"
            ' The project filter here tests P.IDprogetto, not idprogettorendiconto as in the main
            ' query.
            If IsNt(C_Progetto) = False Then
                sql += vbCrLf & " where ("
                sql += vbCrLf & " P.IDprogetto = " & C_Progetto
                sql += vbCrLf & ")"

            End If
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                CboxPrimaVoltaWhere = True
            End If
            Select Case CboxPrimaVoltaWhere
                Case True
                    sql += vbCrLf & " and C.idmastro = 4"
                Case False
                    sql += vbCrLf & " WHERE C.idmastro = 4"
            End Select


            ' Unlike the main query, one plain range applies to all rows. Both dates give a
            ' BETWEEN, only DataInizio gives a lower bound, and only DataFine gives the
            ' MinoreStringaData upper bound.
            If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
                If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                    CboxPrimaVoltaWhere = True
                End If
                Select Case CboxPrimaVoltaWhere
                    Case True
                        sql += vbCrLf & " and"
                    Case False
                        sql += vbCrLf & " WHERE "
                End Select
                sql += vbCrLf & "  (datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  " & StringaData(CDate(DataFine.Text)) & ") "

            Else
                If IsNt(DataInizio.Text) = False Then
                    If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                        CboxPrimaVoltaWhere = True
                    End If
                    Select Case CboxPrimaVoltaWhere
                        Case True
                            sql += vbCrLf & " and"
                        Case False
                            sql += vbCrLf & " WHERE "
                    End Select
                    sql += vbCrLf & "  (datatransazione >= " & StringaData(CDate(DataInizio.Text)) & ") "
                Else
                    If IsNt(DataFine.Text) = False Then
                        If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                            CboxPrimaVoltaWhere = True
                        End If
                        Select Case CboxPrimaVoltaWhere
                            Case True
                                sql += vbCrLf & " and"
                            Case False
                                sql += vbCrLf & " WHERE "
                        End Select
                        sql += vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
                    End If
                End If

            End If

            sql += vbCrLf & " group by Progetti.TitoloBreve,"
            sql += vbCrLf & " EE.Città,"
            sql += vbCrLf & " EEE.Città,"
            sql += vbCrLf & " V.Descrizione"

        End If 'Oneri Progetto Anno Corrente

        sql += vbCrLf & " ORDER BY "

        sql += vbCrLf & " Progetti.TitoloBreve,"
        sql += vbCrLf & " C.contoreport,"
        sql += vbCrLf & " C.Nomeconto,"
        sql += vbCrLf & " EE.Città,"
        sql += vbCrLf & " EEE.Città,"
        sql += vbCrLf & " V.Descrizione"


        DataGridCBL2.Visible = True

        ' Apri_Cs runs first because the command is created from cs.
        Apri_Cs()

        Elenco2 = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        ' Keeps a copy of the exact SQL text that was executed.
        StringaExportDataGrid2 = Command02.CommandText

        Elenco2.Clear()

        ' Load copies every row into the DataTable, so the grid keeps its data after Cs_close
        ' shuts the connection below.
        Elenco2.Load(Command02.ExecuteReader)


        Command02.Dispose()

        DataGridCBL2.InitializeLifetimeService()
        ' The BindingSource sits between the grid and Elenco2, giving the auto-filter header cells
        ' a bindable view to filter and sort.
        Dim s1 = New BindingSource(Elenco2, Nothing)


        DataGridCBL2.ReadOnly = False
        DataGridCBL2.DataSource = s1

        If DataGridCBL2.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGridCBL2.Columns
                ' Each column header is wrapped in an auto-filter header cell, which gives every
                ' column its own drop-down filter.
                c.HeaderCell =
                New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next
        End If
        DataGridCBL2.RowTemplate.Height = 19


        Cs_close(cs, Command02)

        DataGridCBL2.Refresh()
        DataGridCBL2.ReadOnly = True
        ' From here on, errors are skipped rather than sent to L0, so a missing column or row
        ' index in the formatting and selection below is ignored.
        On Error Resume Next
        For i = 0 To DataGridCBL2.Columns.Count - 1
            DataGridCBL2.Columns(i).ReadOnly = True
        Next
        ' By position, the columns are 0 project, 1 and 2 the two sede cities, 3 report code, 4
        ' account name, 5 currency, 6 local amount, 7 euro, 8 rate and 9 report amount.
        DataGridCBL2.Columns(0).Width = 180
        DataGridCBL2.Columns(1).Width = 100
        DataGridCBL2.Columns(2).Width = 100
        DataGridCBL2.Columns(3).Width = 85 'report(
        DataGridCBL2.Columns(4).Width = 220
        DataGridCBL2.Columns(5).Width = 70 'valuta
        DataGridCBL2.Columns(6).Width = 120
        DataGridCBL2.Columns(7).Width = 120 'euro
        DataGridCBL2.Columns(8).Width = 90
        ' Both city columns come back named Città, so they are relabelled to tell the competence
        ' sede from the administrative one.
        DataGridCBL2.Columns(1).HeaderText = "Sede Comp."
        DataGridCBL2.Columns(2).HeaderText = "Sede Amm."
        ' Columns 6 to 9 get two decimals, digit grouping, right alignment and width 95. Column 8,
        ' the rate, is then switched to four decimals and width 70, so 1.1 shows as 1.1000.
        For i = 6 To 9 'Euro -- valuta 5
            DataGridCBL2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCBL2.Columns(i).Width = 95
            DataGridCBL2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        DataGridCBL2.Columns(8).DefaultCellStyle.Format = "#,##0.0000"
        DataGridCBL2.Columns(8).Width = 70
        DataGridCBL2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        On Error Resume Next


        ' When PosDgv2 holds a value, the grid scrolls back to row PosStart1. It clears the
        ' default selection on the first displayed row and on row 0, then selects row PosDgv1.
        If IsNt(PosDgv2) = False Then
            DataGridCBL2.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridCBL2.Rows(DataGridCBL2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCBL2.Rows(0).Selected = False

            DataGridCBL2.Rows(PosDgv1).Selected = True
        End If


        ' Both are called only after the grid has been bound and formatted.
        TraduciFormDataGrid_MovimentiFondi()
        Calcola_totaliCBL()

        Exit Sub
' Reached only from errors raised before the On Error Resume Next above. It shows the message and
' the method ends.
L0:
        MsgBox(Err.Description)
    End Sub
End Class
