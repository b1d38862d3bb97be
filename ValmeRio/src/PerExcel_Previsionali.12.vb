' Builds two SQL SELECT statements over PrevisionaleAnno that return, per year, the twelve monthly
' amounts summed for each group, plus the grand total of the same group in all earlier years
' (MesiPrec) and in all later years (MesiFuturi). StringaPrevAnnuoAttivita keeps detail by
' account, currency, rate and sede, while StringaRiepPrevAnnuoAttivita drops those columns and
' divides every amount by Tasso. Both functions overwrite ssq and return it, and both read
' AnnoPrev, Id_Progetto and F_sede to add the same optional WHERE filters. Those values must
' therefore be set before the call. Neither function executes the SQL; each only returns its text.
Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' SiNo is ByRef, so when IsNt flags it the function writes False back into the caller's
    ''' variable. When it is True, the result is limited to rows with Idrisorsa 1 or 4.
    ''' </summary>
    Public Function StringaPrevAnnuoAttivita(Optional ByRef SiNo As Boolean = False) As String

        ' ssq is not declared in this function; assigning it here discards whatever an earlier
        ' call left in it. Each following line appends a fragment, so every fragment needs its own
        ' leading or trailing space to keep keywords apart.
        ssq = "SELECT     "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & " TITOLOBREVE AS PROGETTO, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza, "
        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  A.IdRisorsa,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"
        ' The correlated subquery appears twice, once inside the WHEN test and once in the ELSE
        ' branch. The CASE turns a NULL result into 0. NULL comes back when no row matches, or
        ' when any of the twelve monthly SUMs has no non-null value, because adding NULL makes the
        ' whole total NULL.
        ssq = ssq & " CASE WHEN"
        ' Inside the subquery, the unqualified columns resolve to P, the nearest PrevisionaleAnno
        ' alias. The conditions therefore compare P's row with the outer row A.
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ' ANNO < A.ANNO selects only strictly earlier years. For a row of year 2022 with matching
        ' rows totalling 100 in 2020 and 50 in 2021, MesiPrec is 150; the current year itself is
        ' never included.
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ' The WHERE clause already pins every grouped column to a single value, so this GROUP BY
        ' yields at most one row. That keeps the subquery scalar, as the CASE requires.
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ' Zero replaces NULL so that a first-year row reports MesiPrec as 0 rather than an empty
        ' value.
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ' This copy must stay textually identical to the WHEN subquery above. If the two drift
        ' apart, the NULL test and the returned value would describe different rows.
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "

        ssq = ssq & " END AS MesiPrec, "
        ' Same construction as MesiPrec, mirrored to later years. With rows for 2023 totalling 80
        ' and none after, a 2022 row gets MesiFuturi 80, and the last year always gets 0.
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ' The strict > excludes the row's own year, so MesiPrec, the monthly columns and
        ' MesiFuturi never count the same record twice.
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ssq = ssq & " END AS MesiFuturi, "

        ' The monthly columns are SUMs because several PrevisionaleAnno rows can share every GROUP
        ' BY column; their amounts are added month by month.
        ssq = ssq & " SUM(A.Mese1)  AS Mese1, "
        ssq = ssq & " SUM(A.Mese2)  AS Mese2, "
        ssq = ssq & " SUM(A.Mese3)  AS Mese3, "
        ssq = ssq & " SUM(A.Mese4)  AS Mese4, "
        ssq = ssq & " SUM(A.Mese5)  AS Mese5, "
        ssq = ssq & " SUM(A.Mese6)  AS Mese6, "
        ssq = ssq & " SUM(A.Mese7)  AS Mese7, "
        ssq = ssq & " SUM(A.Mese8)  AS Mese8, "
        ssq = ssq & " SUM(A.Mese9)  AS Mese9, "
        ssq = ssq & " SUM(A.Mese10)  AS Mese10, "
        ssq = ssq & " SUM(A.Mese11)  AS Mese11, "
        ssq = ssq & " SUM(A.Mese12)  AS Mese12"
        ssq = ssq & " FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ' These are INNER JOINs, so a PrevisionaleAnno row with no matching project,
        ' tipocontributo or conti record is left out of the main rows. The subqueries do not join
        ' and still count such rows.
        ssq = ssq & "  INNER JOIN progetti ON A.IdProposta = progetti.ID"
        ssq = ssq & "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"
        ssq = ssq & "  INNER JOIN  conti ON A.IdConto = conti.IdConto"
        ' condizione collects the optional filters. Each filter is added only when IsNt returns
        ' False for its value.
        Dim condizione As String = ""
        If IsNt(AnnoPrev) = False Then
            ' The first filter to be appended opens the clause with " where"; every later one is
            ' chained with " and". Example: AnnoPrev 2020 and Id_Progetto 7, with F_sede and SiNo
            ' not applying, give " where a.anno = 2020 and a.idproposta = 7".
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            ' The value is concatenated straight into the SQL text, so it must already be in a
            ' form the database parses as a literal for the anno column.
            condizione = condizione & " a.anno = " & AnnoPrev

        End If
        If IsNt(Id_Progetto) = False Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            condizione = condizione & " a.idproposta = " & Id_Progetto
        End If
        If IsNt(F_sede) = False Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            condizione = condizione & " a.idsedecompetenza = " & F_sede
        End If
        ' Normalises SiNo before it is tested; this assignment also reaches the caller through
        ' ByRef.
        If IsNt(SiNo) Then
            SiNo = False
        End If
        If SiNo Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            ' Idrisorsa is unqualified. It is matched against the numbers 1 and 4 only, and the
            ' parentheses keep the OR from binding with the filters before it.
            condizione = condizione & "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If
        ' The filters go after the joins and before GROUP BY, so they restrict which rows are
        ' aggregated. They do not restrict the rows seen by the MesiPrec and MesiFuturi
        ' subqueries, which can still read years excluded by AnnoPrev.
        ssq = ssq & condizione

        ' Every non-aggregated column of the SELECT list must appear here. Adding a column to the
        ' SELECT without adding it to this list makes the statement invalid.
        ssq = ssq & "  GROUP BY "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza,"
        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"

        ssq = ssq & "  A.IdRisorsa"
        ' Rows come out by year, then project title, activity and ContoReport, which is the order
        ' the caller receives them in.
        ssq = ssq & "  ORDER BY "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  conti.ContoReport"



        ' Returns the completed text; ssq keeps the same value after the call.
        Return ssq
    End Function
    ''' <summary>
    ''' Summary variant: it groups only by proposal, year, activity and resource type, and every
    ''' amount is divided by the row's Tasso before summing. For example, a monthly value of 200
    ''' with Tasso 2 contributes 100.
    ''' </summary>
    Public Function StringaRiepPrevAnnuoAttivita(Optional ByRef SiNo As Boolean = False) As String

        ' Resets ssq, so the result of an earlier call to either function is lost unless the
        ' caller kept it.
        ssq = "SELECT     "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & " TITOLOBREVE AS PROGETTO, "

        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  A.IdRisorsa,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ' The subqueries here match only on proposal, activity and resource type, plus the year
        ' condition. Rows from different accounts, currencies and rates are added together after
        ' each is divided by its own Tasso.
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ' Tasso is unqualified inside the subquery and resolves to P, so each earlier or later row
        ' is divided by its own rate.
        ssq = ssq & " Sum (P.mese1 /Tasso)"
        ssq = ssq & " +SUM(P.Mese2  /Tasso)"
        ssq = ssq & " +SUM(P.Mese3  /Tasso)"
        ssq = ssq & " +SUM(P.Mese4  /Tasso)"
        ssq = ssq & " +SUM(P.Mese5  /Tasso)"
        ssq = ssq & " +SUM(P.Mese6  /Tasso)"
        ssq = ssq & " +SUM(P.Mese7  /Tasso)"
        ssq = ssq & " +SUM(P.Mese8  /Tasso)"
        ssq = ssq & " +SUM(P.Mese9  /Tasso)"
        ssq = ssq & " +SUM(P.Mese10  /Tasso)"
        ssq = ssq & " +SUM(P.Mese11  /Tasso)"
        ssq = ssq & " +SUM(P.Mese12  /Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ' The sede condition is written in only when F_sede is set, and then as a fixed value
        ' rather than a match with A. With F_sede unset, the totals span all sedi.
        If IsNt(F_sede) = False Then ssq = ssq & "               AND (idsedecompetenza = " & F_sede & ")"


        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ' The GROUP BY lists the same three columns the WHERE pins, so the subquery still returns
        ' at most one row.
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "

        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 /Tasso)"
        ssq = ssq & " +SUM(P.Mese2  /Tasso)"
        ssq = ssq & " +SUM(P.Mese3  /Tasso)"
        ssq = ssq & " +SUM(P.Mese4  /Tasso)"
        ssq = ssq & " +SUM(P.Mese5  /Tasso)"
        ssq = ssq & " +SUM(P.Mese6  /Tasso)"
        ssq = ssq & " +SUM(P.Mese7  /Tasso)"
        ssq = ssq & " +SUM(P.Mese8  /Tasso)"
        ssq = ssq & " +SUM(P.Mese9  /Tasso)"
        ssq = ssq & " +SUM(P.Mese10  /Tasso)"
        ssq = ssq & " +SUM(P.Mese11  /Tasso)"
        ssq = ssq & " +SUM(P.Mese12  /Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        If IsNt(F_sede) = False Then ssq = ssq & "               AND (idsedecompetenza = " & F_sede & ")"

        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "

        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "

        ' As in the detailed query, this second copy must match the WHEN copy exactly, including
        ' the F_sede condition built just above.
        ssq = ssq & " END AS MesiPrec, "
        ' MesiFuturi mirrors MesiPrec with ANNO > A.ANNO. The F_sede check is repeated in each of
        ' the two copies so both see the same rows.
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 /Tasso)"
        ssq = ssq & " +SUM(P.Mese2  /Tasso)"
        ssq = ssq & " +SUM(P.Mese3  /Tasso)"
        ssq = ssq & " +SUM(P.Mese4  /Tasso)"
        ssq = ssq & " +SUM(P.Mese5  /Tasso)"
        ssq = ssq & " +SUM(P.Mese6  /Tasso)"
        ssq = ssq & " +SUM(P.Mese7  /Tasso)"
        ssq = ssq & " +SUM(P.Mese8  /Tasso)"
        ssq = ssq & " +SUM(P.Mese9  /Tasso)"
        ssq = ssq & " +SUM(P.Mese10  /Tasso)"
        ssq = ssq & " +SUM(P.Mese11  /Tasso)"
        ssq = ssq & " +SUM(P.Mese12  /Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        If IsNt(F_sede) = False Then ssq = ssq & "               AND (idsedecompetenza = " & F_sede & ")"

        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "

        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 /Tasso)"
        ssq = ssq & " +SUM(P.Mese2  /Tasso)"
        ssq = ssq & " +SUM(P.Mese3  /Tasso)"
        ssq = ssq & " +SUM(P.Mese4  /Tasso)"
        ssq = ssq & " +SUM(P.Mese5  /Tasso)"
        ssq = ssq & " +SUM(P.Mese6  /Tasso)"
        ssq = ssq & " +SUM(P.Mese7  /Tasso)"
        ssq = ssq & " +SUM(P.Mese8  /Tasso)"
        ssq = ssq & " +SUM(P.Mese9  /Tasso)"
        ssq = ssq & " +SUM(P.Mese10  /Tasso)"
        ssq = ssq & " +SUM(P.Mese11  /Tasso)"
        ssq = ssq & " +SUM(P.Mese12  /Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        If IsNt(F_sede) = False Then ssq = ssq & "               AND (idsedecompetenza = " & F_sede & ")"

        ssq = ssq & "               AND (DescrizioneAttività = A.DescrizioneAttività) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "

        ssq = ssq & "           DescrizioneAttività, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " END AS MesiFuturi, "

        ' Dividing inside SUM converts each row before adding. Rows with different rates therefore
        ' combine correctly: 100 at Tasso 1 plus 300 at Tasso 3 gives 200.
        ssq = ssq & " SUM(A.Mese1 /Tasso) AS Mese1, "
        ssq = ssq & " SUM(A.Mese2 /Tasso) AS Mese2, "
        ssq = ssq & " SUM(A.Mese3 /Tasso) AS Mese3, "
        ssq = ssq & " SUM(A.Mese4/Tasso) AS Mese4, "
        ssq = ssq & " SUM(A.Mese5/Tasso) AS Mese5, "
        ssq = ssq & " SUM(A.Mese6/Tasso) AS Mese6, "
        ssq = ssq & " SUM(A.Mese7/Tasso) AS Mese7, "
        ssq = ssq & " SUM(A.Mese8/Tasso) AS Mese8, "
        ssq = ssq & " SUM(A.Mese9/Tasso) AS Mese9, "
        ssq = ssq & " SUM(A.Mese10/Tasso) AS Mese10, "
        ssq = ssq & " SUM(A.Mese11/Tasso) AS Mese11, "
        ssq = ssq & " SUM(A.Mese12/Tasso) AS Mese12"
        ssq = ssq & " FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ssq = ssq & "  INNER JOIN progetti ON A.IdProposta = progetti.ID"
        ssq = ssq & "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"
        ssq = ssq & "  INNER JOIN  conti ON A.IdConto = conti.IdConto"
        ' The filter-building block matches the one in StringaPrevAnnuoAttivita, including the
        ' write-back to SiNo. A change to one filter should be made in both functions to keep the
        ' two reports consistent.
        Dim condizione As String = ""
        If IsNt(AnnoPrev) = False Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            condizione = condizione & " a.anno = " & AnnoPrev

        End If
        If IsNt(Id_Progetto) = False Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            condizione = condizione & " a.idproposta = " & Id_Progetto
        End If
        If IsNt(F_sede) = False Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            condizione = condizione & " a.idsedecompetenza = " & F_sede
        End If
        ' Same ByRef normalisation as above; a caller passing a variable will see it set to False
        ' when IsNt flags it.
        If IsNt(SiNo) Then
            SiNo = False
        End If
        If SiNo Then
            If InStr(1, condizione, "where") = 0 Then
                condizione = condizione & " where"
            Else
                condizione = condizione & " and"
            End If
            condizione = condizione & "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If
        ssq = ssq & condizione

        ' IdConto, IdValuta, Tasso, sede and the conti columns are absent here. One output row
        ' therefore sums all accounts and currencies for a given year, project, activity and
        ' resource type.
        ssq = ssq & "  GROUP BY "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "

        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  A.IdRisorsa"
        ' The ordering has no ContoReport key because account detail is not part of this result.
        ssq = ssq & "  ORDER BY "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.DescrizioneAttività"



        ' Returns the summary query text without executing it.
        Return ssq
    End Function
End Module
