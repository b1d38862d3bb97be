' Builds the balance query for the movements filter form and reads the badge of the grid row the
' user is on. StringaSaldi turns the check boxes and the site and type filters into one SELECT
' over the ledger table named in NomeContabilità. That table is joined to the balance order, to
' the groups and to the lookup tables the chosen columns need, followed by the text of F_Filtra
' and F_FiltraDateSaldi, a GROUP BY and an ORDER BY. BadgeFind and BadgeFindDG2 do the same job
' for DataGrid1 and DataGrid2: they read the Badge cell of the current row, return it and leave it
' in P_BadgeOri and P_Badge.
Imports ValmeRio.Utility
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every output column is always present with the same name and place. A checked box brings the
    ''' real field and its join; an unchecked one brings a constant such as '' or 0 under the same
    ''' alias, so the result's columns do not change whatever is chosen. Constant columns need no
    ''' grouping, which is why GroupBy holds only the real fields.
    ''' </summary>
    Private Function StringaSaldi() As String
        sql = "SELECT "
        ' Check17 brings the balance order and chart group fields.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " OrdineBilancio.Ordine"
            sql = sql & vbCrLf & ", OrdineBilancio.IDMacro"
            sql = sql & vbCrLf & ", OrdineBilancio.Natura "
            sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem "
            sql = sql & vbCrLf & ", gruppicoge.Gruppi "
            sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "

            sql = sql & vbCrLf & ", gruppicoge.Dettagli  as SubAccount"
            ' Check15 adds the account code and name from conti C.
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", C.contoreport"
                sql = sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql = sql & vbCrLf & ", '' as contoreport"
                sql = sql & vbCrLf & ", '' as nomeconto"
            End If
        Else
            sql = sql & vbCrLf & " 0 as Ordine"
            sql = sql & vbCrLf & ", 0 as IDMacro"
            sql = sql & vbCrLf & ", '' as Natura "
            sql = sql & vbCrLf & ", '' as IdGruppi "
            sql = sql & vbCrLf & ", '' as BudgetItem "
            sql = sql & vbCrLf & ", '' as Gruppi "
            sql = sql & vbCrLf & ", '' as Sottogruppi "

            sql = sql & vbCrLf & ", '' as SubAccount"
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", C.contoreport"
                sql = sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql = sql & vbCrLf & ", '' as contoreport"
                sql = sql & vbCrLf & ", '' as nomeconto"
            End If
        End If
        ' CheckBox9 hides the badge. Otherwise the badge shows only with group or account detail,
        ' and CheckBox1 puts the company name found through C1 in its place, still under the alias
        ' Badge, which BadgeFind reads back.
        If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & ", P.badge  "
                Else
                    sql = sql & vbCrLf & ", C1.Nomesocietà As Badge "
                End If
            Else
                sql = sql & vbCrLf & ", '' as badge  "
            End If
        Else
            sql = sql & vbCrLf & ", '' as badge  "
        End If
        ' Check14 shows the counterparty name from contatti CC.
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
        Else
            sql = sql & vbCrLf & ", '' as Deb_Creditor "
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", V.Descrizione as Curr"
        Else
            sql = sql & vbCrLf & ", '' as Curr "
        End If
        ' Both sums take deposits minus withdrawals: rows with 100 and 30 deposited and 50
        ' withdrawn give 80, once in the movement currency and once in euro.
        sql = sql & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        sql = sql & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "

        'valuta rendiconto 
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' With CheckBox2 the report amounts are summed, and Check16 splits them by IsoValuta;
            ' otherwise that column is the text Iso. The exchange rate is the plain average over
            ' the rows of each group, so rates 1.10 and 1.20 give 1.15 whatever the amounts.
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", P.IsoValuta "
            Else
                sql = sql & vbCrLf & ", 'Iso' as IsoValuta "
            End If
            sql = sql & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            sql = sql & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        Else
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", '' AS IsoValuta "
            Else
                sql = sql & vbCrLf & ", '' as IsoValuta "
            End If
            ' Without report figures the columns stay, with 0 and a rate of 1.
            sql = sql & vbCrLf & ", 0 as Report "
            sql = sql & vbCrLf & ", 1 as TassoCambio "
        End If


        'rendiconto 

        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", Progetti.TitoloBreve as Progetto "
            sql = sql & vbCrLf & ", '' as [Pr Origine] "
        Else
            sql = sql & vbCrLf & ", '' as Progetto "
            sql = sql & vbCrLf & ", '' as [Pr Origine] "
        End If
        ' The competence site appears when Check11 is checked or a competence site filter is set;
        ' the same test guards its join, grouping and sort, so all four stay in step.
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_SedeCompetenza) = False Then
            sql = sql & vbCrLf & ", EE.Città as Comp "
        Else
            sql = sql & vbCrLf & ", '' as Comp "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", EEE.Città as Field "
        Else
            sql = sql & vbCrLf & ", '' as Field"
        End If
        'rendiconto 

        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The id columns follow the same boxes as the matching name columns above.
            sql = sql & vbCrLf & ", P.IdConto "
        Else
            sql = sql & vbCrLf & ", 0 as idconto"
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdGruppo "
        Else
            sql = sql & vbCrLf & ", 0 as IdGruppo "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdProgettorendiconto "
        Else
            sql = sql & vbCrLf & ", 0 as IdProgettorendiconto "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_SedeCompetenza) = False Then
            sql = sql & vbCrLf & ", P.IdSedeCompetenza "
        Else
            sql = sql & vbCrLf & ", 0 as IdSedeCompetenza "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdSedeAmm "
        Else
            sql = sql & vbCrLf & ", 0 as IdSedeAmm "
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdValuta "
        Else
            sql = sql & vbCrLf & ", 0 as IdValuta "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.idcontatto"
        Else
            sql = sql & vbCrLf & ", 0 as IdContatto "
        End If
        ' The inner joins keep only movements whose group has a gruppicoge row and whose group
        ' macro has an OrdineBilancio row.
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " OrdineBilancio "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        ' NomeContabilità is written into the text as the ledger table name, aliased P for every
        ' later reference.
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & "  AS P  ON gruppicoge.IDGruppo = P.idgruppo"
        ' Partitadoppia has no idorigine (only partitadoppiaExtra does), so here [Pr Origine] stays
        ' empty.
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The inner joins on currency, project and sites drop movements with no match in those
            ' tables; each is added only with the columns that need it.
            sql = sql & vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_SedeCompetenza) = False Then
            sql = sql & vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        End If
        ' conti C is joined for the account columns and also when a type filter is set or
        ' CheckBox5, 6 or 7 is checked, although its columns reach the SELECT only with Check15.
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_tipo) = False Or CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_tipo) = False Or CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The left join keeps movements with no contact; their Deb_Creditor is then null.
            sql = sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' C1 supplies the company name for the badge column when CheckBox1 is checked; the
            ' left join keeps movements whose badge matches no contact.
            sql = sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If
        ' The text from F_Filtra and F_FiltraDateSaldi goes after the joins and before GROUP BY.
        sql = sql & F_Filtra()
        sql = sql & F_FiltraDateSaldi()

        ' GroupBy is built on its own so it can be left out when empty. With Lunghezza at 0, a
        ' non-empty GroupBy means an item is already there and the next one needs a comma: Check8
        ' alone gives V.Descrizione, then , P.IdValuta.
        Dim GroupBy As String = ""
        Dim Lunghezza As Int16 = 0

        ' The group fields match those selected under Check17, since each real column in the
        ' SELECT has to appear in GROUP BY.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then

            GroupBy = GroupBy & vbCrLf & " OrdineBilancio.Ordine"
            GroupBy = GroupBy & vbCrLf & ", OrdineBilancio.IDMacro"
            GroupBy = GroupBy & vbCrLf & ", OrdineBilancio.Natura "
            GroupBy = GroupBy & vbCrLf & ", gruppicoge.IdGruppi "
            GroupBy = GroupBy & vbCrLf & ", gruppicoge.BudgetItem "
            GroupBy = GroupBy & vbCrLf & ", gruppicoge.Gruppi "
            GroupBy = GroupBy & vbCrLf & ", gruppicoge.Sottogruppi "

            GroupBy = GroupBy & vbCrLf & ", gruppicoge.Dettagli"
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                GroupBy = GroupBy & vbCrLf & ", C.contoreport"
                GroupBy = GroupBy & vbCrLf & ", C.nomeconto"
                GroupBy = GroupBy & vbCrLf & ", P.IdConto "
            End If

            If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
                If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                        GroupBy = GroupBy & vbCrLf & ", P.badge  "
                    Else
                        GroupBy = GroupBy & vbCrLf & ", C1.Nomesocietà  "
                    End If
                Else
                End If
            Else
            End If
        Else
            ' Without Check17 the account fields start the list, so the first one has no comma.
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                GroupBy = GroupBy & vbCrLf & " C.contoreport"
                GroupBy = GroupBy & vbCrLf & ", C.nomeconto"
                GroupBy = GroupBy & vbCrLf & ", P.IdConto "
                If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                        If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                            GroupBy = GroupBy & vbCrLf & ", P.badge  "
                        Else
                            GroupBy = GroupBy & vbCrLf & ", C1.Nomesocietà "
                        End If
                    Else
                    End If
                End If
            End If
        End If

        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
        End If
        ' The badge, or the company name in its place, is grouped under the same conditions as in
        ' the SELECT.
        If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    If Len(GroupBy) > Lunghezza Then
                        GroupBy = GroupBy & vbCrLf & ", P.badge  "
                    Else
                        GroupBy = GroupBy & vbCrLf & " P.badge  "
                    End If
                Else
                    If Len(GroupBy) > Lunghezza Then
                        GroupBy = GroupBy & vbCrLf & ", C1.Nomesocietà  "
                    Else
                        GroupBy = GroupBy & vbCrLf & " C1.Nomesocietà  "
                    End If
                End If
            End If
        Else
        End If

        'valuta rendiconto 
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The IsoValuta split is grouped only when CheckBox2 and Check16 are both checked, as
            ' in the SELECT.
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(GroupBy) > Lunghezza Then
                    GroupBy = GroupBy & vbCrLf & ", P.IsoValuta "
                Else
                    GroupBy = GroupBy & vbCrLf & " P.IsoValuta "
                End If
            End If
        Else
        End If

        ' From here each checked name column and then each id column is added, with the comma
        ' decided by whether GroupBy already holds text.
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", V.Descrizione "
            Else
                GroupBy = GroupBy & vbCrLf & " V.Descrizione "
            End If
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", CC.nomesocietà "
            Else
                GroupBy = GroupBy & vbCrLf & " CC.nomesocietà "
            End If
        End If

        'rendiconto 
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", Progetti.TitoloBreve "

            Else
                GroupBy = GroupBy & vbCrLf & " Progetti.TitoloBreve "

            End If
        End If

        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_SedeCompetenza) = False Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", EE.Città "
            Else
                GroupBy = GroupBy & vbCrLf & " EE.Città "
            End If
        End If

        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", EEE.Città "
            Else
                GroupBy = GroupBy & vbCrLf & " EEE.Città "
            End If
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", P.IdGruppo "
            Else
                GroupBy = GroupBy & vbCrLf & " P.IdGruppo "
            End If
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", P.IdProgettorendiconto "
            Else
                GroupBy = GroupBy & vbCrLf & " P.IdProgettorendiconto "
            End If
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_SedeCompetenza) = False Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", P.IdSedeCompetenza "
            Else
                GroupBy = GroupBy & vbCrLf & " P.IdSedeCompetenza "
            End If
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", P.IdSedeAmm "
            Else
                GroupBy = GroupBy & vbCrLf & " P.IdSedeAmm "
            End If
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", P.IdValuta "
            Else
                GroupBy = GroupBy & vbCrLf & " P.IdValuta "
            End If
        End If

        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(GroupBy) > Lunghezza Then
                GroupBy = GroupBy & vbCrLf & ", P.idcontatto "
            Else
                GroupBy = GroupBy & vbCrLf & " P.idcontatto "
            End If
        End If

        ' With no grouping, the query sums all filtered movements into a single row.
        If IsNt(GroupBy) = False Then
            ' Check9 keeps only groups where the euro sum or the currency sum is not zero, so a
            ' group at 0 euro and 0 currency is dropped.
            If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
                GroupBy = GroupBy & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                GroupBy = GroupBy & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
            End If

            sql = sql & vbCrLf & " GROUP BY " & vbCrLf & GroupBy
        End If
        ' Lunghezza now holds the length of the text up to ORDER BY, so any later addition makes
        ' the text longer and the next key gets a comma.
        sql = sql & vbCrLf & " ORDER BY "
        Lunghezza = Len(sql)
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The sort keys use SELECT aliases such as Ordine, contoreport, Curr, Comp and Field.
            sql = sql & vbCrLf & " Ordine"
            sql = sql & vbCrLf & ", OrdineBilancio.IDMacro"
            sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
            sql = sql & vbCrLf & ", BudgetItem "
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", contoreport "
                sql = sql & vbCrLf & ", nomeconto "
            End If
        Else
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " contoreport "
                sql = sql & vbCrLf & ", nomeconto "
            End If
        End If
        'rendiconto 
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Project title, report currency, currency and sites follow in that order, each with a
            ' comma only after an earlier key.
            If Len(sql) > Lunghezza Then
                sql = sql & vbCrLf & ", Progetti.TitoloBreve "
            Else
                sql = sql & vbCrLf & " Progetti.TitoloBreve "
            End If
        End If

        'valuta rendiconto 
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(sql) > Lunghezza Then
                    sql = sql & vbCrLf & ", IsoValuta "
                Else
                    sql = sql & vbCrLf & " IsoValuta "
                End If
            End If
        Else
        End If

        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(sql) > Lunghezza Then
                sql = sql & vbCrLf & ",  Curr"
            Else
                sql = sql & vbCrLf & "  Curr"
            End If
        End If

        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or IsNt(C_SedeCompetenza) = False Then
            If Len(sql) > Lunghezza Then
                sql = sql & vbCrLf & ", Comp "
            Else
                sql = sql & vbCrLf & " Comp "
            End If
        End If

        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(sql) > Lunghezza Then
                sql = sql & vbCrLf & ", Field "
            Else
                sql = sql & vbCrLf & " Field "
            End If
        End If

        ' When no key was added the result is sorted by Euro, so ORDER BY is never left empty;
        ' with no box checked the query ends in ORDER BY Euro.
        If Len(sql) = Lunghezza Then
            sql = sql & vbCrLf & " Euro "
        End If
        StringaSaldi = sql
    End Function

    ''' <summary>
    ''' Returns the badge of DataGrid1's current row, or an empty string when the grid is missing,
    ''' and stores it in P_BadgeOri and P_Badge for the rest of the form.
    ''' </summary>
    Private Function BadgeFind() As String
        Dim sStringa As String

        BadgeFind = ""
        If DataGrid1 Is Nothing Then
            Exit Function
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Function
        End If
        sStringa = ""


        ' Without CheckBox1 the Badge cell holds the badge itself. With it the cell holds a
        ' company name, as StringaSaldi selects it, so the badge is looked up in Contatti by that
        ' name through CaricaLikeValore.
        If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Not IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells!Badge.Value) Then
                sStringa = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells!Badge.Value
            End If
        Else
            If Not IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells!Badge.Value) Then
                sStringa = CaricaLikeValore("Contatti", "Badge", "Nomesocietà", CStr(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells!Badge.Value))
            End If
        End If

        ' Both shared values get the same badge, so they are equal straight after this call.
        P_BadgeOri = sStringa
        P_Badge = sStringa
        BadgeFind = sStringa

    End Function

    ''' <summary>
    ''' Same as BadgeFind, for the current row of DataGrid2.
    ''' </summary>
    Private Function BadgeFindDG2() As String
        Dim sStringa As String

        BadgeFindDG2 = ""
        If DataGrid2 Is Nothing Then
            Exit Function
        End If
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Function
        End If
        sStringa = ""


        If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If Not IsNt(DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells!Badge.Value) Then
                sStringa = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells!Badge.Value
            End If
        Else
            If Not IsNt(DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells!Badge.Value) Then
                sStringa = CaricaLikeValore("Contatti", "Badge", "Nomesocietà", CStr(DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells!Badge.Value))
            End If
        End If

        P_BadgeOri = sStringa
        P_Badge = sStringa
        BadgeFindDG2 = sStringa

    End Function


End Class
