' Classifies the rows of partitadoppiaExtra as Loco = 1 or Loco = 0 and publishes each side as a
' view. CreaQueryBilanciExtra first makes sure several objects exist: the helper table
' TabellaContiSpesoSede, the group-code views BilancioLoco, BilancioHQ and BilancioMix, and the
' Loco column. It then sets Loco to 1 on every row in scope and runs a fixed sequence of updates
' that move whole transactions, keyed by NumeroTransazione and IdSede, to 0 or back to 1. Later
' updates override earlier ones, so the order of the statements decides the result. Finally
' PN_HQExtra and PN_LocoExtra are built over the flags. Each statement is assembled in the shared
' variable sql and executed through cn, with errors skipped throughout.
Partial Module CreaViewes_14
    Public Sub CreaQueryBilanciExtra()
        ' Errors are ignored from here on, so a CREATE or ALTER on an object that already exists
        ' fails silently and the method carries on with the next statement.
        On Error Resume Next
        ' Sets the shared NomeContabilità to the name of the table this method flags, before any
        ' statement runs.
        NomeContabilità = "partitadoppiaExtra"

        ' There is no existence check: when TabellaContiSpesoSede is already present the CREATE
        ' fails and is skipped. Its idConto values are read by the fourth Loco = 0 update below,
        ' while Sel is not read anywhere in this method.
        sql = "CREATE TABLE [TabellaContiSpesoSede]("
        sql = sql & vbCrLf & " " & vbTab & "[id] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " ," & vbTab & "[idConto] [int] NULL"
        sql = sql & vbCrLf & " ," & vbTab & "[Sel] [bit] NULL"

        sql = sql & vbCrLf & " ) "

        cn.Execute(sql)

        ' Views are created only when TrovaVIEW reports them missing, so editing the SQL text
        ' below does not change a view that already exists in the database. BilancioLoco keeps the
        ' listed codes ending in .2: the D and C.I codes under IDMacroContiCoge 2, and the B.III,
        ' C.II and C.IV codes under 3.
        If Not TrovaVIEW("BilancioLoco") Then
            sql = "CREATE VIEW BilancioLoco as("

            sql = sql & vbCrLf & " SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (( IDMacroContiCoge= 2) AND ("
            sql = sql & vbCrLf & " IdCodice = 'D.IV.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='C.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XI.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.IV.II.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.V.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.V.II.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.VI.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.VI.II.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XII.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XII.II.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XIII.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XIII.II.2'))"
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " (( IDMacroContiCoge= 3) AND ("
            sql = sql & vbCrLf & " IdCodice = 'B.III.2.d.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='B.III.2.d.II.2'"

            sql = sql & vbCrLf & " OR IDCodice ='C.II.5.I.2'"
            sql = sql & vbCrLf & " OR IDCodice ='C.II.5.II.2'"
            sql = sql & vbCrLf & " OR IDCodice ='C.IV.1.2'"
            sql = sql & vbCrLf & " OR IDCodice ='C.IV.2.2'"
            sql = sql & vbCrLf & " OR IDCodice ='C.IV.3.2'))"

            sql = sql & vbCrLf & "  )"

            cn.Execute(sql)
        End If
        If Not TrovaVIEW("BilancioHq") Then
            ' BilancioHQ lists the same positions as BilancioLoco, with the final .2 replaced by
            ' .1 and under the same IDMacroContiCoge values, so the two views never share a code.
            sql = "CREATE VIEW BilancioHQ as("

            sql = sql & vbCrLf & " SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (( IDMacroContiCoge= 2) AND ("
            sql = sql & vbCrLf & " IdCodice = 'D.IV.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='C.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XI.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.IV.II.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.V.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.V.II.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.VI.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.VI.II.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XII.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XII.II.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XIII.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XIII.II.1'))"
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " (( IDMacroContiCoge= 3) AND ("
            sql = sql & vbCrLf & " IdCodice = 'B.III.2.d.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='B.III.2.d.II.1'"

            sql = sql & vbCrLf & " OR IDCodice ='C.II.5.I.1'"
            sql = sql & vbCrLf & " OR IDCodice ='C.II.5.II.1'"
            sql = sql & vbCrLf & " OR IDCodice ='C.IV.1.1'"
            sql = sql & vbCrLf & " OR IDCodice ='C.IV.2.1'"
            sql = sql & vbCrLf & " OR IDCodice ='C.IV.3.1'))"
            sql = sql & vbCrLf & "  )"

            ' From here a failing statement jumps to VAI, which resumes at the next statement, so
            ' errors are still skipped.
            On Error GoTo VAI
            cn.Execute(sql)
        End If
        ' BilancioMix reads BilancioHq and BilancioLoco, so those two views must be created first.
        ' It takes the listed .3 codes, the B.I and E.I prefixes, and every group code that is
        ' missing from both of the other two views.
        If Not TrovaVIEW("BilancioMix") Then
            sql = "CREATE VIEW BilancioMix AS ("

            sql = sql & vbCrLf & " SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee"
            sql = sql & vbCrLf & " WHERE"
            sql = sql & vbCrLf & " (( IDMacroContiCoge= 2) AND ("
            sql = sql & vbCrLf & " IdCodice = 'D.IV.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='C.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XI.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.IV.II.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.V.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.V.II.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.VI.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.VI.II.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XII.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XII.II.3'"
            sql = sql & vbCrLf & " OR IDCodice ='D.XIII.I.3'"
            ' LIKE 'B.I%' also matches every code that starts with B.II or B.III, for example
            ' 'B.III.2.d.I.3', under IDMacroContiCoge 2; likewise 'E.I%' matches E.II and E.III
            ' codes.
            sql = sql & vbCrLf & " OR IDCodice like 'B.I%'"
            sql = sql & vbCrLf & " OR IDCodice like 'E.I%'"

            sql = sql & vbCrLf & " OR IDCodice ='D.XIII.II.3'))"
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " (( IDMacroContiCoge= 3) AND ("
            sql = sql & vbCrLf & " IdCodice = 'B.III.2.d.I.3'"
            sql = sql & vbCrLf & " OR IDCodice like 'E.I%'"
            sql = sql & vbCrLf & " OR IDCodice ='B.III.2.d.II.3'"
            sql = sql & vbCrLf & " OR IDCodice ='C.II.5.I.3'"
            sql = sql & vbCrLf & " OR IDCodice ='C.II.5.II.3'))"
            ' This branch does not test the IDMacroContiCoge of the outer row. Any
            ' GruppiCogeRiclCee row whose code appears in neither BilancioHq nor BilancioLoco
            ' joins BilancioMix, whatever its macro value. The Id between 2 and 3 test holds for
            ' every row of those two views.
            sql = sql & vbCrLf & " OR (NOT Exists (select IdGruppi from BilancioHq where (Id between 2 and 3) and IdGruppi = GruppiCogeRiclCee.idcodice)"
            sql = sql & vbCrLf & " AND NOT Exists (select IdGruppi from BilancioLoco where (Id between 2 and 3) and IdGruppi = GruppiCogeRiclCee.idcodice))"
            sql = sql & vbCrLf & "  )"
            cn.Execute(sql)
        End If

        On Error GoTo VAI
        On Error Resume Next
        ' Adds the Loco flag; when the column already exists the ALTER fails and is skipped.
        sql = "Alter TABLE [PartitadoppiaExtra] Add"
        sql = sql & vbCrLf & " " & vbTab & "[Loco] [bit] NULL"

        cn.Execute(sql)

        On Error GoTo VAI
        ' Starts the pass by setting Loco = 1 on every row in scope. NOT loco = 1 is unknown for
        ' NULL, hence the separate IS NULL test. When IsNt(Id_Progetto) is 0 the scope is that
        ' idprogettorendiconto; otherwise every update runs on the whole table.
        sql = "UPDATE partitadoppiaExtra SET Loco = 1 "
        sql = sql & vbCrLf & " where ((NOT loco = 1) Or (Loco is NULL)) "

        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
        End If

        cn.Execute(sql)

        On Error GoTo VAI
        ' First Loco = 0 rule, applied to every row of a transaction (same NumeroTransazione and
        ' IdSede). It fires when some row is on a BilancioHQ account and no row with IdSedeAmm > 1
        ' is on a BilancioLoco account. Example: transaction 500 at IdSede 3 has a row on mastro
        ' 2, group 'C.I.1', and nothing on a .2 code, so all its rows become 0. Add a row with
        ' IdSedeAmm 2 on 'C.I.2' and the transaction stays 1.
        sql = "UPDATE  partitadoppiaExtra  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        ' The project test and its AND come before the EXISTS, so the WHERE stays valid whether or
        ' not the filter is added.
        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   partitadoppiaExtra AS BB1 "
        ' A conti row matches a view only on both IdMastro = Id and idgruppi = IdGruppi, so a code
        ' counts only under the IDMacroContiCoge it is listed with.
        sql = sql & vbCrLf & "        INNER JOIN conti AS COT1 ON COT1.IdConto = BB1.IDConto"
        sql = sql & vbCrLf & "        INNER JOIN BilancioHQ BH ON (BH.IdGruppi = COT1.idgruppi) AND (BH.Id = COT1.IdMastro)  "

        sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = partitadoppiaExtra.NumeroTransazione) AND (BB1.IdSede = partitadoppiaExtra.IdSede) "
        sql = sql & vbCrLf & "        )"
        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "              FROM   partitadoppiaExtra AS BB INNER JOIN"
        sql = sql & vbCrLf & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"

        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = partitadoppiaExtra.NumeroTransazione) AND (BB.IdSede = partitadoppiaExtra.IdSede) AND (BB.IdSedeAmm > 1)))"

        On Error GoTo VAI
        cn.Execute(sql)

        'per tutte le transazioni con la sede amministrativa l'importo passa ad HQ
        sql = "UPDATE  partitadoppiaExtra  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        ' The match is by transaction: one row with idsedeamm = 1 on a BilancioMix account moves
        ' every row sharing its NumeroTransazione and IdSede, including rows with another
        ' idsedeamm. Unlike the previous rule, a BilancioLoco row in the same transaction does not
        ' stop it.
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   partitadoppiaExtra AS BB "
        sql = sql & vbCrLf & "        INNER JOIN conti AS COT ON COT.IdConto = BB.IDConto"
        sql = sql & vbCrLf & "        INNER JOIN BilancioMIX BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)  "
        sql = sql & vbCrLf & "        WHERE (BB.idsedeamm = 1) and  (BB.NumeroTransazione = partitadoppiaExtra.NumeroTransazione) AND (BB.IdSede = partitadoppiaExtra.IdSede) And (BB.idsedeamm = 1)) "
        sql = sql & vbCrLf & "  )"

        On Error GoTo VAI
        cn.Execute(sql)

        ' Third rule: a transaction that has a row on the account returned by Id_contoApertura(),
        ' with idsedeamm 1 on that row, goes wholly to Loco = 0.
        sql = "UPDATE  partitadoppiaExtra  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  numerotransazione FROM  partitadoppiaExtra AS B "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione =  partitadoppiaExtra.NumeroTransazione) and (B.idsede = partitadoppiaExtra.IdSede)"
        sql = sql & vbCrLf & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbCrLf & "      and (B.idsedeamm = 1)   "
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "    )"
        cn.Execute(sql)

        ' Fourth rule: a row on any idconto listed in TabellaContiSpesoSede, whatever its Sel,
        ' moves its whole transaction to 0. The same BilancioLoco exception as the first rule
        ' applies, and an empty TabellaContiSpesoSede makes this update change nothing.
        sql = "UPDATE  partitadoppiaExtra  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  numerotransazione FROM  partitadoppiaExtra AS BH "
        sql = sql & vbCrLf & "              inner join  TabellaContiSpesoSede TBCS  ON BH.idconto = TBCS.idconto "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (BH.NumeroTransazione =  partitadoppiaExtra.NumeroTransazione) and (BH.idsede =  partitadoppiaExtra.IdSede)"
        sql = sql & vbCrLf & "      ))  "
        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "              FROM   partitadoppiaExtra AS BB INNER JOIN"
        sql = sql & vbCrLf & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"

        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = partitadoppiaExtra.NumeroTransazione) AND (BB.IdSede = partitadoppiaExtra.IdSede) AND (BB.IdSedeAmm > 1)))"

        cn.Execute(sql)

        ' Runs after the Loco = 0 rules, so it can undo them. In a transaction with a row on the
        ' Id_contoApertura() account, each row whose own idsedeamm is above 1 goes back to 1. The
        ' idsedeamm test is on the updated row, not on the transaction. Example: a transaction
        ' with rows at idsedeamm 1 and 2 that the third rule set to 0 ends with those rows at 0
        ' and 1.
        sql = "UPDATE  partitadoppiaExtra  set Loco = 1 "
        sql = sql & vbCrLf & " WHERE "
        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT  idconto FROM  partitadoppiaExtra AS B "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione =  partitadoppiaExtra.NumeroTransazione) and (B.idsede = partitadoppiaExtra.IdSede)"
        sql = sql & vbCrLf & "      and (b.idconto = " & Id_contoApertura() & " )"
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & "  and (partitadoppiaExtra.idsedeamm > 1)   "

        cn.Execute(sql)

        ' Any row in scope whose Loco is still NULL becomes 0, so it is counted on the PN_HQExtra
        ' side.
        sql = "UPDATE  partitadoppiaExtra  set Loco = 0  WHERE Loco is NULL"
        If IsNt(Id_Progetto) = 0 Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"

        End If

        cn.Execute(sql)

        ' PN_HQExtra exposes every column of the rows flagged Loco = 0. It has no
        ' idprogettorendiconto filter, so it covers all projects regardless of the scope used by
        ' the updates.
        If Not TrovaVIEW("PN_HQExtra") Then
            sql = "create view [PN_HQExtra] as ( "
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
            sql = sql & vbCrLf & "  , P.TassoCambio     AS TassoCambio "
            sql = sql & vbCrLf & "  , P.idPagamento     AS idPagamento "
            sql = sql & vbCrLf & "  , P.Loco     AS Loco "
            sql = sql & vbCrLf & " FROM partitadoppiaExtra P"
            sql = sql & vbCrLf & " WHERE Loco = 0"
            sql = sql & vbCrLf & "  )"
            On Error Resume Next
            cn.Execute(sql)
        End If

        ' PN_LocoExtra reads PN_HQExtra, so it must be created after it. It selects by transaction
        ' rather than by flag. A row is listed only when neither it nor any row with the same
        ' NumeroTransazione and IdSede has Loco = 0, so a row left with NULL Loco also lands here.
        If Not TrovaVIEW("PN_LocoExtra") Then
            sql = "create view [PN_LocoExtra] as ( "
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
            sql = sql & vbCrLf & "  , P.TassoCambio     AS TassoCambio "
            sql = sql & vbCrLf & "  , P.idPagamento     AS idPagamento "
            sql = sql & vbCrLf & "  , P.Loco     AS Loco "
            sql = sql & vbCrLf & " FROM partitadoppiaExtra P"

            sql = sql & vbCrLf & " WHERE "

            sql = sql & vbCrLf & " ( NOT EXISTS "
            sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
            sql = sql & vbCrLf & "        FROM   PN_HQExtra AS BB1 "
            sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = P.NumeroTransazione) AND (BB1.IdSede = P.IdSede)) "
            sql = sql & vbCrLf & "  )"
            sql = sql & vbCrLf & "  )"

            cn.Execute(sql)
        End If

        ' Empties the shared sql text before leaving.
        sql = ""
        ' Leaves before the label, so normal flow does not fall into the VAI handler.
        Exit Sub

' Target of On Error GoTo VAI: Resume Next clears the error and continues with the statement after
' the one that failed, so a failing update or CREATE is skipped and the rest of the sequence still
' runs.
VAI:
        Resume Next
    End Sub
End Module
