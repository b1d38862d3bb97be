' Builds the SQL text for a per-project summary of the yearly forecast table PrevisionaleAnno,
' where each month value is divided by its own row's Tasso before it is summed. Each output row
' carries the project, the year, the rate-adjusted totals of all earlier and all later years of
' the same proposal, and twelve rate-adjusted month sums. SiNo switches between one row per
' funding source, joined to tipocontributo for its name, and one row per project and year that
' merges sources 1 and 4 only. Filters come from Variabili.AnnoPrev, Id_Progetto and F_sede, and
' the text is built in ssq and returned.
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' SiNo is ByRef, so if IsNt judges it unset and it is reset to False below, the caller's
    ''' variable takes that value too. Omitting it gives the per-source layout.
    ''' </summary>
    Public Function StringaRiepOngProgettiSede(Optional ByRef SiNo As Boolean = False) As String
    
        ssq = "SELECT     "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += " TITOLOBREVE AS PROGETTO, "
        ' Source id and name are selected only in the per-source layout. The GROUP BY and ORDER BY
        ' below add the same columns under the same test, so these parts must change together or
        ' the query will not group.
        If SiNo = False Then
            ssq += "  A.IdRisorsa,"
            ssq += "  tipocontributo.TipoContributo,"
        End If

        ' CASE WHEN sub IS NULL THEN 0 ELSE sub turns a missing total into 0. The subquery fixes
        ' IdProposta, and also IdRisorsa when rows are split, so it returns at most one row. With
        ' no earlier years it returns no row, which reads as NULL. For example, the first year of
        ' a proposal gets MesiPrec 0.
        ssq += " CASE WHEN"
        ssq += "   (SELECT     "

        ssq += " Sum (P.mese1 /Tasso)"
        ssq += " +SUM(P.Mese2  /Tasso)"

        ssq += " +SUM(P.Mese3  /Tasso)"

        ssq += " +SUM(P.Mese4  /Tasso)"

        ssq += " +SUM(P.Mese5  /Tasso)"

        ssq += " +SUM(P.Mese6  /Tasso)"

        ssq += " +SUM(P.Mese7  /Tasso)"

        ssq += " +SUM(P.Mese8  /Tasso)"

        ssq += " +SUM(P.Mese9  /Tasso)"

        ssq += " +SUM(P.Mese10  /Tasso)"

        ssq += " +SUM(P.Mese11  /Tasso)"

        ssq += " +SUM(P.Mese12  /Tasso)"

        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO < A.ANNO) "
        ' The subquery is tied to the outer source when rows are split by source. Otherwise it
        ' totals sources 1 and 4, as the outer rows do.
        If SiNo = False Then
            ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        Else
            ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        End If
        ' The unqualified idsedecompetenza resolves to P, so earlier-year totals count only the
        ' sede used by the outer filter. F_sede is concatenated as text, so it must hold a numeric
        ' value for the SQL to parse.
        If Not IsNt(F_sede) Then
            ssq += "               AND idsedecompetenza = " & F_sede
        End If
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then
            ssq += ",           IdRisorsa"
        End If
        ssq += "           ) "
        ssq += " IS NULL THEN 0 ELSE"
        ' The ELSE branch repeats the subquery word for word. Any change to one copy must be made
        ' to the other, or the NULL test and the returned value will disagree.
        ssq += "   (SELECT     "

        ssq += " Sum (P.mese1 /Tasso)"
        ssq += " +SUM(P.Mese2  /Tasso)"

        ssq += " +SUM(P.Mese3  /Tasso)"

        ssq += " +SUM(P.Mese4  /Tasso)"

        ssq += " +SUM(P.Mese5  /Tasso)"

        ssq += " +SUM(P.Mese6  /Tasso)"

        ssq += " +SUM(P.Mese7  /Tasso)"

        ssq += " +SUM(P.Mese8  /Tasso)"

        ssq += " +SUM(P.Mese9  /Tasso)"

        ssq += " +SUM(P.Mese10  /Tasso)"

        ssq += " +SUM(P.Mese11  /Tasso)"

        ssq += " +SUM(P.Mese12  /Tasso)"

        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO < A.ANNO) "
        If SiNo = False Then
            ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        Else
            ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        End If
        If Not IsNt(F_sede) Then
            ssq += "               AND idsedecompetenza = " & F_sede
        End If
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then
            ssq += ",           IdRisorsa"
        End If
        ssq += "           ) "
        ssq += " END AS MesiPrec, "

        ' MesiFuturi mirrors MesiPrec with ANNO > A.ANNO, so the current year's own months appear
        ' only in the Mese columns. Earlier, current and later years together cover every year of
        ' the proposal under the same source and sede filters.
        ssq += " CASE WHEN"
        ssq += "   (SELECT     "

        ssq += " Sum (P.mese1 /Tasso)"
        ssq += " +SUM(P.Mese2  /Tasso)"

        ssq += " +SUM(P.Mese3  /Tasso)"

        ssq += " +SUM(P.Mese4  /Tasso)"

        ssq += " +SUM(P.Mese5  /Tasso)"

        ssq += " +SUM(P.Mese6  /Tasso)"

        ssq += " +SUM(P.Mese7  /Tasso)"

        ssq += " +SUM(P.Mese8  /Tasso)"

        ssq += " +SUM(P.Mese9  /Tasso)"

        ssq += " +SUM(P.Mese10  /Tasso)"

        ssq += " +SUM(P.Mese11  /Tasso)"

        ssq += " +SUM(P.Mese12  /Tasso)"
        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO > A.ANNO) "
        If SiNo = False Then
            ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        Else
            ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        End If
        If Not IsNt(F_sede) Then
            ssq += "               AND idsedecompetenza = " & F_sede
        End If
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then
            ssq += ",           IdRisorsa"
        End If
        ssq += "           ) "
        ssq += " IS NULL THEN 0 ELSE"
        ssq += "   (SELECT     "

        ssq += " Sum (P.mese1 /Tasso)"
        ssq += " +SUM(P.Mese2  /Tasso)"

        ssq += " +SUM(P.Mese3  /Tasso)"

        ssq += " +SUM(P.Mese4  /Tasso)"

        ssq += " +SUM(P.Mese5  /Tasso)"

        ssq += " +SUM(P.Mese6  /Tasso)"

        ssq += " +SUM(P.Mese7  /Tasso)"

        ssq += " +SUM(P.Mese8  /Tasso)"

        ssq += " +SUM(P.Mese9  /Tasso)"

        ssq += " +SUM(P.Mese10  /Tasso)"

        ssq += " +SUM(P.Mese11  /Tasso)"

        ssq += " +SUM(P.Mese12  /Tasso)"
        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO > A.ANNO) "
        If SiNo = False Then
            ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        Else
            ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        End If
        If Not IsNt(F_sede) Then
            ssq += "               AND idsedecompetenza = " & F_sede
        End If
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then
            ssq += ",           IdRisorsa"
        End If
        ssq += "           ) "
        ssq += " END AS MesiFuturi, "

        ' The month columns divide each row by its own rate before summing, as the earlier and
        ' later years do. For example, 100 at rate 2 plus 100 at rate 4 gives 75.
        ssq += " SUM(A.Mese1 / Tasso) AS Mese1, "
        ssq += " SUM(A.Mese2 / Tasso) AS Mese2, "
        ssq += " SUM(A.Mese3 / Tasso) AS Mese3, "
        ssq += " SUM(A.Mese4 / Tasso) AS Mese4, "
        ssq += " SUM(A.Mese5 / Tasso) AS Mese5, "
        ssq += " SUM(A.Mese6 / Tasso) AS Mese6, "
        ssq += " SUM(A.Mese7 / Tasso) AS Mese7, "
        ssq += " SUM(A.Mese8 / Tasso) AS Mese8, "
        ssq += " SUM(A.Mese9 / Tasso) AS Mese9, "
        ssq += " SUM(A.Mese10 / Tasso) AS Mese10, "
        ssq += " SUM(A.Mese11 / Tasso) AS Mese11, "
        ssq += " SUM(A.Mese12 / Tasso) AS Mese12"

        ' progetti supplies TITOLOBREVE. The inner join drops forecast rows whose IdProposta has
        ' no matching project.
        ssq += " FROM         "
        ssq += "  PrevisionaleAnno AS A"
        ssq += "  INNER JOIN progetti ON A.IdProposta = progetti.ID"

        If SiNo = False Then
            ssq += "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"
        End If

        ' wS collects the outer filters. The first filter set opens with where, and each later one
        ' opens with and, because InStr finds where once it is present. With AnnoPrev unset,
        ' Id_Progetto 7 and F_sede 3, it becomes " where a.idproposta = 7 and a.idsedecompetenza =
        ' 3".
        Dim wS$
        wS = ""
        If Not IsNt(Variabili.AnnoPrev) Then
            If InStr(1, wS, "where") = 0 Then
                wS += " where"
            Else
                wS += " and"
            End If
            wS += " a.anno = " & Variabili.AnnoPrev
        End If

        If Not IsNt(Id_Progetto) Then
            If InStr(1, wS, "where") = 0 Then
                wS += " where"
            Else
                wS += " and"
            End If
            wS += " a.idproposta = " & Id_Progetto
        End If

        If Not IsNt(F_sede) Then
            If InStr(1, wS, "where") = 0 Then
                wS += " where"
            Else
                wS += " and"
            End If
            wS += " a.idsedecompetenza = " & F_sede
        End If
        If IsNt(SiNo) Then
            SiNo = False
        End If
        ' In the merged layout, the outer rows keep only sources 1 and 4, matching the subqueries.
        ' This way MesiPrec and MesiFuturi cover the same sources as the month columns.
        If SiNo = True Then
            If InStr(1, wS, "where") = 0 Then
                wS += " where"
            Else
                wS += " and"
            End If
            wS += "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If

        ssq += wS
        ' Grouping by A.IdProposta and A.ANNO gives one row per project and year. Rows are split
        ' further by source only when SiNo is False.
        ssq += "  GROUP BY "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += "  TITOLOBREVE"
        If SiNo = False Then
            ssq += ",  tipocontributo.TipoContributo,"
            ssq += "  A.IdRisorsa"
        End If
        ssq += "  ORDER BY "
        ssq += "  A.ANNO, "
        ssq += "  TITOLOBREVE"
        If SiNo = False Then
            ssq += ",  A.IdRisorsa"
        End If
        ' The function name is assigned the text. Because ssq is not declared in this function,
        ' the same text also stays in ssq after the call.
        StringaRiepOngProgettiSede = ssq

    End Function
End Module
