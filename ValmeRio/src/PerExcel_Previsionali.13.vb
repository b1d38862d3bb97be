' Builds SQL query text for yearly forecast summaries read from PrevisionaleAnno. Each row covers
' one proposal and year, and either one funding type or one account, with twelve monthly columns
' plus two totals taken from the same proposal's earlier and later years. Each function writes its
' query into the shared ssq variable and returns it, so the next call replaces the text of the
' previous one. The filters come from Variabili.AnnoPrev, VariabiliComuni.Id_Progetto and
' VariabiliComuni.F_sede, which are read when the text is built. SiNo keeps only IdRisorsa 1 or 4,
' and in the last two functions it also merges those two types into one row.
Imports System.Windows.Forms
Imports ValmeRio.ModExcell

Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Returns the per-project query: one row for each proposal, year and funding type, with each
    ''' month summed after dividing by Tasso. MesiPrec totals the same proposal and type over
    ''' earlier years, and MesiFuturi over later years. Here SiNo only adds the IdRisorsa 1 or 4
    ''' filter; the grouping and the subqueries stay per type.
    ''' </summary>
    Public Function StringaRiepPrevProgetti(Optional ByRef SiNo As Boolean = False) As String

        ' ssq is assigned, not appended to, so text left over from a previous call is discarded
        ' here.
        ssq = "SELECT     "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += " TITOLOBREVE AS PROGETTO, "
        ssq += "  A.IdRisorsa,"
        ssq += "  tipocontributo.TipoContributo,"

        ' Each total is written twice, once for the NULL test and once as the value, so any change
        ' to one subquery must be copied to its twin. The subquery is tied to the outer row by
        ' proposal and type, and its GROUP BY over those fixed values yields at most one row. When
        ' no other year exists it yields no row, the scalar becomes NULL, and the CASE turns it
        ' into 0.
        ssq += " CASE WHEN"
        ssq += "   (SELECT     "
        ' The total is twelve separate SUMs added together. SUM skips NULL cells, but if one month
        ' is NULL on every matching row, that SUM is NULL. The whole total then becomes NULL and
        ' the CASE reports 0, even when other months hold amounts.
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
        ' ANNO < A.ANNO takes every earlier year, not just the previous one: for a row of year 3,
        ' the rows of years 1 and 2 are both added.
        ssq += "               AND (ANNO < A.ANNO) "
        ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        ' The sede filter is repeated inside each subquery because the outer WHERE restricts only
        ' A. Without it, the other-year totals would also count rows from other sedi.
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta, "
        ssq += "           IdRisorsa"
        ssq += "           ) "
        ssq += " IS NULL THEN 0 ELSE"
        ssq += "   (SELECT     "
        ' Worked example: two earlier rows with Mese1 100 at Tasso 2 and Mese1 60 at Tasso 3, all
        ' other months 0, give 50 + 20 = 70 as MesiPrec.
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
        ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta, "
        ssq += "           IdRisorsa"
        ssq += "           ) "
        ssq += " END AS MesiPrec, "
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
        ' MesiFuturi mirrors MesiPrec with ANNO > A.ANNO, so the row's own year is counted in
        ' neither total, only in the monthly columns.
        ssq += "               AND (ANNO > A.ANNO) "
        ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta, "
        ssq += "           IdRisorsa"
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
        ssq += "               AND (idproposta=A.idproposta) "
        ssq += "               AND (IdRisorsa = A.IdRisorsa)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta, "
        ssq += "           IdRisorsa"
        ssq += "           ) "
        ssq += " END AS MesiFuturi, "

        ' Here each row is divided by its own rate before summing, the same way as the earlier
        ' and later totals, so the two agree when rates vary within a group.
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

        ssq += " FROM         "
        ssq += "  PrevisionaleAnno AS A"
        ' The inner joins drop any PrevisionaleAnno row whose proposal has no progetti record or
        ' whose IdRisorsa has no tipocontributo record. The subqueries read PrevisionaleAnno
        ' without these joins, so their totals can still include such rows.
        ssq += "  INNER JOIN progetti ON A.IdProposta = progetti.ID"
        ssq += "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"

        ' condWhere starts empty and each filter that is set gets appended. The InStr check puts
        ' where before the first filter and and before the others. With AnnoPrev and F_sede set
        ' and Id_Progetto unset, the result is where a.anno = AnnoPrev and a.idsedecompetenza =
        ' F_sede. With no filter set it stays empty, and the query covers every year, proposal and
        ' sede.
        Dim condWhere = ""
        If Not IsNothing.IsNt(Variabili.AnnoPrev) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.anno = " & Variabili.AnnoPrev
        End If

        If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.idproposta = " & VariabiliComuni.Id_Progetto
        End If

        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.idsedecompetenza = " & VariabiliComuni.F_sede
        End If
        ' SiNo is ByRef, so this assignment also changes the caller's variable.
        If IsNothing.IsNt(SiNo) Then SiNo = False
        If SiNo Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            ' In this function the subqueries still match A.IdRisorsa, so types 1 and 4 appear as
            ' separate rows, each with its own totals.
            condWhere += "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If

        ' condWhere has to be added after the joins and before GROUP BY; anywhere else the
        ' statement is not valid SQL.
        ssq += condWhere

        ' TITOLOBREVE and TipoContributo are selected without aggregation, so they must stay in
        ' GROUP BY as long as they stay in SELECT.
        ssq += "  GROUP BY "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += "  TITOLOBREVE, "
        ssq += "  tipocontributo.TipoContributo,"
        ssq += "  A.IdRisorsa"

        ' Rows are sorted by year and then title only, so the funding types of one project within
        ' a year have no defined order among themselves.
        ssq += "  ORDER BY "
        ssq += "  A.ANNO, "
        ssq += "  TITOLOBREVE"

        Return ssq

    End Function
    ''' <summary>
    ''' With SiNo False this gives the same per-project rows as StringaRiepPrevProgetti, except that
    ''' they are also sorted by IdRisorsa. With SiNo True the funding type leaves the result: the
    ''' IdRisorsa and TipoContributo columns and the tipocontributo join are dropped. Types 1 and 4
    ''' of a proposal and year are then summed into a single row, including their earlier and later
    ''' totals.
    ''' </summary>
    Public Function StringaRiepOngProgetti(Optional ByRef SiNo As Boolean = False) As String

        ssq = "SELECT     "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += " titolobreve AS PROGETTO, "

        ' Every SiNo branch below has to agree with this one. A column selected here for SiNo
        ' False must also be grouped for SiNo False, or the SELECT and GROUP BY no longer match.
        If SiNo = False Then
            ssq += "  A.IdRisorsa,"
            ssq += "  tipocontributo.TipoContributo,"
        End If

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

        ' With SiNo True the subqueries keep only IdRisorsa 1 or 4, the same funding types as the
        ' monthly columns.
        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"

        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        ' With SiNo True the subquery groups only by IdProposta, so types 1 and 4 share one group
        ' and it still returns a single row. Grouping by IdRisorsa in that case would return two
        ' rows, and a scalar subquery cannot return more than one.
        If SiNo = False Then ssq += ",           IdRisorsa"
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
        ssq += "               AND (ANNO < A.ANNO) "

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"
        ssq += "           ) "
        ' Example with SiNo True: earlier rows worth 30 under type 1 and 12 under type 4 give
        ' MesiPrec 42 on the merged row. With SiNo False the same data gives 30 and 12 on two
        ' separate rows.
        ssq += " END AS MesiPrec, "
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
        ' The later-year pair repeats the SiNo and sede conditions of the earlier-year pair; all
        ' four subqueries must carry matching filters.
        ssq += "               AND (ANNO > A.ANNO) "

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"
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

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"
        ssq += "           ) "
        ssq += " END AS MesiFuturi, "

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

        ssq += " FROM         "
        ssq += "  PrevisionaleAnno AS A"
        ssq += "  INNER JOIN progetti ON A.idproposta = progetti.id"
        ' With SiNo True there is no join to tipocontributo, so rows of type 1 or 4 stay even
        ' without a matching tipocontributo record. With SiNo False such rows are dropped by the
        ' join.
        If SiNo = False Then ssq += "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"

        Dim condWhere = ""
        If Not IsNothing.IsNt(Variabili.AnnoPrev) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.anno = " & Variabili.AnnoPrev
        End If

        If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.idproposta = " & VariabiliComuni.Id_Progetto
        End If

        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.idsedecompetenza = " & VariabiliComuni.F_sede
        End If
        ' This runs after the columns, joins and subqueries have already been built from SiNo, so
        ' it can only affect the outer filter, grouping and ordering below. Being ByRef, it also
        ' writes back to the caller.
        If IsNothing.IsNt(SiNo) Then SiNo = False
        If SiNo = True Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If

        ssq += condWhere

        ssq += "  GROUP BY "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += " titolobreve "

        ' The type columns are grouped only when they were selected, which keeps SELECT and GROUP
        ' BY in step for both values of SiNo.
        If SiNo = False Then
            ssq += ",  tipocontributo.TipoContributo,"
            ssq += "  A.IdRisorsa"
        End If

        ssq += "  ORDER BY "
        ssq += "  A.ANNO, "
        ssq += "  TITOLOBREVE"
        ' IdRisorsa as the last sort key gives each project's funding types a fixed order within a
        ' year.
        If SiNo = False Then
            ssq += ",  A.IdRisorsa"
        End If
        Return ssq

    End Function
    ''' <summary>
    ''' Per-account query: one row per proposal, year and conto, labelled with contoreport and
    ''' nomeconto and joined to conti instead of progetti. Amounts are summed as stored, with no
    ''' division by Tasso. SiNo works as in StringaRiepOngProgetti, dropping the type columns and
    ''' merging types 1 and 4.
    ''' </summary>
    Public Function StringaRiepOngProgetto(Optional ByRef SiNo As Boolean = False) As String

        ssq = "SELECT     "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += " contoreport + ' ' + nomeconto as PROGETTO, "
        ' A.IdConto is both selected and grouped, so two accounts with the same label still give
        ' separate rows.
        ssq += "  A.IdConto, "

        If SiNo = False Then
            ssq += "  A.IdRisorsa,"
            ssq += "  tipocontributo.TipoContributo,"
        End If

        ssq += " CASE WHEN"
        ssq += "   (SELECT     "
        ' Nothing is divided by Tasso here. Two earlier rows with Mese1 100 and 40 and all other
        ' months 0 give MesiPrec 140.
        ssq += " Sum (P.mese1)"
        ssq += " +SUM(P.Mese2  )"
        ssq += " +SUM(P.Mese3  )"
        ssq += " +SUM(P.Mese4  )"
        ssq += " +SUM(P.Mese5  )"
        ssq += " +SUM(P.Mese6  )"
        ssq += " +SUM(P.Mese7  )"
        ssq += " +SUM(P.Mese8  )"
        ssq += " +SUM(P.Mese9  )"
        ssq += " +SUM(P.Mese10  )"
        ssq += " +SUM(P.Mese11  )"
        ssq += " +SUM(P.Mese12  )"
        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO < A.ANNO) "
        ' The conto is fixed by this condition rather than by the GROUP BY. Grouping by
        ' IdProposta, plus IdRisorsa when SiNo is False, is therefore still enough for each
        ' subquery to return at most one row.
        ssq += "               AND (Idconto = A.idconto) "

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede

        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"
        ssq += "           ) "
        ssq += " IS NULL THEN 0 ELSE"
        ssq += "   (SELECT     "
        ssq += " Sum (P.mese1)"
        ssq += " +SUM(P.Mese2  )"
        ssq += " +SUM(P.Mese3  )"
        ssq += " +SUM(P.Mese4  )"
        ssq += " +SUM(P.Mese5  )"
        ssq += " +SUM(P.Mese6  )"
        ssq += " +SUM(P.Mese7  )"
        ssq += " +SUM(P.Mese8  )"
        ssq += " +SUM(P.Mese9  )"
        ssq += " +SUM(P.Mese10  )"
        ssq += " +SUM(P.Mese11  )"
        ssq += " +SUM(P.Mese12  )"
        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO < A.ANNO) "
        ssq += "               AND (Idconto = A.idconto) "

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede

        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"

        ssq += "           ) "
        ssq += " END AS MesiPrec, "
        ssq += " CASE WHEN"
        ssq += "   (SELECT     "
        ssq += " Sum (P.mese1)"
        ssq += " +SUM(P.Mese2  )"
        ssq += " +SUM(P.Mese3  )"
        ssq += " +SUM(P.Mese4  )"
        ssq += " +SUM(P.Mese5  )"
        ssq += " +SUM(P.Mese6  )"
        ssq += " +SUM(P.Mese7  )"
        ssq += " +SUM(P.Mese8  )"
        ssq += " +SUM(P.Mese9  )"
        ssq += " +SUM(P.Mese10  )"
        ssq += " +SUM(P.Mese11  )"
        ssq += " +SUM(P.Mese12  )"
        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO > A.ANNO) "
        ssq += "               AND (Idconto = A.idconto) "

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"
        ssq += "           ) "
        ssq += " IS NULL THEN 0 ELSE"
        ssq += "   (SELECT     "
        ssq += " Sum (P.mese1)"
        ssq += " +SUM(P.Mese2  )"
        ssq += " +SUM(P.Mese3  )"
        ssq += " +SUM(P.Mese4  )"
        ssq += " +SUM(P.Mese5  )"
        ssq += " +SUM(P.Mese6  )"
        ssq += " +SUM(P.Mese7  )"
        ssq += " +SUM(P.Mese8  )"
        ssq += " +SUM(P.Mese9  )"
        ssq += " +SUM(P.Mese10  )"
        ssq += " +SUM(P.Mese11  )"
        ssq += " +SUM(P.Mese12  )"
        ssq += " aS Expr1"
        ssq += "           FROM          "
        ssq += "           PrevisionaleAnno AS P"
        ssq += "           WHERE      "
        ssq += "               (IdProposta = A.IdProposta) "
        ssq += "               AND (ANNO > A.ANNO) "
        ssq += "               AND (Idconto = A.idconto) "

        If SiNo = False Then ssq += "               AND (IdRisorsa = A.IdRisorsa)" Else ssq += "               AND (IdRisorsa = 1 or IdRisorsa = 4)"
        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then ssq += "               AND idsedecompetenza = " & VariabiliComuni.F_sede
        ssq += " GROUP BY "
        ssq += "           IdProposta "
        If SiNo = False Then ssq += ",           IdRisorsa"
        ssq += "           ) "
        ssq += " END AS MesiFuturi, "

        ' These plain sums are in the same units as this function's MesiPrec and MesiFuturi, not
        ' on the Tasso-divided scale used by the other two functions.
        ssq += " SUM(A.Mese1)  AS Mese1, "
        ssq += " SUM(A.Mese2)  AS Mese2, "
        ssq += " SUM(A.Mese3)  AS Mese3, "
        ssq += " SUM(A.Mese4)  AS Mese4, "
        ssq += " SUM(A.Mese5)  AS Mese5, "
        ssq += " SUM(A.Mese6)  AS Mese6, "
        ssq += " SUM(A.Mese7)  AS Mese7, "
        ssq += " SUM(A.Mese8)  AS Mese8, "
        ssq += " SUM(A.Mese9)  AS Mese9, "
        ssq += " SUM(A.Mese10)  AS Mese10, "
        ssq += " SUM(A.Mese11)  AS Mese11, "
        ssq += " SUM(A.Mese12)  AS Mese12"

        ssq += " FROM         "
        ssq += "  PrevisionaleAnno AS A"
        ' The inner join drops rows whose Idconto has no conti record. The subqueries do not join
        ' conti, so their totals are not limited in the same way.
        ssq += "  INNER JOIN conti ON A.Idconto=conti.idconto"
        If SiNo = False Then ssq += "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"

        Dim condWhere = ""
        If Not IsNothing.IsNt(Variabili.AnnoPrev) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.anno = " & Variabili.AnnoPrev
        End If

        If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.idproposta = " & VariabiliComuni.Id_Progetto
        End If

        If Not IsNothing.IsNt(VariabiliComuni.F_sede) Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += " a.idsedecompetenza = " & VariabiliComuni.F_sede
        End If
        If IsNothing.IsNt(SiNo) Then SiNo = False
        If SiNo = True Then
            If InStr(1, condWhere, "where") = 0 Then
                condWhere += " where"
            Else
                condWhere += " and"
            End If
            condWhere += "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If

        ssq += condWhere

        ' The label expression must be grouped exactly as written in SELECT; changing it in only
        ' one of the two places makes the query invalid.
        ssq += "  GROUP BY "
        ssq += "  A.IdProposta, "
        ssq += "  A.ANNO, "
        ssq += "  contoreport + ' ' + nomeconto, "
        ssq += "  A.IdConto"

        If SiNo = False Then
            ssq += ",  tipocontributo.TipoContributo,"
            ssq += "  A.IdRisorsa"
        End If

        ' Rows are sorted by year, then label, then IdRisorsa when the types are kept. Accounts
        ' with identical labels have no defined order between them.
        ssq += "  ORDER BY "
        ssq += "  A.ANNO, "
        ssq += "  contoreport + ' ' + nomeconto"

        If SiNo = False Then
            ssq += ",  A.IdRisorsa"
        End If

        Return ssq

    End Function

End Module
