' Builds a month total and two SQL Server views over the accounting table named by
' NomeContabilità, using the shared ADODB connection cn. F_SpesoReportMeseRep sums one account's
' net movements for the calendar month of a date. StampaValutaSpesoLoco recreates view
' PreparaStampaLoco with the project's rows in a period whose transaction also has a row in a
' matching group, on the IdTerzi account or, in some cases, tied to a contact of the project's
' state. StampaValutaSpesoNonLoco recreates PreparaStampaNonLoco with the other project rows of
' the period, so PreparaStampaLoco must already exist and should first be rebuilt for the same
' period. Whole transactions with a row on a closing account are left out everywhere, and the two
' views also leave out those with a row on the opening account.
Imports ADODB
Imports System.Runtime.Remoting.Messaging
Partial Module StampaRicevuta

    ''' <summary>
    ''' Returns the sum of DareRendiconto minus AvereRendiconto for account C_Conto over the
    ''' calendar month of data, or 0 when an input fails the checks, no row matches or the sum is
    ''' NULL.
    ''' </summary>
    Function F_SpesoReportMeseRep(ByRef C_Conto As Double, ByRef data As Date) As Double
        Dim rs As Recordset
        Dim SqlStr As String
        Dim DataAl, DataDal As Date

        F_SpesoReportMeseRep = 0
        If IsNt(C_Conto) Then Exit Function
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        rs = New Recordset

        ' DataDal is the first day of the month. DataAl uses day 0 of the next month, which
        ' DateSerial turns into the last day of this month. For a date in December, month 13 rolls
        ' into January of the next year, so day 0 gives 31 December.
        DataDal = DateSerial(Year(data), Month(data), 1)
        DataAl = DateSerial(Year(data), Month(data) + 1, 0)


        SqlStr = "select "
        SqlStr = SqlStr & vbCrLf & " sum (DareRendiconto-AvereRendiconto) As speso"
        SqlStr = SqlStr & " from " & NomeContabilità
        SqlStr = SqlStr & " where idconto = " & C_Conto
        SqlStr = SqlStr & vbCrLf & " and "
        SqlStr = SqlStr & vbCrLf & " datafattura  "
        SqlStr = SqlStr & " between  " & StringaData(DataDal)
        SqlStr = SqlStr & " and  " & StringaData(DataAl)
        ' A row is dropped when any row with the same NumeroTransazione and idsede posts to either
        ' closing account, so closing entries never count as spending.
        SqlStr = SqlStr & vbCrLf & " and (NOT EXISTS"
        SqlStr = SqlStr & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        SqlStr = SqlStr & vbCrLf & "  WHERE"
        SqlStr = SqlStr & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        SqlStr = SqlStr & " and B.idsede = " & NomeContabilità & ".idsede"
        SqlStr = SqlStr & vbCrLf & " and ("
        SqlStr = SqlStr & " b.idconto = " & Id_contoChiusuraE()
        SqlStr = SqlStr & vbCrLf & " or"
        SqlStr = SqlStr & " b.idconto = " & Id_contoChiusuraP()
        SqlStr = SqlStr & vbCrLf & " )))  "
        rs.Open(SqlStr, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        ' SUM returns one row even when nothing matches, but its value is NULL then, so the IsNt
        ' check keeps the result at 0.
        If Not rs.EOF Then
            If Not IsNt(rs("Speso").Value) Then
                F_SpesoReportMeseRep = rs("Speso").Value
            End If
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Recreates view PreparaStampaNonLoco with the project's rows in the period that are not in
    ''' PreparaStampaLoco. SiNo chooses which date column is filtered.
    ''' </summary>
    Sub StampaValutaSpesoNonLoco(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef DataInizio As Date, Optional ByRef SiNo As Boolean = False)


        If IsNt(SiNo) Then SiNo = True

        ' The drop fails when the view does not exist yet. Resume Next lets the CREATE still run.
        On Error Resume Next
        sql = "drop view PreparaStampaNonLoco"
        cn.Execute(sql)

        ' idValutaReport is a constant column, so Id_Valuta is filled from the project first when
        ' it is empty.
        If IsNt(Id_Valuta) Then Id_Valuta = F_ValutaReport(Id_Progetto)
        sql = " CREATE VIEW [PreparaStampaNonLoco] AS "
        sql = sql & vbCrLf & "SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & "a.IDConto, "
        sql = sql & vbCrLf & "a.idValuta, "
        ' Every row carries the period bounds as constant columns, which lets the report read them
        ' from the view.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & "a.NumeroTransazione, "
        sql = sql & vbCrLf & "a.idprogettorendiconto, "
        sql = sql & vbCrLf & "a.idsedecompetenza, "
        sql = sql & vbCrLf & "a.datatransazione, "
        sql = sql & vbCrLf & "a.DataReport, "
        sql = sql & vbCrLf & "a.description, "
        sql = sql & vbCrLf & "a.Ref_Nr, "
        ' Both net amounts are rounded to two decimals: deposits minus withdrawals, and Dare minus
        ' Avere.
        sql = sql & vbCrLf & "cast((a.importoDepositi-"
        sql = sql & vbCrLf & "a.importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & "cast((a.DareRendiconto-"
        sql = sql & vbCrLf & "a.AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & Id_Valuta & " as idValutaReport "
        sql = sql & vbCrLf & "FROM "
        sql = sql & vbCrLf & " " & NomeContabilità & " as A"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "(A."

        ' True filters on DataReport and False on DataTransazione. Both bounds are inclusive.
        If SiNo Then
            sql = sql & vbCrLf & "DataReport"
        Else
            sql = sql & vbCrLf & "DataTransazione"
        End If
        sql = sql & vbCrLf & "Between "
        ' The literal is built from Year, Month and Day, so it does not depend on locale. For 5
        ' March it is 'yyyy-3-5', which style 102 accepts.
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        sql = sql & vbCrLf & "And"
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"
        sql = sql & vbCrLf & "And"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "idprogetto = " & Id_Progetto
        ' With S_Unione set, Stringa_UnioneP is added inside the same parentheses as the
        ' idprogetto test.
        If S_Unione Then
            sql = sql & Stringa_UnioneP
        End If
        sql = sql & vbCrLf & ")"
        ' This matches on NumeroTransazione and idsede, which is why PreparaStampaLoco must expose
        ' idsede.
        sql = sql & vbCrLf & ") AND (NOT EXISTS"

        sql = sql & vbCrLf & "(SELECT  *"
        sql = sql & vbCrLf & "FROM  PreparaStampaLoco AS B "
        sql = sql & vbCrLf & "WHERE B.NumeroTransazione = A.NumeroTransazione and b.idsede = a.idsede "
        sql = sql & vbCrLf & "  ))  "
        ' Transactions with any row on the opening account or either closing account are excluded
        ' entirely.
        sql = sql & vbCrLf & "and (NOT EXISTS"
        sql = sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & "B.NumeroTransazione = A.NumeroTransazione"
        sql = sql & vbCrLf & "and B.idsede = A.idsede"
        sql = sql & vbCrLf & "and ("
        sql = sql & vbCrLf & "b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "or"
        sql = sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "or"
        sql = sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "
        cn.Execute(sql)


    End Sub
    ''' <summary>
    ''' Recreates view PreparaStampaLoco. Each row of the project in the period is kept when a row
    ''' of its own transaction qualifies through the join below.
    ''' </summary>
    Sub StampaValutaSpesoLoco(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef DataInizio As Date, Optional ByRef SiNo As Boolean = False)


        If IsNt(SiNo) Then SiNo = True
        ' Loads the shared group ids. Only IdTerzi is used in the filter here.
        Call IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)
        ' C_Stato decides below whether contacts of the project's state count as qualifying.
        C_Stato = F_Stato(Id_Progetto)
        On Error Resume Next
        sql = "drop view PreparaStampaLoco"
        cn.Execute(sql)
        sql = " CREATE VIEW [PreparaStampaLoco] AS "
        sql = sql & vbCrLf & "SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & NomeContabilità & ".description, "
        sql = sql & vbCrLf & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & "cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & NomeContabilità & ".importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & "cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & vbCrLf & NomeContabilità & ".idsede, "
        sql = sql & Id_Valuta & " as idValutaReport "
        sql = sql & vbCrLf & "FROM "
        sql = sql & vbCrLf & NomeContabilità & ""
        ' Self-join on NumeroTransazione and IdSede pairs each row with every row of its
        ' transaction. A row appears once for each partner row that passes the filter.
        sql = sql & vbCrLf & "INNER JOIN " & NomeContabilità & " "
        sql = sql & vbCrLf & NomeContabilità & "_1 ON " & NomeContabilità & ".NumeroTransazione = " & NomeContabilità & "_1.NumeroTransazione "
        sql = sql & vbCrLf & "AND " & NomeContabilità & ".IdSede = " & NomeContabilità & "_1.IdSede "

        ' The group and the contact come from the partner row (_1), not from the row being listed.
        sql = sql & vbCrLf & "INNER JOIN gruppicoge ON gruppicoge.IDGruppo= " & NomeContabilità & "_1.idgruppo"

        ' LEFT join keeps partner rows that have no contact, so they can still qualify through the
        ' group or IdTerzi.
        sql = sql & vbCrLf & "LEFT OUTER JOIN contatti ON "
        sql = sql & vbCrLf & "  " & NomeContabilità & "_1.idcontatto = contatti.idcontatto "
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "(" & NomeContabilità & "."
        If SiNo Then
            sql = sql & vbCrLf & "DataReport"
        Else
            sql = sql & vbCrLf & "DataTransazione"
        End If
        sql = sql & vbCrLf & "Between "
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        sql = sql & vbCrLf & "And"
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"
        sql = sql & vbCrLf & "And("
        ' The partner qualifies when its group code matches this LIKE pattern or it posts to
        ' account IdTerzi.
        sql = sql & vbCrLf & "(((Gruppicoge.IdGruppi like N'C.IV.%.2')"
        sql = sql & vbCrLf & "OR"
        sql = sql & vbCrLf & NomeContabilità & "_1.idconto = " & IdTerzi
        ' Only when C_Stato is above 1 can a partner also qualify by having a contact whose
        ' IdStato equals the project's state.
        If C_Stato > 1 Then
            sql = sql & vbCrLf & "or"
            sql = sql & vbCrLf & "(" & NomeContabilità & "_1.idcontatto >0 "
            sql = sql & vbCrLf & "And"
            sql = sql & vbCrLf & "contatti.IdStato =" & F_Stato(Id_Progetto)
            sql = sql & vbCrLf & ")"
        End If
        sql = sql & vbCrLf & ") AND ("
        sql = sql & vbCrLf & NomeContabilità & ".IdProgetto=" & Id_Progetto
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "))"

        ' Same exclusion as in the other view: whole transactions on the opening or closing
        ' accounts are left out.
        sql = sql & vbCrLf & "and (NOT EXISTS"
        sql = sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & "B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & "and ("
        sql = sql & vbCrLf & "b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "or"
        sql = sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "or"
        sql = sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


    End Sub




End Module
