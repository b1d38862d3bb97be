' Sums debit minus credit (DareRendiconto minus AvereRendiconto) from the ledger rows for one
' account or project, and returns the sum as a Double. Each function writes a fresh SELECT into
' the shared module variable sql, adding filters for site, currency and period. It then adds
' EXISTS or NOT EXISTS subqueries, which keep or drop a row depending on the other legs of its
' transaction (the rows sharing NumeroTransazione and IdSede). The query runs read-only on the
' shared connection cn, and F_ValutaReport decides which summed column is returned. The ledger
' table name comes from NomeContabilità, so that table is the one the correlated subqueries refer
' to.
Imports System.Management
Imports ADODB
Imports System.Data.SqlTypes
Imports VB = Microsoft.VisualBasic


Partial Module StampaRicevuta

    ''' <summary>
    ''' Returns the balance of account C_Conto for one calendar month, or for all years before or
    ''' after DataInizio, counting only accounts with conti.idmastro = 4. If Prima and Dopo are both
    ''' True, Prima wins, because it is tested first. C_Sede and C_Valuta add a filter only when
    ''' IsNt does not flag them. Returns 0 when the query gives no usable sum.
    ''' </summary>
    Public Function F_SpesoMensileValorizzatoValuta(ByRef C_Conto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef C_Valuta As Double, ByRef C_Sede As Double, ByRef idRisorsa As Double) As Double


        ' The statement starts over from "Select ", so any text left in the shared sql variable by
        ' an earlier call is thrown away.
        sql = "Select "
        sql &= vbCrLf & " sum (Darerendiconto-avererendiconto) As darer,"
        sql &= vbCrLf & " sum (DareRendiconto-AvereRendiconto) As dare"

        sql = sql & vbCrLf & " from " & NomeContabilità & " inner join conti on conti.idconto= " & NomeContabilità & ".idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idconto = " & C_Conto
        sql = sql & vbCrLf & " and conti.idmastro = 4 "
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " AND idsedeamm = " & C_Sede


        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " AND idValuta = " & C_Valuta
        End If


        If Prima Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else

            ' Builds the month range from DataInizio. For 15 Feb 2024 the start is
            ' DateSerial(2024, 2, 1) = 1 Feb 2024. The end is DateSerial(2024, 3, 0), and day 0
            ' rolls back to 29 Feb 2024. For December, DateSerial(2024, 13, 0) gives 31 Dec 2024,
            ' so the year rollover is handled by DateSerial.
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If


        ' For idRisorsa other than 2, a row is kept only if its transaction has another leg on an
        ' idmastro = 1 account that is not Id_ContoProventiCParte. For 2, the transaction must
        ' instead have a leg on that very account. Both subqueries match a transaction on
        ' NumeroTransazione plus IdSede.
        If idRisorsa <> 2 Then

            sql = sql & vbCrLf & " and   EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " conti.idmastro =1 and not C.idconto =" & Id_ContoProventiCParte()
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
        Else

            sql = sql & vbCrLf & " and   EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " C.idconto =" & Id_ContoProventiCParte()
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"


        End If


        Dim rs As New ADODB.Recordset

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        ' Starts the result at 0, so an empty result or a null sum returns 0, not a leftover
        ' value.
        F_SpesoMensileValorizzatoValuta = 0
        ' An aggregate SELECT without GROUP BY returns one row even when nothing matches, with
        ' NULL sums, so the IsNt checks below do the real empty-result handling.
        If rs.EOF = False Then


            If IsNt(C_Valuta) = False Then


                ' The darer assignment comes second, so when both columns are non-null the darer
                ' value is the one returned.
                If IsNt(rs.Fields("dare").Value) = False Then F_SpesoMensileValorizzatoValuta = rs.Fields("dare").Value
                If IsNt(rs.Fields("darer").Value) = False Then F_SpesoMensileValorizzatoValuta = rs.Fields("darer").Value

            Else

                ' With no currency filter, the column is chosen by the report currency of the
                ' project linked to C_Conto: dare when F_ValutaReport gives 1001, darer otherwise.
                If F_ValutaReport(Progetto_Collegato(C_Conto)) = 1001 Then
                    If IsNt(rs.Fields("dare").Value) = False Then F_SpesoMensileValorizzatoValuta = rs.Fields("dare").Value
                Else
                    If IsNt(rs.Fields("darer").Value) = False Then F_SpesoMensileValorizzatoValuta = rs.Fields("darer").Value
                End If
            End If


        End If

        rs.Close()


    End Function



    ''' <summary>
    ''' Returns the movement on account C_Conto in table partitadoppia for a month, or for before or
    ''' after the year of DataInizio. Transactions that touch the opening or closing accounts are
    ''' left out. Anche = True keeps transactions that have an idmastro = 1 leg, and SpCash = True
    ''' keeps only transactions with a cash-type counterpart.
    ''' </summary>
    Public Function F_SpesoMensileCashValuta(ByRef C_Conto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef SpCash As Boolean, ByRef C_Valuta As Double, ByRef C_Sede As Double, Optional ByRef Anche As Boolean = False) As Double

        ' in1 receives the dare sum and in2 the darer sum; both stay 0 unless the matching
        ' report-currency branch fills them.
        Dim in1 As Double
        Dim in2 As Double



        sql = "Select "
        sql &= vbCrLf & " sum (Darerendiconto-avererendiconto) As darer,"
        sql &= vbCrLf & " sum (DareRendiconto-AvereRendiconto) As dare"

        sql = sql & vbCrLf & " from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " partitadoppia.idconto = " & C_Conto
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " AND idsedeamm = " & C_Sede

        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " AND idValuta = " & C_Valuta
        End If

        If Prima Then
            ' The year window depends on the module-level Id_Progetto. With Prima and Id_Progetto
            ' = 10000001 only the previous year is taken (DataInizio in 2024 gives year = 2023);
            ' otherwise every earlier year is taken. With Dopo and Id_Progetto = 1001 only the
            ' following year is taken.
            If Id_Progetto = 10000001 Then
                sql = sql & vbCrLf & " and year(datatransazione) = " & Year(DataInizio) - 1
            Else
                sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
            End If
        ElseIf Dopo Then
            If Id_Progetto = 1001 Then
                sql = sql & vbCrLf & " and year(datatransazione) = " & Year(DataInizio) + 1
            Else
                sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
            End If
        Else

            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If

        'escludo apertura
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        ' Drops every row whose transaction (same NumeroTransazione and idsede) has any leg on the
        ' opening account or on either closing account.
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and (" & vbCrLf & " b.idconto = " & Id_contoApertura() & vbCrLf & " or b.idconto = " & Id_contoChiusuraE() & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "

        'escludo movimenti reddituali +-
        If Anche = False Then

            ' When Anche is False, drops transactions that have any leg on an account with
            ' idmastro = 1.
            sql = sql & vbCrLf & " and not exists"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  C.idconto FROM  partitadoppia AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " conti.idmastro =1"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " partitadoppia.NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND partitadoppia.IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"

        End If

        ' When SpCash is True, a row stays only if its transaction meets at least one of three
        ' tests. It has a leg on an account whose idgruppi starts with 'C.IV.'; or it has a leg
        ' with idcontatto > 0 that exists in contatti; or it has a row in
        ' PartitaDoppiaRipartizioni. These subqueries are matched through the table named by
        ' NomeContabilità.
        If SpCash = True Then


            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " conti.idgruppi like 'C.IV.%'"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  Z.idcontatto FROM  " & NomeContabilità & " AS Z "
            sql = sql & vbCrLf & "inner join contatti On Z.idcontatto = contatti.idcontatto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " z.idcontatto > 0 "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT numerotransazione from   PartitaDoppiaRipartizioni AS Z "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " (" & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede )"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"

        End If

        '### fine filtro exists


        Dim rs1 As New ADODB.Recordset

        rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        in1 = 0
        in2 = 0
        If rs1.EOF = False Then


            ' When the dare sum is NULL (no matching rows), both in1 and in2 stay 0.
            If IsNt(rs1.Fields("dare").Value) = False Then

                ' The two conditions on F_ValutaReport(Id_Progetto) exclude each other, so at most
                ' one of in1 and in2 is filled from the row.
                If IsNt(rs1.Fields("dare").Value) = False And F_ValutaReport(Id_Progetto) = 1001 Then in1 = rs1.Fields("dare").Value
                If IsNt(rs1.Fields("darer").Value) = False And F_ValutaReport(Id_Progetto) <> 1001 Then in2 = rs1.Fields("darer").Value


            End If
        End If

        rs1.Close()

        ' in1 is returned unless IsNt does not flag in2, in which case in2 replaces it.
        F_SpesoMensileCashValuta = in1
        If IsNt(in2) = False Then
            F_SpesoMensileCashValuta = in2
        End If

    End Function

    ''' <summary>
    ''' Returns the movement of the current project (Id_Progetto, plus the Stringa_UnioneP condition
    ''' when S_Unione is True) for years compared to Anno by Segno, and for one month when Mese is
    ''' given. Only transactions with a cash-type counterpart are counted. C_Progetto is used only
    ''' for the IsNt check and for choosing the report currency.
    ''' </summary>
    Public Function F_SpesoProgMese(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef Segno As String, ByRef Anno As Integer, ByRef Mese As Integer) As Double


        F_SpesoProgMese = 0

        ' An empty project or year ends the function with the 0 set above, before any query runs.
        If IsNt(C_Progetto) = True Then Exit Function


        If IsNt(Anno) = True Then Exit Function

        ' Segno goes straight into the SQL text, so only these six comparison operators are
        ' accepted and anything else returns 0. Trim is applied only for this check. For example,
        ' Segno "<=" with Anno 2024 adds "year(datatransazione) <= 2024".
        Dim SegniAmmessi() As String = {"=", "<", ">", "<=", ">=", "<>"}
        If Array.IndexOf(SegniAmmessi, Trim(Segno)) < 0 Then Exit Function

        sql = "Select "
        sql = sql & vbCrLf & " sum (Darerendiconto-avererendiconto) As darer,"
        sql = sql & vbCrLf & " sum (DareRendiconto-AvereRendiconto) As dare"

        sql = sql & vbCrLf & " from partitadoppia "
        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idprogetto = " & Id_Progetto
        ' Stringa_UnioneP is added inside the parentheses after the idprogetto test, so it widens
        ' or narrows the project condition before the AND filters that follow.
        If S_Unione = True Then sql = sql & Stringa_UnioneP
        sql = sql & vbCrLf & " )"

        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " AND idsedeamm = " & C_Sede

        If IsNt(Anno) = False Then sql = sql & vbCrLf & " and year(datatransazione) " & Segno & " " & Anno
        If IsNt(Mese) = False Then sql = sql & vbCrLf & " and Month(datatransazione) = " & Mese

        'escludo apertura
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and (" & vbCrLf & "  b.idconto = " & Id_contoChiusuraE() & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "

        ' The same three-way cash test as the SpCash branch above, here applied always.
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "  EXISTS"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
        sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " conti.idgruppi like 'C.IV.%'"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "  EXISTS"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "SELECT  Z.idcontatto FROM  " & NomeContabilità & " AS Z "
        sql = sql & vbCrLf & "inner join contatti On Z.idcontatto = contatti.idcontatto "
        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " z.idcontatto > 0 "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
        sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "  EXISTS"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "SELECT numerotransazione from   PartitaDoppiaRipartizioni AS Z "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (" & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
        sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede )"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"


        Dim rs As New ADODB.Recordset

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        F_SpesoProgMese = 0
        If rs.EOF = False Then


            ' The column is chosen from the report currency of C_Progetto: dare for 1001, darer
            ' otherwise. A NULL sum leaves the result at 0.
            If F_ValutaReport(C_Progetto) = 1001 Then
                If IsNt(rs.Fields("dare").Value) = False Then F_SpesoProgMese = rs.Fields("dare").Value
            Else
                If IsNt(rs.Fields("darer").Value) = False Then F_SpesoProgMese = rs.Fields("darer").Value
            End If


        End If

        rs.Close()


    End Function

End Module
