' Builds the SQL text for a grouped balance report over the ledger table named by NomeContabilità,
' with the form's check boxes deciding which columns, joins, grouping keys and sort keys appear.
' RidimensionaSaldiParziali writes into the class-level sql member and returns it. It takes the
' WHERE text from F_Filtra and then a date filter: F_FiltraDateSaldi for the first half of the
' union and F_FiltraDateSaldiPatrimoniali for the second. A single grouping list, built once in
' esclusa, is used by both halves. The method only produces a string and does not run the query.
Imports System.Data.SqlClient

Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets and then fills the shared sql member, so any earlier content is lost and the returned
    ''' string is the same text the member holds afterwards. Check17 and Check15 choose the detail
    ''' level: with Check17 the rows show the balance-order and group fields, and with Check15 they
    ''' show the account fields.
    ''' </summary>
    Private Function RidimensionaSaldiParziali() As String

        ' Builds two grouped SELECTs joined by UNION ALL: opening balances for idmacro 4 and 1, then
        ' movements of all other groups. Each option only swaps a real column for a literal, so
        ' both SELECTs always return the same 29 columns in the same order, which the UNION and
        ' the report layout depend on. With UNION ALL, two identical result rows from the two
        ' halves both stay.
        sql = "SELECT "
        ' When Check17 is clear, the eight group columns become literals. Every row then carries
        ' the same empty group values and does not split by group.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " OrdineBilancio.Ordine"
            sql += vbCrLf & ", OrdineBilancio.IDMacro"
            sql += vbCrLf & ", OrdineBilancio.Natura "
            sql += vbCrLf & ", gruppicoge.IdGruppi "
            sql += vbCrLf & ", gruppicoge.BudgetItem "
            sql += vbCrLf & ", gruppicoge.Gruppi "
            sql += vbCrLf & ", gruppicoge.Sottogruppi "
            sql += vbCrLf & ", gruppicoge.Dettagli  as SubAccount"


            ' The account pair depends on Check15 alone and has the same two branches inside both
            ' arms of Check17. This keeps the column count fixed whichever combination is ticked.
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", C.contoreport"
                sql += vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql += vbCrLf & ", '' as contoreport"
                sql += vbCrLf & ", '' as nomeconto"
            End If
        Else
            sql += vbCrLf & " 0 as Ordine"
            sql += vbCrLf & ", 0 as IDMacro"
            sql += vbCrLf & ", '' as Natura "
            sql += vbCrLf & ", '' as IdGruppi "
            sql += vbCrLf & ", '' as BudgetItem "
            sql += vbCrLf & ", '' as Gruppi "
            sql += vbCrLf & ", '' as Sottogruppi "
            sql += vbCrLf & ", '' as SubAccount"

            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", C.contoreport"
                sql += vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql += vbCrLf & ", '' as contoreport"
                sql += vbCrLf & ", '' as nomeconto"
            End If

        End If
        ' CheckBox9 hides the badge completely. Otherwise the badge appears only at group or
        ' account level, either as the raw P.badge or, with CheckBox1, as the linked contact's
        ' company name aliased Badge.
        If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    sql += vbCrLf & ", P.badge  "
                Else
                    sql += vbCrLf & ", C1.Nomesocietà As Badge "
                End If
            Else
                sql += vbCrLf & ", '' as badge  "
            End If
        Else
            sql += vbCrLf & ", '' as badge  "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", CC.nomesocietà as Deb_Creditor"
        Else
            sql += vbCrLf & ", '' as Deb_Creditor "
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", V.Descrizione as Curr"
        Else
            sql += vbCrLf & ", '' as Curr "
        End If
        ' Both totals are net sums of deposits minus withdrawals: Currency in transaction currency
        ' and Euro in euro. For example, rows with deposits 100 and 0 and withdrawals 0 and 30
        ' give 70.
        sql += vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        sql += vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "
        ' Only with CheckBox2 do the report-currency net and the average exchange rate come from
        ' the data. Without it, Report is 0 and TassoCambio is 1 for every row. P.IsoValuta is a
        ' real column only when Check16 is also ticked.
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then 'CheckBox2 selezionato
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", P.IsoValuta "
            Else
                sql += vbCrLf & ", 'Iso' as IsoValuta "
            End If
            sql += vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            sql += vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        Else
            ' Both branches emit the same empty literal, so Check16 has no effect while CheckBox2
            ' is clear.
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", '' AS IsoValuta "
            Else
                sql += vbCrLf & ", '' as IsoValuta "
            End If
            sql += vbCrLf & ", 0 as Report "
            sql += vbCrLf & ", 1 as TassoCambio "
        End If

        ' Check10 brings in two project titles: the row's own reporting project and, through P1,
        ' the project of the originating transaction.
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", Progetti.TitoloBreve as Progetto "
            sql += vbCrLf & ", Progetti1.TitoloBreve as [Pr Origine] "
        Else
            sql += vbCrLf & ", '' as Progetto "
            sql += vbCrLf & ", '' as [Pr Origine] "
        End If
        ' A value in C_SedeCompetenza forces the competence-site column even when Check11 is
        ' clear, unless IsNt reports that value. The same test controls the matching join,
        ' grouping key and sort key, so all four stay in step.
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & ", EE.Città as Comp "
        Else
            sql += vbCrLf & ", '' as Comp "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", EEE.Città as Field "
        Else
            sql += vbCrLf & ", '' as Field"
        End If
        ' The numeric ids follow the same check boxes as their descriptive columns, so each id
        ' appears in a row only when its label does. They come after all the descriptive columns
        ' to keep the column order stable.
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdConto "
        Else
            sql += vbCrLf & ", 0 as idconto"
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdGruppo "
        Else
            sql += vbCrLf & ", 0 as IdGruppo "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdProgettorendiconto "
        Else
            sql += vbCrLf & ", 0 as IdProgettorendiconto "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & ", P.IdSedeCompetenza "
        Else
            sql += vbCrLf & ", 0 as IdSedeCompetenza "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdSedeAmm "
        Else
            sql += vbCrLf & ", 0 as IdSedeAmm "
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdValuta "
        Else
            sql += vbCrLf & ", 0 as IdValuta "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.idcontatto"
        Else
            sql += vbCrLf & ", 0 as IdContatto "
        End If
        ' The FROM clause is built twice, once for each half of the union. Any change here must be
        ' repeated in the second half, or the two halves will filter and join differently.
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " OrdineBilancio "
        sql += vbCrLf & " INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        ' The ledger table name is inserted as raw text, so the same query can run on whichever
        ' table NomeContabilità names. P1 always reads Partitadoppia by idorigine, and as a LEFT
        ' JOIN it keeps rows that have no origin.
        sql += vbCrLf & " INNER JOIN " & NomeContabilità & "  AS P  ON gruppicoge.IDGruppo = P.idgruppo"
        sql += vbCrLf & " LEFT JOIN Partitadoppia  AS P1  ON P1.idtransazione = P.idorigine"
        ' These optional lookups are INNER JOINs. Ticking Check8, Check10, Check11 or Check12 also
        ' drops ledger rows whose currency, project or site id has no match in the lookup table.
        ' The origin project stays a LEFT JOIN.
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
            sql += vbCrLf & " LEFT JOIN Progetti as Progetti1  ON P1.IdProgettorendiconto = Progetti1.ID "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        End If
        ' The accounts join is made for the account columns and also whenever C_tipo is set or
        ' CheckBox5, CheckBox6 or CheckBox7 is ticked. Being an INNER JOIN, it then excludes rows
        ' with no matching account.
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_tipo) Or CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_tipo) Or CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        End If

        ' C1 is joined whenever group or account detail is on, even if its company name is not
        ' selected, because the badge column may read from it.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If
        ' The condition appended next begins with AND, so this relies on the two filter calls
        ' having already opened a WHERE clause.
        sql += F_Filtra()
        sql += F_FiltraDateSaldi()

        ' Restricts the first half to groups whose idmacro is 4 or 1. The second half uses the
        ' exact negation, so with the same base filters a ledger row can only fall into one half.
        sql += vbCrLf & " AND (gruppicoge.idmacro = 4 OR gruppicoge.idmacro = 1)"

        ' esclusa collects the GROUP BY keys. Each key must match a non-aggregated real column in
        ' the SELECT lists, while the literal columns need no grouping.
        Dim esclusa As String

        esclusa = ""
        ' l2 is 0 here, so "Len(esclusa) > l2" simply asks whether a key is already listed, and
        ' that decides whether the next key needs a leading comma.
        Dim l2 As Int16 = 0
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            esclusa += vbCrLf & " OrdineBilancio.Ordine"
            esclusa += vbCrLf & ", OrdineBilancio.IDMacro"
            esclusa += vbCrLf & ", OrdineBilancio.Natura "
            esclusa += vbCrLf & ", gruppicoge.IdGruppi "
            esclusa += vbCrLf & ", gruppicoge.BudgetItem "
            esclusa += vbCrLf & ", gruppicoge.Gruppi "
            esclusa += vbCrLf & ", gruppicoge.Sottogruppi "
            esclusa += vbCrLf & ", gruppicoge.Dettagli"
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                esclusa += vbCrLf & ", C.contoreport"
                esclusa += vbCrLf & ", C.nomeconto"
                esclusa += vbCrLf & ", P.IdConto "
            End If
            If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
                If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                        esclusa += vbCrLf & ", P.badge  "
                    Else
                        esclusa += vbCrLf & ", C1.Nomesocietà  "
                    End If
                Else
                End If
            End If
        Else
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                esclusa += vbCrLf & " C.contoreport"
                esclusa += vbCrLf & ", C.nomeconto"
                esclusa += vbCrLf & ", P.IdConto "
                If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                        If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                            esclusa += vbCrLf & ", P.badge  "
                        Else
                            esclusa += vbCrLf & ", C1.Nomesocietà  "
                        End If
                    Else
                    End If
                End If
            End If
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
        End If
        ' Adds the badge expression to the grouping list under the same CheckBox9, Check17/Check15
        ' and CheckBox1 conditions that put a real badge column into the SELECT.
        If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    If Len(esclusa) > l2 Then
                        esclusa += vbCrLf & ", P.badge  "
                    Else
                        esclusa += vbCrLf & " P.badge  "
                    End If
                Else
                    If Len(esclusa) > l2 Then
                        esclusa += vbCrLf & ", C1.Nomesocietà  "
                    Else
                        esclusa += vbCrLf & " C1.Nomesocietà  "
                    End If
                End If
            End If
        End If
        ' P.IsoValuta is grouped only when both CheckBox2 and Check16 are ticked, the only case in
        ' which the SELECT reads it from the data.
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(esclusa) > l2 Then
                    esclusa += vbCrLf & ", P.IsoValuta "
                Else
                    esclusa += vbCrLf & " P.IsoValuta "
                End If
            End If
        End If

        ' Example: with only Check8 ticked, esclusa is empty here, so it becomes " V.Descrizione
        ' ". Later ", P.IdValuta " follows it with a comma, giving GROUP BY V.Descrizione,
        ' P.IdValuta.
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", V.Descrizione "
            Else
                esclusa += vbCrLf & " V.Descrizione "

            End If
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", CC.nomesocietà "
            Else
                esclusa += vbCrLf & " CC.nomesocietà "
            End If
        End If

        ' Both project titles are grouped together. The second always has a comma because the
        ' first has just been written.
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", Progetti.TitoloBreve "
                esclusa += vbCrLf & ", Progetti1.TitoloBreve "
            Else
                esclusa += vbCrLf & " Progetti.TitoloBreve "
                esclusa += vbCrLf & ", Progetti1.TitoloBreve "
            End If
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", EE.Città "
            Else
                esclusa += vbCrLf & " EE.Città "
            End If
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", EEE.Città "
            Else
                esclusa += vbCrLf & " EEE.Città "
            End If
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", P.IdGruppo "
            Else
                esclusa += vbCrLf & " P.IdGruppo "
            End If
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", P.IdProgettorendiconto "
            Else
                esclusa += vbCrLf & " P.IdProgettorendiconto "
            End If
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", P.IdSedeCompetenza "
            Else
                esclusa += vbCrLf & " P.IdSedeCompetenza "
            End If
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", P.IdSedeAmm "
            Else
                esclusa += vbCrLf & " P.IdSedeAmm "
            End If
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", P.IdValuta "
            Else
                esclusa += vbCrLf & " P.IdValuta "
            End If
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(esclusa) > l2 Then
                esclusa += vbCrLf & ", P.idcontatto "
            Else
                esclusa += vbCrLf & " P.idcontatto "
            End If
        End If

        ' When there is no key at all, no GROUP BY is written. Each half then returns a single
        ' totals row made of literals and sums, and the Check9 HAVING clause is not applied.
        If Not IsNt(esclusa) Then
            ' The HAVING text is stored inside esclusa, so it is repeated after the second GROUP
            ' BY too. It keeps a group when either net total is non-zero. For example, Euro 0 with
            ' Currency 5 is kept, and only groups where both are 0 are dropped.
            If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
                esclusa += vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                esclusa += vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
            End If

            sql += vbCrLf & " GROUP BY " & vbCrLf & esclusa
        End If

        'FINE SALDI INIZIALI

        sql += vbCrLf & "UNION ALL SELECT "

        ' The second SELECT repeats the first one column for column and under the same conditions.
        ' Changing one list without the other would break the union's column match.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " OrdineBilancio.Ordine"
            sql += vbCrLf & ", OrdineBilancio.IDMacro"
            sql += vbCrLf & ", OrdineBilancio.Natura "
            sql += vbCrLf & ", gruppicoge.IdGruppi "
            sql += vbCrLf & ", gruppicoge.BudgetItem "
            sql += vbCrLf & ", gruppicoge.Gruppi "
            sql += vbCrLf & ", gruppicoge.Sottogruppi "
            sql += vbCrLf & ", gruppicoge.Dettagli  as SubAccount"


            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", C.contoreport"
                sql += vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql += vbCrLf & ", '' as contoreport"
                sql += vbCrLf & ", '' as nomeconto"
            End If
        Else
            sql += vbCrLf & " 0 as Ordine"
            sql += vbCrLf & ", 0 as IDMacro"
            sql += vbCrLf & ", '' as Natura "
            sql += vbCrLf & ", '' as IdGruppi "
            sql += vbCrLf & ", '' as BudgetItem "
            sql += vbCrLf & ", '' as Gruppi "
            sql += vbCrLf & ", '' as Sottogruppi "
            sql += vbCrLf & ", '' as SubAccount"
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", C.contoreport"
                sql += vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql += vbCrLf & ", '' as contoreport"
                sql += vbCrLf & ", '' as nomeconto"
            End If
        End If
        If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    sql += vbCrLf & ", P.badge  "
                Else
                    sql += vbCrLf & ", C1.Nomesocietà As Badge "
                End If
            Else
                sql += vbCrLf & ", '' as badge  "
            End If
        Else
            sql += vbCrLf & ", '' as badge  "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", CC.nomesocietà as Deb_Creditor"
        Else
            sql += vbCrLf & ", '' as Deb_Creditor "
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", V.Descrizione as Curr"
        Else
            sql += vbCrLf & ", '' as Curr "
        End If
        sql += vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        sql += vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", P.IsoValuta "
            Else
                sql += vbCrLf & ", 'Iso' as IsoValuta "
            End If
            sql += vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            sql += vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        Else
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", '' AS IsoValuta "
            Else
                sql += vbCrLf & ", '' as IsoValuta "
            End If
            sql += vbCrLf & ", 0 as Report "
            sql += vbCrLf & ", 1 as TassoCambio "
        End If

        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then

            sql += vbCrLf & ", Progetti.TitoloBreve as Progetto "
            sql += vbCrLf & ", Progetti1.TitoloBreve as [Pr Origine] "
        Else
            sql += vbCrLf & ", '' as Progetto "
            sql += vbCrLf & ", '' as [Pr Origine] "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & ", EE.Città as Comp "
        Else
            sql += vbCrLf & ", '' as Comp "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", EEE.Città as Field "
        Else
            sql += vbCrLf & ", '' as Field"
        End If
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdConto "
        Else
            sql += vbCrLf & ", 0 as idconto"
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdGruppo "
        Else
            sql += vbCrLf & ", 0 as IdGruppo "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdProgettorendiconto "
        Else
            sql += vbCrLf & ", 0 as IdProgettorendiconto "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & ", P.IdSedeCompetenza "
        Else
            sql += vbCrLf & ", 0 as IdSedeCompetenza "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdSedeAmm "
        Else
            sql += vbCrLf & ", 0 as IdSedeAmm "
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.IdValuta "
        Else
            sql += vbCrLf & ", 0 as IdValuta "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & ", P.idcontatto"
        Else
            sql += vbCrLf & ", 0 as IdContatto "
        End If
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " OrdineBilancio "
        sql += vbCrLf & " INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        sql += vbCrLf & " INNER JOIN " & NomeContabilità & "  AS P  ON gruppicoge.IDGruppo = P.idgruppo"
        sql += vbCrLf & " LEFT JOIN Partitadoppia  AS P1  ON P1.idtransazione = P.idorigine"
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
            sql += vbCrLf & " LEFT JOIN Progetti as Progetti1  ON P1.IdProgettorendiconto = Progetti1.ID "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        End If
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_tipo) Or CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_tipo) Or CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        End If

        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If

        ' Uses the same F_Filtra as the first half but a different date filter for the groups
        ' outside idmacro 4 and 1.
        sql += F_Filtra()
        sql += F_FiltraDateSaldiPatrimoniali()

        '  *************  Condition  ***************************
        sql += vbCrLf & " AND NOT (gruppicoge.idmacro = 4 OR gruppicoge.idmacro = 1)"

        ' The NOT EXISTS removes every ledger row whose transaction, matched on NumeroTransazione
        ' and idsede, has any line on the opening account or on either closing account. The three
        ' account ids are inserted as text when the SQL is built, and Id_contoApertura is called
        ' each time.
        If Not IsNt(C_Progetto) And Not Check7.CheckState = System.Windows.Forms.CheckState.Checked Then 'solo se non si ha un parametro che ritorna un report a livello di progetto (progetto-progetto origine)
            sql += vbCrLf & " and "
            sql += vbCrLf & " (NOT EXISTS"
            sql += vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
            sql += vbCrLf & "  WHERE"
            sql += vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql += vbCrLf & " and B.idsede = P.idsede)"
            sql += vbCrLf & " and ("
            sql += vbCrLf & " b.idconto = " & Id_contoApertura()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & C_ChiusuraP
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & C_ChiusuraE
            sql += vbCrLf & "))) "
        End If

        If Not IsNt(esclusa) Then
            ' la clausola having è già in esclusa dal primo raggruppamento
            sql += vbCrLf & " GROUP BY " & vbCrLf & esclusa
        End If

        ' ORDER BY

        sql += vbCrLf & " ORDER BY "
        ' l2 is reused as a marker for the string length just after "ORDER BY". Any growth past it
        ' means a sort key is already written and the next one needs a comma.
        l2 = Len(sql)

        ' Group-level sorting uses the balance order, macro, group and budget item. With Check15,
        ' the report account and account name follow, so accounts sort within their groups.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " Ordine"
            sql += vbCrLf & ",  OrdineBilancio.IDMacro"
            sql += vbCrLf & ", gruppicoge.IdGruppi "
            sql += vbCrLf & ", BudgetItem "
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & ", contoreport "
                sql += vbCrLf & ", nomeconto "
            End If
        Else
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql += vbCrLf & " contoreport "
                sql += vbCrLf & ", nomeconto "
            End If
        End If
        ' The remaining sort keys are added in a fixed order: project, ISO currency, currency,
        ' competence site, administrative site. For example, with only Check10 and Check8 ticked
        ' the clause becomes ORDER BY Progetto, Curr.
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(sql) > l2 Then
                sql += vbCrLf & ", Progetto "
            Else
                sql += vbCrLf & " Progetto "
            End If
        End If
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(sql) > l2 Then
                    sql += vbCrLf & ", IsoValuta "
                Else
                    sql += vbCrLf & " IsoValuta "
                End If
            End If
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(sql) > l2 Then
                sql += vbCrLf & ",  Curr"
            Else
                sql += vbCrLf & "  Curr"
            End If
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            If Len(sql) > l2 Then
                sql += vbCrLf & ", Comp "
            Else
                sql += vbCrLf & " Comp "
            End If
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(sql) > l2 Then
                sql += vbCrLf & ", Field "
            Else
                sql += vbCrLf & " Field "
            End If
        End If
        ' If no option added a sort key, Euro is used so the ORDER BY clause is never left empty.
        If Len(sql) = l2 Then
            sql += vbCrLf & " Euro "
        End If

        ' The returned text is the complete statement, including ORDER BY, and it is also left in
        ' the sql member.
        Return sql

    End Function


End Class
