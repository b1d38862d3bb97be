' Builds the text of one SQL SELECT that summarises the PrevisionaleAnno forecast rows by
' proposal, year, account and resource, dividing every monthly amount by Tasso before it is
' summed. The function reads the module-level filters AnnoPrev, Id_Progetto and F_sede, and it
' writes the query into the shared variable ssq as well as returning it. For each output row, two
' correlated subqueries add the converted totals of all earlier years and all later years for the
' same proposal, account and resource. Only the text is produced here; no query is run.
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' SiNo is passed ByRef, so when IsNt(SiNo) holds the caller's own variable is also reset to 0.
    ''' Any nonzero value limits the rows to resource 7.
    ''' </summary>
    Public Function StringaRiepPrevAnnuoConto(Optional ByRef SiNo As Double = 0) As String

        ssq = "SELECT     "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & " TITOLOBREVE AS PROGETTO, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdRisorsa,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.Category, "
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"




        ' The CASE repeats the same subquery in its test and in its ELSE branch, so MesiPrec is 0
        ' instead of NULL when no earlier year exists. Any change to one copy must be made to the
        ' other. For example, if the proposal has rows for years 5 and 6, an outer row for year 7
        ' gets the sum of both years, while an outer row for year 5 gets 0.
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 /Tasso)"
        ssq = ssq & " +SUM(P.Mese2 /Tasso)"
        ssq = ssq & " +SUM(P.Mese3 /Tasso)"
        ssq = ssq & " +SUM(P.Mese4 /Tasso)"
        ssq = ssq & " +SUM(P.Mese5 /Tasso)"
        ssq = ssq & " +SUM(P.Mese6 /Tasso)"
        ssq = ssq & " +SUM(P.Mese7 /Tasso )"
        ssq = ssq & " +SUM(P.Mese8 /Tasso)"
        ssq = ssq & " +SUM(P.Mese9 /Tasso)"
        ssq = ssq & " +SUM(P.Mese10/Tasso)"
        ssq = ssq & " +SUM(P.Mese11/Tasso)"
        ssq = ssq & " +SUM(P.Mese12/Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ' The subquery gets the same sede filter as the outer WHERE, so the totals for other years
        ' cover the same sede as the row they sit beside. The value is concatenated straight into
        ' the SQL.
        If Not IsNt(F_sede) Then ssq = ssq & "               AND idsedecompetenza = " & F_sede
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " IS NULL THEN 0 ELSE"

        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1/Tasso)"
        ssq = ssq & " +SUM(P.Mese2/Tasso)"
        ssq = ssq & " +SUM(P.Mese3/Tasso)"
        ssq = ssq & " +SUM(P.Mese4/Tasso)"
        ssq = ssq & " +SUM(P.Mese5/Tasso)"
        ssq = ssq & " +SUM(P.Mese6/Tasso)"
        ssq = ssq & " +SUM(P.Mese7/Tasso)"
        ssq = ssq & " +SUM(P.Mese8/Tasso)"
        ssq = ssq & " +SUM(P.Mese9/Tasso)"
        ssq = ssq & " +SUM(P.Mese10/Tasso)"
        ssq = ssq & " +SUM(P.Mese11/Tasso)"
        ssq = ssq & " +SUM(P.Mese12/Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        If Not IsNt(F_sede) Then ssq = ssq & "               AND idsedecompetenza = " & F_sede
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " END AS MesiPrec, "

        ' This mirrors MesiPrec, using ANNO > A.ANNO so that it totals all later years for the
        ' same proposal, account and resource. The CASE again holds two copies of the subquery
        ' that must be kept in step.
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1/Tasso)"
        ssq = ssq & " +SUM(P.Mese2 /Tasso)"
        ssq = ssq & " +SUM(P.Mese3 /Tasso)"
        ssq = ssq & " +SUM(P.Mese4 /Tasso)"
        ssq = ssq & " +SUM(P.Mese5 /Tasso)"
        ssq = ssq & " +SUM(P.Mese6 /Tasso)"
        ssq = ssq & " +SUM(P.Mese7 /Tasso)"
        ssq = ssq & " +SUM(P.Mese8 /Tasso)"
        ssq = ssq & " +SUM(P.Mese9 /Tasso)"
        ssq = ssq & " +SUM(P.Mese10 /Tasso)"
        ssq = ssq & " +SUM(P.Mese11 /Tasso)"
        ssq = ssq & " +SUM(P.Mese12 /Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        If Not IsNt(F_sede) Then ssq = ssq & "               AND idsedecompetenza = " & F_sede
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1/Tasso)"
        ssq = ssq & " +SUM(P.Mese2 /Tasso)"
        ssq = ssq & " +SUM(P.Mese3 /Tasso)"
        ssq = ssq & " +SUM(P.Mese4 /Tasso)"
        ssq = ssq & " +SUM(P.Mese5 /Tasso)"
        ssq = ssq & " +SUM(P.Mese6 /Tasso)"
        ssq = ssq & " +SUM(P.Mese7 /Tasso)"
        ssq = ssq & " +SUM(P.Mese8 /Tasso)"
        ssq = ssq & " +SUM(P.Mese9 /Tasso)"
        ssq = ssq & " +SUM(P.Mese10 /Tasso)"
        ssq = ssq & " +SUM(P.Mese11 /Tasso)"
        ssq = ssq & " +SUM(P.Mese12 /Tasso)"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        If Not IsNt(F_sede) Then ssq = ssq & "               AND idsedecompetenza = " & F_sede
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdRisorsa"
        ssq = ssq & "           ) "
        ssq = ssq & " END AS MesiFuturi, "
        ' Each row is divided by its own Tasso before SUM adds the rows up. The twelve columns are
        ' the current year's months, converted by the rate.
        ssq = ssq & " SUM(A.Mese1/Tasso)  AS Mese1, "
        ssq = ssq & " SUM(A.Mese2/Tasso)  AS Mese2, "
        ssq = ssq & " SUM(A.Mese3/Tasso)  AS Mese3, "
        ssq = ssq & " SUM(A.Mese4/Tasso)  AS Mese4, "
        ssq = ssq & " SUM(A.Mese5/Tasso)  AS Mese5, "
        ssq = ssq & " SUM(A.Mese6/Tasso)  AS Mese6, "
        ssq = ssq & " SUM(A.Mese7/Tasso)  AS Mese7, "
        ssq = ssq & " SUM(A.Mese8/Tasso)  AS Mese8, "
        ssq = ssq & " SUM(A.Mese9/Tasso)  AS Mese9, "
        ssq = ssq & " SUM(A.Mese10/Tasso)  AS Mese10, "
        ssq = ssq & " SUM(A.Mese11/Tasso)  AS Mese11, "
        ssq = ssq & " SUM(A.Mese12/Tasso)  AS Mese12"

        ' Inner joins drop any forecast row that has no matching project, contribution type or
        ' account. The same rows are not dropped from the subqueries, which read PrevisionaleAnno
        ' without joins.
        ssq = ssq & " FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ssq = ssq & "  INNER JOIN progetti ON A.IdProposta = progetti.ID"
        ssq = ssq & "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"
        ssq = ssq & "  INNER JOIN  conti ON A.IdConto = conti.IdConto"

        ' Each optional filter checks whether " where" is already present and then appends either
        ' " where" or " and". For example, with AnnoPrev and F_sede set and Id_Progetto not set,
        ' the result is " where a.anno = … and a.idsedecompetenza = …". If no filter applies, the
        ' string stays empty and the query has no WHERE clause.
        Dim ssWHERE As String
        ssWHERE = ""
        If IsNt(AnnoPrev) = False Then
            If InStr(1, ssWHERE, "where") <> 0 Then
                ssWHERE = ssWHERE & " and"
            Else
                ssWHERE = ssWHERE & " where"
            End If
            ssWHERE = ssWHERE & " a.anno = " & AnnoPrev
        End If
        If IsNt(Id_Progetto) = False Then
            If InStr(1, ssWHERE, "where") <> 0 Then
                ssWHERE = ssWHERE & " and"
            Else
                ssWHERE = ssWHERE & " where"
            End If
            ssWHERE = ssWHERE & " a.idproposta = " & Id_Progetto
        End If
        If IsNt(F_sede) = False Then
            If InStr(1, ssWHERE, "where") <> 0 Then
                ssWHERE = ssWHERE & " and"
            Else
                ssWHERE = ssWHERE & " where"
            End If
            ssWHERE = ssWHERE & " a.idsedecompetenza = " & F_sede
        End If

        ' SiNo is normalised before the test, so a value for which IsNt holds behaves like 0 and
        ' adds no resource filter.
        If IsNt(SiNo) Then SiNo = 0
        If SiNo <> 0 Then
            If InStr(1, ssWHERE, "where") <> 0 Then
                ssWHERE = ssWHERE & " and"
            Else
                ssWHERE = ssWHERE & " where"
            End If

            ssWHERE = ssWHERE & "  (Idrisorsa = 7 )"
        End If


        ' The clause has to sit between the joins and GROUP BY. Each fragment starts with a space,
        ' so the concatenation stays valid SQL.
        ssq = ssq & ssWHERE
        ' The grouping also uses IdValuta, Tasso and idsedecompetenza, which are not selected. One
        ' proposal, year, account and resource can therefore give several rows, one for each
        ' distinct currency, rate and sede. MesiPrec and MesiFuturi do not depend on those
        ' columns, so they repeat the same value on each of these rows.
        ssq = ssq & "  GROUP BY "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.Category, "
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"

        ssq = ssq & "  A.IdRisorsa"

        ' Rows come out by year, then by project short title, then by report account.
        ssq = ssq & "  ORDER BY "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  conti.ContoReport"

        ' The returned text is the same value left in ssq.
        Return ssq

    End Function

End Module
