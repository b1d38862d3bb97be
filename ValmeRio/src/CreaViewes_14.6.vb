' Recomputes the Loco flag on partitadoppia rows, either for one transaction (P_AggiornaLoco) or
' for an inclusive range of transaction numbers (P_AggiornaLocoSerie), always limited to one
' idsede. Each procedure first sets every matching row to Loco = 1. It then runs a fixed chain of
' UPDATE statements that clear or re-set the flag based on the joined account tables (BilancioHQ,
' BilancioMIX, BilancioLoco, TabellaContiSpesoSede), the account returned by Id_contoApertura, and
' project/sede state. Later statements override earlier ones, so their order decides the outcome.
' Both procedures build the text in the shared sql variable, run it on the shared cn connection,
' and send statement errors to L0, which logs the text and moves on.
Partial Module CreaViewes_14

    ''' <summary>
    ''' Works on one transaction of one sede. The final value of Loco for a row is whatever the last
    ''' matching statement in the chain wrote, and a row matched by no statement keeps the baseline
    ''' 1.
    ''' </summary>
    Public Sub P_AggiornaLoco(ByVal NumTr As Double, ByVal NumSede As Double)

        ' During the guards and the first UserPdMemory call, errors are ignored without being
        ' logged. Logging through L0 starts only further down.
        On Error Resume Next

        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        ' If IsNt reports the transaction number as missing, the procedure returns before any row
        ' is touched.
        If IsNothing.IsNt(NumTr) = True Then Exit Sub
        If IsNothing.IsNt(NumSede) = True Then Exit Sub

        ' NumTr is passed as both bounds, which is the single-transaction form of the range call
        ' made in P_AggiornaLocoSerie.
        UserPdMemory(NumSede, NumTr, NumTr, True)

        On Error GoTo L0

        ' Baseline step: every row of the transaction gets Loco = 1, and the statements below only
        ' carve exceptions out of it.
        sql = "UPDATE PARTITADOPPIA SET Loco = 1 "
        sql = sql & vbNewLine & " WHERE "
        ' Numbers are concatenated into the text as literals. For example, NumTr = 1234 and
        ' NumSede = 2 produce "(numerotransazione = 1234 AND idsede = 2)".
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"

        cn.Execute(sql)

        On Error GoTo L0

        ' Clears the whole transaction when at least one of its rows uses an account whose
        ' (idgruppi, IdMastro) pair is in BilancioHQ. Both subqueries are correlated only on
        ' transaction and sede, so every row of the transaction gets the same result.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"

        sql = sql & vbNewLine & " AND"

        sql = sql & vbNewLine & "  EXISTS "
        sql = sql & vbNewLine & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbNewLine & "        FROM   partitadoppia AS BB1 "
        sql = sql & vbNewLine & "        INNER JOIN conti AS COT1 ON COT1.IdConto = BB1.IDConto"
        sql = sql & vbNewLine & "        INNER JOIN BilancioHQ BH ON (BH.IdGruppi = COT1.idgruppi) AND (BH.Id = COT1.IdMastro)  "
        sql = sql & vbNewLine & "        WHERE (BB1.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB1.IdSede = Partitadoppia.IdSede) "
        sql = sql & vbNewLine & "        )"

        ' This guard is shared by several clearing steps. If any row with IdSedeAmm > 1 uses a
        ' BilancioLoco account, the transaction keeps Loco = 1 for this step.
        sql = sql & vbNewLine & "  AND (NOT EXISTS"
        sql = sql & vbNewLine & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbNewLine & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbNewLine & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbNewLine & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbNewLine & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"


        On Error GoTo L0

        cn.Execute(sql)

        ' Unlike the previous step, the EXISTS here is keyed on the row's own IDConto, so the
        ' clearing works row by row. Example: rows A (idsedeamm 1, account in BilancioMIX) and B
        ' (idsedeamm 3) lose the flag only on A, and only if the BilancioLoco guard does not
        ' match.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsedeamm = 1) "
        sql = sql & vbNewLine & " AND ("
        sql = sql & vbNewLine & "    EXISTS "
        sql = sql & vbNewLine & "       (SELECT COT.Idconto"
        sql = sql & vbNewLine & "          FROM  "
        sql = sql & vbNewLine & "          conti AS COT "
        sql = sql & vbNewLine & "          INNER JOIN BilancioMIX  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbNewLine & "          WHERE (COT.IdConto = partitadoppia.IDConto)  "
        sql = sql & vbNewLine & "          )"
        sql = sql & vbNewLine & "      )"

        sql = sql & vbNewLine & "  AND (NOT EXISTS"
        sql = sql & vbNewLine & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbNewLine & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbNewLine & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbNewLine & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbNewLine & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"

        On Error GoTo L0

        cn.Execute(sql)


        ' Clears the whole transaction when it contains a row with idsedeamm = 1 on the account
        ' from Id_contoApertura. This step has no BilancioLoco guard, so it clears even
        ' transactions the earlier steps left alone.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  numerotransazione FROM  partitadoppia AS B "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        ' Id_contoApertura is evaluated while the string is built, and its value is embedded as a
        ' literal. An error raised there also jumps to L0, with sql still holding the partly built
        ' text.
        sql = sql & vbNewLine & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbNewLine & "      and (B.idsedeamm = 1)   "
        sql = sql & vbNewLine & "      )  "
        sql = sql & vbNewLine & "    )"

        cn.Execute(sql)

        ' Clears the whole transaction when any of its rows uses an account listed in
        ' TabellaContiSpesoSede, again subject to the BilancioLoco guard.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  numerotransazione FROM  partitadoppia AS BH "
        sql = sql & vbNewLine & "              inner join  TabellaContiSpesoSede TBCS  ON BH.idconto = TBCS.idconto "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (BH.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (BH.idsede =  Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      ))  "

        sql = sql & vbNewLine & "  AND (NOT EXISTS"
        sql = sql & vbNewLine & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbNewLine & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbNewLine & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbNewLine & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbNewLine & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"

        cn.Execute(sql)


        ' Runs after all the clearing steps, so it restores Loco = 1 on rows with idsedeamm > 1
        ' whenever the transaction contains the opening account at any idsedeamm. This includes
        ' rows that step 4 had just cleared.
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  idconto FROM  partitadoppia AS B "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbNewLine & "      )  "
        sql = sql & vbNewLine & "    )"

        sql = sql & vbNewLine & "  and (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)

        ' Also re-sets rows with idsedeamm > 1, this time when the row's idprogettorendiconto
        ' points to a project with IdSede > 1 whose sede in elencosedi has IdStato = 1.
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "                   (SELECT     P.ID"
        sql = sql & vbNewLine & "                    FROM      progetti AS P "
        sql = sql & vbNewLine & "                    INNER JOIN   elencosedi AS E ON P.IdSede = E.IdSede"
        sql = sql & vbNewLine & "                    WHERE      (P.ID = partitadoppia.idprogettorendiconto) AND (P.IdSede > 1) AND (E.IdStato = 1))"
        sql = sql & vbNewLine & "    )"

        sql = sql & vbNewLine & " AND (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)

        ' Final consistency pass: if any row with idsedeamm = 1 still has Loco = 0, every row of
        ' the transaction is cleared, overriding the two re-set steps above. The unqualified Loco
        ' binds to the subquery's B row.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione = " & NumTr
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  numerotransazione FROM  partitadoppia AS B "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      and (Loco=0 )"
        sql = sql & vbNewLine & "      and (B.idsedeamm = 1)   "
        sql = sql & vbNewLine & "      )  "
        sql = sql & vbNewLine & "    )"

        cn.Execute(sql)

        ' UserPdMemory is called again, with the same arguments, after the chain has finished.
        UserPdMemory(NumSede, NumTr, NumTr, True)
        ' Exit Sub is needed here, otherwise control would fall through into the handler.
        Exit Sub

L0:
        ' Stores the text of the statement that failed. Resume Next then continues with the line
        ' after it, so one failed step is skipped and the remaining steps still run against the
        ' partly updated flags.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Range version of the same chain, without the project/elencosedi re-set step. UserPdMemory is
    ''' called only once, before the updates. All correlated subqueries match on NumeroTransazione
    ''' and IdSede, so each transaction in the range is still evaluated on its own rows only.
    ''' </summary>
    Public Sub P_AggiornaLocoSerie(ByVal NumTr1 As Double, ByVal NumTr2 As Double, ByVal NumSede As Double)

        On Error Resume Next

        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        ' Each bound and the sede are checked separately, and any missing value aborts the whole
        ' call.
        If IsNothing.IsNt(NumTr1) = True Then Exit Sub
        If IsNothing.IsNt(NumTr2) = True Then Exit Sub
        If IsNothing.IsNt(NumSede) = True Then Exit Sub

        UserPdMemory(NumSede, NumTr1, NumTr2, True)

        On Error GoTo L0

        sql = "UPDATE PARTITADOPPIA SET Loco = 1 "
        sql = sql & vbNewLine & " WHERE "
        ' Between includes both bounds, so NumTr1 = 100 and NumTr2 = 105 covers 100 through 105.
        ' If NumTr1 > NumTr2, no row matches and every statement changes nothing.
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"

        cn.Execute(sql)

        On Error GoTo L0


        ' Same transaction-wide BilancioHQ clearing as in the single version, applied to each
        ' transaction in the range.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"

        sql = sql & vbNewLine & "  EXISTS "
        sql = sql & vbNewLine & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbNewLine & "        FROM   partitadoppia AS BB1 "
        sql = sql & vbNewLine & "        INNER JOIN conti AS COT1 ON COT1.IdConto = BB1.IDConto"
        sql = sql & vbNewLine & "        INNER JOIN BilancioHQ BH ON (BH.IdGruppi = COT1.idgruppi) AND (BH.Id = COT1.IdMastro)  "
        sql = sql & vbNewLine & "        WHERE (BB1.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB1.IdSede = Partitadoppia.IdSede) "
        sql = sql & vbNewLine & "        )"

        sql = sql & vbNewLine & "  AND (NOT EXISTS"
        sql = sql & vbNewLine & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbNewLine & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbNewLine & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbNewLine & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbNewLine & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"


        On Error GoTo L0

        cn.Execute(sql)

        ' Row-level BilancioMIX clearing, keyed on each row's own account, for rows with idsedeamm
        ' = 1.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsedeamm = 1) "
        sql = sql & vbNewLine & " AND ("
        sql = sql & vbNewLine & "    EXISTS "
        sql = sql & vbNewLine & "       (SELECT COT.Idconto"
        sql = sql & vbNewLine & "          FROM  "
        sql = sql & vbNewLine & "          conti AS COT "
        sql = sql & vbNewLine & "          INNER JOIN BilancioMIX  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbNewLine & "          WHERE (COT.IdConto = partitadoppia.IDConto)  "
        sql = sql & vbNewLine & "          )"
        sql = sql & vbNewLine & "      )"

        sql = sql & vbNewLine & "  AND (NOT EXISTS"
        sql = sql & vbNewLine & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbNewLine & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbNewLine & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbNewLine & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbNewLine & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"


        cn.Execute(sql)

        ' Clears every transaction in the range that has an opening-account row with idsedeamm =
        ' 1, with no BilancioLoco guard.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  numerotransazione FROM  partitadoppia AS B "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbNewLine & "      and (B.idsedeamm = 1)   "
        sql = sql & vbNewLine & "      )  "
        sql = sql & vbNewLine & "    )"

        cn.Execute(sql)

        ' Clears transactions that contain a TabellaContiSpesoSede account, unless the
        ' BilancioLoco guard matches.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  numerotransazione FROM  partitadoppia AS BH "
        sql = sql & vbNewLine & "              inner join  TabellaContiSpesoSede TBCS  ON BH.idconto = TBCS.idconto "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (BH.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (BH.idsede =  Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      ))  "

        sql = sql & vbNewLine & "  AND (NOT EXISTS"
        sql = sql & vbNewLine & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbNewLine & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbNewLine & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbNewLine & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbNewLine & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"

        cn.Execute(sql)


        ' Restores Loco = 1 on rows with idsedeamm > 1 in transactions that contain the opening
        ' account, overriding the clearing steps before it.
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  idconto FROM  partitadoppia AS B "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbNewLine & "      )  "
        sql = sql & vbNewLine & "    )"

        sql = sql & vbNewLine & "  and (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)


        ' Final pass matching the single version: any remaining Loco = 0 row with idSedeamm = 1
        ' clears its whole transaction. Here Loco is qualified as b.Loco.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbNewLine & " WHERE "
        sql = sql & vbNewLine & " (numerotransazione Between  " & NumTr1 & " and " & NumTr2 & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & " (idsede = " & NumSede & ")"
        sql = sql & vbNewLine & " AND"
        sql = sql & vbNewLine & "  ( EXISTS"
        sql = sql & vbNewLine & "      (SELECT  Loco FROM  partitadoppia AS B "
        sql = sql & vbNewLine & "       WHERE"
        sql = sql & vbNewLine & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbNewLine & "      and (b.idSedeamm =1 )"
        sql = sql & vbNewLine & "      and (b.Loco =0 )"
        sql = sql & vbNewLine & "      )  "
        sql = sql & vbNewLine & "    )"

        cn.Execute(sql)

        ' Keeps the normal path from running the handler code.
        Exit Sub

L0:
        ' Logs the failing statement text and resumes after it, so the chain continues even when a
        ' step fails.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
