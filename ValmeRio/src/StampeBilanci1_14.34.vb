' Builds the FROM and WHERE tail of ledger queries and leaves the SELECT list to the caller. Each
' function writes its text into the module-level Ssql, replacing what it held, and returns it.
' Every subquery ties back to the outer row P by NumeroTransazione together with IdSede, so that
' pair identifies a transaction.
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Keeps ledger rows on mastro 3 accounts in group C.IV...2 only when their transaction passes
    ''' three NOT EXISTS filters.
    ''' </summary>
    Public Function StringaLocoAltriEuro() As String
        ' The fallback name stays in the shared variable for later calls.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = " FROM "
        Ssql = Ssql & vbCrLf & NomeContabilità & " AS P"
        
        Ssql = Ssql & vbCrLf & " INNER JOIN conti ON conti.IDConto =  P.IdConto"
        Ssql = Ssql & vbCrLf & " where "
        ' The % matches any run of characters, so both C.IV.1.2 and C.IV1.2 qualify.
        Ssql = Ssql & vbCrLf & " ((IdGruppi like N'C.IV%.2') AND (idmastro = 3))"
        Ssql = Ssql & vbCrLf & " and not (EXISTS"
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & vbCrLf & " SELECT  B.idcontatto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & " where "
        ' Excludes the row if any line of its transaction has IDcontatto above 1.
        Ssql = Ssql & vbCrLf & " (IDcontatto > 1)"
        Ssql = Ssql & vbCrLf & " and  ("
        Ssql = Ssql & vbCrLf & vbCrLf & " P.NumeroTransazione = B.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " AND  P.IdSede = B.IdSede) "
        Ssql = Ssql & vbCrLf & " ))"
        Ssql = Ssql & vbCrLf & " and not (EXISTS"
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & vbCrLf & " SELECT  c.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & " INNER JOIN conti C ON c.IDConto = B.IdConto"
        Ssql = Ssql & vbCrLf & " where "
        ' The idtransazione test stops the row from excluding itself as the C.IV line.
        Ssql = Ssql & vbCrLf & " (IDMastro  =1 or idmastro = 4 or (idmastro = 3 and idgruppi like 'C.IV%' and NOT idtransazione =  P.idtransazione))"
        Ssql = Ssql & vbCrLf & " and  ("
        Ssql = Ssql & vbCrLf & vbCrLf & " P.NumeroTransazione = B.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " AND  P.IdSede = B.IdSede) "
        Ssql = Ssql & vbCrLf & " ))"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ( NOT EXISTS("
        Ssql = Ssql & vbCrLf & " SELECT B.NumeroTransazione, B.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & " "
        Ssql = Ssql & vbCrLf & " where "
        ' Excludes transactions touching any account in tabellacontiutiliTransfershq.
        Ssql = Ssql & vbCrLf & " EXISTS (select idconto from tabellacontiutiliTransfershq where idconto = b.idconto) "
        Ssql = Ssql & vbCrLf & " and   ("
        Ssql = Ssql & vbCrLf & vbCrLf & " P.NumeroTransazione = B.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " AND  P.IdSede = B.IdSede) "
        Ssql = Ssql & vbCrLf & " ))"
        Return Ssql
    End Function
    ''' <summary>
    ''' Keeps every line of a transaction that has at least one qualifying C.IV line, not only that
    ''' line.
    ''' </summary>
    Public Function StringaPagatoLocoSalEuro() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = " FROM "
        Ssql = Ssql & vbCrLf & " " & NomeContabilità & " AS P"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ( "
        Ssql = Ssql & vbCrLf & "EXISTS"
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & vbCrLf & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = Ssql & vbCrLf & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        Ssql = Ssql & vbCrLf & " left JOIN contatti " ' Non visualizzava alcune transazioni
        Ssql = Ssql & vbCrLf & " ON C.IDcontatto = contatti.IDcontatto"
        Ssql = Ssql & vbCrLf & " where "
        ' The dot after IV means C.IV1.2 fails here, unlike the previous function.
        Ssql = Ssql & vbCrLf & " ((IdGruppi like N'C.IV.%.2') AND (idmastro = 3)) "
        Ssql = Ssql & vbCrLf & " and  "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & vbCrLf & "  P.NumeroTransazione = c.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " AND  P.IdSede = c.IdSede "
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " )"
        Return Ssql
    End Function
End Module
