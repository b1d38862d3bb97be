' Fills the per-workstation TmpChiusura table, one row per project, with cash-fund balances,
' income, charges, remittances and budget figures summed from the partitadoppia ledger for a
' reporting period. A single procedure issues a fixed sequence of correlated UPDATE statements,
' each setting one column from a SUM subquery matched to the row's IDProgetto. The shared sql
' string is rebuilt from scratch before every statement. The Anno test decides how the opening and
' prior-year fund columns are filled, and the period columns are then recomputed between DataIn
' and DataFin in both cases. Some statements overwrite a column set earlier, so their order
' decides the final values.
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Each UPDATE without a WHERE clause rewrites every row of the table. SUM over no matching
    ''' ledger rows yields NULL, so a project with no movements gets NULL rather than 0 in that
    ''' column. DataEs, DataIn and DataFin only enter the SQL through StringaData,
    ''' MaggioreStringaData and MinoreStringaData. Anno is used only to compare against the year of
    ''' F_DataEsercizio.
    ''' </summary>
    Public Sub CaricaProjPropri(ByVal Anno As Long, ByVal DataFin As Date, ByVal DataEs As Date, ByVal DataIn As Date)


        ' A failing statement shows its message, and Resume Next then continues with the following
        ' line. The later updates still run, and the columns they set can end up mixing fresh and
        ' stale values.
        On Error GoTo ERR_CaricaProjPropri

        ' When Anno differs from the year of F_DataEsercizio, the four statements below fill the
        ' prior-year columns and FondoIniziale, using DataEs as the start date. The other branch
        ' fills FondoIniziale and FondoInizialeAP from DataIn instead.
        If Not Anno = Year(F_DataEsercizio) Then
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbCrLf & " FondoInizialeAP="

            ' Net fund at DataEs: withdrawals minus deposits on the F_DebitiSad and F_CreditiSad
            ' accounts, counting only rows dated exactly DataEs. The row must belong to a
            ' transaction that also has a row on the opening account.
            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia "
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & " AND ("
            sql = sql & vbCrLf & " datatransazione ="
            sql = sql & StringaData(DataEs)
            sql = sql & vbCrLf & " )"
            ' A transaction is identified by NumeroTransazione together with idsede. The EXISTS
            ' test therefore looks for a sibling row with the same pair, not just the same number.
            sql = sql & vbCrLf & " and  ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & "  AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)


            ' Prior-year increments: withdrawals on the two fund accounts from DataEs up to the
            ' bound MaggioreStringaData builds from DataIn. BETWEEN includes both ends.
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbCrLf & " FondoIncrementiAP="

            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi ) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia "
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "              AND (datatransazione between"
            sql = sql & StringaData(DataEs)
            sql = sql & vbCrLf & " and"
            sql = sql & MaggioreStringaData(DataIn)
            sql = sql & vbCrLf & " )"
            ' The NOT EXISTS drops whole opening transactions, so amounts already counted in
            ' FondoInizialeAP are not counted again here.
            sql = sql & vbCrLf & " and NOT ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
            sql = sql & vbCrLf & " and (b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & "  AND (IDConto = " & F_DebitiSad() & " or idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)


            ' Prior-year decrements: the deposits counterpart of FondoIncrementiAP, with the same
            ' date range and the same exclusion of opening transactions.
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbCrLf & " FondoDecrementiAP="

            sql = sql & vbCrLf & " (SELECT    SUM(Eurodepositi ) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia "
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "               AND (datatransazione between"
            sql = sql & StringaData(DataEs)
            sql = sql & vbCrLf & " and"
            sql = sql & MaggioreStringaData(DataIn)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and NOT ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"


            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & "  AND (IDConto = " & F_DebitiSad() & " or idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)


            ' Opening fund for the requested year: the net of every row on the two fund accounts
            ' over the same DataEs range, with opening transactions included. If the only opening
            ' transaction is on DataEs, with a net of 1000, and other rows add withdrawals 300 and
            ' deposits 100, the result is 1000 + 300 - 100 = 1200.
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbCrLf & " FondoIniziale="

            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "              AND (p.datatransazione between"
            sql = sql & StringaData(DataEs)
            sql = sql & vbCrLf & " and"
            sql = sql & MaggioreStringaData(DataIn)
            sql = sql & vbCrLf & " )"
            ' Unlike the statements above, this one applies no opening-account test, so every
            ' movement on either fund account in the range is summed.
            sql = sql & vbCrLf & "  AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)

        Else

            '' RIPORTO GLI ULTIMI MOVIMENTI FONDO CASSA NELL'ANNO IN ESAME
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            ' Same-year case: the opening fund comes from opening transactions dated exactly
            ' DataIn. The trailing WHERE restricts this assignment to rows with idareabil = 1, and
            ' other rows keep whatever FondoIniziale they already held.
            sql = sql & vbCrLf & " FondoIniziale="

            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia "
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & " AND ("
            sql = sql & vbCrLf & " datatransazione ="
            sql = sql & StringaData(DataIn)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and  ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & "  AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " where TmpChiusura" & NomePc & ".idareabil = 1"
            EseguiSqlComm(sql)

            ' The same opening sum is written to FondoInizialeAP, but with no WHERE clause, so
            ' every row gets it, including rows whose FondoIniziale was not touched.
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbCrLf & " FondoInizialeAP="

            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia "
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & " AND ("
            sql = sql & vbCrLf & " datatransazione ="
            sql = sql & StringaData(DataIn)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and  ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & "  AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)

        End If

        '' INSERISCE I SALDI FINALI NEL FONDO CASSA FINALE
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Closing fund: net withdrawals minus deposits on the two fund accounts from DataIn to
        ' DataFin inclusive. Opening and proceeds transactions are included, so it also carries
        ' the opening amount posted in the range.
        sql = sql & vbCrLf & " SaldoFondo="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi-Eurodepositi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia "
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "              AND (datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " )"

        '' SIANO NEI DUE CONTI 
        sql = sql & vbCrLf & " AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"

        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)


        '' RIPORTA SEMPRE I PRELIEVI DEL PRIMISSIMO GIORNO CHE NON SONO STATI SPESI IL PRIMITT PERIODO IN QUESTI INCREMENTO
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Period increments: withdrawals on the fund accounts in the range. Transactions with a
        ' row on either the opening account or the proceeds account are excluded, which keeps
        ' opening amounts and proceeds postings out of this figure.
        sql = sql & vbCrLf & " FondoIncrementi="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia "
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "              AND (datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
        sql = sql & vbCrLf & " and NOT ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        ' Only this pair, FondoIncrementi and FondoDecrementi, also excludes the proceeds account.
        ' The same-year FondoIncrementiAP and FondoDecrementiAP further down exclude only the
        ' opening account.
        sql = sql & vbCrLf & " or b.idconto = " & Id_ContoProventi()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' This runs through cn.Execute directly rather than EseguiSqlComm. It turns a NULL
        ' CreditoProgetti into 0 and leaves existing values unchanged.
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")

        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Period decrements: deposits on the two fund accounts from DataIn to DataFin, with the
        ' same opening and proceeds exclusion as FondoIncrementi.
        sql = sql & vbCrLf & " FondoDecrementi="

        sql = sql & vbCrLf & " (SELECT    SUM(Eurodepositi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia "
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & "  AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
        sql = sql & vbCrLf & " and NOT ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"


        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_ContoProventi()
        sql = sql & vbCrLf & ")))  "

        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)


        '' CARICA I FONDI CHIUSURA SU FONDO INCREMENTI  P ER SPESE  MA NON ANCORA CHIUSE SPESE
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' This overwrites the FondoIncrementi just computed, but only for rows with idareabil = 4,
        ' so it must stay after the general statement. The new value is the net of opening
        ' transactions in the range on accounts in mastro 2, group A.VII or A.VIII.
        sql = sql & vbCrLf & " FondoIncrementi="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
        ' The join to conti is needed only for the idmastro and idgruppi test. The fund accounts
        ' are not filtered here.
        sql = sql & vbCrLf & "               FROM          partitadoppia inner join conti on conti.idconto = partitadoppia.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " and  ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & "  AND (conti.idmastro=2 and (conti.idgruppi= 'A.VII' or conti.idgruppi= 'A.VIII'))"

        sql = sql & vbCrLf & ") "

        ' Without this WHERE, every row would get the area-4 figure in place of its own
        ' increments.
        sql = sql & vbCrLf & " where TmpChiusura" & NomePc & ".idareabil = 4"
        EseguiSqlComm(sql)

        ' This runs only when Anno is the year of F_DataEsercizio, so the previous-year values
        ' set in the other branch are kept. FondoDecrementiAP below is handled the same way.
        If Anno = Year(F_DataEsercizio) Then
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        sql = sql & vbCrLf & " FondoIncrementiAP="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia "
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "              AND (datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " )"
        ' These use the DataIn to DataFin range, not DataEs, so the prior-year columns for the
        ' current year mirror the period increments and decrements. Proceeds transactions are
        ' still counted here.
        sql = sql & vbCrLf & " AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
        sql = sql & vbCrLf & " and NOT ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        sql = sql & vbCrLf & " FondoDecrementiAP="

        sql = sql & vbCrLf & " (SELECT    SUM(Eurodepositi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia "
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  AND (partitadoppia.IDConto = " & F_DebitiSad() & " or partitadoppia.idconto = " & F_CreditiSad() & ")"
        sql = sql & vbCrLf & " and NOT ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)
        End If


        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Income: net withdrawals minus deposits on mastro 1 accounts whose idgruppi starts with
        ' 'A.1', within the period, excluding rows posted on the proceeds account.
        sql = sql & vbCrLf & " ricavi="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & " and ("
        ' LIKE 'A.1%' matches any group beginning with those characters. 'A.12' therefore counts
        ' here, while 'A.2' falls to RicaviAltri.
        sql = sql & vbCrLf & "       (conti.idmastro = 1 and idgruppi like 'A.1%') "
        sql = sql & vbCrLf & " AND NOT  (P.IdConto = " & Id_ContoProventi() & ")"

        sql = sql & vbCrLf & " AND (p.datatransazione between " & StringaData(DataIn) & "  and " & StringaData(DataFin) & ")"
        sql = sql & vbCrLf & ")) "
        EseguiSqlComm(sql)

        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Other income: the remaining mastro 1 accounts, meaning every group not matching 'A.1%'.
        ' Together with ricavi it covers mastro 1 without overlap, and both exclude the proceeds
        ' account.
        sql = sql & vbCrLf & " RicaviAltri="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND     (conti.idmastro = 1 ) "
        sql = sql & vbCrLf & "               and  NOT (conti.idmastro = 1 and idgruppi like 'A.1%')"
        sql = sql & vbCrLf & " AND NOT  (P.IdConto = " & Id_ContoProventi() & ")"
        sql = sql & vbCrLf & "               AND (p.datatransazione between " & StringaData(DataIn) & " and " & StringaData(DataFin) & "  )"
        sql = sql & vbCrLf & ")  "
        EseguiSqlComm(sql)


        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Charges: mastro 4 accounts, with the sign reversed to deposits minus withdrawals, so
        ' costs come out positive. The example is deposits 500 and withdrawals 50, which give 450.
        sql = sql & vbCrLf & " Oneri="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        ' This matches the ledger row's idprogetto, whereas most other statements match
        ' idprogettorendiconto. The two columns can pick different rows for the same project.
        sql = sql & vbCrLf & "               (P.idprogetto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND     (conti.idmastro = 4 ) "
        sql = sql & vbCrLf & "               AND     (p.datatransazione between"
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & "                       and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & "                    )"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)


        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Charges booked to this project's rendiconto on mastro 4 accounts that belong to a
        ' different project, since the account's own idprogetto must differ.
        sql = sql & vbCrLf & " OneriOng="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "                (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND not (conti.idprogetto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (conti.idmastro = 4) "
        ' Rows posted directly on the F_IdContoTransitorioE account are dropped. Other rows of the
        ' same transaction still count.
        sql = sql & vbCrLf & "               AND not (P.idconto = " & F_IdContoTransitorioE() & ") "
        sql = sql & vbCrLf & "               AND     (p.datatransazione between "
        sql = sql & StringaData(DataIn)
        sql = sql & vbCrLf & "                       and"
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & "                    )"
        sql = sql & vbCrLf & ")  "

        EseguiSqlComm(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Remittances: deposits minus withdrawals on the F_ContoInvii account in the period.
        ' Transactions that also touch F_IdContoTransitorioE are excluded entirely, in contrast to
        ' OneriOng, which drops only the matching row.
        sql = sql & vbCrLf & " Invii="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (P.idconto = " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & "               AND (p.datatransazione between " & StringaData(DataIn) & " and " & StringaData(DataFin) & "  )"

        sql = sql & vbCrLf & " and  ( NOT EXISTS"
        sql = sql & vbCrLf & "               (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "                WHERE"
        sql = sql & vbCrLf & "               (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "               and B.idsede = P.idsede)"

        sql = sql & vbCrLf & "               and ("
        sql = sql & vbCrLf & "               b.idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & "              )))  "

        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)


        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Budget reads conti, not the ledger: it sums FirstBudget + Revisions over every account
        ' tied to the project.
        sql = sql & vbCrLf & " Budget="

        sql = sql & vbCrLf & " (SELECT    SUM("
        ' An account where either term is NULL yields NULL for that addition, and SUM skips that
        ' account.
        sql = sql & vbCrLf & " FirstBudget+ Revisions "
        sql = sql & vbCrLf & " ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          Conti"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (Conti.IDProgetto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Spent budget: mastro 4 charges matched on idprogetto, with the sign reversed like Oneri.
        ' There is no start date, so the figure is cumulative up to the bound built from DataFin.
        sql = sql & vbCrLf & " BudgetSpeso="

        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogetto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (conti.idmastro = 4) "
        sql = sql & vbCrLf & "               AND     (p.datatransazione <"
        sql = sql & MinoreStringaData(DataFin)
        sql = sql & vbCrLf & "                    )"
        ' Transactions that include a row on the Id_contoChiusuraE account are left out of the
        ' spent total.
        sql = sql & vbCrLf & " and  ( NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' This keeps normal completion from falling into the error handler below.
        Exit Sub

ERR_CaricaProjPropri:
        MsgBox(Err.Description)
        ' Execution resumes at the statement after the one that failed.
        Resume Next
    End Sub
End Module
