' Sums Dare minus Avere for one account from the ledger table named by NomeContabilità, over
' interim periods whose end dates are held in DateArray. F_BudgetRealUn covers entries dated
' inside period N_Interim, which runs from DateArray(N_Interim) to DateArray(N_Interim + 1).
' F_BudgetImpUn covers entries dated after DateArray(N_Interim + 1). Both build their query in the
' shared VariabiliComuni.sql, run it on the shared connection cn, and leave out transactions that
' also touch the opening account or either closing account. Option5 filters on DataReport instead
' of dataTransazione, and only F_BudgetRealUn fills in an empty NomeContabilità.
Partial Module QueryMae

    Public Function F_BudgetImpUn(ByRef C_Conto As Double, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef Option5 As Boolean) As Double
        Dim RR As ADODB.Recordset
        F_BudgetImpUn = 0

        ' A missing account id returns 0 without running any query.
        If IsNothing.IsNt(C_Conto) Then Exit Function
        VariabiliComuni.sql = " SELECT " & _
                    " Sum(DareRendiconto-AvereRendiconto) AS " & _
                    " BudgetImpegnato"
        ' PP is the outer alias that the NOT EXISTS subquery below correlates against.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM " & NomeContabilità & " PP"

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " PP.IDConto = " & C_Conto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
        Dim DataInizio As Date
        ' DateSerial rebuilds the end of period N_Interim without its time of day. DateArray must
        ' have at least N_Interim + 2 elements.
        DataInizio = DateSerial(Year(DateArray(N_Interim + 1)), Month(DateArray(N_Interim + 1)), Day(DateArray(N_Interim + 1)))
        If Option5 = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " PP.DataReport"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " PP.dataTransazione "
        End If

        ' The comparison is strictly greater, so entries on the period's last day fall to
        ' F_BudgetRealUn and not to this sum.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " > " & StringaData(DataInizio)

        ' Excludes whole transactions. A row drops out when any row with the same
        ' NumeroTransazione and idsede is posted to the opening account or to either closing
        ' account, so opening and closing postings never enter the budget figures.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "and (NOT EXISTS"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "(SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " B.NumeroTransazione = PP.NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and B.idsede = PP.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ))) "
        RR = CType(CreateObject("ADODB.Recordset"), ADODB.Recordset)
        ' The recordset opens static (3) with optimistic locking (3). The SUM returns one row,
        ' whose value is Null when no entry matches.
        RR.Open(VariabiliComuni.sql, cn, 3, 3)
        If Not RR.EOF Then
            If Not IsNothing.IsNt(RR.Fields("BudgetImpegnato").Value) Then
                ' A Null sum leaves the result at 0.
                F_BudgetImpUn = RR.Fields("BudgetImpegnato").Value
            End If
        End If
        RR.Close()
        RR = Nothing
        Exit Function
ErrHandler:
        MsgBox(Err.Description)
        Resume Next
    End Function
    Public Function F_BudgetRealUn(ByRef C_Conto As Double, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef Option5 As Boolean) As Double
        Dim RR As ADODB.Recordset
        F_BudgetRealUn = 0
        ' A missing account id returns 0, as in F_BudgetImpUn.
        If IsNothing.IsNt(C_Conto) Then Exit Function

        ' sono i guadagni ...ma vanno depurati dal budget preventivato^
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        VariabiliComuni.sql = " SELECT "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM " & NomeContabilità & " P"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where P.IDConto = " & C_Conto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
        Dim DataInizio As Date
        ' The period starts the day after the previous period's end. DateSerial rolls over month
        ' ends, so day 31 plus 1 becomes day 1 of the next month.
        DataInizio = DateSerial(Year(DateArray(N_Interim)), Month(DateArray(N_Interim)), Day(DateArray(N_Interim)) + 1)
        ' The first period starts on DateArray(0) itself, so that day is included rather than
        ' skipped.
        If N_Interim = 0 Then
            DataInizio = DateSerial(Year(DateArray(N_Interim)), Month(DateArray(N_Interim)), Day(DateArray(N_Interim)))
        End If
        If Option5 = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " DataReport"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " dataTransazione "
        End If
        ' BETWEEN includes both ends. With N_Interim = 1, the range runs from the day after
        ' DateArray(1) through DateArray(2). F_BudgetImpUn, called with the same N_Interim,
        ' continues from the day after DateArray(2).
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " between " & StringaData(DataInizio)
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and " & StringaData(DateArray(N_Interim + 1))

        ' This is the same transaction exclusion as in F_BudgetImpUn, correlated on alias P.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (NOT EXISTS"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and B.idsede = P.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ))  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"

        RR = CType(CreateObject("ADODB.Recordset"), ADODB.Recordset)
        RR.Open(VariabiliComuni.sql, cn, 3, 3)

        If Not RR.EOF Then
            If Not IsNothing.IsNt(RR.Fields("BudgetRealizzato").Value) Then
                F_BudgetRealUn = RR.Fields("BudgetRealizzato").Value
            End If
        End If
        RR.Close()
        RR = Nothing
        Exit Function
ErrHandler:
        MsgBox(Err.Description)
        Resume Next
    End Function
End Module
