' Computes period totals of DareRendiconto minus AvereRendiconto from the partitadoppia ledger,
' for either one account or one project. Each function builds a SQL string in the shared sql
' variable and reads a single summed row through an ADODB recordset on cn. The Prima and Dopo
' flags choose one of three periods. Every transaction that touches an opening or closing account
' is dropped, and with SpCash only transactions that also move an account picked by a cash filter
' or a contact are kept. Each function opens and closes its own recordset, and a NULL sum comes
' back as 0.
Partial Module StampaRicevuta

    Dim IdCassa As Double
    Dim IdBanca As Double
    Dim IdTerzi As Double
    Dim IdTerzi1 As Double
    Dim IdDonor As Integer
    Dim idTransf As Double
    Dim idTransf1 As Double

    Dim rc As New ADODB.Recordset

    Dim N As Integer
    Dim C_Stato As Integer


    Dim Rig As Double
    Dim Col As Integer
    Dim Ssql As String
    Dim X As Integer
    Dim ff As Integer
    Dim RigaInizio As Integer
    Dim RigaFine As Integer


    ''' <summary>
    ''' Returns the net debit of account C_Conto, limited to admin site C_Sede when IsNt reports it
    ''' set. C_Valuta decides which of the two summed columns is returned. All arguments are ByRef,
    ''' but none is reassigned here.
    ''' </summary>
    Function F_VariazioneMensileConto(ByRef C_Conto As Double, ByRef C_Sede As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef C_Valuta As Double, Optional ByRef SpCash As Boolean = False) As Double

        ' Assigning rather than appending throws away any text an earlier call left in sql.
        sql = "Select "
        sql = sql & vbCrLf & " sum (Darerendiconto-avererendiconto) As darer,"
        sql = sql & vbCrLf & " sum (DareRendiconto-AvereRendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " partitadoppia.idconto = " & C_Conto
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "               AND idsedeamm = " & C_Sede
        End If
        ' Prima wins over Dopo when both are True. Prima sums every year before the year of
        ' DataInizio, and Dopo every year after it. With neither flag set, the range is the
        ' calendar month that contains DataInizio.
        If Prima = True Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo = True Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else
            ' Day 0 of the next month is the last day of this one. For a date in April,
            ' DateSerial(y, 5, 0) gives 30 April. For December, month 13 rolls into January of
            ' y+1, and day 0 gives 31 December of y. BETWEEN includes both ends.
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        ' Drops any transaction, matched on NumeroTransazione and idsede, that has a posting on
        ' the opening account or on either closing account, so opening and closing entries never
        ' enter the sum.
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & ")))  "
        ' SpCash adds one AND group holding two EXISTS alternatives joined by OR. Either the
        ' transaction has a row whose account meets StringaFinCash(), or it has a row with
        ' idcontatto > 0. The subqueries reach the outer row through the table name held in
        ' NomeContabilità.
        If SpCash = True Then

            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idconto FROM  " & NomeContabilità & " AS C "

            sql = sql & vbCrLf & "   inner join conti COn on con.idconto = c.idconto"
            sql = sql & vbCrLf & " where ("
            ' StringaFinCash() supplies the whole condition inside the where parentheses, and the
            ' joined conti row is visible to it under the alias con.
            sql = sql & StringaFinCash()
            sql = sql & vbCrLf & ")"

            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"

            'debitori e creditori***************
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idcontatto FROM  " & NomeContabilità & " AS Z "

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

            ' Closes the AND group opened before the first EXISTS, so both alternatives stay
            ' inside one OR.
            sql = sql & vbCrLf & " )"
        End If

        Dim RcS As New ADODB.Recordset

        ' The query aggregates without GROUP BY, so it yields one row even when nothing matches.
        ' In that case the sums are NULL, and the IsNt checks leave the values at 0.
        RcS.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)


        Dim Val1 As Double
        Dim ValC As Double
        Dim ValD As Double
        Dim ValE As Double

        Val1 = 0 : ValC = 0 : ValD = 0 : ValE = 0

        If RcS.EOF = False Then
            If IsNt(RcS.Fields("dare").Value) = False Then Val1 = RcS.Fields("dare").Value
            If IsNt(RcS.Fields("darer").Value) = False Then
                ValD = RcS.Fields("darer").Value
            End If
        End If

        RcS.Close()
        F_VariazioneMensileConto = Val1


        ' With C_Valuta above 1001 the result switches to the darer column; at 1001 or below it
        ' stays dare.
        If IsNt(ValD) = False And C_Valuta > 1001 Then F_VariazioneMensileConto = ValD

    End Function
    ''' <summary>
    ''' Same net-debit sum for account C_Conto as F_VariazioneMensileConto, with two differences.
    ''' The site filter comes from F_sede instead of a parameter. The returned column is picked by
    ''' the report currency of the account's linked project, not by a passed currency.
    ''' </summary>
    Function F_SpesoMensileConto(ByRef C_Conto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, Optional ByRef SpCash As Boolean = False) As Double

        sql = "Select "
        sql = sql & vbCrLf & " sum (Darerendiconto-avererendiconto) As darer,"
        sql = sql & vbCrLf & " sum (DareRendiconto-AvereRendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " partitadoppia.idconto = " & C_Conto
        If IsNt(F_sede) = False Then
            sql = sql & vbCrLf & "               AND idsedeamm = " & F_sede
        End If
        If Prima = True Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo = True Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & ")))  "
        ' Builds the same cash-or-contact group as F_VariazioneMensileConto, optionally with a
        ' third alternative for split postings.
        If SpCash = True Then

            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idconto FROM  " & NomeContabilità & " AS C "

            sql = sql & vbCrLf & "   inner join conti COn on con.idconto = c.idconto"
            sql = sql & vbCrLf & " where ("
            sql = sql & StringaFinCash()
            sql = sql & vbCrLf & ")"

            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"

            'debitori e creditori***************
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idcontatto FROM  " & NomeContabilità & " AS Z "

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

            'Partite registrate con quadratura doppia
            If Progetto_Collegato(C_Conto) > 10000001 Then

                ' Reached only when Progetto_Collegato(C_Conto) exceeds 10000001. This alternative
                ' accepts transactions that have rows in PartitaDoppiaRipartizioni with the same
                ' NumeroTransazione and IdSede. It must be appended before the closing parenthesis
                ' so that it joins the OR group.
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

            End If
            ' Closes the AND group after however many alternatives were added.
            sql = sql & vbCrLf & " )"
        End If

        Dim RcS As New ADODB.Recordset

        RcS.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)


        Dim Val1 As Double
        Dim ValC As Double
        Dim ValD As Double
        Dim ValE As Double

        Val1 = 0 : ValC = 0 : ValD = 0 : ValE = 0

        If RcS.EOF = False Then
            ' A linked project whose F_ValutaReport is 1001 returns dare, and any other value
            ' returns darer. When the chosen sum is NULL nothing is assigned, and the function
            ' returns its default of 0.
            If F_ValutaReport(Progetto_Collegato(C_Conto)) = 1001 Then
                If IsNt(RcS.Fields("dare").Value) = False Then F_SpesoMensileConto = RcS.Fields("dare").Value
            Else
                If IsNt(RcS.Fields("darer").Value) = False Then F_SpesoMensileConto = RcS.Fields("darer").Value
            End If
        End If

        RcS.Close()


    End Function
    ''' <summary>
    ''' Sums the net debit of every posting whose IdProgettorendiconto is C_Progetto and whose
    ''' account is in mastro 1 or 4. It uses the same site, period and opening/closing exclusions as
    ''' the account functions. It has no darer column, so there is no currency choice.
    ''' </summary>
    Function F_SpesoMensileProgettoField(ByRef C_Progetto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef SpCash As Boolean, ByRef C_Sede As Double) As Double

        sql = "Select "
        sql = sql & vbCrLf & " sum (DareRendiconto- AvereRendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdProgettorendiconto=" & C_Progetto
        ' Stringa_Unione goes inside the same parentheses as the project test, so whatever it adds
        ' is grouped with that test before the mastro and site filters are ANDed on.
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & " )"

        ' Only accounts in mastro 1 or 4 count toward the total.
        sql = sql & vbCrLf & " and (conti.idmastro = 4 or conti.idmastro =1)"

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "               AND idsedeamm = " & C_Sede
        End If
        If Prima = True Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo = True Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else
            ' Same month window as the account functions: from the first day to DateSerial day 0
            ' of the next month.
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "
        ' Here the cash alternative tests conti.idgruppi LIKE 'C.IV.%' directly instead of calling
        ' StringaFinCash(). Inside the subquery, conti names the subquery's own join, not the
        ' outer one.
        If SpCash = True Then

            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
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

            'debitori e creditori***************
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idcontatto FROM  " & NomeContabilità & " AS Z "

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

            'Progetto----------------
            If C_Progetto > 10000001 Then
                'doppio(quadrato)
                sql = sql & vbCrLf & " or "
                ' Added only for project ids above 10000001. The check is on C_Progetto itself,
                ' not on a Progetto_Collegato lookup.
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
            End If

            ' Closes the AND group opened by the SpCash block.
            sql = sql & vbCrLf & " )"
        End If

        Dim RcS As New ADODB.Recordset

        RcS.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)


        Dim Val1 As Double
        Dim ValC As Double
        Dim ValD As Double
        Dim ValE As Double

        Val1 = 0 : ValC = 0 : ValD = 0 : ValE = 0

        If RcS.EOF = False Then
            ' Returns the dare sum, or 0 when the query yields NULL because no posting matched.
            If IsNt(RcS.Fields("dare").Value) = False Then F_SpesoMensileProgettoField = RcS.Fields("dare").Value
        End If

        RcS.Close()


    End Function

End Module
