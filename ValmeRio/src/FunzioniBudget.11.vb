' Builds, for the current project Id_Progetto and a date period, a set of database views that each
' return one net total of DareRendiconto minus AvereRendiconto over the ledger table named by
' NomeContabilità. Each view name is suffixed with NomePc, and each view is rebuilt by first
' dropping it with errors ignored and then running a CREATE VIEW text assembled in the shared
' variable sql on the connection cn. The filters depend on shared state: DataRep picks the date
' column, and S_Unione with Stringa_UnioneP widens the project condition. Some views take their
' FROM/WHERE text from StringaPagatoLocoSal, StringaFornitoriLoco, StringaAltriLoco or
' StringaFornitoriLocoSede, so only their SELECT list is built here.
Imports ADODB
Partial Module FunzioniBudget
    ''' <summary>
    ''' Recreates five views for the whole project: VediLoco (rows with loco = 1), VediNonLoco (loco
    ''' = 0), and VediCashLoco, VediFornitoriLoco and VediAltriLoco, whose filters come from the
    ''' helper string functions. It returns nothing; callers read the views afterwards. With no
    ''' project id it exits before touching any view.
    ''' </summary>
    Public Sub VediSpesoLoco(ByRef DataInizio As Date, ByRef DataFine As Date)

        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub
        ' The DROP fails when the view does not exist yet, as on the first run for a given NomePc,
        ' so errors are ignored here.
        On Error Resume Next
        sql = "drop view VediLoco" & NomePc
        EseguiSqlComm(sql)
        ' Falls back to the table Partitadoppia when no ledger table name is set; every FROM below
        ' uses this value.
        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        ' From here any error jumps to L0, which shows the message and resumes at the next
        ' statement, so one failed CREATE does not stop the remaining views from being built.
        On Error GoTo L0
        sql = " CREATE VIEW [VediLoco" & NomePc & "] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' The period bounds are also returned as constant columns, so a reader of the view can
        ' tell which interval the total covers.
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        ' Net amount as debit minus credit, rounded to two decimals. For example, rows with Dare
        ' 100/Avere 0 and Dare 0/Avere 30 give 70.00. With no matching rows SUM yields NULL, not
        ' 0.
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & vbCrLf & " from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " " & " where "
        sql = sql & vbCrLf & " (P.loco = 1) "
        sql = sql & vbCrLf & " and "
        ' DataRep chooses whether the period is matched on DataReport or on datatransazione;
        ' BETWEEN includes both end dates.
        If DataRep = True Then
            sql = sql & vbCrLf & " ( P.DataReport"
        Else
            sql = sql & vbCrLf & " ( P.datatransazione "
        End If
        sql = sql & vbCrLf & " Between "
        sql = sql & vbCrLf & StringaData(DataInizio)
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " AND "

        sql = sql & vbCrLf & " (P.IdProgetto=" & Id_Progetto
        ' The extra text is appended before the closing parenthesis, so it joins the same group as
        ' the IdProgetto test. Its references to Partitadoppia are rewritten to the alias P so
        ' they point at this query's row.
        If S_Unione = True Then
            sql = sql & Replace(Stringa_UnioneP, "Partitadoppia", "P")
        End If
        sql = sql & vbCrLf & " ) "
        ' Drops every row whose transaction (same NumeroTransazione and idsede) has any line on
        ' the opening or either closing account. For example, if transaction 15 at sede 2 has one
        ' line on the opening account, all of its lines are left out, not just that one.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & ")"
        On Error GoTo L0
        ' Runs on cn directly, while the drops above use EseguiSqlComm; both run under the error
        ' mode set just before them.
        cn.Execute(sql)
        On Error Resume Next
        sql = "drop view VediNonLoco" & NomePc
        cn.Execute(sql)
        ' Same query as VediLoco except for the loco = 0 test; the total column keeps the name
        ' PagatoLoco, so both views are read by the same column name.
        sql = " CREATE VIEW [VediNonLoco" & NomePc & "] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & vbCrLf & " from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " " & " where "
        sql = sql & vbCrLf & " (P.loco = 0) "
        sql = sql & vbCrLf & " and "
        If DataRep = True Then
            sql = sql & vbCrLf & " ( P.DataReport"
        Else
            sql = sql & vbCrLf & " ( P.datatransazione "
        End If
        sql = sql & vbCrLf & " Between "
        sql = sql & vbCrLf & StringaData(DataInizio)
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " AND "

        sql = sql & vbCrLf & " (P.IdProgetto=" & Id_Progetto
        If S_Unione = True Then
            sql = sql & Replace(Stringa_UnioneP, "Partitadoppia", "P")
        End If
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & ")"
        On Error GoTo L0
        cn.Execute(sql)

        On Error Resume Next
        sql = "drop view VediCashLoco" & NomePc
        EseguiSqlComm(sql)
        ' Unlike the two views above, this text has no outer parentheses, and everything after the
        ' SELECT list comes from StringaPagatoLocoSal, which receives the same period.
        sql = " CREATE VIEW [VediCashLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto- AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaPagatoLocoSal(DataInizio, DataFine)
        On Error GoTo L0
        cn.Execute(sql)
        On Error Resume Next
        sql = "drop view VediFornitoriLoco" & NomePc
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [VediFornitoriLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaFornitoriLoco(DataInizio, DataFine)
        On Error GoTo L0
        cn.Execute(sql)
        On Error Resume Next
        sql = "drop view VediAltriLoco" & NomePc
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [VediAltriLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaAltriLoco(DataInizio, DataFine)
        On Error GoTo L0
        cn.Execute(sql)
        On Error Resume Next
        ' Exits before L0, so the handler runs only when an error has actually been raised.
        Exit Sub

L0:
        ' Shows the error and resumes at the statement after the one that failed, so the rest of
        ' the method keeps running.
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Sede variant: builds VediLoco and VediNonLoco limited to rows whose IdSedeCompetenza equals
    ''' C_Sede, with no IdProgetto or Stringa_UnioneP condition, then rebuilds VediFornitoriLoco
    ''' through StringaFornitoriLocoSede. Id_Progetto is still required to be set, or nothing
    ''' happens.
    ''' </summary>
    Public Sub VediSpesoLocoSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double)

        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub
        On Error Resume Next
        sql = "drop view VediLoco" & NomePc
        EseguiSqlComm(sql)
        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        On Error GoTo L0
        sql = " CREATE VIEW [VediLoco" & NomePc & "] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & vbCrLf & " from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " " & " where "
        If DataRep = True Then
            sql = sql & vbCrLf & " ( P.DataReport"
        Else
            sql = sql & vbCrLf & " ( P.datatransazione "
        End If
        sql = sql & vbCrLf & " Between "
        sql = sql & vbCrLf & StringaData(DataInizio)
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " AND "

        ' C_Sede is concatenated as a number with VB's default conversion; a whole value such as 3
        ' becomes "3" in the SQL.
        sql = sql & vbCrLf & " (P.IdSedeCompetenza=" & C_Sede & " ) "
        sql = sql & vbCrLf & " and "

        ' Here the loco test comes after the date and sede tests; the conditions are the same as
        ' in the project version apart from the sede filter.
        sql = sql & vbCrLf & " (P.loco = 1) "
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & ")"
        On Error GoTo L0
        cn.Execute(sql)
        On Error Resume Next
        sql = "drop view VediNonLoco" & NomePc
        cn.Execute(sql)
        sql = " CREATE VIEW [VediNonLoco" & NomePc & "] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & vbCrLf & " from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " " & " where "
        If DataRep = True Then
            sql = sql & vbCrLf & " ( P.DataReport"
        Else
            sql = sql & vbCrLf & " ( P.datatransazione "
        End If
        sql = sql & vbCrLf & " Between "
        sql = sql & vbCrLf & StringaData(DataInizio)
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " AND "

        sql = sql & vbCrLf & " (P.IdSedeCompetenza=" & C_Sede & " ) "
        sql = sql & vbCrLf & " and "

        sql = sql & vbCrLf & " (P.loco = 0) "
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & ")"
        On Error GoTo L0
        cn.Execute(sql)

        On Error Resume Next
        ' VediCashLoco is only dropped in this method, so after it runs no view of that name
        ' remains from an earlier call.
        sql = "drop view VediCashLoco" & NomePc
        EseguiSqlComm(sql)
        On Error Resume Next
        sql = "drop view VediFornitoriLoco" & NomePc
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [VediFornitoriLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        ' The sede is passed on to the helper so the supplier view is filtered the same way as the
        ' two views above.
        sql = sql & StringaFornitoriLocoSede(DataInizio, DataFine, C_Sede)
        On Error GoTo L0
        cn.Execute(sql)
        On Error Resume Next
        Exit Sub

L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Recreates only VediLocoSal, using the same SELECT list and StringaPagatoLocoSal text as
    ''' VediCashLoco in VediSpesoLoco.
    ''' </summary>
    Public Sub VediOneriPagatiLoco(ByRef DataInizio As Date, ByRef DataFine As Date)

        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub
        On Error Resume Next
        sql = "drop view VediLocoSal" & NomePc
        cn.Execute(sql)
        ' The error trap is set before the table-name fallback and the CREATE, so a failure in
        ' either goes to L0.
        On Error GoTo L0
        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        sql = " CREATE VIEW [VediLocoSal" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaPagatoLocoSal(DataInizio, DataFine)
        cn.Execute(sql)
        Exit Sub

L0:
        ' Unlike the other handlers, this one shows no message: a failed CREATE is skipped
        ' silently and the method ends at Exit Sub.
        Resume Next
    End Sub



End Module
