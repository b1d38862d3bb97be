' Builds a SQL fragment that gives, for each budget row, the net non-eligible amount of its
' account: ledger movements dated outside the project's start-to-extension window, excluding
' transactions that also touch the closing or opening accounts. The fragment is a correlated CASE
' expression that refers to the budget table by name, so callers must embed it in a query whose
' FROM clause includes that table. The module-level fields are not used by this function.
Partial Module Per_ExcelBudget_Selezione1
    Private txtFile As String
    Private iii As Short
    Private i As Short
    Private ii As Short
    Private ff As Short
    Private numero As String
    Private z As Integer
    Private N As Short
    Private ColBudget As Integer
    Private ArrValuta() As Double
    Private Col As Integer
    Private Rig As Integer
    Private f As Integer
    Private titolobreve As String
    Private Passi As Decimal
    Private Passo_attuale As Decimal


    ''' <summary>
    ''' Option5 picks the date column the period test uses, DataReport when True and datatransazione
    ''' otherwise. The result is returned as text and not executed here.
    ''' </summary>
    Public Function EstraNonEleggibileReport(ByRef C_Progetto As Double, ByRef NomeTabellaBudget As String, ByRef Option5 As Boolean) As String
        EstraNonEleggibileReport = ""
        Dim totale As String
        totale = ""
        ' CASE WHEN (subquery) IS NULL THEN 0 ELSE (same subquery) END turns an empty sum into 0.
        ' The two subqueries must stay identical, so any edit has to be made in both blocks.
        totale = totale & vbCrLf & " CASE WHEN "
        totale = totale & vbCrLf & "("
        ' The cast to decimal(18, 2) rounds the net balance to two decimals. For example, Dare 100
        ' and Avere 30 on one out-of-period row give 70.00.
        totale = totale & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
        totale = totale & vbCrLf & " FROM " & NomeContabilità & " "
        ' This condition ties the ledger rows to the account of the outer budget row.
        totale = totale & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
        totale = totale & vbCrLf & " and ("
        If Option5 = True Then
            totale = totale & vbCrLf & " DataReport "
        Else
            totale = totale & vbCrLf & " datatransazione "
        End If
        ' The comparisons are strict, so rows dated exactly on the start date or the extension end
        ' date count as in period and are left out of the sum.
        totale = totale & vbCrLf & "  < " & StringaData(F_DateStart(C_Progetto))
        totale = totale & vbCrLf & " or "
        If Option5 = True Then
            totale = totale & vbCrLf & " DataReport "
        Else
            totale = totale & vbCrLf & " datatransazione "
        End If
        totale = totale & vbCrLf & "  > " & StringaData(F_DateProroga(C_Progetto))
        totale = totale & vbCrLf & ")"
        ' The transaction is excluded when a row with the same NumeroTransazione and idsede posts
        ' to the closing E, closing P or opening account. This keeps year-end closing and opening
        ' entries out of the total.
        totale = totale & vbCrLf & " and (NOT EXISTS"
        totale = totale & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        totale = totale & vbCrLf & "  WHERE"
        totale = totale & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        totale = totale & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        totale = totale & vbCrLf & " and ("
        totale = totale & vbCrLf & " b.idconto = " & (Id_contoChiusuraE())
        totale = totale & vbCrLf & " or"
        totale = totale & vbCrLf & " b.idconto = " & (Id_contoChiusuraP())
        totale = totale & vbCrLf & " or"
        totale = totale & vbCrLf & " b.idconto = " & (Id_contoApertura())
        totale = totale & vbCrLf & " )))  "
        totale = totale & vbCrLf & " )"
        ' A NULL sum means no rows matched, and the CASE reports it as 0.
        totale = totale & vbCrLf & " IS NULL THEN 0 ELSE"
        totale = totale & vbCrLf & "("
        totale = totale & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
        totale = totale & vbCrLf & " FROM " & NomeContabilità & " "
        totale = totale & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
        totale = totale & vbCrLf & " and ("
        If Option5 = True Then
            totale = totale & vbCrLf & " DataReport "
        Else
            totale = totale & vbCrLf & " datatransazione "
        End If
        totale = totale & vbCrLf & "  < " & StringaData(F_DateStart(C_Progetto))
        totale = totale & vbCrLf & " or "
        If Option5 = True Then
            totale = totale & vbCrLf & " DataReport "
        Else
            totale = totale & vbCrLf & " datatransazione "
        End If
        totale = totale & vbCrLf & "  > " & StringaData(F_DateProroga(C_Progetto))
        totale = totale & vbCrLf & ")"
        totale = totale & vbCrLf & " and (NOT EXISTS"
        totale = totale & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        totale = totale & vbCrLf & "  WHERE"
        totale = totale & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        totale = totale & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        totale = totale & vbCrLf & " and ("
        totale = totale & vbCrLf & " b.idconto = " & (Id_contoChiusuraE())
        totale = totale & vbCrLf & " or"
        totale = totale & vbCrLf & " b.idconto = " & (Id_contoChiusuraP())
        totale = totale & vbCrLf & " or"
        totale = totale & vbCrLf & " b.idconto = " & (Id_contoApertura())
        totale = totale & vbCrLf & " )))  "
        totale = totale & vbCrLf & " )"
        ' This END closes the CASE. The fragment has no alias, so the caller must add one when it
        ' is used as a column.
        totale = totale & vbCrLf & " END "

        EstraNonEleggibileReport = totale
    End Function

End Module
