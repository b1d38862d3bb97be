' Builds an aggregated balance query from the form's checkboxes, runs it, and shows the result in
' DataGrid2. There is also a small handler that selects the whole start-number text on entry.
' RidimensionaSaldiLoco assembles the SQL in the shared field sql in a fixed order: SELECT list,
' FROM and joins, the F_Filtra conditions plus its own WHERE terms, GROUP BY with an optional
' HAVING, then ORDER BY. Unchecked dimensions are emitted as '' or 0 placeholders so the result
' columns keep fixed positions, which lets the formatting code address them by index. The filled
' ElencoS table is bound through a BindingSource, then Calcola_totali runs and the previous
' selection held in PosDgv2 and PosStart2 is restored.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions


Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each dimension checkbox drives four places that must agree: the SELECT column, the join that
    ''' supplies it, the GROUP BY expression, and the ORDER BY term. Adding a dimension means
    ''' touching all four, plus the index-based grid formatting below.
    ''' </summary>
    Private Sub RidimensionaSaldiLoco()

        ' Errors while the SQL text is being built are skipped silently. Error reporting only
        ' starts at the On Error GoTo placed just before the query runs.
        On Error Resume Next
        DataGrid2.Visible = True
        DataGrid1.Visible = False
        DataGrid3.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False

        ElencoS = New DataTable
        ' The SELECT list always starts with Ordine, IDMacro, Natura, IdGruppi, BudgetItem,
        ' Gruppi, Sottogruppi, contoreport, nomeconto, Badge, Deb_Creditor, Curr, Currency and
        ' Euro, at indexes 0 to 13. When a dimension is off, a literal takes its place so later
        ' indexes do not shift.
        sql = "SELECT "
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then

            sql = sql & vbCrLf & " OrdineBilancio.Ordine"
            sql = sql & vbCrLf & ", OrdineBilancio.IDMacro"
            sql = sql & vbCrLf & ", OrdineBilancio.Natura "
            sql = sql & vbCrLf & ", G.IdGruppi "
            sql = sql & vbCrLf & ", G.BudgetItem "
            sql = sql & vbCrLf & ", G.Gruppi "
            sql = sql & vbCrLf & ", G.Sottogruppi "
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then

                sql = sql & vbCrLf & ", C.contoreport"
                sql = sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql = sql & vbCrLf & ", '' as contoreport"
                sql = sql & vbCrLf & ", '' as nomeconto"
            End If
        Else
            ' Without Check17 the chart-of-accounts columns are constants, so they need no GROUP
            ' BY entry. The contoreport/nomeconto choice is repeated here because it depends only
            ' on Check15.
            sql = sql & vbCrLf & " 0 as Ordine"
            sql = sql & vbCrLf & ", 0 as IDMacro"
            sql = sql & vbCrLf & ", '' as Natura "
            sql = sql & vbCrLf & ", '' as IdGruppi "
            sql = sql & vbCrLf & ", '' as BudgetItem "
            sql = sql & vbCrLf & ", '' as Gruppi "
            sql = sql & vbCrLf & ", '' as Sottogruppi "
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then

                sql = sql & vbCrLf & ", C.contoreport"
                sql = sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql = sql & vbCrLf & ", '' as contoreport"
                sql = sql & vbCrLf & ", '' as nomeconto"
            End If
        End If
        ' Badge is a real column only when grouping by group or account. With CheckBox1 checked it
        ' shows the contact's company name found through the C1 join on badge, instead of the raw
        ' badge value.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or
           Check15.CheckState = System.Windows.Forms.CheckState.Checked Then

            If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", P.badge As Badge "
            Else
                sql = sql & vbCrLf & ", C1.Nomesocietà As Badge "
            End If

        Else
            sql = sql & vbCrLf & ", '' as badge  "
        End If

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
        ' Both sums are signed net balances: deposits minus withdrawals. Currency uses original
        ' amounts and Euro uses converted amounts. Example: deposits 150 and withdrawals 40 give
        ' 110.
        sql = sql & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        sql = sql & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "
        ' CheckBox2 inserts three columns right after Euro: IsoValuta, the Report net sum, and the
        ' average exchange rate. This moves every later column up by three, which is why the grid
        ' formatting below branches on CheckBox2. Without Check16 the ISO code is the literal
        ' 'Iso', so it does not split groups.
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", P.IsoValuta "
            Else
                sql = sql & vbCrLf & ", 'Iso' as IsoValuta "
            End If
            sql = sql & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            sql = sql & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", Progetti.TitoloBreve as Progetto "
        Else
            sql = sql & vbCrLf & ", '' as Progetto "
        End If
        ' A non-empty C_SedeComp forces the competence-site column and its EE join on even when
        ' Check11 is unchecked, because the site filter further down relies on it.
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_SedeComp) Then
            sql = sql & vbCrLf & ", EE.Città as Comp "
        Else
            sql = sql & vbCrLf & ", '' as Comp "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then

            sql = sql & vbCrLf & ", EEE.Città as Field "
        Else
            sql = sql & vbCrLf & ", '' as Field"

        End If
        ' The trailing id columns mirror the descriptive ones and use 0 when off. The grid hides
        ' them by index later.
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then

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
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_SedeComp) Then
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
        ' OrdineBilancio and gruppicoge are always inner-joined. Rows whose group has no
        ' balance-order entry therefore never appear.
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " OrdineBilancio "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge G ON OrdineBilancio.IDMacroContiCoge = G.IDMacro"
        sql = sql & vbCrLf & " INNER JOIN "
        ' The postings source is chosen by precedence. CheckBox5 (PN_Loco) wins over CheckBox6
        ' (PN_HQ), and Partitadoppia is used when neither is checked. All three are aliased P, so
        ' the rest of the query is the same for each.
        If CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " PN_Loco "
        Else
            If CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ  "
            Else
                sql = sql & vbCrLf & "  Partitadoppia"
            End If
        End If

        ' These joins are inner joins. A posting with no matching currency, project or site row is
        ' dropped from the totals whenever that dimension is selected.
        sql = sql & vbCrLf & "   AS P    ON G.IDGruppo = P.idgruppo"

        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_SedeComp) Then
            sql = sql & vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        End If
        ' conti is joined when Check15 is checked, and also whenever C_tipo is set or any of
        ' CheckBox5, CheckBox6 or CheckBox7 is checked, even if no C column is selected. Being an
        ' inner join, it drops postings whose account is missing.
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_tipo) Or
           CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or
           CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or
           CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        End If
        ' contatti is left-joined on the same conditions, so postings without a contact keep their
        ' row with a null name.
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_tipo) Or
           CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or
           CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or
           CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        End If

        ' This second contatti join matches by badge and provides the company name used when
        ' CheckBox1 is checked.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or
           Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If

        ' F_Filtra may or may not add its own WHERE. InStr looks for a lowercase "where" to decide
        ' whether the next condition is joined with "and" or opens a new WHERE clause. The
        ' account-class term that follows is always present.
        sql = sql & F_Filtra()
        If InStr(1, sql, "where") Then
            sql = sql & vbCrLf & " and "

        Else
            sql = sql & vbCrLf & " where "

        End If


        ' The account-class range is taken from C.idmastro when accounts are grouped (C is joined
        ' then), otherwise from G.idmacro. CheckBox8 narrows it to class 4, CheckBox10 to class 1,
        ' and otherwise classes 1 through 4 are all included. CheckBox8 is tested first.
        If CheckBox8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " (C.idmastro = 4)   "
            Else
                sql = sql & vbCrLf & " (G.idmacro =4)   "
            End If
        Else
            If CheckBox10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & " (C.idmastro = 1)   "
                Else
                    sql = sql & vbCrLf & " (G.idmacro =1)   "
                End If
            Else
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & " (C.idmastro between 1 and 4)   "
                Else
                    sql = sql & vbCrLf & " (G.idmacro between 1 and 4)   "
                End If
            End If
        End If

        ' The date range applies only when both boxes are filled. A single date is ignored, not
        ' used as an open bound.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            sql = sql & vbCrLf & "  and  "
            sql = sql & vbCrLf & " ( P.DataTransazione Between " & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text) & ")"

        End If

        ' With a site in C_SedeComp and Escluso set, a posting is kept in two cases. One is when
        ' its competence site matches and its administrative site is not 1. The other is when its
        ' administrative site matches, whatever its competence site.
        If Not IsNt(C_SedeComp) And Escluso Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
            sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
            sql = sql & vbCrLf & "   )"

        End If
        '10/09/2020
        sql = sql & vbCrLf & " and (NOT EXISTS"
        ' Whole transactions are excluded. Any transaction number in the same site that has at
        ' least one line on either closing account is left out of every total, including lines on
        ' other accounts.
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        ' selectr collects the raw column expressions for GROUP BY. Aliases cannot be used there.
        ' Lr stays 0, so the comma test simply asks whether selectr already holds an entry.
        Dim selectr As String
        Dim Lr As Int16

        selectr = ""

        Lr = 0

        ' Only real, non-constant columns are added here. They match, one for one, the dimension
        ' columns chosen in the SELECT above.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then

            selectr = selectr & vbCrLf & " OrdineBilancio.Ordine"
            selectr = selectr & vbCrLf & ", OrdineBilancio.IDMacro"
            selectr = selectr & vbCrLf & ", OrdineBilancio.Natura "
            selectr = selectr & vbCrLf & ", G.IdGruppi "
            selectr = selectr & vbCrLf & ", G.BudgetItem "
            selectr = selectr & vbCrLf & ", G.Gruppi "
            selectr = selectr & vbCrLf & ", G.Sottogruppi "
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                selectr = selectr & vbCrLf & ", C.contoreport"
                selectr = selectr & vbCrLf & ", C.nomeconto"
                selectr = selectr & vbCrLf & ", P.IdConto "
            End If
            If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or
               Check15.CheckState = System.Windows.Forms.CheckState.Checked Then

                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    selectr = selectr & vbCrLf & ", P.badge  "
                Else
                    selectr = selectr & vbCrLf & ", C1.Nomesocietà  "
                End If

            Else

            End If
        Else
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                selectr = selectr & vbCrLf & " C.contoreport"
                selectr = selectr & vbCrLf & ", C.nomeconto"
                selectr = selectr & vbCrLf & ", P.IdConto "
                If CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    selectr = selectr & vbCrLf & ", P.badge  "
                Else
                    selectr = selectr & vbCrLf & ", C1.Nomesocietà  "
                End If
            End If
        End If
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or
           Check15.CheckState = System.Windows.Forms.CheckState.Checked Then

        End If
        ' When grouping by group or account, badge must be in GROUP BY because it is selected as a
        ' real column.
        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Or
           Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.badge  "
            Else
                selectr = selectr & vbCrLf & " P.badge  "
            End If
        End If
        ' IsoValuta is grouped only when it is the real column (Check16). The 'Iso' literal needs
        ' no grouping.
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(selectr) > Lr Then
                    selectr = selectr & vbCrLf & ", P.IsoValuta "
                Else
                    selectr = selectr & vbCrLf & " P.IsoValuta "
                End If
            End If
        End If
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", V.Descrizione "
            Else
                selectr = selectr & vbCrLf & " V.Descrizione "
            End If
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", CC.nomesocietà "
            Else
                selectr = selectr & vbCrLf & " CC.nomesocietà "
            End If
        End If

        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", Progetti.TitoloBreve "
            Else
                selectr = selectr & vbCrLf & " Progetti.TitoloBreve "
            End If
        Else
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_SedeComp) Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", EE.Città "
            Else
                selectr = selectr & vbCrLf & " EE.Città "
            End If
        Else
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", EEE.Città "
            Else
                selectr = selectr & vbCrLf & " EEE.Città "
            End If
        Else

        End If

        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.IdGruppo "
            Else
                selectr = selectr & vbCrLf & " P.IdGruppo "
            End If
        Else
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.IdProgettorendiconto "
            Else
                selectr = selectr & vbCrLf & " P.IdProgettorendiconto "
            End If
        Else

        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_SedeComp) Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.IdSedeCompetenza "
            Else
                selectr = selectr & vbCrLf & " P.IdSedeCompetenza "
            End If
        Else

        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.IdSedeAmm "
            Else
                selectr = selectr & vbCrLf & " P.IdSedeAmm "
            End If
        Else

        End If

        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.IdValuta "
            Else
                selectr = selectr & vbCrLf & " P.IdValuta "
            End If
        Else
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(selectr) > Lr Then
                selectr = selectr & vbCrLf & ", P.idcontatto "
            Else
                selectr = selectr & vbCrLf & " P.idcontatto "
            End If
        Else

        End If
        ' The HAVING text is appended to selectr, so it lands after the GROUP BY list. It keeps a
        ' group if either net sum is non-zero. If no dimension is selected, there is no GROUP BY
        ' and no HAVING, and the query returns a single grand-total row whatever Check9 says.
        If Not IsNt(selectr) Then
            If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
                selectr = selectr & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                selectr = selectr & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
            End If
            sql = sql & vbCrLf & " GROUP BY " & vbCrLf & selectr
        End If


        sql = sql & vbCrLf & " ORDER BY "
        ' Lr now records the length right after "ORDER BY". A longer sql means a sort key has
        ' already been added, so the next one needs a leading comma.
        Lr = Len(sql)

        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " Ordine"
            sql = sql & vbCrLf & ",  OrdineBilancio.IDMacro"
            sql = sql & vbCrLf & ", G.IdGruppi "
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
        'IdProgettoRendiconto
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(sql) > Lr Then
                sql = sql & vbCrLf & ", TitoloBreve "
            Else
                sql = sql & vbCrLf & " TitoloBreve "
            End If
        Else

        End If
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then

                If Len(sql) > Lr Then
                    sql = sql & vbCrLf & ", IsoValuta "
                Else
                    sql = sql & vbCrLf & " IsoValuta "
                End If
            End If
        End If

        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then


            If Len(sql) > Lr Then
                sql = sql & vbCrLf & ",  Curr"
            Else
                sql = sql & vbCrLf & "  Curr"
            End If
        Else

        End If

        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
            Not IsNt(C_SedeComp) Then
            If Len(sql) > Lr Then
                sql = sql & vbCrLf & ", Comp "
            Else
                sql = sql & vbCrLf & " Comp "
            End If
        Else

        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then

            If Len(sql) > Lr Then
                sql = sql & vbCrLf & ", Field "
            Else
                sql = sql & vbCrLf & " Field "
            End If
        Else

        End If
        ' If no sort key was added, the length is unchanged and Euro is used so the ORDER BY
        ' clause is never left empty. Example: with only Check9 checked the clause becomes "ORDER
        ' BY Euro".
        If Len(sql) = Lr Then
            sql = sql & vbCrLf & " Euro "

        End If
        ' From here on, a failing statement jumps to MIerr. That handler reports the error, saves
        ' the SQL, then resumes at the following statement.
        On Error GoTo MIerr
        Apri_Cs1()
        ElencoS = New DataTable
        Command02 = cs1.CreateCommand
        Command02.CommandText = sql
        ' The exact SQL text run for this grid is kept in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command02.CommandText

        ElencoS.Clear()

        ' Load takes its schema from the reader, so the DataTable's columns follow the SELECT
        ' order exactly. The index-based formatting below depends on that.
        ElencoS.Load(Command02.ExecuteReader())
        Command02.Dispose()


        DataGrid2.InitializeLifetimeService()
        DataGrid2.ReadOnly = 0
        Dim BS1 As New BindingSource(ElencoS, Nothing)

        DataGrid2.DataSource = BS1

        If DataGrid2.DataSource IsNot Nothing Then
            Dim col1 As DataGridViewColumn
            For Each col1 In Me.DataGrid2.Columns
                ' Each header cell is wrapped in an auto-filter header cell that keeps the
                ' original as its base. Fonts and colours are then set per column.
                col1.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col1.HeaderCell)
                col1.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                col1.DefaultCellStyle.BackColor = Color.LightGray

            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        DataGrid2.ReadOnly = 1
        ' The connection and command are closed once the data is in ElencoS. The grid works only
        ' on the in-memory table after this point.
        Cs_close(cs1, Command02)

        ' Formatting errors are skipped silently from here on. A missing column index just leaves
        ' that setting undone.
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = True
            DataGrid2.Columns(i).DefaultCellStyle.BackColor = Color.LightGray

        Next

        DataGrid2.Visible = True
        DataGrid3.Visible = False
        DataGrid1.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False


        ' Ordine and IDMacro are used for grouping and sorting but are never displayed.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Visible = False

        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(2).Width = 130
            DataGrid2.Columns(3).Width = 60
            DataGrid2.Columns(4).Width = 90
            DataGrid2.Columns(5).Width = 200
            DataGrid2.Columns(6).Width = 280

        Else
            DataGrid2.Columns(2).Visible = False
            DataGrid2.Columns(3).Visible = False
            DataGrid2.Columns(4).Visible = False
            DataGrid2.Columns(5).Visible = False
            DataGrid2.Columns(6).Visible = False

        End If

        ' Columns 7 and 8 are contoreport and nomeconto. Badge at 9 stays visible in every case,
        ' and Deb_Creditor at 10 is hidden unless Check14 is checked.
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(7).Width = 130
            DataGrid2.Columns(8).Width = 350
        Else
            DataGrid2.Columns(7).Visible = False
            DataGrid2.Columns(8).Visible = False

        End If

        DataGrid2.Columns(9).Width = 90
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then

            DataGrid2.Columns(10).Width = 350
        Else
            DataGrid2.Columns(10).Visible = False


        End If

        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(11).Width = 70
        Else

        End If
        ' Indexes 12 and 13 are the Currency and Euro sums. Widths from 14 up are generic until
        ' the CheckBox2 branch below sets the layout.
        DataGrid2.Columns(12).Width = 120

        DataGrid2.Columns(13).Width = 200
        DataGrid2.Columns(14).Width = 200
        DataGrid2.Columns(15).Width = 200
        DataGrid2.Columns(16).Width = 200
        DataGrid2.Columns(17).Width = 200
        DataGrid2.Columns(18).Width = 200
        DataGrid2.Columns(17).Width = 200
        ' With CheckBox2 checked, indexes 17, 18 and 19 are Progetto, Comp and Field. In the other
        ' layout, the loop starting at 16 hides them anyway.
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(17).Width = 300
        Else
            DataGrid2.Columns(17).Visible = False

        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Or
           Not IsNt(C_SedeComp) Then
            DataGrid2.Columns(18).Width = 150

        Else
            DataGrid2.Columns(18).Visible = False

        End If
        ' Both net sums are right-aligned with two decimals and thousands separators, e.g. 1234.5
        ' shows as 1,234.50.
        For i = 12 To 13
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format _
            = "#,##0.00"

        Next
        ' Index 15 is the Report sum when CheckBox2 is checked. A numeric format string has no
        ' effect on text values.
        For i = 15 To 15
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format _
            = "#,##0.00"

        Next
        ' In the three-column layout, 16 is the average exchange rate shown with four decimals.
        ' Everything from 20 on is an id column and is hidden, and Field at 19 is shown only when
        ' Check12 is checked.
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked Then

            For i = 16 To 16
                DataGrid2.Columns(i).Width = 90
                DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid2.Columns(i).DefaultCellStyle.Format _
                    = "#,##0.0000"
            Next
            For i = 20 To DataGrid2.Columns.Count - 1
                DataGrid2.Columns(i).Visible = False
            Next
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then

                DataGrid2.Columns(19).Visible = True
                DataGrid2.Columns(19).Width = 120

            End If

        Else
            ' Without CheckBox2, everything from index 16 (Field and the ids) is hidden first.
            ' Field at 16 is then shown again only when Check12 is checked.
            For i = 16 To DataGrid2.Columns.Count - 1
                DataGrid2.Columns(i).Visible = False
            Next
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then

                DataGrid2.Columns(16).Visible = True
                DataGrid2.Columns(16).Width = 120
            Else
                DataGrid2.Columns(16).Visible = False

            End If
        End If

        ' Totals are computed only after the grid is bound and its visibility set.
        Calcola_totali()


        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = 1

        Next


        ' The previous scroll position and selected row are restored only when PosDgv2 is set. Row
        ' 0 is deselected first because binding usually selects it, and an out-of-range index is
        ' silently skipped.
        If Not IsNt(PosDgv2) Then

            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

        Exit Sub
' The failing SQL is shown to the user and saved through SalvaInTxtComando. Resume Next then
' continues with formatting, possibly on an empty table.
MIerr:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next


    End Sub

    ''' <summary>
    ''' Selecting the full text on entry means typing replaces the old start value instead of being
    ''' added to it.
    ''' </summary>
    Private Sub N_Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles N_Inizio.Enter

        Dim Casella As System.Windows.Forms.TextBox = N_Inizio
        With N_Inizio
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
