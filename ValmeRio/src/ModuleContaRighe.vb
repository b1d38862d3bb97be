' Builds a set of SQL Server views over the partitadoppia table for a date period and an optional
' idSedeCompetenza filter, then answers questions per IDConto and per IDContatto from them: how
' many distinct IdValuta, idProgettoRendiconto, idSedeCompetenza or idSedeAmm values occur, and
' which is the lowest of each. CreaViewConta has to run first. The F_Count functions read only
' those views, so their period and filter are the ones from its last call, while the F_Min
' functions query partitadoppia directly with the dates passed to them. The views are ordinary
' database objects, so every caller on the same database sees the last set built. Each function
' builds its SQL in the shared Ssql field and reads it through the connection cn with an ADODB
' recordset, returning 0 when a precondition fails or no row comes back.
Imports ADODB

Module ModuleContaRighe

    ''' <summary>
    ''' Query text shared by all the F_ functions. Each one rebuilds it from the start before
    ''' opening its recordset, so its value only matters within a single call.
    ''' </summary>
    Private Ssql As String
    ''' <summary>
    ''' Drops and re-creates ten views. Each filters DataTransazione on the period from DataInizio
    ''' to DataFine, formatted by StringaData, and filters idSedeCompetenza = C_Sede only when
    ''' IsNt(C_Sede) is false. An omitted C_Sede arrives as 0, because Nothing for a Double is 0.
    ''' Nothing is returned, and a failing statement leaves that one view missing or as before while
    ''' the rest still run.
    ''' </summary>
    Public Sub CreaViewConta(ByRef DataInizio As Date, ByRef DataFine As Date, Optional ByRef C_Sede As Double = Nothing)

        On Error Resume Next
        ' The second On Error replaces the first: any error jumps to L0, whose Resume Next
        ' continues after the failing statement, so every Drop and Create runs whatever failed
        ' before it.
        On Error GoTo L0

        ' The drops come first because CREATE VIEW fails on a name that already exists. On a first
        ' run the views are absent, the drops fail, and the handler skips them.
        sql = " Drop View RaggruppaValuteContatti "
        cn.Execute(sql)
        sql = " Drop View RaggruppaProgettiContatti "
        cn.Execute(sql)
        sql = " Drop View SaldiProgettiContatti "
        cn.Execute(sql)
        sql = " Drop View SaldiSedeContatti "
        cn.Execute(sql)
        sql = " Drop View RaggruppaBranchContatti "
        cn.Execute(sql)
        sql = " Drop View RaggruppaFieldContatti "
        cn.Execute(sql)

        sql = " Drop View RaggruppaValuteConti "
        cn.Execute(sql)
        sql = " Drop View RaggruppaProgettiConti "
        cn.Execute(sql)
        sql = " Drop View RaggruppaBranchConti "
        cn.Execute(sql)
        sql = " Drop View RaggruppaFieldConti "
        cn.Execute(sql)


        ' Net balance per IDContatto, IDConto and idSedeCompetenza: Eurodepositi minus
        ' Europrelievi summed over the period. Example: entries of 100 deposited and 30 withdrawn
        ' for the same trio give Euro = 70.
        sql = " CREATE VIEW [SaldiSedeContatti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " IDContatto"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", idSedeCompetenza "
        sql = sql & vbNewLine & ", Sum(Eurodepositi-Europrelievi) as Euro"
        sql = sql & vbNewLine & " From partitadoppia"
        ' BETWEEN includes both ends, so entries dated exactly DataInizio or DataFine fall inside
        ' the period; every view and every F_Min query repeats this test.
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        sql = sql & vbNewLine & " GROUP BY IDContatto"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", idSedeCompetenza "
        sql = sql & vbNewLine & " HAVING      (IDContatto > 0)"
        ' Appended after the HAVING line, the filter joins the HAVING clause through "and".
        ' Because idSedeCompetenza is a grouping column, it keeps the same groups a WHERE test
        ' would.
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' Same balance per IDContatto, IDConto and idProgettoRendiconto. Unlike SaldiSedeContatti
        ' there is no IDContatto > 0 condition, so entries with any IDContatto form groups here.
        sql = " CREATE VIEW [SaldiProgettiContatti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " IDContatto"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", idProgettoRendiconto "
        sql = sql & vbNewLine & ", Sum(Eurodepositi-Europrelievi) as Euro"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDContatto"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", idProgettoRendiconto "
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' One row per distinct IDContatto and IdValuta pair in the period, for IDContatto above 0;
        ' F_CountidContattoValute counts these rows for one IDContatto. TOP (100) PERCENT keeps
        ' every row.
        sql = " CREATE VIEW [RaggruppaValuteContatti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & " HAVING      (IDContatto > 0)"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)


        ' Distinct IDContatto and idProgettoRendiconto pairs with IDContatto above 0, counted by
        ' F_CountidContattoProgetti.
        sql = " CREATE VIEW [RaggruppaProgettiContatti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDContatto"
        sql = sql & vbNewLine & ", idProgettoRendiconto"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDContatto"
        sql = sql & vbNewLine & ", idProgettoRendiconto"
        sql = sql & vbNewLine & " HAVING      (IDContatto > 0)"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' Distinct IDContatto and idSedeCompetenza pairs, counted by F_CountidContattoComp. As in
        ' SaldiSedeContatti, the filter is appended after HAVING and so narrows the groups. With
        ' C_Sede set, each IDContatto has at most one row here.
        sql = " CREATE VIEW [RaggruppaBranchContatti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDContatto"
        sql = sql & vbNewLine & ", idSedeCompetenza"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        sql = sql & vbNewLine & " GROUP BY IDContatto"
        sql = sql & vbNewLine & ", idSedeCompetenza"
        sql = sql & vbNewLine & " HAVING      (IDContatto > 0)"
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' Distinct IDContatto and idSedeAmm pairs, counted by F_CountidContattoAmm. The filter
        ' still tests idSedeCompetenza, so one IDContatto can keep several idSedeAmm values.
        sql = " CREATE VIEW [RaggruppaFieldContatti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDContatto"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDContatto"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & " HAVING      (IDContatto > 0)"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)


        '''' e per i conti

        sql = " CREATE VIEW [RaggruppaValuteConti] AS ("
        ' The four views from here on group by IDConto and IDContatto together with the counted
        ' column, and they keep entries whatever their IDContatto. A count filtered on IDConto
        ' alone therefore counts distinct (IDContatto, value) pairs, not distinct values.
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDConto, Idcontatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDConto, IdContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)


        ' Distinct IDConto, IDContatto and idProgettoRendiconto triples in the period, counted by
        ' F_CountidContoProgetti.
        sql = " CREATE VIEW [RaggruppaProgettiConti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDConto, Idcontatto"
        sql = sql & vbNewLine & ", idProgettoRendiconto"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDConto, IdContatto"
        sql = sql & vbNewLine & ", idProgettoRendiconto"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' Distinct IDConto, IDContatto and idSedeCompetenza triples. Here the filter is emitted as
        ' this view's only HAVING clause; on the grouping column it keeps the same groups a WHERE
        ' test would.
        sql = " CREATE VIEW [RaggruppaBranchConti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDConto, Idcontatto"
        sql = sql & vbNewLine & ", idSedeCompetenza"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        sql = sql & vbNewLine & " GROUP BY IDConto, IdContatto"
        sql = sql & vbNewLine & ", idSedeCompetenza"
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " having idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' Distinct IDConto, IDContatto and idSedeAmm triples, counted by F_CountidContoAmm; the
        ' filter is in the WHERE clause, on idSedeCompetenza.
        sql = " CREATE VIEW [RaggruppaFieldConti] AS ("
        sql = sql & vbNewLine & " SELECT  "
        sql = sql & vbNewLine & " TOP (100) PERCENT "
        sql = sql & vbNewLine & " IDConto, Idcontatto"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & " From partitadoppia"
        sql = sql & vbNewLine & " where DataTransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        If Not IsNt(C_Sede) Then sql = sql & vbNewLine & " and idSedeCompetenza =" & C_Sede
        sql = sql & vbNewLine & " GROUP BY IDConto, IdContatto"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)

        ' Exit Sub keeps normal completion out of the L0 handler, which is meant to be reached
        ' only through an error.
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Counts the rows of RaggruppaValuteConti for C_Conto, narrowed to C_Contatto when that is
    ''' set. The period and filter are those the view was last built with. Example: IDConto 10 has
    ''' IDContatto 5 in IdValuta 1 and 2, and IDContatto 6 in IdValuta 1. That gives 3 without
    ''' C_Contatto and 2 with C_Contatto = 5.
    ''' </summary>
    Public Function F_CountidContoValute(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Valuta As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double
        ' Any error here, including a view that does not exist, is skipped, and the result then
        ' stays 0.
        On Error Resume Next

        Dim RsFind As ADODB.Recordset
        ' Nothing for a Double is 0, so 0 is the result for every early exit and whenever no row
        ' matches.
        F_CountidContoValute = Nothing

        ' The guards return 0 when IsNt or IsDate rejects either date, before anything is opened.
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            ' COUNT(IdValuta) leaves out a view row whose IdValuta is NULL; such a row exists but
            ' adds nothing to the count.
            Ssql = "select count(IdValuta) as Con"
            Ssql = Ssql & " from RaggruppaValuteConti  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If

            ' Every row left by the WHERE has the same IDConto, so grouping on it yields at most
            ' one row. Its count is read below, and no matching rows means no row and a result of
            ' 0.
            Ssql = Ssql & " group by idConto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContoValute = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing

    End Function

    ''' <summary>
    ''' Same count as F_CountidContoValute, over RaggruppaProgettiConti: distinct
    ''' idProgettoRendiconto values per IDContatto for C_Conto. There is no error handler, so a
    ''' failing Open, for example before CreaViewConta has built the view, raises to the caller.
    ''' </summary>
    Public Function F_CountidContoProgetti(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_CountidContoProgetti = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function


        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            ' Example: one IDContatto with idProgettoRendiconto 4, 9 and NULL has three view rows
            ' but counts 2.
            Ssql = "select count(IdProgettoRendiconto) as Con"
            Ssql = Ssql & " from RaggruppaProgettiConti  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If

            Ssql = Ssql & " group by idConto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContoProgetti = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Counts RaggruppaBranchConti rows for C_Conto, optionally for one C_Contatto. If the views
    ''' were built with C_Sede set, the view holds only that idSedeCompetenza. The result is then
    ''' the number of IDContatto values of C_Conto with entries there, or 0/1 when C_Contatto is
    ''' given.
    ''' </summary>
    Public Function F_CountidContoComp(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Comp As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_CountidContoComp = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function
        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select count(IdSedeCompetenza) as Con"
            Ssql = Ssql & " from RaggruppaBranchConti  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If

            Ssql = Ssql & " group by idConto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContoComp = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Counts RaggruppaFieldConti rows for C_Conto, optionally for one C_Contatto. Unlike the other
    ''' IDConto counts it has no date guards, so it runs with any DataInizio and DataFine; the
    ''' period is whatever the view holds.
    ''' </summary>
    Public Function F_CountidContoAmm(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Comp As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_CountidContoAmm = Nothing

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select count(idsedeamm) as Con"
            Ssql = Ssql & " from RaggruppaFieldConti  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            Ssql = Ssql & " group by idConto"

            ' With no error handler, a failing Open raises to the caller.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContoAmm = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
    End Function

    ''' <summary>
    ''' Returns the lowest idProgettoRendiconto among partitadoppia entries of C_Conto, and of
    ''' C_Contatto if set, in the period. It reads the table rather than the views, so the C_Sede
    ''' filter from CreaViewConta does not apply. Example: entries with 7, 3 and NULL give 3; no
    ''' entries give 0.
    ''' </summary>
    Public Function F_MinProgettiIdConto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinProgettiIdConto = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            ' The column is aliased Con so the Order by and the Fields lookup below can both refer
            ' to it.
            Ssql = "select IdProgettoRendiconto as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            Ssql = Ssql & " and "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            ' Entries with a NULL project id are left out. Ascending order puts the smallest value
            ' first, and only that first row is read.
            Ssql = Ssql & " and IdProgettoRendiconto is not null"
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinProgettiIdConto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Lowest idSedeCompetenza among the period's entries of C_Conto, optionally for one
    ''' C_Contatto, read straight from partitadoppia.
    ''' </summary>
    Public Function F_MinCompidConto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Comp As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinCompidConto = Nothing

        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind

            Ssql = "select IdSedeCompetenza as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            Ssql = Ssql & " and "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            ' No IS NOT NULL test comes before the ordering. On SQL Server a NULL idSedeCompetenza
            ' sorts first and is the row read, and the result is then set only if IsNt lets the
            ' value through.
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinCompidConto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Lowest IdSedeAmm among the period's entries of C_Conto, optionally for one C_Contatto. NULL
    ''' values sort first as in F_MinCompidConto.
    ''' </summary>
    Public Function F_MinAmmidConto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Amm As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinAmmidConto = Nothing

        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind

            Ssql = "select IdSedeAmm as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            Ssql = Ssql & " AND "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinAmmidConto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Lowest IdValuta among the period's entries of C_Conto, optionally for one C_Contatto.
    ''' Example: entries in IdValuta 2, 2 and 1 give 1.
    ''' </summary>
    Public Function F_MinValuteidConto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Valuta As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinValuteidConto = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function
        '''' CONTI

        If IsNt(C_Conto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select IdValuta as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            Ssql = Ssql & " and "
            Ssql = Ssql & " ( idConto =" & C_Conto & " ) "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            Ssql = Ssql & " Order by  Con"

            ' Only the first row of the ascending order is read, so its value is the minimum. An
            ' empty result leaves 0.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinValuteidConto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Counts the distinct IdValuta values of C_Contatto in RaggruppaValuteContatti. Example:
    ''' entries of IDContatto 5 in IdValuta 1, 1 and 2 become view rows (5,1) and (5,2), so the
    ''' result is 2. Errors are skipped, as in F_CountidContoValute.
    ''' </summary>
    Public Function F_CountidContattoValute(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Valuta As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double
        On Error Resume Next

        Dim RsFind As ADODB.Recordset
        F_CountidContattoValute = Nothing

        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        '''' Contatto

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select count(IdValuta) as Con"
            Ssql = Ssql & " from RaggruppaValuteContatti  "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " where "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            ' With a C_Contatto filter there is at most one group. Without it there is one row per
            ' IDContatto and the first one returned is read; no ORDER BY fixes which.
            Ssql = Ssql & " group by idcontatto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContattoValute = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
    End Function

    ''' <summary>
    ''' Counts the distinct idProgettoRendiconto values of C_Contatto in RaggruppaProgettiContatti.
    ''' The guards and the unfiltered case are as in F_CountidContattoValute, but with no error
    ''' handler, so failures reach the caller.
    ''' </summary>
    Public Function F_CountidContattoProgetti(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_CountidContattoProgetti = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function


        '''' Contatto

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select count(IdProgettoRendiconto) as Con"
            Ssql = Ssql & " from RaggruppaProgettiContatti  "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " where "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If

            Ssql = Ssql & " group by idcontatto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContattoProgetti = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Counts the idSedeCompetenza values of C_Contatto in RaggruppaBranchContatti. When the views
    ''' were built with C_Sede set, that view has at most one row per IDContatto, so the result is 1
    ''' or 0.
    ''' </summary>
    Public Function F_CountidContattoComp(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Comp As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_CountidContattoComp = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function
        '''' CONTI

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select count(IdSedeCompetenza) as Con"
            Ssql = Ssql & " from RaggruppaBranchContatti  "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " where "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            Ssql = Ssql & " group by idcontatto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContattoComp = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Counts the distinct idSedeAmm values of C_Contatto in RaggruppaFieldContatti. Like
    ''' F_CountidContoAmm it skips the date guards, so only the ID check can end it early.
    ''' </summary>
    Public Function F_CountidContattoAmm(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Comp As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_CountidContattoAmm = Nothing

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select count(idsedeamm) as Con"
            Ssql = Ssql & " from RaggruppaFieldContatti  "
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " where "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            Ssql = Ssql & " group by idcontatto"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_CountidContattoAmm = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
    End Function


    ''' <summary>
    ''' Returns the lowest idProgettoRendiconto in the period for whichever of C_Contatto and
    ''' C_Conto are set. Each set ID adds its own AND condition, so with both set an entry must
    ''' match both. Example: C_Conto unset and C_Contatto = 5 searches every IDConto of IDContatto
    ''' 5.
    ''' </summary>
    Public Function F_MinProgettiIdContatto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinProgettiIdContatto = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select IdProgettoRendiconto as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            ' Entries with a NULL project id are left out, so the first row read is the lowest.
            Ssql = Ssql & " and IdProgettoRendiconto is not null"
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            ' The guard above ensures that at least one of these two ID conditions is added.
            If Not IsNt(C_Conto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idconto =" & C_Conto & " ) "
            End If
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinProgettiIdContatto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Returns the lowest idSedeCompetenza in the period for whichever of C_Contatto and C_Conto
    ''' are set, leaving out the value 1.
    ''' </summary>
    Public Function F_MinCompidContatto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Comp As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinCompidContatto = Nothing

        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind

            Ssql = "select IdSedeCompetenza as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            ' The NOT test also drops entries whose idSedeCompetenza is NULL, because NULL = 1 is
            ' unknown and so is its negation. The first row read is therefore a non-NULL value
            ' other than 1. Example: values 1, 4 and 2 give 2.
            Ssql = Ssql & " and not idsedecompetenza = 1"
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            If Not IsNt(C_Conto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idconto =" & C_Conto & " ) "
            End If
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinCompidContatto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Returns the lowest IdSedeAmm in the period for whichever of C_Contatto and C_Conto are set,
    ''' without the exclusions of the two functions above. A NULL IdSedeAmm therefore sorts first on
    ''' SQL Server.
    ''' </summary>
    Public Function F_MinAmmidContatto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Amm As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinAmmidContatto = Nothing

        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind

            Ssql = "select IdSedeAmm as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            If Not IsNt(C_Conto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idconto =" & C_Conto & " ) "
            End If
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinAmmidContatto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function

    ''' <summary>
    ''' Returns the lowest IdValuta in the period for whichever of C_Contatto and C_Conto are set.
    ''' No NULL filter is added, so a NULL IdValuta is the first row read when one exists.
    ''' </summary>
    Public Function F_MinValuteidContatto(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Valuta As Double, ByRef C_Conto As Double, ByRef C_Contatto As Double) As Double

        Dim RsFind As ADODB.Recordset
        F_MinValuteidContatto = Nothing
        If IsNt(DataInizio) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If IsNt(DataFine) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function
        If IsNt(C_Conto) And IsNt(C_Contatto) Then Exit Function

        RsFind = New ADODB.Recordset
        With RsFind
            Ssql = "select IdValuta as Con"
            Ssql = Ssql & " from partitadoppia  "
            Ssql = Ssql & " where "
            Ssql = Ssql & " datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            If Not IsNt(C_Contatto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idcontatto =" & C_Contatto & " ) "
            End If
            If Not IsNt(C_Conto) Then
                Ssql = Ssql & " and "
                Ssql = Ssql & " ( idconto =" & C_Conto & " ) "
            End If
            ' Ascending order on the alias puts the smallest IdValuta first, and only that row is
            ' read.
            Ssql = Ssql & " Order by  Con"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("con").Value) Then
                    F_MinValuteidContatto = .Fields("con").Value
                End If
            End If

            .Close()
        End With
        RsFind = Nothing
L0:
    End Function


End Module
