' Fills three credit columns of the per-machine table TmpChiusura&NomePc, one row per project, by
' summing double-entry rows of partitadoppia whose idprogettorendiconto matches the row's
' IDProgetto. CreditoProgetti is the opening amount on the completed-projects credit account,
' counting only transactions that also post to the opening account Id_contoApertura.
' CreditoVariazioni is the later movement on that same account within DataIn..DataFin.
' CreditoRicevuti sums six contribution and income accounts over the same period. Each column is
' reset from null to 0 around its update, so callers reading the table find numbers rather than
' nulls.
Partial Module StampeBilanci1_14
    Public Sub CaricaProjCofin(ByVal Anno As Long, ByVal DataFin As Date, ByVal DataEs As Date, ByVal DataIn As Date)
        ' Any failing statement shows its message and then continues with the next one, so later
        ' columns are still computed after an earlier update fails.
        On Error GoTo errlabel
        ' Normalises nulls before computing, so rows the updates below leave untouched still hold
        ' 0.
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoVariazioni=0 where CreditoVariazioni is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoRicevuti=0 where CreditoRicevuti is null ")
        ' Chooses how the opening amount is found. For a year other than the current fiscal year,
        ' it takes opening entries dated anywhere in the previous year (Anno 2024 reads 2023). For
        ' the current year, it takes only entries dated exactly DataIn.
        If Anno <> F_DataEsercizio.Year Then

            cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")

            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbNewLine & " CreditoProgetti="
            sql = sql & vbNewLine & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
            sql = sql & vbNewLine & "               FROM          partitadoppia "
            sql = sql & vbNewLine & "               WHERE      "
            ' Correlates the subquery with the outer row, so each project sums only its own
            ' entries.
            sql = sql & vbNewLine & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbNewLine & "              AND (Year(datatransazione) =" & Anno - 1 & " )"
            ' A row counts only if some row of the same transaction (same NumeroTransazione and
            ' idsede) posts to the opening account, which marks the whole transaction as an
            ' opening entry.
            sql = sql & vbNewLine & " and  ( EXISTS"
            sql = sql & vbNewLine & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbNewLine & "  WHERE"
            sql = sql & vbNewLine & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbNewLine & " and B.idsede = Partitadoppia.idsede)"
            sql = sql & vbNewLine & " and ("
            sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura
            sql = sql & vbNewLine & ")))  "
            sql = sql & vbNewLine & "  AND (partitadoppia.IDConto = " & F_ContoCreditiProgettiRealizzati & " )"
            sql = sql & vbNewLine & ") "
            ' This branch has no outer WHERE, so every row is overwritten. A project with no
            ' matching entries gets null from the empty SUM.
            Call EseguiSqlComm(sql)


            ' Turns the nulls left by empty sums back into 0.
            cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")

        Else

            cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")

            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbNewLine & " CreditoProgetti="
            sql = sql & vbNewLine & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
            sql = sql & vbNewLine & "               FROM          partitadoppia "
            sql = sql & vbNewLine & "               WHERE      "
            sql = sql & vbNewLine & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbNewLine & " AND ("
            sql = sql & vbNewLine & " datatransazione =" & StringaData(DataIn)
            sql = sql & vbNewLine & " )"
            sql = sql & vbNewLine & " and  ( EXISTS"
            sql = sql & vbNewLine & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbNewLine & "  WHERE"
            sql = sql & vbNewLine & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbNewLine & " and B.idsede = Partitadoppia.idsede)"
            sql = sql & vbNewLine & " and ("
            sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura
            sql = sql & vbNewLine & ")))  "
            sql = sql & vbNewLine & "  AND (partitadoppia.IDConto = " & F_ContoCreditiProgettiRealizzati & " )"
            sql = sql & vbNewLine & ") "
            ' Only rows with idareabil = 1 are updated in the current-year branch. Other rows keep
            ' the 0 set just above.
            sql = sql & vbNewLine & " where TmpChiusura" & NomePc & ".idareabil = 1"
            Call EseguiSqlComm(sql)

            cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")

        End If
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoVariazioni=0 where CreditoVariazioni is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoRicevuti=0 where CreditoRicevuti is null ")
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        sql = sql & vbNewLine & " CreditoVariazioni="
        sql = sql & vbNewLine & " (SELECT    SUM(Eurodepositi - EuroPrelievi ) AS Fondo"
        sql = sql & vbNewLine & "               FROM          partitadoppia "
        sql = sql & vbNewLine & "               WHERE      "
        sql = sql & vbNewLine & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        ' BETWEEN includes both DataIn and DataFin. The NOT EXISTS below drops opening entries
        ' dated DataIn, so they are not counted in both CreditoProgetti and CreditoVariazioni.
        sql = sql & vbNewLine & "              AND (datatransazione between" & StringaData(DataIn) & vbNewLine & " and" & StringaData(DataFin)
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & "  AND (partitadoppia.IDConto = " & F_ContoCreditiProgettiRealizzati & " )"
        sql = sql & vbNewLine & " and NOT ( EXISTS"
        sql = sql & vbNewLine & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbNewLine & "  WHERE"
        sql = sql & vbNewLine & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbNewLine & " and B.idsede = Partitadoppia.idsede)"
        sql = sql & vbNewLine & " and ("
        sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura
        sql = sql & vbNewLine & ")))  "
        sql = sql & vbNewLine & ") "
        Call EseguiSqlComm(sql)

        'CreditoRicevuti
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        sql = sql & vbNewLine & " CreditoRicevuti="
        ' Withdrawals minus deposits, the reverse sign of the other two sums. Amounts posted as
        ' withdrawals on these accounts therefore come out positive. Opening entries are not
        ' excluded here.
        sql = sql & vbNewLine & " (SELECT    SUM(EuroPrelievi  - Eurodepositi ) AS Fondo"
        sql = sql & vbNewLine & "               FROM          partitadoppia "
        sql = sql & vbNewLine & "               WHERE      "
        sql = sql & vbNewLine & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbNewLine & "              AND (datatransazione between" & StringaData(DataIn) & vbNewLine & " and" & StringaData(DataFin)
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & "  AND ("
        sql = sql & vbNewLine & "  (partitadoppia.IDConto = " & Id_PatrApportoPrivati & " )"
        sql = sql & vbNewLine & " OR  (partitadoppia.IDConto = " & Id_PatrApportoTerzi & " )"
        sql = sql & vbNewLine & " OR  (partitadoppia.IDConto = " & Id_PatrApportoONG & " )"
        sql = sql & vbNewLine & " OR  (partitadoppia.IDConto = " & Id_PatrApportoDonor & " )"
        sql = sql & vbNewLine & " OR  (partitadoppia.IDConto = " & F_AvereIntroitiDonor & " )"
        sql = sql & vbNewLine & " OR  (partitadoppia.IDConto = " & F_AvereIntroitiLocoDonor & " )"
        sql = sql & vbNewLine & "  )"
        sql = sql & vbNewLine & ") "
        Call EseguiSqlComm(sql)
        ' Empty sums from the two period updates leave nulls, which are reset to 0 here.
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoVariazioni=0 where CreditoVariazioni is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoRicevuti=0 where CreditoRicevuti is null ")

        ' Stops the normal path before it falls into the error handler.
        Exit Sub

errlabel:
        ' Only the error text is shown, without which statement raised it, before execution
        ' resumes.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
