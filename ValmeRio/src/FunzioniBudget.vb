' Runs SQL over the shared ADODB connection `cn` to answer budget and reporting questions about
' projects. These cover report dates before the extension date, per-account spending that leaves
' out transactions touching closing or transitional accounts, the highest project id in a site's
' id block, reserve columns, purchase-procedure lookup and funder data. Most functions build the
' query in the module field `Ssql` or an outer `sql` variable, open a recordset, read one field
' and close it, returning 0 or "" when the input is null or no row comes back. `F_NrRes` updates
' `IdConto1` and calls `CaricaNuoviContiAICS` before reading the value back. `F_StringaSpeso`
' returns SQL text to embed as a correlated subquery, not a value.
Partial Module FunzioniBudget
    Dim ssq As String
    ''' <summary>
    ''' Declared with upper bound 17, so it has 18 slots, indexed 0 to 17.
    ''' </summary>
    Public ArrDate(17) As Date
    Dim Ssql As String
    Dim DComodo As Date
    Public S_Unione As Boolean
    Public Stringa_Unione As String
    Public Stringa_UnioneT As String
    Public Stringa_UnioneC As String
    Public Stringa_UnioneP As String
    Public Stringa_UnionePP As String
    Public Stringa_UnioneID As String
    Public Stringa_UnioneIDProg As String
    Public Stringa_UnioneIDProposta As String
    Public RipetiCambi As Boolean
    '*************************************************************************************
    Public Sub CaricaArrayDateInterim(ByVal C_Progetto As Double, ByRef F As Integer, ByRef DateArray() As Date)

        Dim M As Date
        Dim x As Integer
        Dim y As Integer
        ' Only 'Report' rows dated before the extension date returned by `F_DateProroga` are
        ' loaded.
        M = F_DateProroga(C_Progetto)
        sql = "SELECT "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM datereport"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " KindOfReport= 'Report' "
        sql = sql & vbCrLf & " and ID =  " & C_Progetto
        sql = sql & vbCrLf & " AND IdData < " & MinoreStringaData(M)
        With rrcd1
            .Open(sql, cn, 1, 2)
            If .EOF = False Then
                ' `MoveLast` comes before reading `RecordCount` so the keyset cursor (type 1, lock
                ' 2) reports the full count. `MoveFirst` then rewinds for the loop.
                .MoveLast()
                y = rrcd1.RecordCount
                x = y
                ' `ReDim` with upper bound x gives x+1 slots. For example, three rows give indices
                ' 0 to 3.
                ReDim DateArray(x)
                .MoveFirst()

            End If
            While .EOF = False

                ' `Periodo` is 1-based and maps to index `Periodo`-1, so rows with `Periodo` 1, 2
                ' and 3 fill indices 0, 1 and 2 and index 3 keeps its default. The code expects
                ' `Periodo` not to exceed the row count plus one. `i` is not declared here and
                ' lives outside this method.
                i = rrcd1.Fields("Periodo").Value - 1
                DateArray(i) = rrcd1.Fields("IdData").Value
                .MoveNext()
            End While
            .Close()
        End With
        ' `F` returns the row count. It is 0 when no row matches, and in that case `DateArray` is
        ' left as the caller passed it.
        F = x
    End Sub
    ''' <summary>
    ''' Returns a parenthesized scalar subquery, not a number. `NomeTab` must be the table or alias
    ''' of the outer query whose `Idconto` the sum is correlated to. The `DataReport` range is
    ''' inclusive at both ends. A line is left out when its transaction, identified by
    ''' `NumeroTransazione` and `idsede`, has any line on either closing account.
    ''' </summary>
    Public Function F_StringaSpeso(ByVal NomeTab As String, ByVal Dini As Date, ByVal Dfin As Date) As String
        Ssql = "(select "
        Ssql = Ssql & " sum (Darerendiconto-avererendiconto) As spesor"
        Ssql = Ssql & " from PartitaDoppia"
        Ssql = Ssql & " where idconto =" & NomeTab & ".Idconto"
        Ssql = Ssql & " and DataReport  between  " & StringaData(Dini)
        Ssql = Ssql & " and  " & StringaData(Dfin)
        Ssql = Ssql & " and (NOT EXISTS"
        Ssql = Ssql & " (SELECT  numerotransazione FROM  partitadoppia AS B "
        Ssql = Ssql & "  WHERE"
        Ssql = Ssql & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        Ssql = Ssql & " and B.idsede = partitadoppia.idsede"
        Ssql = Ssql & " and ("
        Ssql = Ssql & " b.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & " or"
        Ssql = Ssql & " b.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & " )))  "
        Ssql = Ssql & " )"
        F_StringaSpeso = Ssql
    End Function
    Public Function F_MaxIdProgetto() As Double
        ' The default is the start of the site's id block. For site 3 that is 30000000, and it is
        ' returned when the site has no project yet.
        F_MaxIdProgetto = Id_SedeGlobale * 10000000
        If IsNt(Id_SedeGlobale) Then Exit Function

        Dim RR As New ADODB.Recordset
        With RR
            Ssql = "Select "
            Ssql = Ssql & " max(id) As Id"
            Ssql = Ssql & " from progetti"
            Ssql = Ssql & " where "
            ' Each site owns a block of 10000000 ids. Site 3 searches 30000000 to 39999999, so
            ' another site's ids never count.
            Ssql = Ssql & " id between " & Id_SedeGlobale * 10000000
            Ssql = Ssql & " and " & ((Id_SedeGlobale + 1) * 10000000) - 1
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then

                If Not IsNt(.Fields("id").Value) Then
                    F_MaxIdProgetto = .Fields("id").Value
                End If


            End If
            .Close()
        End With


    End Function
    'Calcolo della colonna Reserve
    Public Sub CaricaNuoviContiAICS(ByVal C_progetto As Double)
        ' On error the message is shown and the SQL is logged, then execution resumes at the next
        ' statement. A failed insert therefore still lets the update run.
        On Error GoTo errore
        'inserisce i nuovi conti se introdotti con rendiccont impostato
        sql = "INSERT INTO  ContiRes  ("
        sql += vbCrLf & "  IDConto "
        sql += vbCrLf & ", CDiretto "
        ' Column list: `IDConto`, `CDiretto`, `Res1` to `Res20` and `OtherRes`. The `SELECT` built
        ' below must supply the same 23 values in the same order.
        For i = 1 To 20
            sql += vbCrLf & ", Res" & i
        Next i
        sql += vbCrLf & ", OtherRes"
        sql += vbCrLf & ")"
        sql += vbCrLf & "  SELECT "
        sql += vbCrLf & "  IDConto "
        sql += vbCrLf & ", 1 "
        For i = 1 To 20
            sql += vbCrLf & ", 0"
        Next i
        sql += vbCrLf & ", 0"
        sql += vbCrLf & " from  Conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " IdProgetto =" & C_progetto
        ' Only the project's accounts with `Idmastro` 4 that have no `ContiRes` row yet are
        ' inserted. They get `CDiretto` 1 and zero reserves, so calling this again adds no
        ' duplicates.
        sql += vbCrLf & " AND Idmastro=4"
        sql += vbCrLf & " AND NOT Exists ( select idConto  "
        sql += vbCrLf & " from ContiRes"
        sql += vbCrLf & " where "
        sql += vbCrLf & " idConto = Conti.idConto"
        sql += vbCrLf & ")"
        ' Option 128 runs the statement without returning a recordset.
        cn.Execute(sql, , 128)
        ' Any `ContiRes` row for a project account that also appears in `ContiForfait` is set back
        ' to `CDiretto` 0. This includes rows that existed before this call.
        sql = "UPDATE ContiRes  SET CDiretto =0 "
        sql += vbCrLf & " where "
        sql += vbCrLf & " EXISTS (Select idconto FROM Conti"
        sql += vbCrLf & " Where IdProgetto =" & C_progetto
        sql += vbCrLf & " AND  Conti.IdConto =ContiRes.IdConto)"
        sql += vbCrLf & " AND Exists ( select idConto  "
        sql += vbCrLf & " from ContiForfait"
        sql += vbCrLf & " where "
        sql += vbCrLf & " idConto = ContiRes.idConto"
        sql += vbCrLf & ")"
        cn.Execute(sql, , 128)
        Exit Sub
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    '*****************************************************************************************************
    Public Function F_NrRes(ByVal C_progetto As Double) As Integer
        On Error GoTo errore
        If IsNt(C_progetto) Then Exit Function
        ' `IdConto1` is only ever raised to the largest `NrRes` between 1 and 20 in the project's
        ' entries. For example, a stored 3 with a maximum of 5 becomes 5, while a maximum of 2
        ' leaves it at 3. When the stored value is NULL the comparison is not true, so no row is
        ' updated.
        sql = "Update progetti Set IdConto1 = (Select Max(NrRes) From Partitadoppia where idprogetto =" & C_progetto & " AND  NrRes  > 0 and NrRes < 21)"
        sql = sql & vbCrLf & " WHERE  (Select Max(NrRes) From Partitadoppia where idprogetto =" & C_progetto & " AND  NrRes > 0 And NrRes < 21) > Idconto1"
        sql = sql & vbCrLf & " AND id = " & C_progetto
        cn.Execute(sql, , 128)
        ' The reserve rows are refreshed after `IdConto1` is updated and before it is read back.
        CaricaNuoviContiAICS(C_progetto)
        Ssql = "SELECT IdConto1 from progetti where id = " & C_progetto
        With rrcd30
            .Open(Ssql, cn, 3)
            If .EOF() = False Then
                ' The value read back is the stored `IdConto1` after the update, not the raw
                ' maximum `NrRes`. The result is 0 when the project row is missing.
                F_NrRes = rrcd30.Fields("idconto1").Value
            Else
                F_NrRes = 0
            End If
            .Close()
        End With
        Exit Function
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Function
    'calcola lo speso esclusa la chiusura
    Public Function F_SpesoSenzaRecOng(ByRef C_Conto As Double, ByRef C_Sede As Double, ByRef DataM As Date) As Double
        F_SpesoSenzaRecOng = 0
        sql = " SELECT "
        sql = sql & vbCrLf & "  SUM(DareRendiconto-AvereRendiconto) As Mese"
        sql = sql & vbCrLf & "  From partitadoppia PP"
        sql = sql & vbCrLf & "  Where"
        ' Month-to-date window on `dataTransazione`. For `DataM` on the 17th of a month it runs
        ' from the 1st to the 17th, both included.
        sql = sql & vbCrLf & "  (dataTransazione between " & StringaData(DateSerial(Year(DataM), Month(DataM), 1)) & " and " & StringaData(DataM)
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "  and (PP.idConto=" & C_Conto & ")"
        sql = sql & vbCrLf & "  and (PP.Idsedeamm=" & C_Sede & " )"
        ' Restricted to entries whose `Idprogettorendiconto` is 10000001.
        sql = sql & vbCrLf & "  and (PP.Idprogettorendiconto=10000001 )"
        ' Any transaction with a line on either closing account or either transitional account is
        ' left out as a whole.
        sql = sql & vbCrLf & "  and not exists "
        sql = sql & vbCrLf & "        (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & "            where b.numerotransazione = pp.numerotransazione "
        sql = sql & vbCrLf & "            and b.idsede = PP.idsede "
        sql = sql & vbCrLf & "            and ("
        sql = sql & vbCrLf & "             b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "             or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "             or b.idconto = " & F_IdContoTransitorio()
        sql = sql & vbCrLf & "             or b.idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & "            ))"

        Dim RR As New ADODB.Recordset
        With RR
            .Open(sql, cn, 1, 2)
            If .EOF() = False Then
                ' `SUM` over no rows gives NULL, and in that case the result stays 0.
                If IsDBNull(.Fields("Mese").Value) = False Then
                    F_SpesoSenzaRecOng = .Fields("Mese").Value
                End If
            End If
            .Close()
        End With
    End Function
    '*******************************************************************
    ' INIZIO FUNZIONE TEMPORANEA PER CAPIENZA 
    '*******************************************************************
    Public Function F_SpesoBudget(ByRef C_Conto As Double, ByRef DataInizio As Date, ByRef DataFine As Date) As Double
        F_SpesoBudget = 0
        If IsNt(C_Conto) Then Exit Function
        If IsNt(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        ' `NomeContabilità` is shared state, so the "Partitadoppia" default set here stays in
        ' place for later callers.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim RR As New ADODB.Recordset
        With RR
            Ssql = "Select "
            Ssql = Ssql & " sum (DareRendiconto-AvereRendiconto) As dare"
            Ssql = Ssql & " from " & NomeContabilità
            Ssql = Ssql & " where "
            Ssql = Ssql & " idconto = " & C_Conto
            Ssql = Ssql & " and DataReport between " & StringaData(DataInizio)
            Ssql = Ssql & " and " & StringaData(DataFine)
            ' Unlike `F_StringaSpeso`, this also leaves out transactions that touch the opening
            ' account.
            Ssql = Ssql & " and  (NOT EXISTS"
            Ssql = Ssql & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & "  WHERE"
            Ssql = Ssql & " (B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
            Ssql = Ssql & " and B.idsede =  " & NomeContabilità & ".idsede)"
            Ssql = Ssql & " and ("
            Ssql = Ssql & " b.idconto = " & Id_contoApertura()
            Ssql = Ssql & " or"
            Ssql = Ssql & " b.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & " or"
            Ssql = Ssql & " b.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & ")))  "
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then
                If Not IsNt(.Fields("dare").Value) Then F_SpesoBudget = .Fields("dare").Value
            End If
            .Close()
        End With
    End Function
    '*********************************************************************************
    '     FINE BUDGET
    '******************************************************************************
    '*************************************************************************
    '*****************************************************************************
    '                             CAPCY2
    '*************************************************************************
    Public Function F_Procedura(ByRef importo As Double, ByRef IsoValuta As String, ByRef data As Date, Optional ByRef C_tipo As Double = 0, Optional ByRef C_finanziatore As String = "") As Double
        Dim l As Double
        Dim i As Integer
        F_Procedura = 0
        F_Procedura = 0
        If IsNt(importo) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        If IsNt(data) Then Exit Function
        l = importo
        ' `Like` without wildcards acts as an equality test, so only "euro" in any letter case or
        ' the code "1001" skip the conversion. Every other currency is converted with
        ' `F_CambioInforEuro` at the given date.
        If Not LCase(IsoValuta) Like "euro" And IsoValuta <> "1001" Then l = F_CambioInforEuro(l, data, IsoValuta)
        If IsNt(l) Then Exit Function
        ' `Int` truncates downward, so 4999.99 is compared as 4999.
        i = Int(l)
        Ssql = "select ID"
        Ssql = Ssql & " from CespitiProceduraAcquisti"
        ' AND binds tighter than OR, so the three pairs together match bands with `Minimo` ≤ i ≤
        ' `Massimo`, except a band where both limits equal i. An amount of 5000 matches both a
        ' 0–5000 band and a 5000–10000 band, and the first row returned wins.
        Ssql = Ssql & " WHERE     ("
        Ssql = Ssql & " (Minimo = "
        Ssql = Ssql & i
        Ssql = Ssql & " ) AND (Massimo > "
        Ssql = Ssql & i
        Ssql = Ssql & " ) OR"
        Ssql = Ssql & " (Minimo < "
        Ssql = Ssql & i
        Ssql = Ssql & " ) AND (Massimo > "
        Ssql = Ssql & i
        Ssql = Ssql & " ) OR"
        Ssql = Ssql & " (Minimo < "
        Ssql = Ssql & i
        Ssql = Ssql & " ) AND (Massimo = "
        Ssql = Ssql & i
        Ssql = Ssql & " )"
        ' The type filter defaults to 1 when `IsNt` reports no type.
        If Not IsNt(C_tipo) Then
            Ssql = Ssql & ") and idtipo = " & C_tipo
        Else
            Ssql = Ssql & ") and idtipo = 1"
        End If
        If Not IsNt(C_finanziatore) Then
            ' Single quotes in the financier name are doubled so the literal stays intact. `like`
            ' allows wildcards that the caller passes in.
            Ssql = Ssql & " and finanziatore like '" & Replace(C_finanziatore, "'", "''") & "'"
        Else
            Ssql = Ssql & " and finanziatore like 'ONG'"
        End If

        Dim RR As New ADODB.Recordset
        With RR
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then
                If IsNt(.Fields("id").Value) = False Then F_Procedura = .Fields("id").Value
            End If
            .Close()
        End With
        ' The second query runs only when `IsNt` treats the first result as empty. It repeats the
        ' band and type search with the financier fixed to 'ONG' as a fallback.
        If IsNt(F_Procedura) = False Then Exit Function
        Ssql = "select ID"
        Ssql = Ssql & " from CespitiProceduraAcquisti"
        Ssql = Ssql & " WHERE     ("
        Ssql = Ssql & " (Minimo = "
        Ssql = Ssql & i
        Ssql = Ssql & " ) AND (Massimo > "
        Ssql = Ssql & i
        Ssql = Ssql & " ) OR"
        Ssql = Ssql & " (Minimo < "
        Ssql = Ssql & i
        Ssql = Ssql & " ) AND (Massimo > "
        Ssql = Ssql & i
        Ssql = Ssql & " ) OR"
        Ssql = Ssql & " (Minimo < "
        Ssql = Ssql & i
        Ssql = Ssql & " ) AND (Massimo = "
        Ssql = Ssql & i
        Ssql = Ssql & " )"
        If Not IsNt(C_tipo) Then
            Ssql = Ssql & ") and idtipo = " & C_tipo
        Else
            Ssql = Ssql & ") and idtipo = 1"
        End If
        Ssql = Ssql & " and finanziatore like 'ONG'"

        With RR
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then
                If IsNt(.Fields("id").Value) = False Then F_Procedura = .Fields("id").Value
            End If
            .Close()
        End With
    End Function
    '*********************************************************
    Public Function F_SedeIncasso(ByRef C_Progetto As Double) As String
        F_SedeIncasso = ""
        If IsNt(C_Progetto) Then Exit Function
        ' Any error from here on is ignored, so a failed query or lookup returns "" or whatever
        ' was set before the error.
        On Error Resume Next
        sql = "Select * from  ProventiPartners "
        sql = sql & vbCrLf & " Where idprogetto = " & C_Progetto
        sql = sql & vbCrLf & " and IdTipoContributo = 1"
        Dim RR As New ADODB.Recordset
        With RR
            .Open(sql, cn, 1, 2)
            ' Only the first `ProventiPartners` row with contribution type 1 is used. Its `idsede`
            ' is turned into the city name of the site.
            If .EOF = False Then
                F_SedeIncasso = CaricaValore("elencosedi", "città", "idsede", .Fields("idsede").Value)
            End If
            .Close()
        End With
    End Function
    Public Function F_IdFinaziatore(ByRef C_Progetto As Double) As Double

        Dim cercare As Double
        F_IdFinaziatore = 0
        If IsNt(C_Progetto) Then Exit Function
        cercare = C_Progetto
        Dim RR As New ADODB.Recordset

        Ssql = " SELECT   *  "
        Ssql = Ssql & " From progetti"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " id = " & C_Progetto
        With RR
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then
                ' Returns the project's `IdFinanziatore` field, or 0 when the project row is not
                ' found.
                F_IdFinaziatore = RR.Fields("IdFinanziatore").Value
            End If
            .Close()
        End With
    End Function
    '********************************************
    ' restitusce l'idfinanziatore associato alUprogetto
    '*******************************************
    Public Function F_IdFinanziatore(ByRef C_Progetto As Double) As Double
        F_IdFinanziatore = 0
        If IsNt(C_Progetto) Then Exit Function
        Ssql = " SELECT    * from progetti"
        Ssql = Ssql & " where (id = " & C_Progetto & ")"
        Dim RR As New ADODB.Recordset
        With RR
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then
                ' Reads the same `IdFinanziatore` field as `F_IdFinaziatore`, with the same
                ' defaults.
                F_IdFinanziatore = .Fields("IdFinanziatore").Value
            End If
            .Close()
        End With
    End Function
    '*******************************************************************
    '    restituisce nome finanziatore
    '*******************************************************************
    Public Function F_Finanziatore(ByRef C_finanziatore As Double) As String
        F_Finanziatore = ""
        If IsNt(C_finanziatore) Then Exit Function
        Ssql = " SELECT   *  "
        Ssql = Ssql & " From finanziatore"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idfinanziatore = " & C_finanziatore
        Dim RR As New ADODB.Recordset
        With RR
            .Open(Ssql, cn, 1, 2)
            If .EOF = False Then
                ' Returns the `finanziatore` name of the first matching row, or "" when there is
                ' none.
                F_Finanziatore = .Fields("finanziatore").Value
            End If
            .Close()
        End With
    End Function
    '*********************************************************
    ' restituisce la revisione massima delle date report inferiori alla data budget proroga
    Public Function F_maxRevisione(ByRef C_Progetto As Double) As Double
        Dim cercare As Double
        F_maxRevisione = 0
        If IsNt(C_Progetto) Then Exit Function
        cercare = C_Progetto
        Dim RR As New ADODB.Recordset
        ' Counts revision rows rather than taking a maximum, so the result is how many revisions
        ' fall in range.
        Ssql = " SELECT     COUNT(IdData) AS Expr1"
        Ssql = Ssql & " From datereport"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (KindOfReport LIKE N'revision') "
        Ssql = Ssql & " AND "
        Dim DComodo As Date
        ' Adding one day makes `<` include the whole extension day. `DateSerial` rolls over month
        ' ends, so the 31st of January becomes the 1st of February. The local variable hides the
        ' module field of the same name.
        DComodo = DateSerial(Year(F_DateProroga(C_Progetto)), Month(F_DateProroga(C_Progetto)), Day(F_DateProroga(C_Progetto)) + 1)
        Ssql = Ssql & " IdData < " & StringaData(DComodo)
        ' Grouping by `ID` and then filtering with `HAVING` returns one count for this project.
        ' When it has no revisions in range no row comes back and the result stays 0.
        Ssql = Ssql & " GROUP BY ID"
        Ssql = Ssql & " Having (id = " & C_Progetto & ")"
        With RR
            .Open(Ssql, cn, 1, 2)
            F_maxRevisione = 0
            If .EOF = False Then
                F_maxRevisione = RR.Fields("Expr1").Value
            End If
            .Close()
        End With
    End Function
End Module
