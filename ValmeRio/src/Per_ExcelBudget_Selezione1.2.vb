' Builds the text of SQL select columns for one interim period of a project budget report and
' returns it. It first reads the distinct idValuta values in the project's rows of the ledger
' table named by NomeContabilità, and hands them and their count back through ArrValuta and
' N_valute. It then appends to the text from F_EstraiBudgetEu a SpesoPrima column and, for each
' currency, three correlated subquery columns whose date window depends on N_Interim. Every
' subquery matches the ledger's IDConto to the budget table's IDConto. It also drops any
' transaction whose number and idsede also carry one of the account ids returned by
' Id_contoChiusuraE, Id_contoChiusuraP or Id_contoApertura.
Imports ADODB

Partial Module Per_ExcelBudget_Selezione1
    ''' <summary>
    ''' Id_Progetto, NomeContabilità and cn come from outside the function. N_Interim selects the
    ''' period: 1 means the project start through DateArray(0), and N means the day after
    ''' DateArray(N-2) through DateArray(N-1). DateArray must therefore hold at least N_Interim end
    ''' dates, and a window is empty unless its end date falls after its start. Option5 switches
    ''' every date filter from datatransazione to DataReport. ArrValuta and N_valute are overwritten
    ''' as outputs. The returned text ends with a comma, so the caller must add more select items or
    ''' strip it before the FROM clause.
    ''' </summary>
    Public Function F_EstraiInterimEu(ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef NomeTabellaBudget As String, ByRef Option5 As Boolean, ByRef N_valute As Integer, ByRef ArrValuta() As Double) As String
        Dim MQ1 As String

        ' One ADO Recordset serves both passes over the currency list and is let go before the SQL
        ' text is built.
        Dim rs As Recordset

        Dim j As Integer
        Dim z As Integer

        ' Lower bound of each date window, set again before every subquery: from F_DateStart for
        ' cumulative ranges, or from the previous interim's end for later interims.
        Dim dataInizio As Date


        MQ1 = ""
        j = 0
        z = 0

        '*** creo array delle valute usate da questo rendiconto
        rs = New Recordset
        ' Distinct currency ids of the project's ledger rows, ordered by id, so the per-currency
        ' columns come out in ascending id order. Id_Progetto is pasted into the statement
        ' unquoted.
        rs.Open("select idValuta from " & NomeContabilità & " where idprogettorendiconto = " & Id_Progetto & " group by idValuta order by idValuta", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        z = 0
        If rs.EOF = False Then
            ' Moving to the last row before reading RecordCount lets the keyset cursor report the
            ' full row count; MoveFirst then rewinds.
            rs.MoveLast()

            z = rs.RecordCount
            rs.MoveFirst()
            ' ReDim with upper bound z gives z+1 slots, indexes 0 to z. Only 0 to z-1 are filled
            ' below, and slot z keeps its default 0. With three currencies ArrValuta has four
            ' slots and N_valute is 3.
            ReDim ArrValuta(z)
        Else
            ' With no ledger rows the array still gets one slot, so ArrValuta(0) can be written
            ' below.
            ReDim ArrValuta(0)
        End If

        ' N_valute tells the caller how many leading ArrValuta entries are real currency ids; it
        ' is 0 when the project has no rows.
        N_valute = z

        rs.Close()
        ' The same query is opened again and read from its first row to copy the ids. It must
        ' return the same rows in the same order as the first pass, because the array was sized
        ' from that count.
        rs.Open("select idValuta from " & NomeContabilità & " where idprogettorendiconto = " & Id_Progetto & " group by idValuta order by idValuta", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            ' With no currencies the slot gets the fixed value 1001 and z stays 0, so the
            ' per-currency loop below adds no columns at all.
            ArrValuta(0) = 1001
            z = 0
        Else
            z = 0
            ' Copies each id in query order. Afterwards z equals the number of currencies and
            ' becomes the bound of the column loop.
            Do While rs.EOF = False
                ArrValuta(z) = rs.Fields("IdValuta").Value

                z = z + 1
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing


        MQ1 = ""

        ' The result starts from the text F_EstraiBudgetEu builds from the same period, table and
        ' date-column settings. Everything below is appended after it, each piece on a new line.
        MQ1 = F_EstraiBudgetEu(N_Interim, DateArray, NomeTabellaBudget, Option5)

        '** CALCOLO PER FARE TOTALE SPESO PRIMA CON USCITE PIU' ENTRATE (NO BISOGNO DI FARE FOR PER VALUTE) 
        Select Case N_Interim

            ' With N_Interim below 2 there is no earlier interim, so SpesoPrima is the literal 0.
            Case Is < 2
                MQ1 = MQ1 & vbNewLine & " 0 as SpesoPrima,"

            ' From interim 2 on, SpesoPrima is the spending booked before the current interim's
            ' window.
            Case Else


                ' The form CASE WHEN (x) IS NULL THEN 0 ELSE (x) END repeats one subquery twice,
                ' so that a SUM over no rows, which SQL gives as NULL, comes out as 0. A change to
                ' one copy must also be made to its twin, or the column will mix two different
                ' filters.
                MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                MQ1 = MQ1 & vbNewLine & "("
                ' SpesoPrima sums DareRendiconto minus AvereRendiconto over all currencies
                ' together, with no idValuta filter, cast to decimal(18, 2).
                MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                ' Inside the subquery the ledger name refers to the subquery's own FROM, while
                ' NomeTabellaBudget resolves to the enclosing query. The SELECT this text is
                ' placed in must therefore have NomeTabellaBudget in its FROM clause, and each
                ' budget row gets the total for its IDConto.
                MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                MQ1 = MQ1 & vbNewLine & " and "

                ' Earlier spending is counted from the project start date returned by F_DateStart.
                dataInizio = F_DateStart(Id_Progetto)
                ' Option5 picks the date column the window applies to. Both copies of a subquery
                ' must use the same column, so the test is repeated for each copy.
                If Option5 = True Then
                    MQ1 = MQ1 & vbNewLine & " DataReport "
                Else
                    MQ1 = MQ1 & vbNewLine & " datatransazione "
                End If


                MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                ' SpesoPrima ends where the previous interim ends. For N_Interim = 3 it covers the
                ' project start through DateArray(1), and the interim 3 window below begins the
                ' next day. BETWEEN includes both end dates.
                MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 2))
                ' A ledger row is dropped when any row of the same table with the same
                ' NumeroTransazione and idsede is booked to one of the three account ids below.
                ' The whole transaction is excluded, not only the lines on those accounts.
                MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                MQ1 = MQ1 & vbNewLine & "  WHERE"
                MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                MQ1 = MQ1 & vbNewLine & " and ("
                MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                MQ1 = MQ1 & vbNewLine & " or"
                MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                MQ1 = MQ1 & vbNewLine & " or"
                MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                MQ1 = MQ1 & vbNewLine & " )"
                MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                MQ1 = MQ1 & vbNewLine & "("
                ' This second copy matches the test above and supplies the value whenever the sum
                ' is not NULL.
                MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                MQ1 = MQ1 & vbNewLine & " and "
                dataInizio = F_DateStart(Id_Progetto)
                If Option5 = True Then
                    MQ1 = MQ1 & vbNewLine & " DataReport "
                Else
                    MQ1 = MQ1 & vbNewLine & " datatransazione "
                End If

                MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 2))
                MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                MQ1 = MQ1 & vbNewLine & "  WHERE"
                MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                MQ1 = MQ1 & vbNewLine & " and ("
                MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                MQ1 = MQ1 & vbNewLine & " or"
                MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                MQ1 = MQ1 & vbNewLine & " or"
                MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                MQ1 = MQ1 & vbNewLine & " )"
                MQ1 = MQ1 & vbNewLine & " END "
                ' The trailing comma lets the per-currency columns follow directly. When there are
                ' no currencies, the text still ends with this comma.
                MQ1 = MQ1 & vbNewLine & " as SpesoPrima,"

        End Select


        ' Runs once for each id from ArrValuta(0) to ArrValuta(z-1); with z = 0 the body never
        ' runs. Each pass adds three columns whose aliases end in that currency id.
        For j = 0 To z - 1   '*** ciclo per valute

            Select Case N_Interim
                ' Interim 1 runs from the project start through DateArray(0). Here the columns are
                ' Conta<id>, SpesoValuta<id> and SpesoInterim<id>. From interim 2 on they are
                ' Conta<id>, SpesoInterim<id> and SpesoInterimEur<id>, so readers of the result
                ' must expect the set that matches N_Interim.
                Case Is < 2
                    '*** spesa entro interim 1, mi serve per vedere le variazioni nel tempo di giorno in giorno 
                    MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " Select count(idconto) as ContaC "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    ' ArrValuta holds Doubles that are joined straight into the filter and the
                    ' aliases. An id of 5 gives "idValuta =5" and the alias Conta5.
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    ' Interim 1 starts from the project start date, so its windows are cumulative.
                    dataInizio = F_DateStart(Id_Progetto)
                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If


                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    ' This WHEN copy ends at DateArray(N_Interim - 1), while its ELSE copy ends at
                    ' DateArray(0). The two ranges are the same only when N_Interim is 1.
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                    MQ1 = MQ1 & vbNewLine & "("
                    ' COUNT returns 0, never NULL, when no rows match. Conta therefore takes its
                    ' value from this ELSE copy and its range ending at DateArray(0).
                    MQ1 = MQ1 & vbNewLine & " Select count(idconto) as ContaC "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = F_DateStart(Id_Progetto)
                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(0))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    ' Conta<id> counts the ledger lines of this currency and budget account in the
                    ' cumulative range, after the transaction exclusion.
                    MQ1 = MQ1 & vbNewLine & " END as Conta" & ArrValuta(j) & ","
                    MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                    MQ1 = MQ1 & vbNewLine & "("
                    ' Sums importoDepositi minus importoprelievi for this currency only, from the
                    ' project start through DateArray(0).
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = F_DateStart(Id_Progetto)
                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(0))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = F_DateStart(Id_Progetto)
                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(0))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"

                    ' In interim 1 the deposits-minus-withdrawals total is named SpesoValuta<id>;
                    ' from interim 2 on, the same expression is named SpesoInterim<id>.
                    MQ1 = MQ1 & vbNewLine & " END As SpesoValuta" & ArrValuta(j) & ","
                    '*** Spesoprima senza date sbagliate
                    MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                    MQ1 = MQ1 & vbNewLine & "("
                    ' Sums DareRendiconto minus AvereRendiconto for this currency alone over the
                    ' same cumulative range. Unlike SpesoPrima, it is split by idValuta.
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = F_DateStart(Id_Progetto)
                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If


                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(0))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = F_DateStart(Id_Progetto)
                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(0))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"

                    MQ1 = MQ1 & vbNewLine & " END "
                    ' In interim 1, SpesoInterim<id> carries the Dare minus Avere total that later
                    ' interims name SpesoInterimEur<id>. Code that reads SpesoInterim therefore
                    ' gets a different amount depending on N_Interim.
                    MQ1 = MQ1 & vbNewLine & " as SpesoInterim" & ArrValuta(j) & ","

                Case Else

                    MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " Select count(idconto) as ContaC "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    ' The window starts the day after the previous interim's end, so a date on the
                    ' boundary is counted in one interim, not both. DateSerial carries day
                    ' overflow forward: 31 March gives Day + 1 = 32, which becomes 1 April, and 31
                    ' December becomes 1 January of the next year.
                    dataInizio = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)


                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    ' The window ends on the requested interim's own end date. For N_Interim = 2
                    ' it runs from the day after DateArray(0) through DateArray(1).
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " Select count(idconto) as ContaC "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)


                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    ' Here Conta<id> counts lines only within this interim's window, not from the
                    ' project start as in interim 1.
                    MQ1 = MQ1 & vbNewLine & " END as Conta" & ArrValuta(j) & ","
                    MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                    MQ1 = MQ1 & vbNewLine & "("
                    ' Deposits minus withdrawals for this currency within the window; in this
                    ' branch the alias is SpesoInterim<id>.
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)


                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(importoDepositi-importoprelievi)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)


                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"

                    MQ1 = MQ1 & vbNewLine & " END "
                    MQ1 = MQ1 & vbNewLine & " as SpesoInterim" & ArrValuta(j) & ","

                    MQ1 = MQ1 & vbNewLine & " CASE WHEN "
                    MQ1 = MQ1 & vbNewLine & "("
                    ' Dare minus Avere for this currency within the window, given the alias
                    ' SpesoInterimEur<id>.
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)


                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"
                    MQ1 = MQ1 & vbNewLine & " IS NULL THEN 0 ELSE"
                    MQ1 = MQ1 & vbNewLine & "("
                    MQ1 = MQ1 & vbNewLine & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    MQ1 = MQ1 & vbNewLine & " FROM " & NomeContabilità & " "
                    MQ1 = MQ1 & vbNewLine & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    MQ1 = MQ1 & vbNewLine & " and idValuta =" & ArrValuta(j)
                    MQ1 = MQ1 & vbNewLine & " and "

                    dataInizio = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)


                    If Option5 = True Then
                        MQ1 = MQ1 & vbNewLine & " DataReport "
                    Else
                        MQ1 = MQ1 & vbNewLine & " datatransazione "
                    End If

                    MQ1 = MQ1 & vbNewLine & "  between " & StringaData(dataInizio)
                    MQ1 = MQ1 & vbNewLine & " and " & StringaData(DateArray(N_Interim - 1))
                    MQ1 = MQ1 & vbNewLine & " and (NOT EXISTS"
                    MQ1 = MQ1 & vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    MQ1 = MQ1 & vbNewLine & "  WHERE"
                    MQ1 = MQ1 & vbNewLine & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    MQ1 = MQ1 & vbNewLine & " and B.idsede = " & NomeContabilità & ".idsede"
                    MQ1 = MQ1 & vbNewLine & " and ("
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
                    MQ1 = MQ1 & vbNewLine & " or"
                    MQ1 = MQ1 & vbNewLine & " b.idconto = " & Id_contoApertura()
                    MQ1 = MQ1 & vbNewLine & " )))  " ' fine NOT EXIST
                    MQ1 = MQ1 & vbNewLine & " )"

                    MQ1 = MQ1 & vbNewLine & " END "
                    ' Like every column, this alias ends with a comma, so the last currency also
                    ' leaves the text ending in a comma.
                    MQ1 = MQ1 & vbNewLine & " as SpesoInterimEur" & ArrValuta(j) & ","

            End Select
        Next j

        ' With two currencies the returned text holds the F_EstraiBudgetEu part, SpesoPrima and
        ' six currency columns. With no currencies it holds only the first two parts.
        F_EstraiInterimEu = MQ1

    End Function

End Module
