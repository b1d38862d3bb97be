' Builds a two-part balance query over the ledger table named by VariabiliComuni.NomeContabilità,
' stores it in the shared VariabiliComuni.sql field and returns the same text. The first SELECT
' counts groups whose macro is 1 or 4 and uses the F_FiltraDateSaldi date filter. The second
' counts every other macro and uses F_FiltraDateSaldiPatrimoniali, and UNION ALL stacks the two.
' The form's check boxes and a few values such as C_SedeComp and C_tipo decide, for each optional
' column, whether it is read from a joined table or filled with a constant placeholder, which
' joins are added, and what goes into GROUP BY and ORDER BY. The GROUP BY list is built once and
' reused by both halves.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Takes no parameters. Every choice comes from the check boxes and from C_SedeComp, C_tipo,
    ''' C_Progetto, C_ChiusuraP and C_ChiusuraE. Those are read separately for each half, so the
    ''' halves match only because the same conditions are written twice.
    ''' </summary>
    Private Function RidimensionaSaldiParziali() As String
        ' Replaces whatever query the shared field held before. The statement grows in place
        ' through many concatenations and is also the return value.
        VariabiliComuni.sql = "SELECT "
        ' Check17 picks real account-group columns or placeholders. Every branch in this SELECT
        ' emits the same columns in the same order under the same names, so the result keeps one
        ' shape whatever boxes are ticked. Only where each value comes from changes.
        If Check17.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OrdineBilancio.Ordine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", OrdineBilancio.IDMacro"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", OrdineBilancio.Natura "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.IdGruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.BudgetItem "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Gruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Sottogruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Dettagli  as SubAccount"
            ' Account report code and name come from conti C. C is always joined when Check15 is
            ' ticked, so these columns never name a missing alias.
            If Check15.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as nomeconto"
            End If
        Else
            ' Placeholder branch: 0 or empty string under the same names the real branch produces.
            ' A reader of the result can then use fixed column names.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " 0 as Ordine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IDMacro"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Natura "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as IdGruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as BudgetItem "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Gruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Sottogruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as SubAccount"
            If Check15.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as nomeconto"
            End If
        End If
        ' Badge is a real value only when CheckBox9 is clear and Check17 or Check15 is ticked.
        ' CheckBox1 then chooses the raw P.badge or the company name from contatti C1 matched on
        ' badge. The C1 join below uses the same Check17/Check15 test.
        If CheckBox9.CheckState <> CheckState.Checked Then
            If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then
                If CheckBox1.CheckState <> CheckState.Checked Then
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.badge  as Badge "
                Else
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C1.Nomesocietà as Badge"
                End If
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as badge  "
            End If
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as badge  "
        End If
        ' CC is added as a LEFT JOIN below. Ledger rows with no matching contact still count
        ' toward the sums and show a null Deb_Creditor.
        If Check14.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Deb_Creditor "
        End If
        ' Valute V is an INNER JOIN. With Check8 ticked, ledger rows whose IdValuta has no Valute
        ' row disappear from the totals as well as from the currency column.
        If Check8.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", V.Descrizione as Curr"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Curr "
        End If
        ' The two aggregates are always present. Each sums deposits minus withdrawals over the
        ' rows of a group: a group with rows 100/0 and 50/40 gives 150 - 40 = 110.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "
        ' With CheckBox2 ticked, Report and an average exchange rate are added. Check16 then
        ' chooses a real IsoValuta, which is also grouped, or the literal 'Iso'. With the literal,
        ' rows are not split by currency code.
        If CheckBox2.CheckState = CheckState.Checked Then
            If Check16.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IsoValuta "
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 'Iso' as IsoValuta "
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        Else
            ' With CheckBox2 clear, both Check16 branches emit the same empty IsoValuta, and
            ' Report and TassoCambio become the constants 0 and 1.
            If Check16.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' AS IsoValuta "
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as IsoValuta "
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as Report "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 1 as TassoCambio "
        End If
        ' Progetti is an INNER JOIN. With Check10 ticked, ledger rows whose IdProgettorendiconto
        ' has no project row are left out of the sums.
        If Check10.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Progetti.TitoloBreve as Progetto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Progetto "
        End If
        ' A value in C_SedeComp forces the competence-site column, the EE join, the id column and
        ' the grouping just as if Check11 were ticked. All four places repeat this exact
        ' condition.
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", EE.Città as Comp "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Comp "
        End If
        If Check12.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", EEE.Città as Field "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Field"
        End If
        ' The id columns follow the same boxes as the descriptive columns above, so every real
        ' descriptive value is returned with its key. Each real key is also added to ElencoGruppi
        ' further down.
        If Check15.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdConto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as idconto"
        End If
        If Check17.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdGruppo "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdGruppo "
        End If
        If Check10.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdProgettorendiconto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdProgettorendiconto "
        End If
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeCompetenza "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdSedeCompetenza "
        End If
        If Check12.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeAmm "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdSedeAmm "
        End If
        If Check8.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdValuta "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdValuta "
        End If

        If Check14.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idcontatto"

        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdContatto "
        End If
        ' The budget is a correlated subquery on conti per account, FirstBudget plus Revisions. It
        ' needs P.IdConto, which is grouped only under Check15, so it is requested only when both
        ' Check10 and Check15 are ticked. Otherwise it is 0.
        If Check10.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", (SELECT FirstBudget+ Revisions From Conti ContiCCC Where IdConto = P.IdConto) as Budget "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as Budget "
        End If
        ' The base joins always apply. A ledger row counts only when its idgruppo exists in
        ' gruppicoge and that group's IDMacro has a row in OrdineBilancio. The ledger table name
        ' is pasted in from NomeContabilità.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OrdineBilancio "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN gruppicoge G ON OrdineBilancio.IDMacroContiCoge = G.IDMacro"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN " & VariabiliComuni.NomeContabilità & "  AS P  ON G.IDGruppo = P.idgruppo"

        ' Each optional join is added under the same condition as the columns that use its alias.
        ' Changing one condition without the other leaves the SELECT naming an alias that FROM
        ' lacks.
        If Check8.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        If Check10.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        If Check12.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        ' conti C is also joined when C_tipo holds a value or CheckBox5, 6 or 7 is ticked, even
        ' when no C column is selected. As an INNER JOIN it then drops ledger rows whose IdConto
        ' has no account.
        If Check15.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_tipo) Or CheckBox5.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Or CheckBox7.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        ' The contacts table is joined under the same extra conditions as conti. Being a LEFT
        ' JOIN, it never removes ledger rows.
        If Check14.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_tipo) Or CheckBox5.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Or CheckBox7.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        ' C1 is matched on badge. If contatti holds several rows with one badge, the ledger row is
        ' joined once per match and its amounts are added that many times.
        If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "

        ' Shared filters come first, then this half's date filter, then the macro test. Both are
        ' appended as text after the joins. The second half uses the opposite macro test, NOT (1
        ' OR 4), so a ledger row can never be counted in both halves.
        VariabiliComuni.sql = VariabiliComuni.sql & F_Filtra()
        VariabiliComuni.sql = VariabiliComuni.sql & F_FiltraDateSaldi()
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND (G.idmacro = 4 OR G.idmacro = 1)"
        ' Gruppo holds the optional macro filters chosen by CheckP and CheckE for this half.
        Dim Gruppo As String = ""

        ' With CheckP ticked this half also requires IDMacro 2 or 3. No row with macro 1 or 4
        ' passes, so the first half contributes no ledger rows and only the second half does.
        ' CheckE has the mirror effect on the second half.
        If CheckP.CheckState = CheckState.Checked Then
            ' InStr searches the whole statement built so far for the text where, column text
            ' included. If it is found the condition is joined with and; otherwise it opens a
            ' where clause.
            If InStr(1, VariabiliComuni.sql, "where") <> 0 Then
                Gruppo = Gruppo & vbCrLf & " and "
            Else
                Gruppo = Gruppo & vbCrLf & " where "
            End If
            Gruppo = Gruppo & vbCrLf & " (G.IDMacro between 2 and 3 )"
        End If

        If CheckE.CheckState = CheckState.Checked Then
            If InStr(1, VariabiliComuni.sql, "where") <> 0 Then
                Gruppo = Gruppo & vbCrLf & " and "
            Else
                Gruppo = Gruppo & vbCrLf & " where "
            End If
            Gruppo = Gruppo & vbCrLf & " (G.IDMacro = 1 OR G.IDMacro =4) "
        End If
        ' Appended even when empty, which then only adds a line break.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & Gruppo


        ' ElencoGruppi is the GROUP BY list. It must hold every real, non-aggregated column of the
        ' SELECT, or the database rejects the statement. Dove is 0 here, so Len(ElencoGruppi) >
        ' Dove just means an entry already exists and the next one needs a leading comma.
        Dim ElencoGruppi As String
        ElencoGruppi = ""
        Dim Dove As Short = 0
        ' Grouping mirrors the Check17 select branch. G.Dettagli is grouped by its column, since
        ' the SubAccount alias is not usable in GROUP BY.
        If Check17.CheckState = CheckState.Checked Then
            ElencoGruppi = ElencoGruppi & vbCrLf & " OrdineBilancio.Ordine"
            ElencoGruppi = ElencoGruppi & vbCrLf & ", OrdineBilancio.IDMacro"
            ElencoGruppi = ElencoGruppi & vbCrLf & ", OrdineBilancio.Natura "
            ElencoGruppi = ElencoGruppi & vbCrLf & ", G.IdGruppi "
            ElencoGruppi = ElencoGruppi & vbCrLf & ", G.BudgetItem "
            ElencoGruppi = ElencoGruppi & vbCrLf & ", G.Gruppi "
            ElencoGruppi = ElencoGruppi & vbCrLf & ", G.Sottogruppi "
            ElencoGruppi = ElencoGruppi & vbCrLf & ", G.Dettagli"
            ' P.IdConto is grouped alongside the account name. This lets the budget subquery,
            ' which refers to P.IdConto, run per group.
            If Check15.CheckState = CheckState.Checked Then
                ElencoGruppi = ElencoGruppi & vbCrLf & ", C.contoreport"
                ElencoGruppi = ElencoGruppi & vbCrLf & ", C.nomeconto"
                ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdConto "

            End If

            If CheckBox9.CheckState <> CheckState.Checked Then
                If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then
                    If CheckBox1.CheckState <> CheckState.Checked Then
                        ElencoGruppi = ElencoGruppi & vbCrLf & ", P.badge  "
                    Else
                        ElencoGruppi = ElencoGruppi & vbCrLf & ", C1.Nomesocietà  "
                    End If

                Else
                End If
            Else
            End If
        Else
            ' Without Check17 the account columns start the list, so the first entry has no comma.
            If Check15.CheckState = CheckState.Checked Then
                ElencoGruppi = ElencoGruppi & vbCrLf & " C.contoreport"
                ElencoGruppi = ElencoGruppi & vbCrLf & ", C.nomeconto"
                ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdConto "

                If CheckBox9.CheckState <> CheckState.Checked Then
                    If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then
                        If CheckBox1.CheckState <> CheckState.Checked Then
                            ElencoGruppi = ElencoGruppi & vbCrLf & ", P.badge  "
                        Else
                            ElencoGruppi = ElencoGruppi & vbCrLf & ", C1.Nomesocietà  "
                        End If

                    Else
                    End If
                Else
                End If
            End If
        End If
        If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then
        Else
        End If
        If CheckBox9.CheckState <> CheckState.Checked Then
            If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then
                If CheckBox1.CheckState <> CheckState.Checked Then
                    If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.badge  " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.badge  "
                Else
                    If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", C1.Nomesocietà  " Else ElencoGruppi = ElencoGruppi & vbCrLf & " C1.Nomesocietà  "
                End If
            Else
            End If
        Else
        End If

        ' IsoValuta is grouped only when it is the real column; the 'Iso' literal needs no
        ' grouping.
        If CheckBox2.CheckState = CheckState.Checked Then
            If Check16.CheckState = CheckState.Checked Then
                If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IsoValuta " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.IsoValuta "
            End If
        End If
        ' Comma example: with only Check8 ticked the list is still empty here. V.Descrizione is
        ' written bare, P.IdValuta further down gets a comma, and the list becomes V.Descrizione,
        ' P.IdValuta.
        If Check8.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", V.Descrizione " Else ElencoGruppi = ElencoGruppi & vbCrLf & " V.Descrizione "
        End If
        If Check14.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", CC.nomesocietà " Else ElencoGruppi = ElencoGruppi & vbCrLf & " CC.nomesocietà "
        End If

        If Check10.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", Progetti.TitoloBreve " Else ElencoGruppi = ElencoGruppi & vbCrLf & " Progetti.TitoloBreve "
        End If
        ' Uses the same Check11-or-C_SedeComp test as the EE join and column, so EE.Città is
        ' grouped whenever it is selected.
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", EE.Città " Else ElencoGruppi = ElencoGruppi & vbCrLf & " EE.Città "
        End If
        If Check12.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", EEE.Città " Else ElencoGruppi = ElencoGruppi & vbCrLf & " EEE.Città "
        End If
        ' The keys follow the same conditions as their select columns. Their position in GROUP BY
        ' does not change the groups, only which columns are present does.
        If Check17.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdGruppo " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.IdGruppo "
        End If
        If Check10.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdProgettorendiconto " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.IdProgettorendiconto "
        End If
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdSedeCompetenza " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.IdSedeCompetenza "
        End If
        If Check12.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdSedeAmm " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.IdSedeAmm "
        End If
        If Check8.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.IdValuta " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.IdValuta "
        End If
        If Check14.CheckState = CheckState.Checked Then
            If Len(ElencoGruppi) > Dove Then ElencoGruppi = ElencoGruppi & vbCrLf & ", P.idcontatto " Else ElencoGruppi = ElencoGruppi & vbCrLf & " P.idcontatto "
        End If

        ' With no grouping box ticked the list stays empty and no GROUP BY is written. Each half
        ' then collapses to one totals row of placeholders and sums, and the sums are null when no
        ' ledger row matches.
        If IsNothing.IsNt(ElencoGruppi) = False Then
            ' The HAVING text is stored inside ElencoGruppi itself, so the second half's GROUP BY
            ' repeats it. A group is kept when either total is non-zero: Euro 0 with Currency 12
            ' stays, and Euro 0 with Currency 0 is dropped.
            If Check9.CheckState = CheckState.Checked Then
                ElencoGruppi = ElencoGruppi & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                ElencoGruppi = ElencoGruppi & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
            End If
            ' Because the list starts with a line break, GROUP BY is followed by a blank line and
            ' then the columns.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY " & vbCrLf & ElencoGruppi
        End If
        ' The second half must repeat the first half's column list exactly, branch for branch.
        ' Adding or moving a column in only one half breaks the UNION. With UNION ALL, identical
        ' rows from the two halves both stay.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "UNION ALL SELECT "
        ' The second SELECT's column branches are the same as the first's.
        If Check17.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OrdineBilancio.Ordine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", OrdineBilancio.IDMacro"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", OrdineBilancio.Natura "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.IdGruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.BudgetItem "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Gruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Sottogruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Dettagli  as SubAccount"
            If Check15.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as nomeconto"
            End If
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " 0 as Ordine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IDMacro"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Natura "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as IdGruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as BudgetItem "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Gruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Sottogruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as SubAccount"
            If Check15.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as contoreport"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as nomeconto"
            End If
        End If
        If CheckBox9.CheckState <> CheckState.Checked Then
            If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then
                If CheckBox1.CheckState <> CheckState.Checked Then
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.badge As Badge "
                Else
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", C1.Nomesocietà As Badge "
                End If
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as badge  "
            End If
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as badge  "
        End If
        If Check14.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Deb_Creditor "
        End If
        If Check8.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", V.Descrizione as Curr"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Curr "
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "
        If CheckBox2.CheckState = CheckState.Checked Then
            If Check16.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IsoValuta "
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 'Iso' as IsoValuta "
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        Else
            If Check16.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' AS IsoValuta "
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as IsoValuta "
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as Report "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 1 as TassoCambio "
        End If
        If Check10.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Progetti.TitoloBreve as Progetto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Progetto "
        End If
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", EE.Città as Comp "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Comp "
        End If
        If Check12.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", EEE.Città as Field "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", '' as Field"
        End If
        If Check15.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdConto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as idconto"
        End If
        If Check17.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdGruppo "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdGruppo "
        End If
        If Check10.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdProgettorendiconto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdProgettorendiconto "
        End If
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeCompetenza "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdSedeCompetenza "
        End If
        If Check12.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeAmm "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdSedeAmm "
        End If
        If Check8.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdValuta "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdValuta "
        End If

        If Check14.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idcontatto"

        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as IdContatto "
        End If
        If Check10.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", (SELECT FirstBudget+ Revisions From Conti ContiCCC Where IdConto = P.IdConto) as Budget "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", 0 as Budget "
        End If

        ' The FROM part and its optional joins repeat the first half under identical conditions,
        ' so the aliases used in this SELECT exist here too.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OrdineBilancio "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN gruppicoge G ON OrdineBilancio.IDMacroContiCoge = G.IDMacro"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN " & VariabiliComuni.NomeContabilità & "  AS P  ON G.IDGruppo = P.idgruppo"

        If Check8.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        If Check10.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        If Check12.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        If Check15.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_tipo) Or CheckBox5.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Or CheckBox7.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        If Check14.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_tipo) Or CheckBox5.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Or CheckBox7.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "

        ' F_Filtra is called again, so the second half gets the same general filters as the first.
        VariabiliComuni.sql = VariabiliComuni.sql & F_Filtra()
        ' Besides the macro test and the project exclusion below, this date filter is what
        ' separates the two halves.
        VariabiliComuni.sql = VariabiliComuni.sql & F_FiltraDateSaldiPatrimoniali()
        ' This is the complement of the first half's macro test. Null macros satisfy neither test
        ' and are left out of both halves.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND NOT (G.idmacro = 4 OR G.idmacro = 1)"
        ' Reset so the first half's macro conditions are not repeated. With CheckE ticked this
        ' half requires macro 1 or 4 on top of NOT (1 OR 4), which leaves no ledger rows.
        Gruppo = ""

        If CheckP.CheckState = CheckState.Checked Then
            If InStr(1, VariabiliComuni.sql, "where") <> 0 Then
                Gruppo = Gruppo & vbCrLf & " and "
            Else
                Gruppo = Gruppo & vbCrLf & " where "
            End If
            Gruppo = Gruppo & vbCrLf & " (G.IDMacro between 2 and 3 )"
        End If

        If CheckE.CheckState = CheckState.Checked Then
            If InStr(1, VariabiliComuni.sql, "where") <> 0 Then
                Gruppo = Gruppo & vbCrLf & " and "
            Else
                Gruppo = Gruppo & vbCrLf & " where "
            End If
            Gruppo = Gruppo & vbCrLf & " (G.IDMacro = 1 OR G.IDMacro =4) "
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & Gruppo
        ' The transaction exclusion applies only to this half. It applies only when Check1 is
        ' clear, Check7 is clear and C_Progetto holds a value.
        If Check1.CheckState = CheckState.Checked Then
            '// vabbe, chiaro!
        ElseIf Not IsNothing.IsNt(C_Progetto) And Check7.CheckState <> CheckState.Checked Then
            ' se è impostato un progetto... bisogna farli apparire i totali, in modo da permettere la quadratura:
            'bilancio di verifica = come tutte le sezioni...
            ' rendiconto = tutto ma senza la parte finanziaria e con considerando solo il progetto
            ' budgeting = come tutte le sezioni... con budget....  ma senza conto ASSETS
            ' provvedimento giuditiziale.... come 
            ' quindi con , budget senza conto ASSETS e ovviamente senza limitare i report..
            ' i filtri generali members/business units/programList/country/cash accounts
            ' NB, per funzionare bisogna aver scelto solo il conto assets dalla lista..
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
            ' A ledger row is kept only if no row of the same transaction, matched on both
            ' NumeroTransazione and idsede, is posted to the opening account or to C_ChiusuraP or
            ' C_ChiusuraE. A single such line removes the whole transaction from this half. It is
            ' written before GROUP BY because it filters rows, not groups.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (NOT EXISTS"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT Numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  WHERE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and B.idsede = P.idsede)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            ' The three account ids are pasted in as bare text. Each must hold a number, or the
            ' statement is malformed.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & C_ChiusuraP
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & C_ChiusuraE
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "))) "
        End If
        ' Reuses the same list, HAVING included, so both halves group alike.
        If IsNothing.IsNt(ElencoGruppi) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY " & vbCrLf & ElencoGruppi
        End If


        ' The ORDER BY sorts the combined rows of both halves and mostly uses the output column
        ' names, such as Ordine, Progetto, Curr, Comp and Field.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY "
        ' Dove now records the statement length just after the keyword. Len > Dove then means a
        ' sort key has been written and the next one needs a comma. Dove is a Short, so a
        ' statement longer than 32767 characters at this point cannot be stored in it.
        Dove = Len(VariabiliComuni.sql)
        ' Sort order follows the grouping: balance order and macro first with Check17, then
        ' account code and name when Check15 is ticked.
        If Check17.CheckState = CheckState.Checked Then
            'GROUPED BY GRUPPI??
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Ordine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",  OrdineBilancio.IDMacro"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.IdGruppi "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", BudgetItem "
            If Check15.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", contoreport "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", nomeconto "
            End If

        Else
            'GROUPED BY CONTI ?
            If Check15.CheckState = CheckState.Checked Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " contoreport "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", nomeconto "
            End If
        End If

        ' Example: with only Check10 ticked nothing precedes it, so the clause becomes ORDER BY
        ' Progetto without a comma.
        If Check10.CheckState = CheckState.Checked Then
            If Len(VariabiliComuni.sql) > Dove Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Progetto " Else VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Progetto "
        Else
        End If

        If CheckBox2.CheckState = CheckState.Checked Then
            If Check16.CheckState = CheckState.Checked Then
                If Len(VariabiliComuni.sql) > Dove Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", IsoValuta " Else VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IsoValuta "
            End If
        End If
        If Check8.CheckState = CheckState.Checked Then
            If Len(VariabiliComuni.sql) > Dove Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",  Curr" Else VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Curr"
        End If
        ' Same Check11-or-C_SedeComp test as the Comp column, so Comp is sorted only when it holds
        ' real values.
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(C_SedeComp) Then
            If Len(VariabiliComuni.sql) > Dove Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Comp " Else VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Comp "
        End If
        If Check12.CheckState = CheckState.Checked Then
            If Len(VariabiliComuni.sql) > Dove Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", Field " Else VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Field "
        End If

        ' If no key was written, Euro is used so the clause is never empty. With every box clear
        ' and no C_SedeComp, the statement ends with ORDER BY Euro.
        If Len(VariabiliComuni.sql) = Dove Then VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Euro "
        ' Nothing is executed here; the caller receives the text also left in VariabiliComuni.sql.
        Return VariabiliComuni.sql
    End Function

End Class
