' Recomputes the actual-spend columns of PrevisionaleAnno from the ledger table named by
' NomeContabilità, then rolls them into the forecast columns, for one proposal or, for most steps,
' for every row when the id is not set. One routine runs fixed stages over the shared connection
' cn and the shared sql string. It zeroes the spend columns, then fills them for resources 1, 2
' and 3 from summed DareRendiconto - AvereRendiconto and prunes all-zero rows. It then subtracts
' the higher resources from resource 1, copies spend into Mese1..Mese12 and Precedente, and
' derives Successivo from Budget. Each stage relies on the previous one having turned NULL sums
' into 0, and under the L1 handler a failing statement is logged and skipped.
Imports ADODB


Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_Progetto is the IdProposta matched by the guarded WHERE clauses. When IsNt reports it
    ''' unset, those updates drop the filter and touch all rows, while the three deletes always
    ''' compare against it directly.
    ''' </summary>
    Public Sub Update_SpesoPrev(ByVal C_Progetto As Double)
        ' The year of this date separates past years, whose monthly forecasts are overwritten from
        ' actuals, from later years, which keep their entered figures.
        Dim DataBilancio As Date
        ' Result of F_EsistePrev for the balance year. When False and a proposal id is given,
        ' every row of the proposal takes its Mese and Precedente columns from actuals regardless
        ' of year.
        Dim EsistePrev As Boolean

        ' Defaults the ledger table name that is spliced into every FROM clause below. The
        ' assignment is made to the shared variable, so it remains set after this routine returns.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' Spese comprese costo del personale
        ' vuota tutte le colonne spese ANNO
        On Error GoTo L1

        ' The first pass clears Spese1..Spese12 so that months with no ledger movement cannot keep
        ' totals from an earlier run.
        For i = 1 To 12
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 "
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
            End If
            ' sql is rebuilt from scratch for each statement, so after a failure it holds exactly
            ' the text that the L1 handler logs.
            cn.Execute(sql)
        Next
        ' SpeseD is only ever set to 0 in this routine and is never filled from the ledger, but it
        ' still takes part in the all-zero delete tests.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET " & "SpeseD" & " = 0 "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' SpeseP holds the total of all years before Anno. It is cleared here and recomputed per
        ' resource below.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET " & "SpeseP" & " = 0 "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' MIGLIORIE DI VELOCITA'
        ' SI OTTENGONO SPESE DI PREVISIONE DALLA CONTABILITA
        ' SOMMANDO FICTITIVAMENTE IL 12° ANNO DI SPESE PRECEDENTI
        'Spese12 diventa Previsto Annuale
        ' Spese1..Spese11 diventano monte mesi



        ' su anno bilancio
        ' spesa
        For i = 1 To 11
            ' Resource 1, months 1 to 11 of the row's own year: sums DareRendiconto -
            ' AvereRendiconto for the same account and for IdSedeAmm equal to the row's
            ' idsedecompetenza. December is handled separately because it must exclude year-end
            ' entries.
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP"
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND (IdSedeAmm=PrevisionaleAnno.idsedecompetenza) "
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            ' The month number i is concatenated as a literal and compared with
            ' MONTH(DataTransazione).
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            sql = sql & vbCrLf & " )"
            ' Only idrisorsa = 1 rows are filled here, so rows for other resources keep the zeros
            ' written above.
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)

            ' SUM over no matching ledger rows yields NULL, so this step resets it to 0. Otherwise
            ' the later subtraction and the Successivo sum would propagate NULL.
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next

        On Error GoTo L0
L0:
        '  12° mese anno in corso e precedenti Entro 31/12
        ' anno corso
        sql = "UPDATE PrevisionaleAnno"
        ' December is summed like the other months but skips every ledger row whose transaction
        ' (same NumeroTransazione and idsede) also posts to the opening account or to either
        ' closing account. Opening and closing entries therefore do not count as spend.
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (IdSedeAmm=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "  AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and"
        sql = sql & " B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        ' Id_contoApertura, Id_contoChiusuraP and Id_contoChiusuraE are called while the string is
        ' built, and their results are embedded as literals.
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        ' These parentheses close, in order, the OR group, the B subquery, the parenthesised NOT
        ' EXISTS and the scalar subquery. The outer WHERE then limits the update to resource 1.
        sql = sql & vbCrLf & " ))))  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 1"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET Spese12 = 0 where Spese12 IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' anno precedente
        sql = "UPDATE PrevisionaleAnno"
        ' SpeseP sums every year strictly before the row's Anno. Only transactions that touch the
        ' two closing accounts are excluded, so opening entries of earlier years are counted.
        sql = sql & vbCrLf & " SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (IdSedeAmm=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & "  AND  (Year(DataTransazione)<PrevisionaleAnno.anno )"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and"
        sql = sql & " B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "      and ("
        sql = sql & vbCrLf & "      b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "      )))"
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 1"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' With Resume Next active, a failure while zeroing SpeseD here is ignored and not logged.
        On Error Resume Next
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET " & "SpeseD" & " = 0 "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Restores the logging handler for the remaining stages.
        On Error GoTo L1

        ' Selezione idconto per anno passato e precedenti


        ' @@@@@@@@@@@@@@@@@@@  COSTI della PRODUZIONE @@@@@@@@@@@
        Dim idc As Integer = CInt(Id_ContoProventi())
        For i = 1 To 12
            ' sempre spese su anno in esame
            sql = "UPDATE PrevisionaleAnno"
            ' Unlike resource 1, this monthly sum has no sede filter, so the account's movements
            ' at any IdSedeAmm are counted, and December gets no opening or closing exclusion.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"

            sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " AND " & "Year(DataTransazione) =PrevisionaleAnno.anno"
            sql = sql & vbCrLf & " AND (MONTH(DataTransazione) =" & i & ")"
            'solo costi della produzione
            sql = sql & vbCrLf & " AND EXISTS (Select C.idmastro, P.Idconto from " & NomeContabilità & " P "
            sql = sql & vbCrLf & " INNER JOIN CONTI C ON C.idconto=P.idconto "
            sql = sql & vbCrLf & " where C.IdMastro=1 and not ( P.idconto   = " & idc & " ) "
            sql = sql & vbCrLf & " and (P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede)"
            ' The first parenthesis closes EXISTS and the second closes the scalar subquery, so
            ' the filter idrisorsa = 2 applies to PrevisionaleAnno.
            sql = sql & vbCrLf & " )) WHERE Previsionaleanno.idrisorsa = 2"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)

            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next
        ' anno precedente
        sql = "UPDATE PrevisionaleAnno"
        ' Earlier-year total for resource 2, using the same mastro-1 transaction test and likewise
        ' no sede filter.
        sql = sql & vbCrLf & "    SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        'solo costi della produzione
        sql = sql & vbCrLf & " AND EXISTS (Select C.idmastro, P.Idconto from " & NomeContabilità & " P "
        sql = sql & vbCrLf & " INNER JOIN CONTI C ON C.idconto=P.idconto "
        sql = sql & vbCrLf & " where C.IdMastro=1 and not ( P.idconto   = " & idc & " ) "
        sql = sql & vbCrLf & " and (P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede)"
        sql = sql & vbCrLf & " )) WHERE Previsionaleanno.idrisorsa = 2"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Sweeps every row of the proposal, whatever its resource, so that Spese, SpeseD and
        ' SpeseP are non-NULL before the delete below compares them with 0.
        For i = 1 To 12
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0  where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseD = 0 where SpeseD IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' elimina queste righe dalla Previsionale Anno
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto
        sql = sql & vbCrLf & " and idrisorsa = 2"
        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"

        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and Budget =0"

        cn.Execute(sql)


        ' # @@@@@@@@@@@ Spese trasversali @@@@@@@@@
        idc = F_IdContoTransitorio()

        ' spese trasversali anno in Corso
        For i = 1 To 12
            ' sempre spese su anno in esame
            sql = "UPDATE PrevisionaleAnno"
            ' Resource 3 monthly spend: same account and sede as the row, matching year and month,
            ' and a transaction that has a line on the idc account.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
            sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto) AND (IdSedeAmm=PrevisionaleAnno.idsedecompetenza) "
            sql = sql & vbCrLf & " AND " & "(Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & " AND (MONTH(DataTransazione) =" & i & " )"
            'solo spese trasversali
            sql = sql & vbCrLf & " AND  EXISTS (Select idconto from " & NomeContabilità & " P "
            sql = sql & vbCrLf & " where ( P.idconto   = " & idc & " ) and P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede"
            sql = sql & vbCrLf & " )) WHERE Previsionaleanno.IdRisorsa = 3"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next

        ' spese trasversali anno Precedente
        sql = "UPDATE PrevisionaleAnno"
        ' Earlier-year total for resource 3. A NULL result is turned into 0 by the SpeseP sweep
        ' below.
        sql = sql & vbCrLf & "    SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto) AND (IdSedeAmm=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & " AND " & "(Year(DataTransazione)<PrevisionaleAnno.anno)"
        'solo spese trasversali
        sql = sql & vbCrLf & " AND  EXISTS (Select idconto from " & NomeContabilità & " P "
        sql = sql & vbCrLf & " where ( P.idconto   = " & idc & " ) and P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede"
        sql = sql & vbCrLf & " )) WHERE Previsionaleanno.IdRisorsa = 3"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'spese trasversali a ZERO
        sql = "UPDATE PrevisionaleAnno"
        ' Only SpeseD and SpeseP are swept here, because the monthly Spese columns were already
        ' swept inside the loop.
        sql = sql & vbCrLf & "    SET SpeseD = 0 where SpeseD IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' elimina queste righe dalla Previsionale Anno
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto
        sql = sql & vbCrLf & " and idrisorsa = 3"
        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and Budget =0"

        cn.Execute(sql)

        ' ########    TUTTE LE RISORSE DI LAVORO,TFR,PUBBLICITA,SPESE.. 
        ' qualsiasi voce eccetto idrisorsa=1 sono sottratti dalle spese della nuova voce
        ' così il Budget diventa il saldo utile da inserire nelle 
        ' spese future OLTRE IL 12/mese anno in CORSO
        ' SOTTRAGGONO TUTTE LE ALTRE VOCI INSERITE A BUDGET ANNO
        For i = 1 To 12
            ' Netting for month i: each resource-1 row loses the sum of Spese i over all
            ' PrevisionaleAnno rows with idrisorsa above 1 and the same account, currency, sede
            ' and year. For example, resource 1 with Spese4 = 1000, plus a resource-2 row with 300
            ' and a resource-3 row with 200, gives 1000 - 500 = 500. Unqualified columns in the
            ' subquery bind to P, and the sum is not restricted by IdProposta.
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & " SET " & "Spese" & i & " = Spese" & i
            sql = sql & vbCrLf & "  - "
            sql = sql & vbCrLf & " (SELECT SUM(Spese" & i & ") AS Speso"
            sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
            sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
            sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & " IdRisorsa > 1"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE Previsionaleanno.IdRisorsa = 1"
            ' Rows with no matching higher resource get a NULL sum. This guard leaves them
            ' unchanged instead of turning their spend into NULL.
            sql = sql & vbCrLf & " AND NOT (SELECT SUM(Spese" & i & ") AS Speso"
            sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
            sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
            sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & " IdRisorsa > 1"
            sql = sql & vbCrLf & " ) IS NULL"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)

            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next
        ' @@@@@@@@@@@@@@@@@@@@ PRECEDENTE @@@@@@@@@@@@@@@@@@@@@
        sql = "UPDATE PrevisionaleAnno"
        ' Applies the same netting to SpeseP, with the same guard against a NULL sum.
        sql = sql & vbCrLf & " SET SpeseP" & "= SpeseP"
        sql = sql & vbCrLf & "  - "
        sql = sql & vbCrLf & " (SELECT SUM(SpeseP) AS Speso"
        sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
        sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " AND  "
        sql = sql & vbCrLf & " IdRisorsa > 1"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE Previsionaleanno.IdRisorsa = 1"
        'NON MOSTRA TOTALI UGUALI A 0
        sql = sql & vbCrLf & " AND NOT (SELECT SUM(SpeseP) AS Speso"
        sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
        sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " AND  "
        sql = sql & vbCrLf & " IdRisorsa > 1"
        sql = sql & vbCrLf & " ) IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        'azzeramento NULL valori della colonna
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'Trova gli eventuali valori Null
        sql = "UPDATE PrevisionaleAnno set SpeseP=0 where SpeseP is null"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        'BILANCIO preventivo
        UpdateBudgetPrevRemoved(C_Progetto)
        DataBilancio = Id_DataBilancio
        ' F_EsistePrev is asked about the balance year. The copy below runs only when it returns
        ' False and a proposal id is given.
        EsistePrev = F_EsistePrev(Year(DataBilancio), C_Progetto)
        If Not EsistePrev And Not IsNt(C_Progetto) Then
            ' esistono previsionale ma non il Consuntivo
            ' data archiviata
            ' aggiorno previsionale

            sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)
            sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)

            ' Precedente takes the earlier-year actual total, matching the monthly copies above.
            sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
            sql = sql & vbCrLf & "Where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
            cn.Execute(sql)

        Else
            ' consuntivo archiviato. Spese già Vuotate in partenza
        End If
        'Aggiorna tutti i previsionali ANNI dal 1 anno oltre Anno Corrente in quote mensili:
        ' Qualsiasi previsionale anno precedente della risorsa 1 si divide automaticamente
        ' in quote mensili uguali come se fossero spese future anno successivo
        ' i previsionali idrisorsa =1 forniti da IO UTENTE Saldo=intero e quote mensili vuote, a zero
        ' devono essere divisi invece uguali per tutti i mesi se in previsionale  

        'IMPOSTA COME ANNI PRECEDENTi per tutti i previsionali della risorsa1
        ' anteriori a anno in esame+1
        sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
        sql = sql & vbCrLf & "where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        ' Same year limit for Precedente, so past-year rows show the netted earlier-year spend.
        sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
        sql = sql & vbCrLf & "Where anno < " & Year(DataBilancio) + 1
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'posizionao il budget
        sql = "UPDATE PrevisionaleAnno set Successivo =0"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        ' Successivo is the budget left after Precedente and the twelve months, and it is written
        ' only when positive. For example, Budget 12000 with Precedente 2000 and months totalling
        ' 7000 gives 3000. Months totalling 11000 give -1000, so Successivo stays 0. A NULL
        ' operand makes the test unknown, and that row is skipped.
        sql = "UPDATE PrevisionaleAnno set Successivo ="
        sql = sql & vbCrLf & " (budget - "
        sql = sql & vbCrLf & " (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)) "
        sql = sql & vbCrLf & "where  "
        sql = sql & vbCrLf & " (budget - "
        sql = sql & vbCrLf & " (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)) > 0"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        ' elimina queste righe dalla Previsionale Anno
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto
        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and Budget =0"
        cn.Execute(sql)

        ' Exit Sub keeps normal completion from falling into the error block.
        Exit Sub
L1:
        ' Handles errors raised while On Error GoTo L1 is active: it saves the failing SQL text
        ' through SalvaInTxtComando, and Resume Next continues after the failed statement. The
        ' column that statement targeted therefore keeps its previous value, usually the zero
        ' written earlier.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
