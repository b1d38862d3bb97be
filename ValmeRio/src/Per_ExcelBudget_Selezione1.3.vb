' Builds the column part of a SQL SELECT for an interim budget report that splits spending by
' currency. The single function first reads the distinct currency ids posted for the project and
' returns them through its ByRef arguments. It then takes the text from F_EstraiBudgetEu and
' appends correlated subquery columns: one SpesoPrima column, then a group of columns for each
' currency. The dates come from DateArray, indexed by N_Interim. The function relies on
' NomeContabilità, Id_Progetto and the connection cn being set before it is called.
Partial Module Per_ExcelBudget_Selezione1
    ''' <summary>
    ''' Returns the SQL text and also fills N_valute and ArrValuta through ByRef. When N_Interim is
    ''' below 2 it builds cumulative columns from the project start. Otherwise each currency column
    ''' covers only the window after DateArray(N_Interim - 2) up to DateArray(N_Interim - 1).
    ''' N_Interim must be at least 1, because the first branch reads DateArray(N_Interim - 1).
    ''' </summary>
    Public Function F_EstraiInterimEuReport(ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef NomeTabellaBudget As String, ByRef Option5 As Boolean, ByRef N_valute As Integer, ByRef ArrValuta() As Double) As String
        Dim SQL As String
        SQL = ""
        Dim K As Integer
        Dim K1 As Integer
        K = 0
        K1 = 0
        ' The same grouped query runs twice: once to count the currency ids, and once to read them
        ' into ArrValuta in ascending id order.
        Dim rs_multi As New ADODB.Recordset
        ' The query is filtered only by idprogettorendiconto and grouped by idValuta, so each
        ' currency id appears once for the current project.
        rs_multi.Open("select idValuta from " & NomeContabilità & " where idprogettorendiconto = " & Id_Progetto & " group by idValuta order by idValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        K1 = 0
        If Not rs_multi.EOF Then
            ' Moving to the last row makes the keyset cursor report a full RecordCount. MoveFirst
            ' then puts the cursor back at the start.
            rs_multi.MoveLast()
            K1 = rs_multi.RecordCount
            rs_multi.MoveFirst()
            ' ReDim ArrValuta(K1) gives indexes 0 to K1, one slot more than the currencies found.
            ' The fill loop writes only 0 to K1 - 1, so the extra slot keeps its default of 0.
            ReDim ArrValuta(K1)
        Else
            ' With no currency rows the array still gets one element, so ArrValuta(0) can be
            ' written below without an index error.
            ReDim ArrValuta(0)
        End If
        ' N_valute receives the count of distinct currencies, not the upper bound of ArrValuta.
        ' For 3 currencies, N_valute is 3 and ArrValuta has indexes 0 to 3.
        N_valute = K1
        rs_multi.Close()
        rs_multi.Open("select idValuta from " & NomeContabilità & " where idprogettorendiconto = " & Id_Progetto & " group by idValuta order by idValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs_multi.EOF Then
            ' When there are no currency rows, ArrValuta(0) gets 1001 and K1 stays 0. The
            ' per-currency loop further down therefore runs zero times and appends no currency
            ' columns.
            ArrValuta(0) = 1001
            K1 = 0
        Else
            ' K1 is reused here as the write index. After the loop it again equals the number of
            ' ids read, and that value sets the bound of the For loop below.
            K1 = 0
            Do While Not rs_multi.EOF
                ArrValuta(K1) = rs_multi.Fields("IdValuta").Value
                K1 = K1 + 1
                rs_multi.MoveNext()
            Loop
        End If
        rs_multi.Close()
        rs_multi = Nothing

        SQL = ""
        Dim DD_Start As Date
        ' F_EstraiBudgetEu provides the start of the statement, and every fragment below is
        ' appended after it. The subqueries refer to NomeTabellaBudget.IDConto, so the outer query
        ' must name that table for the correlation to resolve.
        SQL = F_EstraiBudgetEu(N_Interim, DateArray, NomeTabellaBudget, Option5)
        ' SpesoPrima is the Dare minus Avere total before the current interim. Interims 0 and 1
        ' have no earlier interim, so they get a constant 0.
        Select Case N_Interim
            Case Is < 2
                SQL = SQL & vbCrLf & " 0 as SpesoPrima,"
            Case Else
                ' SUM over no matching rows gives NULL. The CASE turns that into 0 by running the
                ' same subquery once as the test and once as the value.
                SQL = SQL & vbCrLf & " CASE WHEN "
                SQL = SQL & vbCrLf & "("
                ' This sum has no idValuta filter, so SpesoPrima adds the amounts of all
                ' currencies together.
                SQL = SQL & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                SQL = SQL & vbCrLf & " and "
                ' DD_Start is the project start date. Every cumulative window in this function
                ' begins there.
                DD_Start = F_DateStart(Id_Progetto)
                ' Option5 chooses which date column the window is applied to, DataReport or
                ' datatransazione. The same choice is repeated in every fragment below.
                If Option5 Then
                    SQL = SQL & vbCrLf & " DataReport "
                Else
                    SQL = SQL & vbCrLf & " datatransazione "
                End If
                SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                ' The earlier spending ends at DateArray(N_Interim - 2). For N_Interim = 3 that is
                ' DateArray(1), the end of the previous interim.
                SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 2))
                ' A row is left out when any row with the same NumeroTransazione and idsede is
                ' posted to one of the three accounts from Id_contoChiusuraE, Id_contoChiusuraP or
                ' Id_contoApertura. This excludes those whole transactions, not just the matching
                ' rows.
                SQL = SQL & vbCrLf & " and (NOT EXISTS"
                SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                SQL = SQL & vbCrLf & "  WHERE"
                SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                SQL = SQL & vbCrLf & " and ("
                SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                SQL = SQL & vbCrLf & " or"
                SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                SQL = SQL & vbCrLf & " or"
                SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                ' The three closing parentheses end the account list, the NOT EXISTS subquery and
                ' the parenthesis opened before NOT EXISTS. The next line closes the scalar
                ' subquery that started with "(".
                SQL = SQL & vbCrLf & " )))  "
                SQL = SQL & vbCrLf & " )"
                SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"

                ' The ELSE branch must match the test subquery above exactly. A change to the
                ' filter or the dates has to be made in both copies, or the NULL test and the
                ' returned value will disagree.
                SQL = SQL & vbCrLf & "("
                SQL = SQL & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                SQL = SQL & vbCrLf & " and "
                DD_Start = F_DateStart(Id_Progetto)
                If Option5 Then
                    SQL = SQL & vbCrLf & " DataReport "
                Else
                    SQL = SQL & vbCrLf & " datatransazione "
                End If
                SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 2))
                SQL = SQL & vbCrLf & " and (NOT EXISTS"
                SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                SQL = SQL & vbCrLf & "  WHERE"
                SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                SQL = SQL & vbCrLf & " and ("
                SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                SQL = SQL & vbCrLf & " or"
                SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                SQL = SQL & vbCrLf & " or"
                SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                SQL = SQL & vbCrLf & " )))  "
                SQL = SQL & vbCrLf & " )"
                SQL = SQL & vbCrLf & " END "
                SQL = SQL & vbCrLf & " as SpesoPrima,"

        End Select
        ' Each currency adds its own group of columns, with the currency id appended to every
        ' alias. With K1 = 0 nothing is added and the text ends after SpesoPrima.
        For K = 0 To K1 - 1
            Select Case N_Interim

                ' This is the first-interim branch. Every column in it is cumulative from the
                ' project start up to DateArray(0).
                Case Is < 2

                    ' Conta<id> counts the rows of this budget account in one currency within the
                    ' same date window and exclusions as the sums.
                    SQL = SQL & vbCrLf & " CASE WHEN "
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " Select count(idconto) as ContaC "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    ' The Double from ArrValuta is turned into text and placed directly in the
                    ' SQL. A whole-number id such as 5 is written as 5.
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)
                    SQL = SQL & vbCrLf & " and "
                    ' F_DateStart is called again for each fragment. Each call returns the same
                    ' start date for the same Id_Progetto.
                    DD_Start = F_DateStart(Id_Progetto)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    ' The test subquery ends at DateArray(N_Interim - 1), while the ELSE subquery
                    ' ends at DateArray(0). For N_Interim = 1 both are DateArray(0). N_Interim = 0
                    ' would read index -1.
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    ' COUNT gives 0 rather than NULL when no rows match, so this CASE always
                    ' returns the ELSE count.
                    SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"


                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " Select count(idconto) as ContaC "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)
                    SQL = SQL & vbCrLf & " and "
                    DD_Start = F_DateStart(Id_Progetto)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    ' The count that is returned runs from the project start to DateArray(0).
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(0))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    ' The alias is "Conta" followed by the currency id. For id 5 the column is
                    ' Conta5, so callers have to read these columns by building the same name from
                    ' ArrValuta.
                    SQL = SQL & vbCrLf & " END as Conta" & ArrValuta(K) & ","


                    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

                    ' DareAvere Valore spesoTot  

                    SQL = SQL & vbCrLf & " CASE WHEN "
                    ' This CASE uses importoDepositi minus importoprelievi, a different pair of
                    ' amount columns from the Dare/Avere sums. A NULL from an empty window is
                    ' again mapped to 0.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)
                    SQL = SQL & vbCrLf & " and "
                    DD_Start = F_DateStart(Id_Progetto)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(0))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"

                    ' This ELSE copy must be kept the same as the test subquery just above it.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)
                    SQL = SQL & vbCrLf & " and "
                    DD_Start = F_DateStart(Id_Progetto)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(0))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    ' This alias carries the currency id as a suffix, like Conta and
                    ' SpesoInterim. In this branch it is the deposit minus withdrawal sum for the
                    ' currency, taken from project start to DateArray(0).
                    SQL = SQL & vbCrLf & " END As SpesoValuta" & ArrValuta(K) & ","

                    '<<<<<<<<<<<<<<<<<<<<<
                    ' Spesometto in E periodo precedente

                    SQL = SQL & vbCrLf & " CASE WHEN "
                    ' This column sums DareRendiconto minus AvereRendiconto in this currency from
                    ' the project start to DateArray(0). The empty-window NULL is mapped to 0.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)

                    SQL = SQL & vbCrLf & " and "
                    DD_Start = F_DateStart(Id_Progetto)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(0))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"

                    ' This ELSE copy repeats the Dare/Avere subquery. It has the same currency
                    ' filter, window and transaction exclusion as the test.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)


                    SQL = SQL & vbCrLf & " and "
                    DD_Start = F_DateStart(Id_Progetto)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(0))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " END "
                    ' In this branch SpesoInterim<id> holds the cumulative Dare/Avere sum. In the
                    ' Case Else branch the same alias holds the deposits minus withdrawals sum, so
                    ' the meaning of the column depends on N_Interim.
                    SQL = SQL & vbCrLf & " as SpesoInterim" & ArrValuta(K) & ","
                ' From the second interim on, each currency column covers only the current
                ' interim. That window starts the day after DateArray(N_Interim - 2) and ends on
                ' DateArray(N_Interim - 1), so both entries must exist.
                Case Else

                    SQL = SQL & vbCrLf & " CASE WHEN "
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " Select count(idconto) as ContaC "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)

                    SQL = SQL & vbCrLf & " and "
                    ' DateSerial with Day + 1 rolls over into the next month or year. If
                    ' DateArray(N_Interim - 2) is the last day of June, day 31 of June becomes 1
                    ' July.
                    DD_Start = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    ' BETWEEN includes both ends. Starting one day after the previous interim's
                    ' end keeps that end date out of this window, because it already falls inside
                    ' SpesoPrima's range.
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"


                    ' This ELSE subquery repeats the test subquery with the same window, so the
                    ' count covers only the current interim.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " Select count(idconto) as ContaC "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)

                    SQL = SQL & vbCrLf & " and "
                    DD_Start = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    ' Conta<id> in this branch counts only the current interim's rows, not the
                    ' rows since the project start.
                    SQL = SQL & vbCrLf & " END as Conta" & ArrValuta(K) & ","


                    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

                    ' DareAvere Valore spesoTot  

                    SQL = SQL & vbCrLf & " CASE WHEN "
                    SQL = SQL & vbCrLf & "("
                    ' Deposits minus withdrawals for this currency within the current interim
                    ' window only.
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)

                    SQL = SQL & vbCrLf & " and "
                    DD_Start = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"

                    ' This ELSE copy matches the test subquery above it. Any change must be made
                    ' to both.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)

                    SQL = SQL & vbCrLf & " and "
                    DD_Start = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " END "
                    ' In this branch SpesoInterim<id> holds deposits minus withdrawals for the
                    ' interim. In the first-interim branch the same alias holds a Dare/Avere sum.
                    SQL = SQL & vbCrLf & " as SpesoInterim" & ArrValuta(K) & ","

                    '' Espeso interim in E

                    SQL = SQL & vbCrLf & " CASE WHEN "
                    SQL = SQL & vbCrLf & "("
                    ' Dare minus Avere for this currency within the current interim, using the
                    ' same window and exclusion as the other Case Else columns.
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)


                    SQL = SQL & vbCrLf & " and "
                    DD_Start = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " IS NULL THEN 0 ELSE"

                    ' This ELSE copy is the Dare/Avere subquery again. It must stay the same as
                    ' the test subquery above.
                    SQL = SQL & vbCrLf & "("
                    SQL = SQL & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    SQL = SQL & vbCrLf & " FROM " & NomeContabilità & " "
                    SQL = SQL & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    SQL = SQL & vbCrLf & " and idValuta =" & ArrValuta(K)


                    SQL = SQL & vbCrLf & " and "
                    DD_Start = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 Then
                        SQL = SQL & vbCrLf & " DataReport "
                    Else
                        SQL = SQL & vbCrLf & " datatransazione "
                    End If
                    SQL = SQL & vbCrLf & "  between " & StringaData(DD_Start)
                    SQL = SQL & vbCrLf & " and " & StringaData(DateArray(N_Interim - 1))
                    SQL = SQL & vbCrLf & " and (NOT EXISTS"
                    SQL = SQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & vbCrLf & "  WHERE"
                    SQL = SQL & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    SQL = SQL & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                    SQL = SQL & vbCrLf & " and ("
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & vbCrLf & " or"
                    SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & vbCrLf & " )))  "
                    SQL = SQL & vbCrLf & " )"
                    SQL = SQL & vbCrLf & " END "
                    ' The Dare/Avere sum for the current interim only, under its own alias. This
                    ' branch has no equivalent of SpesoValuta<id>.
                    SQL = SQL & vbCrLf & " as SpesoInterimEur" & ArrValuta(K) & ","

            End Select
        Next K
        ' Every appended column ends with a comma, so the returned text ends with one. The next
        ' text added after it must begin with another select-list item.
        F_EstraiInterimEuReport = SQL
    End Function

End Module
