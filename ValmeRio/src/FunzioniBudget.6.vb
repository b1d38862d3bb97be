' Computes monetary totals for budget reporting by building SQL text and summing one column over
' the accounting journal through ADODB. Each function appends filters for a site, a project and a
' period, runs the query on the shared connection cn, and returns the single summed value. When
' the query returns no row or a null sum, the result is 0. The query text is kept in ssq or sql,
' and month bounds in DComodo; some functions declare ssq locally while the others, like DComodo,
' use the copy held outside the function. Journal-based queries also depend on NomeContabilità and
' on the account-id helpers such as Id_ContoIntroiti.
Imports ADODB

Partial Module FunzioniBudget

    ''' <summary>
    ''' Sums Avere minus Dare on the partitadoppia lines whose account group matches C.IV, then
    ''' negates it, so the value is Dare minus Avere. A date for which IsNt is true or IsDate fails
    ''' returns 0 before any query is built.
    ''' </summary>
    Public Function F_AnticipiExpSede(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean, Optional ByRef C_Progetto As Double = 0) As Double
        Dim Rs As Recordset
        F_AnticipiExpSede = 0
        If IsNt(data) Then
            Exit Function
        End If
        If Not IsDate(data) Then
            Exit Function
        End If
        ' Gives NomeContabilità a default table name when IsNt reports it empty; the other
        ' functions here splice that name into their FROM clauses.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ssq = " SELECT     "
        ssq = ssq & "  SUM(C.AvereRendiconto - C.DareRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C inner join conti AS A ON  a.idconto = C.idconto"
        ' The project filter takes precedence. When C_Progetto is set, C_Sede is ignored. With
        ' neither set, the narrower 'C.IV%.2' pattern is widened to 'C.IV%' and no site or project
        ' restriction is applied.
        If Not IsNt(C_Progetto) Then
            ssq = ssq & " where"
            ssq = ssq & " (a.idgruppi LIKE 'C.IV%.2')"
            ssq = ssq & " and "
            ssq = ssq & "    (C.idprogettorendiconto = " & C_Progetto & ")"
        Else
            If Not IsNt(C_Sede) Then
                ssq = ssq & " where"
                ssq = ssq & " (a.idgruppi LIKE 'C.IV%.2')"
                ssq = ssq & " and "
                ssq = ssq & "    (C.idsedecompetenza = " & C_Sede & ")"
            Else
                ssq = ssq & " where"
                ssq = ssq & " (a.idgruppi LIKE 'C.IV%')"
            End If
        End If
        ' Prima, Dopo and neither select three exclusive periods: before the date, after the
        ' date's year, or the date's calendar month. Prima wins if both flags are true.
        If Prima Then
            ' Every branch above already adds a WHERE clause, so this test finds it at a position
            ' greater than 1 and joins the period filter with AND.
            Select Case InStr(1, LCase(ssq), "where")
                Case Is > 1
                    ssq = ssq + " and  "
                Case Else
                    ssq = ssq + " Where "
            End Select
            ' The cut-off is strictly before the bound that MinoreStringaData builds from data.
            ' F_IntroitiRealiSede compares whole years instead.
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)


        ElseIf Dopo Then
            Select Case InStr(1, LCase(ssq), "where")
                Case Is > 1
                    ssq = ssq + " and  "
                Case Else
                    ssq = ssq + " Where "
            End Select
            ' Compares only years, so later months of the same year are excluded. For any date in
            ' year y, rows from year y+1 onward count.
            ssq = ssq & "   year(C.DataTransazione) > " & DateAndTime.Year(data)


        Else
            Select Case InStr(1, LCase(ssq), "where")
                Case Is > 1
                    ssq = ssq + " and  "
                Case Else
                    ssq = ssq + " Where "
            End Select
            ssq = ssq & "   C.DataTransazione between "
            ' Day 0 of the next month is the last day of the current one. For any day in March,
            ' DateSerial(y, 3, 1) and DateSerial(y, 4, 0) give the 1st and the 31st, and BETWEEN
            ' includes both ends.
            DComodo = DateSerial(DateAndTime.Year(data), DateAndTime.Month(data), 1)
            ssq = ssq & StringaData(DComodo)
            DComodo = DateSerial(DateAndTime.Year(data), DateAndTime.Month(data) + 1, 0)
            ssq = ssq + "  AND "
            ssq = ssq & StringaData(DComodo)
        End If


        ' Keeps a line only if its transaction, matched on NumeroTransazione and IdSede, has at
        ' least one line whose contact has idstato 1. It also qualifies if a line is posted to the
        ' account returned by F_AnticipiEspatriati or by F_AnticipiItalia. The inner join drops
        ' journal lines with no matching contact.
        ssq = ssq & " AND EXISTS (SELECT Z.IDContatto   FROM partitadoppia AS Z INNER JOIN contatti ON contatti.IdContatto = Z.IDContatto  "
        ssq = ssq & " WHERE      (Z.NumeroTransazione = C.NumeroTransazione) AND (Z.IdSede = C.IdSede) "
        ssq = ssq & " AND ("
        ssq = ssq & " (contatti.idstato =1)"
        ssq = ssq & " or (z.idconto =" & F_AnticipiEspatriati() & ")"
        ssq = ssq & " or (z.idconto =" & F_AnticipiItalia() & ")"
        ssq = ssq & " )"
        ssq = ssq & " )"
        Rs = New ADODB.Recordset

        ' From here on, a runtime error shows its message and execution resumes at the statement
        ' after the failing one. The remaining steps still run, and the function can still return
        ' its current value.
        On Error GoTo errore

        Rs.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("RiportoCassa").Value) Then
                ' The sign flip turns the credit-minus-debit sum into debit-minus-credit. For
                ' example, Dare 500 and Avere 200 give a sum of -300, and the function returns
                ' 300.
                F_AnticipiExpSede = Rs.Fields("RiportoCassa").Value * (-1)
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Exit Function

errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Sums the income account Id_ContoIntroiti across a site's journal for one of three periods.
    ''' Only projects planned in PrevisionaleAnno for the date's year are included. Unlike
    ''' F_AnticipiExpSede, this function has no error handler, so a query failure propagates to the
    ''' caller.
    ''' </summary>
    Public Function F_IntroitiRealiSede(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        Dim Imp As Double
        Dim Rs As Recordset
        Imp = 0
        ssq = " SELECT "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            ssq = ssq & "   SUM(M.AvereRendiconto) "
        Else
            ssq = ssq & "   SUM(M.AvereRendiconto -  M.DareRendiconto)  "
        End If
        ssq = ssq & " AS Introiti"
        ssq = ssq & " FROM         " & NomeContabilità & " M"
        ssq = ssq & " WHERE  "
        ssq = ssq & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        If Not IsNt(C_Sede) Then
            ' The site filter uses idsedeamm here, while the PrevisionaleAnno check below uses
            ' idsedecompetenza.
            ssq = ssq & " and  (M.idsedeamm = " & C_Sede & ") "
        End If
        If Prima Then
            ' Here Prima cuts by whole years before the date's year, not by the exact date.
            ssq = ssq & " AND year(M.datatransazione) < " & DateAndTime.Year(data)
        ElseIf Dopo Then
            ssq = ssq & "  AND year(M.datatransazione) > " & DateAndTime.Year(data)
        Else
            ssq = ssq & "  AND M.datatransazione between "
            DComodo = DateSerial(DateAndTime.Year(data), DateAndTime.Month(data), 1)
            ssq = ssq & StringaData(DComodo)
            DComodo = DateSerial(DateAndTime.Year(data), DateAndTime.Month(data) + 1, 0)
            ssq = ssq + "  AND "
            ssq = ssq & StringaData(DComodo)
        End If
        ssq = ssq & " and     "
        ' Drops every line whose transaction also touches either closing account or the opening
        ' account, so year-end closing and opening entries do not count as income.
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"
        ssq = ssq & " and ("
        ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoApertura()
        ssq = ssq & " ))) "
        ' For the second company pattern only, the transaction must also contain a line on an
        ' account with group like C.IV% and IDMastro 3, or group D.03.II and IDMastro 2.
        If LCase(ApriDbSede.Nome_Azienda) Like "*cosv*" Then
            ssq = ssq & " and ( EXISTS"
            ssq = ssq & " (SELECT B.idconto FROM  " & NomeContabilità & " AS B INNER JOIN Conti on b.idconto=Conti.idconto"
            ssq = ssq & "  WHERE"
            ssq = ssq & " (B.numerotransazione = M.numerotransazione"
            ssq = ssq & " and B.idsede = M.idsede)"
            ssq = ssq & " and "
            ssq = ssq & " (((IdGruppi like N'C.IV%') AND (IDMastro = 3)) OR"
            ssq = ssq & " ((IdGruppi = N'D.03.II') AND (IDMastro = 2))) "
            ssq = ssq & ")) "
        End If
        ' The line's idprogettorendiconto must appear as idproposta in PrevisionaleAnno for the
        ' year of data. The year comes from data even when Prima or Dopo select other years.
        ssq = ssq & " and exists "
        ssq = ssq & " (select idproposta FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ssq = ssq & " where"
        ssq = ssq & "   a.anno = " & DateAndTime.Year(data)
        ssq = ssq & " and"
        ssq = ssq & " a.idproposta = m.idprogettorendiconto"
        If Not IsNt(C_Sede) Then

            ssq = ssq & " and"
            ssq = ssq & " a.idsedecompetenza = " & C_Sede
        End If
        ssq = ssq & ")"
        Rs = New ADODB.Recordset
        Rs.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Introiti").Value) Then
                Imp = Rs.Fields("Introiti").Value
            End If
        End If

        Rs.Close()
        Rs = Nothing
        Return Imp
    End Function
    ''' <summary>
    ''' Returns the planned partner income for one project in one month, read from ProventiPartners
    ''' rather than from the journal. If IsNt reports any argument empty, the function exits with 0
    ''' before building sql.
    ''' </summary>
    Public Function F_PrevisioneIntroitiLoco(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        Dim Sm As Double = 0
        Dim Rs As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(Anno) Then Exit Function
        If IsNt(Mese) Then Exit Function
        Rs = New ADODB.Recordset
        sql = "select "
        sql = sql & vbCrLf & " SUM(ProventiPartners.Importo) AS Previsione"
        sql = sql & vbCrLf & "     FROM         ProventiPartners "
        ' The inner join on progettitermine keeps only amounts whose project is present in that
        ' table.
        sql = sql & vbCrLf & "     INNER JOIN  progettitermine ON ProventiPartners.IdProgetto = progettitermine.ID"
        sql = sql & vbCrLf & "       Where (Year(ProventiPartners.idData) = " & Anno & " )"
        sql = sql & vbCrLf & "       AND (MONTH(ProventiPartners.idData) = " & Mese & " ) "
        sql = sql & vbCrLf & " AND ProventiPartners.IdProgetto = " & C_Progetto
        ' Only rows with idsede greater than 1 and idtipocontributo 1 or 4 are summed.
        sql = sql & vbCrLf & " AND ProventiPartners.idsede > 1 "
        sql = sql & vbCrLf & " AND (ProventiPartners.idtipocontributo = 1 or ProventiPartners.idtipocontributo = 4) "
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Previsione").Value) Then
                Sm = Rs.Fields("Previsione").Value
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Return Sm
    End Function
    ''' <summary>
    ''' Sums the income account for one project in the journal, with optional year and month
    ''' filters, applying the same closing-entry exclusion and company-specific rules as
    ''' F_IntroitiRealiSede.
    ''' </summary>
    Public Function F_IntroitiReali(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        Dim Sm As Double = 0
        Dim ssq As String
        Dim Rs As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function

        ssq = " SELECT "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            ' The sum is cast to decimal(18, 2) in SQL, so the value arrives rounded to cents
            ' before it is converted to Double.
            ssq = ssq & "   cast(SUM(M.AvereRendiconto)  AS decimal(18, 2)) "
        Else
            ssq = ssq & "   CAST(SUM(M.AvereRendiconto -  M.DareRendiconto)  AS decimal(18, 2)) "
        End If
        ssq = ssq & " AS Introiti"
        ssq = ssq & " FROM         " & NomeContabilità & " M"
        ssq = ssq & " WHERE  "
        ssq = ssq & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        ssq = ssq & " and  (M.idprogettorendiconto = " & C_Progetto & ") "
        ' Each period filter is independent. If Anno is empty but Mese is set, the sum covers that
        ' month across all years; with both empty, it covers all dates.
        If Not IsNt(Anno) Then
            ssq = ssq & " AND Year(M.datatransazione) = " & Anno
        End If
        If Not IsNt(Mese) Then
            ssq = ssq & " AND month(M.datatransazione) = " & Mese
        End If
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"
        ssq = ssq & " and ("
        ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoApertura()
        ssq = ssq & " ))) "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*cosv*" Then
            ssq = ssq & " and ( EXISTS"
            ssq = ssq & " (SELECT B.idconto FROM  " & NomeContabilità & " AS B INNER JOIN Conti ON  B.IdConto=Conti.idconto "
            ssq = ssq & "  WHERE"
            ssq = ssq & " (B.numerotransazione = M.numerotransazione"
            ssq = ssq & " and B.idsede = M.idsede)"
            ssq = ssq & " and "
            ssq = ssq & " (((IdGruppi like N'C.IV%') AND (IDMastro = 3)) OR"
            ssq = ssq & " ((IdGruppi = N'D.03.II') AND (IDMastro = 2))) "
            ssq = ssq & ")) "
        End If
        Rs = New ADODB.Recordset
        Rs.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Introiti").Value) Then
                Sm = Rs.Fields("Introiti").Value
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Return Sm
    End Function

    ''' <summary>
    ''' Returns the project's income booked strictly before data, with no lower bound, using the
    ''' same exclusions as F_IntroitiReali.
    ''' </summary>
    Public Function F_IntroitiRealiPrecedenti(ByRef C_Progetto As Double, ByRef data As Date) As Double
        Dim Sm As Double = 0
        Dim ssq As String
        Dim Rs As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(data) Then Exit Function

        ssq = " SELECT "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            ssq = ssq & "   cast(SUM(M.AvereRendiconto)  AS decimal(18, 2)) "
        Else
            ssq = ssq & "   CAST(SUM(M.AvereRendiconto -  M.DareRendiconto)  AS decimal(18, 2)) "
        End If

        ssq = ssq & " AS Introiti"
        ssq = ssq & " FROM         " & NomeContabilità & " M"
        ssq = ssq & " WHERE  "
        ssq = ssq & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        ssq = ssq & " and  (M.idprogettorendiconto = " & C_Progetto & ") "
        ' StringaData turns the date into the literal compared here. Lines dated exactly data are
        ' excluded.
        ssq = ssq & " AND M.datatransazione <" & StringaData(data)
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"
        ssq = ssq & " and ("
        ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoApertura()
        ssq = ssq & " ))) "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*cosv*" Then
            ssq = ssq & " and ( EXISTS"
            ssq = ssq & " (SELECT B.idconto FROM  " & NomeContabilità & " AS B INNER JOIN Conti on B.IdConto= Conti.idconto"
            ssq = ssq & "  WHERE"
            ssq = ssq & " (B.numerotransazione = M.numerotransazione"
            ssq = ssq & " and B.idsede = M.idsede)"
            ssq = ssq & " and "
            ssq = ssq & " (((IdGruppi like N'C.IV%') AND (IDMastro = 3)) OR"
            ssq = ssq & " ((IdGruppi = N'D.03.II') AND (IDMastro = 2))) "
            ssq = ssq & ")) "
        End If
        Rs = New ADODB.Recordset
        Rs.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Introiti").Value) Then
                Sm = Rs.Fields("Introiti").Value
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Return Sm
    End Function
    ''' <summary>
    ''' Like F_IntroitiRealiPrecedenti, but with no company-name branch in the filters. Every
    ''' transaction must instead touch an account whose group matches 'C.IV.%.2'.
    ''' </summary>
    Public Function F_IntroitiRealiPrecedentiLoco(ByRef C_Progetto As Double, ByRef data As Date) As Double
        Dim Sm As Double = 0
        Dim ssq As String
        Dim Rs As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(data) Then Exit Function

        ssq = " SELECT "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            ssq = ssq & "   cast(SUM(M.AvereRendiconto)  AS decimal(18, 2)) "
        Else
            ssq = ssq & "   CAST(SUM(M.AvereRendiconto -  M.DareRendiconto)  AS decimal(18, 2)) "
        End If
        ssq = ssq & " AS Introiti"
        ssq = ssq & " FROM         " & NomeContabilità & " M"
        ssq = ssq & " WHERE  "
        ssq = ssq & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        ssq = ssq & " and  (M.idprogettorendiconto = " & C_Progetto & ") "
        ssq = ssq & " AND M.datatransazione< " & StringaData(data)
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"
        ssq = ssq & " and ("
        ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoApertura()
        ssq = ssq & " ))) "
        ' This EXISTS applies for every company. The pattern requires a dot right after C.IV and a
        ' final .2, whereas F_AnticipiExpSede uses 'C.IV%.2' with no dot after IV.
        ssq = ssq & " and ( EXISTS"
        ssq = ssq & " (SELECT idconto FROM  " & NomeContabilità & " AS B inner join conti on conti.idconto = B.idconto"
        ssq = ssq & "  WHERE"
        ssq = ssq & " (B.numerotransazione = M.numerotransazione"
        ssq = ssq & " and B.idsede = M.idsede)"
        ssq = ssq & " and "
        ssq = ssq & " conti.idgruppi like 'C.IV.%.2'"
        ssq = ssq & ")) "
        Rs = New ADODB.Recordset
        Rs.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Introiti").Value) Then
                Sm = Rs.Fields("Introiti").Value
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Return Sm
    End Function
    ''' <summary>
    ''' Applies the F_IntroitiReali period filters together with the F_IntroitiRealiPrecedentiLoco
    ''' account-group requirement. The result is one project's income for an optional year and
    ''' month, limited to transactions that touch a 'C.IV.%.2' account.
    ''' </summary>
    Public Function F_IntroitiRealiLoco(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        Dim Sm As Double = 0
        Dim ssq As String
        Dim Rs As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function

        ssq = " SELECT "
        'rivisiione conti
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            ssq = ssq & "   cast(SUM(M.AvereRendiconto)  AS decimal(18, 2)) "
        Else
            ssq = ssq & "   CAST(SUM(M.AvereRendiconto -  M.DareRendiconto)  AS decimal(18, 2)) "
        End If
        ssq = ssq & " AS Introiti"
        ssq = ssq & " FROM         " & NomeContabilità & " M"
        ssq = ssq & " WHERE  "
        ssq = ssq & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        ssq = ssq & " and  (M.idprogettorendiconto = " & C_Progetto & ") "
        If Not IsNt(Anno) Then
            ssq = ssq & " AND Year(M.datatransazione) = " & Anno
        End If
        If Not IsNt(Mese) Then
            ssq = ssq & " AND month(M.datatransazione) = " & Mese
        End If
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"
        ssq = ssq & " and ("
        ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoApertura()
        ssq = ssq & " ))) "
        ' Joining conti makes idgruppi available, so the match is on the account's group code, not
        ' on a single account id.
        ssq = ssq & " and ( EXISTS"
        ssq = ssq & " (SELECT idconto FROM  " & NomeContabilità & " AS B inner join conti on conti.idconto = B.idconto"
        ssq = ssq & "  WHERE"
        ssq = ssq & " (B.numerotransazione = M.numerotransazione"
        ssq = ssq & " and B.idsede = M.idsede)"
        ssq = ssq & " and "
        ssq = ssq & " conti.idgruppi like 'C.IV.%.2'"
        ssq = ssq & ")) "
        Rs = New ADODB.Recordset
        Rs.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Introiti").Value) Then
                Sm = Rs.Fields("Introiti").Value
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Return Sm
    End Function

End Module
