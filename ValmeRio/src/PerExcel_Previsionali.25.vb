' Each public function builds an SQL statement by joining text, opens it with an ADODB Recordset
' on the shared connection cn, reads back aggregate columns and returns the value. A function
' returns 0 when a required argument fails the IsNothing.IsNt check, when no row comes back, or
' when the sum is NULL. The spending functions sum eurodepositi-europrelievi or
' Darerendiconto-avererendiconto over the ledger for an account or a sede and a date window. Four
' of them leave out any transaction that touches one of the two closing accounts. The two forecast
' functions sum the month columns of PrevisionaleAnno for an account and year. Only
' F_ForecastConto converts currencies, through F_TassoInforEuroDiffCambi, and the functions share
' no state beyond cn and the ledger table name.
Imports ADODB
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Returns the cumulative balance of C_Conto from the earliest ledger row up to the end of year
    ''' Anno. It is taken from the Spesor column, with Speso used when Spesor is NULL.
    ''' </summary>
    Public Function F_SpesoContoValuta(ByRef C_Conto As Double, ByRef Anno As Integer, ByRef C_Valuta As Double) As Double
        Dim rs As Recordset, condizione As String
        Dim Speso As Double

        Speso = 0
        ' An Exit Function before the result is assigned returns the Double default, 0, so the
        ' caller cannot tell a skipped call from a genuine zero balance.
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(Anno) Then Exit Function
        If IsNothing.IsNt(C_Valuta) Then Exit Function
        rs = New Recordset
        condizione = "select "
        condizione = condizione & " sum (Darerendiconto-avererendiconto) As spesor,"
        condizione = condizione & " sum (eurodepositi-europrelievi) As speso"
        ' The table comes from NomeContabilità as it stands when the call is made, so this sum
        ' reads whichever ledger that name holds at that moment.
        condizione = condizione & " from " & NomeContabilità
        condizione = condizione & " where idconto = " & C_Conto
        ' Year less-than-or-equal rather than equality makes this a running total: every earlier
        ' year is included along with Anno itself.
        condizione = condizione & " and year(DataReport) <  = " & Anno
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An aggregate without GROUP BY always returns one row, with NULL sums when nothing
            ' matches, so the NULL checks below are what keep the result at 0 in that case.
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    Speso = .Fields("Speso").Value
                End If
                ' The order of these two reads matters: Spesor is read second and overwrites Speso
                ' whenever it is not NULL, so Speso only counts when Spesor is NULL.
                If Not IsNothing.IsNt(.Fields("Spesor").Value) Then
                    Speso = .Fields("Spesor").Value
                End If
            End If
            .Close()
        End With
        F_SpesoContoValuta = Speso
    End Function

    ''' <summary>
    ''' Returns the forecast for C_Conto in year Anno, divided by each row's Tasso. It covers either
    ''' one month or the whole year, and can be narrowed to one sede and one currency. The result is
    ''' a Decimal, unlike the Double of the sibling functions.
    ''' </summary>
    Public Function F_ForecastContoSede(ByRef C_Sede As Double, ByRef C_Conto As Double, ByRef Anno As Integer, ByRef periodo As Double, ByRef C_Valuta As Double) As Decimal
        Dim rs As Recordset
        Dim condizione As String
        Dim Forecast As Decimal
        rs = New Recordset
        Forecast = 0
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(Anno) Then Exit Function
        If IsNothing.IsNt(C_Valuta) Then Exit Function

        condizione = " SELECT     "
        ' With no periodo, each row's twelve months are added first, then divided by that row's
        ' tasso, then summed over the rows. Example: a row with 100 in every month and tasso 2
        ' contributes 1200 / 2 = 600.
        If IsNothing.IsNt(periodo) Then
            condizione = condizione & "SUM((Mese1"
            condizione = condizione & " + Mese2"
            condizione = condizione & " + Mese3"
            condizione = condizione & " + Mese4"
            condizione = condizione & " + Mese5"
            condizione = condizione & " + Mese6"
            condizione = condizione & " + Mese7"
            condizione = condizione & " + Mese8"
            condizione = condizione & " + Mese9"
            condizione = condizione & " + Mese10"
            condizione = condizione & " + Mese11"
            condizione = condizione & " + Mese12) /tasso)"
        Else
            ' A periodo from 1 to 12 selects the single month column of that number, still divided
            ' row by row by Tasso before the sum.
            Select Case periodo
                Case 1
                    condizione = condizione & " SUM(P.mese1/Tasso)"
                Case 2
                    condizione = condizione & " SUM(P.Mese2 /Tasso)"
                Case 3
                    condizione = condizione & " SUM(P.Mese3 /Tasso)"

                Case 4
                    condizione = condizione & " SUM(P.Mese4 /Tasso)"

                Case 5
                    condizione = condizione & " SUM(P.Mese5 /Tasso)"

                Case 6
                    condizione = condizione & " SUM(P.Mese6 /Tasso)"

                Case 7
                    condizione = condizione & " SUM(P.Mese7 /Tasso)"

                Case 8
                    condizione = condizione & " SUM(P.Mese8 /Tasso)"

                Case 9
                    condizione = condizione & " SUM(P.Mese9 /Tasso)"

                Case 10
                    condizione = condizione & " SUM(P.Mese10 /Tasso)"

                Case 11
                    condizione = condizione & " SUM(P.Mese11 /Tasso)"

                Case 12
                    condizione = condizione & " SUM(P.Mese12 /Tasso)"
            End Select
        End If
        condizione = condizione & " aS Forecast"
        condizione = condizione & "           FROM          "
        condizione = condizione & "           PrevisionaleAnno AS P"
        condizione = condizione & "           WHERE      "
        condizione = condizione & "               (ANNO = " & Anno & ") "
        condizione = condizione & "               AND (IdConto =  " & C_Conto & ") "
        ' The sede filter is optional: when C_Sede is IsNt, rows for every idsedecompetenza are
        ' summed together.
        If Not IsNothing.IsNt(C_Sede) Then
            condizione = condizione & "               AND (idsedecompetenza =  " & C_Sede & ") "
        End If
        If Not IsNothing.IsNt(C_Valuta) Then
            condizione = condizione & "               AND (IdValuta =  " & C_Valuta & ") "
        End If
        ' From here on, any run-time error in opening or reading the recordset resumes at the
        ' following statement. The function therefore still returns Forecast as it stood, 0 if the
        ' error came before the field was read.
        On Error GoTo Fine
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Forecast").Value) Then
                    Forecast = .Fields("Forecast").Value
                End If
            End If
            .Close()
        End With
        F_ForecastContoSede = Forecast
        ' Leaving here keeps normal execution from running into the error handler label below.
        Exit Function
Fine:
        Resume Next
    End Function


    ''' <summary>
    ''' Returns the forecast of month periodo for C_Conto in year Anno, expressed in currency
    ''' C_Valuta. Rows already in C_Valuta are taken as they stand, and rows in any other currency
    ''' are converted one currency at a time and added.
    ''' </summary>
    Public Function F_ForecastConto(ByRef C_Conto As Double, ByRef Anno As Integer, ByRef periodo As Double, ByRef C_Valuta As Double) As Double
        Dim rs As Recordset, condizione As String
        Dim Forecast As Double, P As Double, P2 As Double, C As String

        rs = New Recordset
        Forecast = 0
        ' periodo is required here, unlike in F_ForecastContoSede, because the second pass builds
        ' the conversion date from it and there is no whole-year branch.
        If IsNothing.IsNt(periodo) Then Exit Function
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(Anno) Then Exit Function
        If IsNothing.IsNt(C_Valuta) Then Exit Function
        condizione = " SELECT     "
        ' The first pass selects the month column with no rate division, because these rows are
        ' already in the target currency.
        Select Case periodo
            Case 1
                condizione = condizione & " SUM(P.mese1 )"
            Case 2
                condizione = condizione & " SUM(P.Mese2  )"
            Case 3
                condizione = condizione & " SUM(P.Mese3  )"
            Case 4
                condizione = condizione & " SUM(P.Mese4  )"
            Case 5
                condizione = condizione & " SUM(P.Mese5  )"
            Case 6
                condizione = condizione & " SUM(P.Mese6  )"
            Case 7
                condizione = condizione & " SUM(P.Mese7  )"
            Case 8
                condizione = condizione & " SUM(P.Mese8  )"
            Case 9
                condizione = condizione & " SUM(P.Mese9  )"
            Case 10
                condizione = condizione & " SUM(P.Mese10  )"
            Case 11
                condizione = condizione & " SUM(P.Mese11  )"
            Case 12
                condizione = condizione & " SUM(P.Mese12  )"
        End Select
        condizione = condizione & " aS Forecast"
        condizione = condizione & "           FROM          "
        condizione = condizione & "           PrevisionaleAnno AS P"
        condizione = condizione & "           WHERE      "
        condizione = condizione & "               (ANNO = " & Anno & ") "
        condizione = condizione & "               AND (IdConto =  " & C_Conto & ") "
        condizione = condizione & "               AND (IdValuta =  " & C_Valuta & ") "
        ' The first pass sets Forecast to the same-currency total, and the loop below adds to it.
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Forecast").Value) Then
                    Forecast = .Fields("Forecast").Value
                End If
            End If
            .Close()
        End With

        ' The second pass groups by IdValuta, so each foreign currency yields one summed row and
        ' gets one conversion.
        condizione = " SELECT  IdValuta,   "
        Select Case periodo
            Case 1
                condizione = condizione & " SUM(P.mese1 )"
            Case 2
                condizione = condizione & " SUM(P.Mese2  )"
            Case 3
                condizione = condizione & " SUM(P.Mese3  )"
            Case 4
                condizione = condizione & " SUM(P.Mese4  )"
            Case 5
                condizione = condizione & " SUM(P.Mese5  )"
            Case 6
                condizione = condizione & " SUM(P.Mese6  )"
            Case 7
                condizione = condizione & " SUM(P.Mese7  )"
            Case 8
                condizione = condizione & " SUM(P.Mese8  )"
            Case 9
                condizione = condizione & " SUM(P.Mese9  )"
            Case 10
                condizione = condizione & " SUM(P.Mese10  )"
            Case 11
                condizione = condizione & " SUM(P.Mese11  )"
            Case 12
                condizione = condizione & " SUM(P.Mese12  )"
        End Select
        condizione = condizione & " aS Forecast"
        condizione = condizione & "           FROM          "
        condizione = condizione & "           PrevisionaleAnno AS P"
        condizione = condizione & "           WHERE      "
        condizione = condizione & "               (ANNO = " & Anno & ") "
        condizione = condizione & "               AND (IdConto =  " & C_Conto & ") "
        ' This is the exact complement of the first query's currency filter, so every row of the
        ' account and year is counted in one pass and never in both.
        condizione = condizione & "               AND not (IdValuta =  " & C_Valuta & ") "
        condizione = condizione & "           GROUP BY IdValuta "
        ' The same Recordset is reopened; the Close after the first pass is required, because ADO
        ' raises an error when Open is called on a recordset that is already open.
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                If Not IsNothing.IsNt(.Fields("Forecast").Value) Then
                    P = .Fields("Forecast").Value
                    C = CStr(.Fields("IdValuta").Value)
                    ' The total is taken to euro at the rate of the row's currency and on to C_Valuta
                    ' at C_Valuta's rate, both on the first day of the forecast month, and that month
                    ' comes from periodo, which is why periodo is required here. C is a String, so
                    ' the currency id is passed in its text form.
                    P2 = F_TassoInforEuroDiffCambi(CStr(C_Valuta), DateSerial(Anno, periodo, 1)) / F_TassoInforEuroDiffCambi(C, DateSerial(Anno, periodo, 1))
                    ' Rounding is applied once to each currency's total, not row by
                    ' row. Example: 500 summed in euro with C_Valuta at a rate of 1.1 adds 550.00 to
                    ' the forecast.
                    Forecast = Forecast + Math.Round(P * P2, 2)
                End If
                ' Rows with a NULL sum are skipped without changing Forecast, but the cursor still
                ' advances so the loop ends.
                .MoveNext()
            Loop
            .Close()
        End With
        F_ForecastConto = Forecast
    End Function

    ''' <summary>
    ''' Returns the net euro movement (eurodepositi minus europrelievi) of C_Conto over the calendar
    ''' month that contains data, by DataReport. Transactions involving the closing accounts are
    ''' left out.
    ''' </summary>
    Public Function F_VenditeMese(ByRef C_Conto As Double, ByRef data As Date) As Double
        Dim rs As Recordset
        Dim condizione As String, nometabella As String
        Dim Ini As Date, Fin As Date
        Dim spesa As Double

        spesa = 0
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        rs = New Recordset
        nometabella = "Partitadoppia"
        ' Ini is the first day of data's month.
        Ini = DateSerial(Year(data), Month(data), 1)
        ' Day 0 of the next month is the last day of this one. For December, month 13 rolls into
        ' the next year, and day 0 steps back to 31 December of data's year.
        Fin = DateSerial(Year(data), Month(data) + 1, 0)
        nometabella = "Partitadoppia"
        condizione = "select "
        condizione = condizione & " sum (eurodepositi-europrelievi) As speso"
        condizione = condizione & " from " & nometabella
        condizione = condizione & " where idconto = " & C_Conto
        condizione = condizione & " and DataReport  between  " & StringaData(Ini)
        condizione = condizione & " and  " & StringaData(Fin)
        ' NOT EXISTS drops whole transactions. If any leg with the same NumeroTransazione and
        ' idsede posts to either closing account, every leg of that transaction is left out,
        ' including the one on C_Conto.
        condizione = condizione & " and (NOT EXISTS"
        condizione = condizione & " (SELECT  numerotransazione FROM  partitadoppia AS B "
        condizione = condizione & "  WHERE"
        condizione = condizione & " B.NumeroTransazione = " & nometabella & ".NumeroTransazione"
        condizione = condizione & " and B.idsede = " & nometabella & ".idsede"
        condizione = condizione & " and ("
        ' The two closing account ids are fetched again every time the statement is built and are
        ' placed into it as text.
        condizione = condizione & " b.idconto = " & Id_contoChiusuraE()
        condizione = condizione & " or"
        condizione = condizione & " b.idconto = " & Id_contoChiusuraP()
        condizione = condizione & " )))  "
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    spesa = .Fields("Speso").Value
                End If
            End If
            .Close()
        End With
        F_VenditeMese = spesa
    End Function


    ''' <summary>
    ''' This is the same monthly net euro sum as F_VenditeMese, except that it also requires a
    ''' project id and passes it to F_ValutaReport.
    ''' </summary>
    Public Function F_SpesoContoMese(ByRef C_Conto As Double, ByRef data As Date, ByRef C_Progetto As Double) As Double
        Dim rs As Recordset
        Dim condizione As String, nometabella As String
        Dim Ini As Date, Fin As Date
        Dim spesa As Double

        spesa = 0
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(data) Then Exit Function
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If Not IsDate(data) Then Exit Function
        rs = New Recordset
        nometabella = "Partitadoppia"
        Ini = DateSerial(Year(data), Month(data), 1)
        Fin = DateSerial(Year(data), Month(data) + 1, 0)
        'serve se si deve prendere la contabilità valori ideali oppure no
        Dim tabellaratereport As Double
        tabellaratereport = F_ValutaReport(C_Progetto)
        If tabellaratereport = 1001 Then
            nometabella = "Partitadoppia"
        Else
            nometabella = "Partitadoppia"
        End If

        condizione = "select "
        condizione = condizione & " sum (eurodepositi-europrelievi) As speso"
        condizione = condizione & " from " & nometabella
        condizione = condizione & " where idconto = " & C_Conto
        condizione = condizione & " and DataReport  between  " & StringaData(Ini)
        condizione = condizione & " and  " & StringaData(Fin)
        condizione = condizione & " and (NOT EXISTS"
        ' Here the correlated subquery reads from nometabella, while the sibling functions name
        ' partitadoppia directly. The exclusion therefore follows whichever table nometabella
        ' holds.
        condizione = condizione & " (SELECT  numerotransazione FROM  " & nometabella & " AS B "
        condizione = condizione & "  WHERE"
        condizione = condizione & " B.NumeroTransazione = " & nometabella & ".NumeroTransazione"
        condizione = condizione & " and B.idsede = " & nometabella & ".idsede"
        condizione = condizione & " and ("
        condizione = condizione & " b.idconto = " & Id_contoChiusuraE()
        condizione = condizione & " or"
        condizione = condizione & " b.idconto = " & Id_contoChiusuraP()
        condizione = condizione & " )))  "
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    spesa = .Fields("Speso").Value
                End If

            End If
            .Close()

        End With
        F_SpesoContoMese = spesa
    End Function

    ''' <summary>
    ''' Returns the net euro movement of C_Conto between DIni and DFin, filtered on datatransazione
    ''' rather than DataReport, with closing-account transactions left out.
    ''' </summary>
    Public Function F_SpesoInterimDatTrans(ByRef C_Conto As Double, ByRef DIni As Date, ByRef DFin As Date, ByRef C_Progetto As Double) As Double
        Dim rs As Recordset
        Dim condizione As String, nometabella As String
        Dim spesa As Double

        spesa = 0
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(DIni) Then Exit Function
        If Not IsDate(DIni) Then Exit Function
        If IsNothing.IsNt(DFin) Then Exit Function
        If Not IsDate(DFin) Then Exit Function
        rs = New Recordset
        nometabella = "Partitadoppia"
        ' Rebuilding DIni from its year, month and day drops any time of day. Because DIni is
        ' ByRef, a variable passed by the caller is changed as well. DFin is not rebuilt this way.
        DIni = DateSerial(Year(DIni), Month(DIni), Microsoft.VisualBasic.Day(DIni))
        'solo per questo report necessitam del tipo valuta
        Dim tabellaratereport As Double
        tabellaratereport = F_ValutaReport(C_Progetto)
        If tabellaratereport = 1001 Then
            nometabella = "Partitadoppia"
        Else
            nometabella = "Partitadoppia"
        End If

        condizione = "select "
        condizione = condizione & " sum (eurodepositi-europrelievi) As speso"
        condizione = condizione & " from " & nometabella
        condizione = condizione & " where idconto = " & C_Conto
        ' Both bounds of the window are included, with StringaData turning each one into the
        ' literal placed in the SQL.
        condizione = condizione & " and datatransazione  between  " & StringaData(DIni)
        condizione = condizione & " and  " & StringaData(DFin)
        condizione = condizione & " and (NOT EXISTS"
        condizione = condizione & " (SELECT  numerotransazione FROM  partitadoppia AS B "
        condizione = condizione & "  WHERE"
        condizione = condizione & " B.NumeroTransazione = " & nometabella & ".NumeroTransazione"
        condizione = condizione & " and B.idsede = " & nometabella & ".idsede"
        condizione = condizione & " and ("
        condizione = condizione & " b.idconto = " & Id_contoChiusuraE()
        condizione = condizione & " or"
        condizione = condizione & " b.idconto = " & Id_contoChiusuraP()
        condizione = condizione & " )))  "
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    spesa = .Fields("Speso").Value
                End If

            End If
            .Close()

        End With
        F_SpesoInterimDatTrans = spesa
    End Function

    ''' <summary>
    ''' Returns the rendiconto balance of C_Conto between DIni and DFin by DataReport, with
    ''' closing-account transactions left out. C_Progetto must be present but does not enter the
    ''' query.
    ''' </summary>
    Public Function F_SpesoInterim(ByRef C_Conto As Double, ByRef DIni As Date, ByRef DFin As Date, ByRef C_Progetto As Double) As Double
        Dim rs As Recordset
        Dim condizione As String, nometabella As String
        Dim spesa As Double

        spesa = 0
        If IsNothing.IsNt(C_Conto) Then Exit Function
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(DIni) Then Exit Function
        If Not IsDate(DIni) Then Exit Function
        If IsNothing.IsNt(DFin) Then Exit Function
        If Not IsDate(DFin) Then Exit Function
        rs = New Recordset
        nometabella = "Partitadoppia"
        ' As in F_SpesoInterimDatTrans, this strips the time from DIni and, through ByRef, from
        ' the caller's variable.
        DIni = DateSerial(Year(DIni), Month(DIni), Microsoft.VisualBasic.Day(DIni))
        nometabella = "Partitadoppia"

        condizione = "select "
        ' The sign here is debit minus credit on the rendiconto columns, so the result is not
        ' directly comparable with the euro deposit-minus-withdrawal sums of the other functions.
        condizione = condizione & " sum (Darerendiconto-avererendiconto) As speso"
        condizione = condizione & " from " & nometabella
        condizione = condizione & " where idconto = " & C_Conto
        condizione = condizione & " and DataReport  between  " & StringaData(DIni)
        condizione = condizione & " and  " & StringaData(DFin)
        condizione = condizione & " and (NOT EXISTS"
        condizione = condizione & " (SELECT  numerotransazione FROM  partitadoppia AS B "
        condizione = condizione & "  WHERE"
        condizione = condizione & " B.NumeroTransazione = " & nometabella & ".NumeroTransazione"
        condizione = condizione & " and B.idsede = " & nometabella & ".idsede"
        condizione = condizione & " and ("
        condizione = condizione & " b.idconto = " & Id_contoChiusuraE()
        condizione = condizione & " or"
        condizione = condizione & " b.idconto = " & Id_contoChiusuraP()
        condizione = condizione & " )))  "
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    spesa = .Fields("Speso").Value
                End If
            End If
            .Close()
        End With
        F_SpesoInterim = spesa
    End Function
    ''' <summary>
    ''' Returns the net euro movement for sede C_Sede across all accounts whose idmastro is 4,
    ''' between DIni and DFin by DataReport. Unlike the per-account functions, closing-account
    ''' transactions are not left out.
    ''' </summary>
    Public Function F_SpesoPeriodo(ByRef DIni As Date, ByRef DFin As Date, ByRef C_Sede As Double) As Double
        Dim rs As Recordset
        Dim condizione As String, nometabella As String
        Dim spesa As Double

        spesa = 0
        If IsNothing.IsNt(DIni) Then Exit Function
        If Not IsDate(DIni) Then Exit Function
        If IsNothing.IsNt(DFin) Then Exit Function
        If Not IsDate(DFin) Then Exit Function
        rs = New Recordset
        nometabella = "Partitadoppia"
        nometabella = "Partitadoppia"

        condizione = "select "
        condizione = condizione & " sum (eurodepositi-europrelievi) As speso"
        condizione = condizione & " from " & nometabella
        condizione = condizione & " INNER JOIN CONTI ON conti.idconto=partitadoppia.idconto"
        ' Only accounts whose conti row has idmastro 4 count, and idsedecompetenza selects the
        ' sede the spending is assigned to.
        condizione = condizione & " where conti.idmastro =4"
        ' C_Sede is not checked like the dates, so it is placed into the SQL in whatever text form
        ' it takes.
        condizione = condizione & " and idsedecompetenza =" & C_Sede
        condizione = condizione & " and DataReport  between  " & StringaData(DIni)
        condizione = condizione & " and  " & StringaData(DFin)
        With rs
            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    spesa = .Fields("Speso").Value
                End If

            End If
            .Close()

        End With
        F_SpesoPeriodo = spesa
    End Function

    ''' <summary>
    ''' Returns the net euro movement for sede C_Sede on idmastro 4 accounts before DFin, by
    ''' datatransazione, with no start date. Only accounts that appear in PrevisionaleAnno are
    ''' included.
    ''' </summary>
    Public Function F_SpesoPeriodoPrevisto(ByRef DFin As Date, ByRef C_Sede As Double) As Double
        Dim rs As Recordset
        Dim condizione As String, nometabella As String
        Dim spesa As Double

        spesa = 0

        If IsNothing.IsNt(DFin) Then Exit Function
        If Not IsDate(DFin) Then Exit Function
        rs = New Recordset
        nometabella = "Partitadoppia"

        nometabella = "Partitadoppia"

        condizione = "select "
        condizione = condizione & " sum (eurodepositi-europrelievi) As speso"
        condizione = condizione & " from " & nometabella
        condizione = condizione & " INNER JOIN CONTI ON conti.idconto=partitadoppia.idconto"
        condizione = condizione & " where conti.idmastro =4"
        condizione = condizione & " and idsedecompetenza =" & C_Sede
        ' The bound is strict less-than, with the literal from MinoreStringaData, so where exactly
        ' DFin cuts off depends on the value that function produces.
        condizione = condizione & " and datatransazione  <  " & MinoreStringaData(DFin)
        ' An account qualifies if PrevisionaleAnno has any row for it, in any year or sede, since
        ' the subquery filters on idconto alone.
        condizione = condizione & " and exists (Select idconto from previsionaleanno where idconto=partitadoppia.idconto)"

        With rs

            .Open(condizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Speso").Value) Then
                    spesa = .Fields("Speso").Value
                End If
            End If
            .Close()

        End With
        F_SpesoPeriodoPrevisto = spesa
    End Function

End Module
