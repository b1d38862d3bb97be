' Builds the SQL Server objects and the Loco flag that split partitadoppia rows into a Loco set
' and an HQ set. It works through the shared connection cn and the shared string sql.
' CreaQueryBilanci first makes TabellaContiSpesoSede and the Loco column, and recreates the group
' views BilancioLoco, BilancioHQ and BilancioMix from GruppiCogeRiclCee. It then runs an ordered
' series of UPDATE passes that set Loco per transaction, and finally recreates PN_HQ and PN_Loco
' on top of the flag. Order matters: BilancioMix reads the other two group views, the passes read
' those views, later passes overwrite earlier ones, and PN_Loco reads PN_HQ.
Partial Module CreaViewes_14


    ''' <summary>
    ''' A transaction is identified throughout by the pair NumeroTransazione and IdSede. Each pass
    ''' tests a condition on any row of that pair and then updates rows of the pair. When
    ''' Id_Progetto is set, the passes that put it before their EXISTS tests update only rows with
    ''' that idprogettorendiconto, but their subqueries still look at every row of the transaction,
    ''' whatever its project.
    ''' </summary>
    Public Sub CreaQueryBilanci()
        ' With Resume Next, a failing CREATE or DROP (for example on an object that already exists
        ' or is missing) is skipped and the next statement runs.
        On Error Resume Next
        ' Falls back to "Partitadoppia" when IsNt holds for the current value.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        ' Holds the account ids (idConto) that the fourth and fifth Loco passes look up by joining
        ' on idconto.
        sql = "CREATE TABLE [TabellaContiSpesoSede]("
        sql = sql & vbCrLf & " 	[id] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " ,	[idConto] [int] NULL"
        sql = sql & vbCrLf & " ,	[Sel] [bit] NULL"

        sql = sql & vbCrLf & " ) "

        ' On a database that already has the table, this CREATE fails and is skipped, so the rows
        ' already in it are kept.
        cn.Execute(sql)

        ' The group views are dropped first because CREATE VIEW fails on an existing name; on a
        ' first run the drops fail and are skipped.
        sql = "DROP VIEW BilancioLoco "
        cn.Execute(sql)
        sql = "DROP VIEW BilancioMix "
        cn.Execute(sql)
        sql = "DROP VIEW BilancioHQ "
        cn.Execute(sql)


        ' Lists the (IDMacroContiCoge, IdCodice) pairs, exposed as Id and IdGruppi, for the codes
        ' ending in ".2" under IDMacroContiCoge 2 and 3. The passes join conti to it on IdMastro =
        ' Id and idgruppi = IdGruppi, so an account belongs to this set only when both its mastro
        ' and its group match.
        sql = "CREATE VIEW BilancioLoco as ("
        sql = sql & vbCrLf & " SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee"
        sql = sql & vbCrLf & " WHERE "

        sql = sql & vbCrLf & " (( IDMacroContiCoge= 2) AND ("
        sql = sql & vbCrLf & " IdCodice = 'D.IV.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='A.VII.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XI.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.IV.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.V.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.V.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.VI.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.VI.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XI.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XII.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XII.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XIII.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XIII.II.2'))"
        sql = sql & vbCrLf & " OR"
        sql = sql & vbCrLf & " (( IDMacroContiCoge= 3) AND ("
        sql = sql & vbCrLf & " IdCodice = 'B.III.2.d.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='B.III.2.d.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='B.III.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.III.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.I.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.II.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.IV.1.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.IV.2.2'"
        sql = sql & vbCrLf & " OR IDCodice ='C.IV.3.2'))"
        sql = sql & vbCrLf & "  )"

        cn.Execute(sql)

        ' Same shape as BilancioLoco, with the matching codes ending in ".1"; for example
        ' 'D.IV.I.1' under Id 2 here pairs with 'D.IV.I.2' in BilancioLoco.
        sql = "CREATE VIEW BilancioHQ as("
        sql = sql & vbCrLf & " SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee"
        sql = sql & vbCrLf & " WHERE "

        sql = sql & vbCrLf & " (( IDMacroContiCoge= 2) AND ("
        sql = sql & vbCrLf & " IdCodice = 'D.IV.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='A.VII.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XI.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.IV.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.V.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.V.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.VI.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.VI.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XI.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XII.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XII.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XIII.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XIII.II.1'))"
        sql = sql & vbCrLf & " OR"
        sql = sql & vbCrLf & " (( IDMacroContiCoge= 3) AND ("
        sql = sql & vbCrLf & " IdCodice = 'B.III.2.d.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='B.III.2.d.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='B.III.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.III.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.I.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.II.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.IV.1.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.IV.2.1'"
        sql = sql & vbCrLf & " OR IDCodice ='C.IV.3.1'))"
        sql = sql & vbCrLf & "  )"
        ' From here errors jump to L0 instead of being skipped in place, which ends in the same
        ' skip.
        On Error GoTo L0

        cn.Execute(sql)

        ' Must be created after BilancioHQ and BilancioLoco, since its last clause reads both; if
        ' either is missing this CREATE fails and is skipped, leaving no BilancioMix for the
        ' second pass.
        sql = "CREATE VIEW BilancioMix AS ("
        sql = sql & vbCrLf & " SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee"
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " (( IDMacroContiCoge= 2) AND ("
        sql = sql & vbCrLf & " IdCodice = 'D.IV.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='A.VII.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XI.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XI.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.IV.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.V.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.V.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.VI.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.VI.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XII.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XII.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XIII.I.3'"
        ' LIKE 'B.I%' is a prefix match, so under Id 2 it also takes 'B.III.2' or any other code
        ' starting with 'B.I'; 'E.I%' likewise takes codes starting with 'E.II' or 'E.III'.
        sql = sql & vbCrLf & " OR IDCodice like 'B.I%'"
        sql = sql & vbCrLf & " OR IDCodice like 'E.I%'"
        sql = sql & vbCrLf & " OR IDCodice ='D.XIII.II.3'))"
        sql = sql & vbCrLf & " OR"
        sql = sql & vbCrLf & " (( IDMacroContiCoge= 3) AND ("
        sql = sql & vbCrLf & " IdCodice = 'B.III.3'"
        sql = sql & vbCrLf & " OR IdCodice = 'B.III.2.d.I.3'"
        sql = sql & vbCrLf & " OR IDCodice like 'E.I%'"
        sql = sql & vbCrLf & " OR IDCodice ='B.III.2.d.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.01.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.III.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.1.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.2.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.02.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.I.3'"
        sql = sql & vbCrLf & " OR IDCodice ='C.II.5.II.3'))"
        ' Adds every GruppiCogeRiclCee row whose pair is in neither BilancioHQ nor BilancioLoco.
        ' Those two views only hold Id 2 and 3, so a row with any other IDMacroContiCoge, such as
        ' 4, always lands here. Under Id 2 or 3, any code not listed in the other two views lands
        ' here as well.
        sql = sql & vbCrLf & " OR (NOT Exists (select IdGruppi from BilancioHq where (Id between 2 and 3) and IdGruppi = GruppiCogeRiclCee.idcodice  AND (Id = GruppiCogeRiclCee.IDMacroContiCoge) )"
        sql = sql & vbCrLf & " AND NOT Exists (select IdGruppi from BilancioLoco where (Id between 2 and 3) and IdGruppi = GruppiCogeRiclCee.idcodice  AND (Id = GruppiCogeRiclCee.IDMacroContiCoge) ))"
        sql = sql & vbCrLf & "  )"
        cn.Execute(sql)
        On Error GoTo L0

        On Error Resume Next
        ' Adds the Loco flag to both tables; on a rerun the column already exists, so the ALTER
        ' fails and is skipped. The UPDATE passes below need the column on Partitadoppia.
        sql = "Alter TABLE [Partitadoppia] Add"
        sql = sql & vbCrLf & " 	[Loco] [bit] NULL"
        cn.Execute(sql)
        sql = "Alter TABLE [PartitadoppiaExtra] Add"
        sql = sql & vbCrLf & " 	[Loco] [bit] NULL"
        cn.Execute(sql)
        On Error GoTo L0


        ' Starting value: rows not already flagged 1 are set to 1, so the passes below only clear
        ' the flag where rows go to the HQ side and set it back where needed.
        sql = "UPDATE PARTITADOPPIA SET Loco = 1 "
        sql = sql & vbCrLf & " where ((NOT loco = 1) Or (Loco is NULL)) "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
        End If
        cn.Execute(sql)

        On Error GoTo L0
        ' Pass 1 clears Loco on every row of a transaction that has a row on a BilancioHQ account,
        ' unless the same transaction also has a row with IdSedeAmm > 1 on a BilancioLoco account.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        ' The project filter goes before the EXISTS tests, joined with AND; with Id_Progetto
        ' unset, the WHERE begins straight with EXISTS.
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If

        sql = sql & vbCrLf & "  EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   partitadoppia AS BB1 "


        sql = sql & vbCrLf & "        INNER JOIN conti AS COT1 ON COT1.IdConto = BB1.IDConto"
        sql = sql & vbCrLf & "        INNER JOIN BilancioHQ BH ON (BH.IdGruppi = COT1.idgruppi) AND (BH.Id = COT1.IdMastro)  "

        sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB1.IdSede = Partitadoppia.IdSede) "
        sql = sql & vbCrLf & "        )"
        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbCrLf & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        ' Only BilancioLoco rows with IdSedeAmm > 1 protect the transaction. For example, a
        ' transaction with one BilancioHQ row and one BilancioLoco row at IdSedeAmm = 1 still gets
        ' Loco = 0 on all its rows.
        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"
        On Error GoTo L0

        cn.Execute(sql)

        ' Pass 2 does the same for BilancioMix, but the matching row must itself have IdSedeAmm =
        ' 1; the same BilancioLoco row at IdSedeAmm > 1 keeps the transaction out.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If

        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   partitadoppia AS BB "

        sql = sql & vbCrLf & "        INNER JOIN conti AS COT ON COT.IdConto = BB.IDConto"
        sql = sql & vbCrLf & "        INNER JOIN BilancioMIX BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)  "

        sql = sql & vbCrLf & "        WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) And (BB.idsedeamm = 1)) "
        sql = sql & vbCrLf & "  )"

        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbCrLf & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)"
        sql = sql & vbCrLf & "            )"
        sql = sql & vbCrLf & "  )"
        On Error GoTo L0

        cn.Execute(sql)

        ' Pass 3 clears Loco on the whole transaction when it has a row with IdSedeAmm = 1 on the
        ' account from Id_contoApertura(), with no BilancioLoco exception; pass 6 later restores
        ' Loco = 1 on that transaction's rows with IdSedeAmm > 1.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  numerotransazione FROM  partitadoppia AS B "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbCrLf & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbCrLf & "      and (B.idsedeamm = 1)   "
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "    )"

        cn.Execute(sql)

        ' Pass 4 clears Loco when the transaction has a row on an account listed in
        ' TabellaContiSpesoSede, again unless a BilancioLoco row with IdSedeAmm > 1 is present.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  numerotransazione FROM  partitadoppia AS BH "
        sql = sql & vbCrLf & "              inner join  TabellaContiSpesoSede TBCS  ON BH.idconto = TBCS.idconto "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (BH.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (BH.idsede =  Partitadoppia.IdSede)"
        sql = sql & vbCrLf & "      ))  "
        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "              FROM   partitadoppia AS BB "
        sql = sql & vbCrLf & "                           INNER JOIN  conti AS CC ON BB.IDConto = CC.IdConto "
        sql = sql & vbCrLf & "                           INNER JOIN  BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"

        cn.Execute(sql)

        ' Pass 5 also uses TabellaContiSpesoSede but has a wider exception. Any row whose account
        ' group ends in ".2", whatever its mastro or IdSedeAmm, stops this pass from clearing the
        ' transaction.
        sql = " UPDATE PartitaDoppia set Loco = 0"
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & " EXISTS (Select NumeroTransazione "
        sql = sql & vbCrLf & " From Partitadoppia P"
        sql = sql & vbCrLf & " INNER JOIN TabellaContiSpesoSede TCS ON TCS.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE numeroTransazione = Partitadoppia.numeroTransazione"
        sql = sql & vbCrLf & " AND IdSede=partitadoppia.idSede)"
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "  FROM   partitadoppia AS BB "
        sql = sql & vbCrLf & "  INNER JOIN  conti AS CC ON BB.IDConto = CC.IdConto "
        sql = sql & vbCrLf & "  WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) "
        sql = sql & vbCrLf & "  AND (BB.IdSede = Partitadoppia.IdSede) "
        ' LIKE '%.2' is a suffix test on conti.IdGruppi, so 'C.II.5.I.2' matches while 'C.II.2.1'
        ' does not.
        sql = sql & vbCrLf & "  AND (CC.IdGruppi like '%.2')))"

        cn.Execute(sql)


        ' Passes 6 to 9 run after all the clearing passes, so their Loco = 1 wins, and they touch
        ' only rows with IdSedeAmm > 1. For example, in a transaction with the opening account at
        ' IdSedeAmm 1 and another row at IdSedeAmm 3, the first row ends at 0 and the second at 1.
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If

        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  idconto FROM  partitadoppia AS B "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbCrLf & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & "  and (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)

        ' Pass 7 works like pass 6, for the account from Id_contoChiusuraP().
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If

        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  idconto FROM  partitadoppia AS B "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbCrLf & "      and (b.idconto = " & Id_contoChiusuraP() & " )"
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & "  and (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)

        ' Pass 8 works like pass 6, for the account from Id_contoChiusuraE().
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If

        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  idconto FROM  partitadoppia AS B "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione =  Partitadoppia.NumeroTransazione) and (B.idsede = Partitadoppia.IdSede)"
        sql = sql & vbCrLf & "      and (b.idconto = " & Id_contoChiusuraE() & " )"
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & "  and (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)

        ' Pass 9 sets Loco = 1 on rows with IdSedeAmm > 1 whose idprogettorendiconto names a
        ' progetti row with IdSede > 1 whose elencosedi entry has IdStato = 1. Rows with a NULL
        ' idprogettorendiconto find no project and are left as they are.
        sql = "UPDATE  partitadoppia  set Loco = 1 "
        sql = sql & vbCrLf & " WHERE "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "                   (SELECT     P.ID"
        sql = sql & vbCrLf & "                    FROM      progetti AS P "
        sql = sql & vbCrLf & "                    INNER JOIN   elencosedi AS E ON P.IdSede = E.IdSede"
        sql = sql & vbCrLf & "                    WHERE      (P.ID = partitadoppia.idprogettorendiconto) AND (P.IdSede > 1) AND (E.IdStato = 1))"
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & "  and (partitadoppia.idsedeamm > 1)   "

        cn.Execute(sql)

        ' A row still NULL would be in neither PN_HQ (whose test is Loco = 0) nor excluded from
        ' PN_Loco. Setting it to 0 puts it in PN_HQ and removes its whole transaction from
        ' PN_Loco.
        sql = "UPDATE  partitadoppia  set Loco = 0  WHERE Loco is NULL"
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
        End If


        cn.Execute(sql)

        'Creazione delle view PN_LOCO e PN_HQ

        On Error Resume Next
        ' Dropped for the same reason as the group views; PN_Loco reads PN_HQ, so the creates
        ' below run PN_HQ first.
        sql = "DROP VIEW PN_Loco "
        cn.Execute(sql)
        sql = "DROP VIEW PN_HQ "
        cn.Execute(sql)

        ' Names every partitadoppia column explicitly. If any listed column is missing from the
        ' table, this CREATE fails and is skipped, and then the PN_Loco CREATE fails too.
        sql = "create view [PN_HQ] as ( "
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " IdTransazione AS IdTransazione"
        sql = sql & vbCrLf & "  , P.NumeroTransazione     AS NumeroTransazione "
        sql = sql & vbCrLf & "  , P.DataTransazione     AS DataTransazione "
        sql = sql & vbCrLf & "  , P.IDConto     AS IDConto "
        sql = sql & vbCrLf & "  , P.IDContatto     AS IDContatto "
        sql = sql & vbCrLf & "  , P.IdValuta     AS IdValuta "
        sql = sql & vbCrLf & "  , P.ImportoDepositi     AS ImportoDepositi "
        sql = sql & vbCrLf & "  , P.ImportoPrelievi     AS ImportoPrelievi "
        sql = sql & vbCrLf & "  , P.Description     AS Description "
        sql = sql & vbCrLf & "  , P.Ref_Nr     AS Ref_Nr "
        sql = sql & vbCrLf & "  , P.EuroDepositi     AS EuroDepositi "
        sql = sql & vbCrLf & "  , P.EuroPrelievi     AS EuroPrelievi "
        sql = sql & vbCrLf & "  , P.IdProgetto     AS IdProgetto "
        sql = sql & vbCrLf & "  , P.DataReport     AS DataReport "
        sql = sql & vbCrLf & "  , P.Spunta     AS Spunta "
        sql = sql & vbCrLf & "  , P.Correzione     AS Correzione "
        sql = sql & vbCrLf & "  , P.Definito     AS Definito "
        sql = sql & vbCrLf & "  , P.IdSede     AS IdSede "
        sql = sql & vbCrLf & "  , P.IdProgettoAdmin     AS IdProgettoAdmin "
        sql = sql & vbCrLf & "  , P.idprogettorendiconto     AS idprogettorendiconto "
        sql = sql & vbCrLf & "  , P.idgruppo     AS idgruppo "
        sql = sql & vbCrLf & "  , P.SezIva     AS SezIva "
        sql = sql & vbCrLf & "  , P.TipoIva     AS TipoIva "
        sql = sql & vbCrLf & "  , P.NumeroFattura     AS NumeroFattura "
        sql = sql & vbCrLf & "  , P.NumeroFatturaAcquisto     AS NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "  , P.DataFattura     AS DataFattura "
        sql = sql & vbCrLf & "  , P.TraIva     AS TraIva "
        sql = sql & vbCrLf & "  , P.Aliquota     AS Aliquota "
        sql = sql & vbCrLf & "  , P.QuotaDeduzione     AS QuotaDeduzione "
        sql = sql & vbCrLf & "  , P.IdSedeCompetenza     AS IdSedeCompetenza "
        sql = sql & vbCrLf & "  , P.IdSedeAmm     AS IdSedeAmm "
        sql = sql & vbCrLf & "  , P.IdPrevidenza     AS IdPrevidenza "
        sql = sql & vbCrLf & "  , P.IdImpegnoDettaglio     AS IdImpegnoDettaglio "
        sql = sql & vbCrLf & "  , P.Seleziona     AS Seleziona "
        sql = sql & vbCrLf & "  , P.Badge     AS Badge "
        sql = sql & vbCrLf & "  , P.DareRendiconto     AS DareRendiconto "
        sql = sql & vbCrLf & "  , P.AvereRendiconto     AS AvereRendiconto "
        sql = sql & vbCrLf & "  , P.IsoValuta     AS IsoValuta "
        sql = sql & vbCrLf & "  , P.DareBLoco     AS DareBLoco "
        sql = sql & vbCrLf & "  , P.AvereBLoco     AS AvereBLoco "
        sql = sql & vbCrLf & "  , P.TassoCambio     AS TassoCambio "
        sql = sql & vbCrLf & "  , P.idPagamento     AS idPagamento "
        sql = sql & vbCrLf & "  , P.TassoBil     AS TassoBil "
        sql = sql & vbCrLf & "  , P.Loco     AS Loco "
        sql = sql & vbCrLf & "  , P.NrPr     AS NrPr "
        sql = sql & vbCrLf & " FROM partitadoppia P"
        ' Row-level test: only the rows flagged 0 appear, not the rest of their transaction.
        sql = sql & vbCrLf & " WHERE Loco = 0"
        sql = sql & vbCrLf & "  )"


        On Error Resume Next
        cn.Execute(sql)


        ' Transaction-level test: a row appears only if no row with the same NumeroTransazione and
        ' IdSede is in PN_HQ, whatever the row's own Loco value.
        sql = "create view [PN_Loco] as ( "

        sql = sql & vbCrLf & " Select"


        sql = sql & vbCrLf & " IdTransazione AS IdTransazione"
        sql = sql & vbCrLf & "  , P.NumeroTransazione     AS NumeroTransazione "
        sql = sql & vbCrLf & "  , P.DataTransazione     AS DataTransazione "
        sql = sql & vbCrLf & "  , P.IDConto     AS IDConto "
        sql = sql & vbCrLf & "  , P.IDContatto     AS IDContatto "
        sql = sql & vbCrLf & "  , P.IdValuta     AS IdValuta "
        sql = sql & vbCrLf & "  , P.ImportoDepositi     AS ImportoDepositi "
        sql = sql & vbCrLf & "  , P.ImportoPrelievi     AS ImportoPrelievi "
        sql = sql & vbCrLf & "  , P.Description     AS Description "
        sql = sql & vbCrLf & "  , P.Ref_Nr     AS Ref_Nr "
        sql = sql & vbCrLf & "  , P.EuroDepositi     AS EuroDepositi "
        sql = sql & vbCrLf & "  , P.EuroPrelievi     AS EuroPrelievi "
        sql = sql & vbCrLf & "  , P.IdProgetto     AS IdProgetto "
        sql = sql & vbCrLf & "  , P.DataReport     AS DataReport "
        sql = sql & vbCrLf & "  , P.Spunta     AS Spunta "
        sql = sql & vbCrLf & "  , P.Correzione     AS Correzione "
        sql = sql & vbCrLf & "  , P.Definito     AS Definito "
        sql = sql & vbCrLf & "  , P.IdSede     AS IdSede "
        sql = sql & vbCrLf & "  , P.IdProgettoAdmin     AS IdProgettoAdmin "
        sql = sql & vbCrLf & "  , P.idprogettorendiconto     AS idprogettorendiconto "
        sql = sql & vbCrLf & "  , P.idgruppo     AS idgruppo "
        sql = sql & vbCrLf & "  , P.SezIva     AS SezIva "
        sql = sql & vbCrLf & "  , P.TipoIva     AS TipoIva "
        sql = sql & vbCrLf & "  , P.NumeroFattura     AS NumeroFattura "
        sql = sql & vbCrLf & "  , P.NumeroFatturaAcquisto     AS NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "  , P.DataFattura     AS DataFattura "
        sql = sql & vbCrLf & "  , P.TraIva     AS TraIva "
        sql = sql & vbCrLf & "  , P.Aliquota     AS Aliquota "
        sql = sql & vbCrLf & "  , P.QuotaDeduzione     AS QuotaDeduzione "
        sql = sql & vbCrLf & "  , P.IdSedeCompetenza     AS IdSedeCompetenza "
        sql = sql & vbCrLf & "  , P.IdSedeAmm     AS IdSedeAmm "
        sql = sql & vbCrLf & "  , P.IdPrevidenza     AS IdPrevidenza "
        sql = sql & vbCrLf & "  , P.IdImpegnoDettaglio     AS IdImpegnoDettaglio "
        sql = sql & vbCrLf & "  , P.Seleziona     AS Seleziona "
        sql = sql & vbCrLf & "  , P.Badge     AS Badge "
        sql = sql & vbCrLf & "  , P.DareRendiconto     AS DareRendiconto "
        sql = sql & vbCrLf & "  , P.AvereRendiconto     AS AvereRendiconto "
        sql = sql & vbCrLf & "  , P.IsoValuta     AS IsoValuta "
        sql = sql & vbCrLf & "  , P.DareBLoco     AS DareBLoco "
        sql = sql & vbCrLf & "  , P.AvereBLoco     AS AvereBLoco "
        sql = sql & vbCrLf & "  , P.TassoCambio     AS TassoCambio "
        sql = sql & vbCrLf & "  , P.idPagamento     AS idPagamento "
        sql = sql & vbCrLf & "  , P.TassoBil     AS TassoBil "
        sql = sql & vbCrLf & "  , P.Loco     AS Loco "
        sql = sql & vbCrLf & "  , P.NrPr     AS NrPr "
        sql = sql & vbCrLf & " FROM partitadoppia P"
        sql = sql & vbCrLf & " WHERE "



        ' Example: a transaction at IdSede 2 with three rows, one at Loco = 0 and two at Loco = 1,
        ' shows one row in PN_HQ and none in PN_Loco; with all three at 1, all three show in
        ' PN_Loco.
        sql = sql & vbCrLf & " ( NOT EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   PN_HQ AS BB1 "

        sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = P.NumeroTransazione) AND (BB1.IdSede = P.IdSede)) "
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  )"
        cn.Execute(sql)

        ' Clears the shared sql string before leaving; Exit Sub keeps normal flow from falling
        ' into the L0 handler.
        sql = ""
        Exit Sub
' Resume Next returns to the statement after the failing one, so a failed CREATE, DROP, ALTER or
' UPDATE is skipped and the remaining statements still run.
L0:
        Resume Next
    End Sub




End Module
