' Reads scalar values about projects, their reports and their accounts through ADO queries on the
' shared connection cn, for the budget code to use. Each function builds its SQL text in a shared
' module field (TblOutput, sql or ssq) and returns one value. Most return a fixed default when
' IsNothing.IsNt flags the id or no row matches. Several functions reuse the shared recordset
' rrcd22 and close it before returning, so each call leaves it free for the next. F_Interim turns
' a date into a report period number and F_DataInterim turns a period number back into a report
' date; the two cash-carry functions share one filter that picks either before a date, a later
' year, or one whole month.
Partial Module FunzioniBudget

    ''' <summary>
    ''' Reads the DataAudit column of the progettitermine row whose id equals C_Progetto.
    ''' </summary>
    Function DataAudit(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        ' Today is returned only when the id check exits early; a missing row returns a different
        ' value, set below.
        DataAudit = Today

        Rs = New ADODB.Recordset

        If IsNothing.IsNt(C_Progetto) = True Then Exit Function

        TblOutput = "SELECT * "
        TblOutput = TblOutput & "  FROM progettitermine where id = "
        TblOutput = TblOutput & C_Progetto

        Rs.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = True Then
            ' OLE Automation date zero is 30 December 1899, so callers can tell a missing row
            ' apart from a flagged id, which gives Today.
            DataAudit = DateTime.FromOADate(0)
            Rs.Close()
            Exit Function
        End If

        DataAudit = Rs.Fields("DataAudit").Value
        Rs.Close()

    End Function
    ''' <summary>
    ''' Reads the Audit flag of the progettitermine row for C_Progetto, and gives False when the id
    ''' is flagged or the row is missing.
    ''' </summary>
    Function AuditSiNo(ByRef C_Progetto As Double) As Boolean
        Dim Rs As ADODB.Recordset

        AuditSiNo = False
        Rs = New ADODB.Recordset

        If IsNothing.IsNt(C_Progetto) = True Then Exit Function

        TblOutput = "SELECT * "
        TblOutput = TblOutput & "  FROM progettitermine where id = "
        TblOutput = TblOutput & C_Progetto

        Rs.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = True Then
            AuditSiNo = False
            Rs.Close()
            Exit Function
        End If

        ' The column value is converted to Boolean on assignment.
        AuditSiNo = Rs.Fields("Audit").Value
        Rs.Close()

    End Function
    ''' <summary>
    ''' Counts the DateReport rows of kind 'Revision' for the project, across all dates.
    ''' </summary>
    Function Seleziona_revisione(ByRef C_Progetto As Double) As Double
        Seleziona_revisione = 0

        If IsNothing.IsNt(C_Progetto) = True Then Exit Function
        TblOutput = "SELECT count(IdData)as numeroRevisioni"
        TblOutput = TblOutput & "  FROM DateReport where DateReport.id = "
        TblOutput = TblOutput & C_Progetto
        TblOutput = TblOutput & " and DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Revision'"

        ' rrcd22 is shared with the other report queries and is closed on both the empty path and
        ' the found path.
        rrcd22.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' A COUNT with no GROUP BY yields one row even when nothing matches, so this exit is a
        ' fallback; the usual empty result is a count of 0.
        If rrcd22.EOF = True Then
            Seleziona_revisione = 0
            rrcd22.Close()
            Exit Function
        End If

        Seleziona_revisione = rrcd22.Fields("numeroRevisioni").Value

        rrcd22.Close()

    End Function
    ''' <summary>
    ''' Counts revisions dated on or before DataFine, time of day included, by comparing against
    ''' midnight of the following day.
    ''' </summary>
    Function Seleziona_revisioneData(ByRef C_Progetto As Double, ByRef DataFine As Date) As Double
        Dim DataCalcolo As Date
        Seleziona_revisioneData = 0

        If IsNothing.IsNt(C_Progetto) = True Then Exit Function

        ' DateSerial rolls day overflow into the next month: day 31 of a 31-day month becomes day
        ' 32, which is the 1st of the next month. The strict < therefore keeps every timestamp on
        ' DataFine itself.
        DataCalcolo = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)

        TblOutput = "SELECT count(IdData)as numeroRevisioni"
        TblOutput = TblOutput & "  FROM DateReport where DateReport.id = "
        TblOutput = TblOutput & C_Progetto
        TblOutput = TblOutput & " and DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Revision'"
        TblOutput = TblOutput & " and DateReport.IdData < " & StringaData(DataCalcolo)

        rrcd22.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd22.EOF = True Then
            Seleziona_revisioneData = 0
            rrcd22.Close()
            Exit Function
        End If
        Seleziona_revisioneData = rrcd22.Fields("numeroRevisioni").Value

        rrcd22.Close()

    End Function
    ''' <summary>
    ''' Returns the lowest Periodo among the project's 'Report' rows dated up to the given day. Only
    ''' reports not after the project's IdDateProroga count, and the result is 1 when none qualify.
    ''' </summary>
    Function F_Interim(ByRef C_Progetto As Double, ByRef data As Date) As Double

        Dim DataCalcolo As Date
        F_Interim = 0

        If IsNothing.IsNt(C_Progetto) = True Then Exit Function

        ' Rebuilding the date from year, month and day drops any time part before it is formatted
        ' into the query.
        DataCalcolo = DateSerial(Year(data), Month(data), Day(data))

        TblOutput = "SELECT datereport.Periodo "
        TblOutput = TblOutput & "  FROM DateReport Inner join progetti on progetti.id = datereport.id"
        TblOutput = TblOutput & "  Where datereport.id = " & C_Progetto
        TblOutput = TblOutput & " and datereport.KindOfReport like "
        TblOutput = TblOutput & "'Report'"
        TblOutput = TblOutput & " and ("
        ' The two comparisons together keep reports dated strictly before the formatted day or
        ' equal to it.
        TblOutput = TblOutput & " datereport.IdData < " & MinoreStringaData(DataCalcolo)
        TblOutput = TblOutput & " OR datereport.IdData = " & StringaData(DataCalcolo)
        TblOutput = TblOutput & " ) "
        ' NOT (a > b) keeps a row only when the comparison is false. If progetti.IdDateProroga is
        ' NULL the comparison is unknown under SQL rules, so that project's rows are dropped.
        TblOutput = TblOutput & " and not (datereport.IdData>progetti.IdDateProroga) "

        TblOutput = TblOutput & " order by datereport.Periodo"

        rrcd22.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd22.EOF = True Then
            F_Interim = 1
            rrcd22.Close()
            Exit Function
        End If

        ' With the ascending order by Periodo, the first row holds the smallest period.
        F_Interim = rrcd22.Fields("periodo").Value

        rrcd22.Close()
    End Function

    ''' <summary>
    ''' Maps period number numero to the IdData of the project's DateReport row with that Periodo.
    ''' </summary>
    Function F_DataInterim(ByRef C_Progetto As Double, ByRef numero As Double) As Date

        ' The fallback comes from F_DateProroga and is set before the id check, so a flagged id
        ' also returns it, as does a period with no row.
        F_DataInterim = F_DateProroga(C_Progetto)
        If IsNothing.IsNt(C_Progetto) = True Then Exit Function


        TblOutput = "SELECT datereport.IdData "
        TblOutput = TblOutput & "  FROM DateReport "
        TblOutput = TblOutput & "  Where datereport.id = "
        TblOutput = TblOutput & C_Progetto
        TblOutput = TblOutput & " and datereport.Periodo = " & numero

        rrcd22.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd22.EOF = True Then
            rrcd22.Close()
            Exit Function
        End If

        ' No ORDER BY is used, so if several rows share the period, the one returned depends on
        ' the database.
        F_DataInterim = rrcd22.Fields("iddata").Value

        rrcd22.Close()
    End Function
    ''' <summary>
    ''' Opens NomeTabellaBudget as a recordset source on cn and returns True only if the open
    ''' succeeds. Any error jumps to errorHappened and gives False.
    ''' </summary>
    Function VerificaBudgetInSqlMain(ByRef NomeTabellaBudget As String) As Boolean

        Dim rSMain As New ADODB.Recordset

        VerificaBudgetInSqlMain = False
        ' The shared field TblInput is overwritten with the name on every call.
        TblInput = NomeTabellaBudget

        On Error GoTo errorHappened
        rSMain.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        VerificaBudgetInSqlMain = True
        rSMain.Close()
        rSMain = Nothing

        Exit Function
errorHappened:
        VerificaBudgetInSqlMain = False
        Exit Function

    End Function
    ''' <summary>
    ''' Sums Importo of ProventiPartners rows for the project whose idData falls in the given year
    ''' and month, for contribution types 1 and 4 only.
    ''' </summary>
    Function F_PrevisioneIntroiti(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        Dim rs1 As ADODB.Recordset

        F_PrevisioneIntroiti = 0
        If IsNothing.IsNt(C_Progetto) = True Then Exit Function
        If IsNothing.IsNt(Anno) = True Then Exit Function
        If IsNothing.IsNt(Mese) = True Then Exit Function

        rs1 = New ADODB.Recordset
        sql = "select "

        sql = sql & vbCrLf & " SUM(ProventiPartners.Importo) AS Previsione"

        sql = sql & vbCrLf & "     FROM         ProventiPartners "
        ' The inner join counts only rows whose project also exists in progettitermine.
        sql = sql & vbCrLf & "     INNER JOIN  progettitermine ON ProventiPartners.IdProgetto = progettitermine.ID"
        sql = sql & vbCrLf & "       Where (Year(ProventiPartners.idData) = " & Anno & " )"
        sql = sql & vbCrLf & "       AND (MONTH(ProventiPartners.idData) = " & Mese & " ) "
        sql = sql & vbCrLf & " AND ProventiPartners.IdProgetto = " & C_Progetto
        sql = sql & vbCrLf & " AND (ProventiPartners.idtipocontributo = 1 or ProventiPartners.idtipocontributo = 4) "


        rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF = False Then
            ' SUM over no rows returns a single NULL, not zero, so this check keeps the default 0
            ' in that case.
            If IsNothing.IsNt(rs1.Fields("Previsione").Value) = False Then
                F_PrevisioneIntroiti = rs1.Fields("Previsione").Value
            End If
        End If
        rs1.Close()
        rs1 = Nothing


    End Function
    ''' <summary>
    ''' Returns the net balance (DareRendiconto minus AvereRendiconto) of accounts in groups
    ''' matching 'C.IV%'. With a sede, only groups matching 'C.IV%.2' for that sede count.
    ''' </summary>
    Function F_RiportoCash(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        Dim rs13 As ADODB.Recordset
        Dim riga As Integer
        Dim r4 As Integer
        Dim r5 As Integer

        F_RiportoCash = 0
        If IsNothing.IsNt(data) = True Then Exit Function
        If IsDate(data) = False Then Exit Function

        ssq = " SELECT     "
        ssq = ssq & "  SUM(C.DareRendiconto - C.AvereRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C "
        ssq = ssq & "  inner join  conti AS A ON  a.idconto = C.idconto"

        If IsNothing.IsNt(C_Sede) = False Then
            ssq = ssq & " where"
            ssq = ssq & " (a.idgruppi LIKE 'C.IV%.2')"
            ssq = ssq & " and "
            ssq = ssq & "    (C.idsedecompetenza = " & C_Sede & ")"
        Else
            ssq = ssq & " where"
            ssq = ssq & " (a.idgruppi LIKE 'C.IV%')"
        End If


        ' Prima takes all movements before data. Otherwise Dopo takes every year after data's
        ' year, and with neither flag the sum covers the calendar month containing data.
        If Prima = True Then
            ' The group filter above always adds "where", so InStr finds it past position 1 and
            ' the date condition is appended with "and".
            riga = InStr(1, LCase(ssq), "where")
            If riga > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)
        Else

            If Dopo = True Then
                r4 = InStr(1, LCase(ssq), "where")
                If r4 > 1 Then
                    ssq = ssq & " and  "
                Else
                    ssq = ssq & " Where "
                End If
                ssq = ssq & "   year(C.DataTransazione) > " & Year(data)
            Else
                r5 = InStr(1, LCase(ssq), "where")
                If r5 > 1 Then
                    ssq = ssq & " and  "
                Else
                    ssq = ssq & " Where "
                End If
                ssq = ssq & "   C.DataTransazione between "
                ' The month range runs from day 1 to day 0 of the next month, which DateSerial
                ' resolves to the last day of this month. For February of a leap year that is the
                ' 29th; for month 12, month 13 rolls into January of the next year and day 0 gives
                ' 31 December.
                DComodo = DateSerial(Year(data), Month(data), 1)
                ssq = ssq & StringaData(DComodo)
                DComodo = DateSerial(Year(data), Month(data) + 1, 0)
                ssq = ssq & "  AND "
                ssq = ssq & StringaData(DComodo)
            End If
        End If


        ' Except in the Prima case, transactions are left out when any line with the same
        ' numerotransazione and idsede hits the closing-P, closing-E or opening account. Period
        ' and later totals therefore skip opening and closing entries, while the balance before
        ' the date keeps them.
        If Prima = False Then

            ssq = ssq & " and     "
            ssq = ssq & " (NOT EXISTS"
            ssq = ssq & " (SELECT    Z.idconto"
            ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
            ssq = ssq & " WHERE      (Z.numerotransazione = C.numerotransazione AND Z.idsede = C.idsede) "
            ssq = ssq & " and ("
            ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoApertura()
            ssq = ssq & " ))) "

        End If
        rs13 = New ADODB.Recordset
        ' Any error ends the function, returning the total read so far.
        On Error GoTo ChiudiAll
nWrite:

        ' A NULL sum, when nothing matches, leaves the result at 0.
        rs13.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs13.EOF = False Then
            If IsNothing.IsNt(rs13.Fields("RiportoCassa").Value) = False Then
                F_RiportoCash = rs13.Fields("RiportoCassa").Value
            End If
        End If
        rs13.Close()
        rs13 = Nothing
        Exit Function

ChiudiAll:
        Exit Function

    End Function
    ''' <summary>
    ''' Sums expected local income for the project from sedi with id above 1, for contribution types
    ''' 1 and 4. With a Mese, the column name is built from the number, so Mese 3 reads
    ''' ProventiPartners.mese3; without it, Importo is summed.
    ''' </summary>
    Function F_PrevIntroitiLoco(ByRef Mese As Integer, ByRef Anno As Integer, ByRef C_Progetto As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        Dim rs As ADODB.Recordset

        F_PrevIntroitiLoco = 0
        If IsNothing.IsNt(C_Progetto) = True Then Exit Function
        If IsNothing.IsNt(Anno) = True Then Exit Function

        rs = New ADODB.Recordset
        sql = "select "

        If IsNothing.IsNt(Mese) = False Then
            sql = sql & " SUM(ProventiPartners.mese" & Mese & ") AS Previsione "
        Else
            sql = sql & " SUM(ProventiPartners.Importo) AS Previsione "
        End If

        sql = sql & vbCrLf & "     FROM         ProventiPartners "
        sql = sql & vbCrLf & "     INNER JOIN  progettitermine ON ProventiPartners.IdProgetto = progettitermine.ID"

        sql = sql & vbCrLf & " where ProventiPartners.IdProgetto = " & C_Progetto
        sql = sql & vbCrLf & " AND ProventiPartners.idsede > 1 "
        sql = sql & vbCrLf & " AND (ProventiPartners.idtipocontributo = 1 or ProventiPartners.idtipocontributo = 4) "
        ' Prima sums years before Anno, Dopo sums years after it, and with neither flag only Anno
        ' itself is summed; Prima wins if both are set.
        If Prima = True Then
            sql = sql & " AND anno < " & Anno
        ElseIf Dopo = True Then
            sql = sql & " AND anno > " & Anno
        Else
            If IsNothing.IsNt(Anno) = False Then
                sql = sql & " AND anno = " & Anno
            End If
        End If
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF = False Then
            ' SUM returns NULL when no rows match, which leaves the default 0.
            If IsNothing.IsNt(rs.Fields("Previsione").Value) = False Then
                F_PrevIntroitiLoco = rs.Fields("Previsione").Value
            End If
        End If
        rs.Close()
        rs = Nothing

    End Function

    ''' <summary>
    ''' Works like F_RiportoCash, but filters accounting lines by idprogettorendiconto instead of by
    ''' sede. It uses the same Prima, Dopo and month modes, and the same exclusion of opening and
    ''' closing transactions.
    ''' </summary>
    Function F_RiportoCashProgetto(ByRef data As Date, ByRef C_Progetto As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        Dim rs13 As ADODB.Recordset
        Dim riga As Integer
        Dim r4 As Integer
        Dim r5 As Integer

        F_RiportoCashProgetto = 0
        ' A flagged project id exits here with 0 before any query is built.
        If IsNothing.IsNt(C_Progetto) = True Then Exit Function

        If IsNothing.IsNt(data) = True Then Exit Function
        If IsDate(data) = False Then Exit Function

        ssq = " SELECT     "
        ssq = ssq & "  SUM(C.DareRendiconto - C.AvereRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C "
        ssq = ssq & "  inner join  conti AS A ON  a.idconto = C.idconto"

        If IsNothing.IsNt(C_Progetto) = False Then
            ssq = ssq & " where"
            ssq = ssq & " (a.idgruppi LIKE 'C.IV%.2')"
            ssq = ssq & " and "
            ssq = ssq & "    (C.idprogettorendiconto= " & C_Progetto & ")"
        Else
            ssq = ssq & " where"
            ssq = ssq & " (a.idgruppi LIKE 'C.IV%')"
        End If

        If Prima = True Then
            riga = InStr(1, LCase(ssq), "where")
            If riga > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)

        Else
            If Dopo = True Then
                r4 = InStr(1, LCase(ssq), "where")
                If r4 > 1 Then
                    ssq = ssq & " and  "
                Else
                    ssq = ssq & " Where "
                End If
                ssq = ssq & "   year(C.DataTransazione) > " & Year(data)
            Else
                r5 = InStr(1, LCase(ssq), "where")
                If r5 > 1 Then
                    ssq = ssq & " and  "
                Else
                    ssq = ssq & " Where "
                End If
                ssq = ssq & "   C.DataTransazione between "
                ' As in F_RiportoCash, day 0 of the following month gives the last day of data's
                ' month, so the range covers the whole month.
                DComodo = DateSerial(Year(data), Month(data), 1)
                ssq = ssq & StringaData(DComodo)
                DComodo = DateSerial(Year(data), Month(data) + 1, 0)
                ssq = ssq & "  AND "
                ssq = ssq & StringaData(DComodo)
            End If
        End If

        ' The Prima balance keeps opening and closing transactions; the other two modes exclude
        ' them through this NOT EXISTS test.
        If Prima = False Then

            ssq = ssq & " and     "
            ssq = ssq & " (NOT EXISTS"
            ssq = ssq & " (SELECT    Z.idconto"
            ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
            ssq = ssq & " WHERE      (Z.numerotransazione = C.numerotransazione AND Z.idsede = C.idsede) "
            ssq = ssq & " and ("
            ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoApertura()
            ssq = ssq & " ))) "

        End If
        rs13 = New ADODB.Recordset
        ' Any error ends the function, returning the total read so far.
        On Error GoTo ChiudiAll
nWrite:

        rs13.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs13.EOF = False Then
            If IsNothing.IsNt(rs13.Fields("RiportoCassa").Value) = False Then
                ' The value is read only when the sum is not NULL, so a project with no matching
                ' lines returns 0.
                F_RiportoCashProgetto = rs13.Fields("RiportoCassa").Value
            End If
        End If
        rs13.Close()
        rs13 = Nothing
        Exit Function

ChiudiAll:
        Exit Function

    End Function
End Module
