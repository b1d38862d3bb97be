' Rebuilds, on the cn_Synchro connection, the SQL views and flags that split partitadoppia
' postings between a local ledger (Loco = 1) and a head-office ledger (Loco = 0).
' CreaQueryBilanciSynchro first creates the TabellaContiSpesoSede table and the BilancioLoco,
' BilancioHQ and BilancioMix views, which sort GruppiCogeRiclCee groups. It then adds a Loco bit
' column and runs a fixed sequence of UPDATEs in which later steps override earlier ones. Last, it
' recreates PN_HQ (rows with Loco = 0) and PN_Loco (transactions with no PN_HQ row). The views
' must be created in this order because BilancioMix reads the other two Bilancio views and PN_Loco
' reads PN_HQ; System.Reflection supplies Missing.Value, which leaves Execute's RecordsAffected
' argument out.
Imports System.Reflection

Partial Module CreaViewes_14
    ''' <summary>
    ''' Runs every statement as plain text through cn_Synchro.Execute and never reports failure:
    ''' under On Error Resume Next, or the L0 handler that resumes at the next statement, a failing
    ''' CREATE, DROP or UPDATE is skipped and the rest still runs. When IsNt(Id_Progetto) is false,
    ''' each Loco UPDATE is limited to rows whose idprogettorendiconto equals Id_Progetto, whose
    ''' value is pasted straight into the SQL text.
    ''' </summary>
    Public Sub CreaQueryBilanciSynchro()
        ' Errors are ignored from here, so creating a table that already exists or dropping a view
        ' that is absent does not stop the rebuild.
        On Error Resume Next
        ' Defaults NomeContabilità to Partitadoppia when IsNt(NomeContabilità) is true.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' TabellaContiSpesoSede lists accounts by idConto. Step 5 below joins on idConto alone, so
        ' the Sel column does not change which transactions are marked. If the table already
        ' exists, this CREATE fails and is skipped, and the table keeps its rows.
        sql = "CREATE TABLE [TabellaContiSpesoSede]("
        sql = sql & vbCrLf & " 	[id] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " ,	[idConto] [int] NULL"
        sql = sql & vbCrLf & " ,	[Sel] [bit] NULL"
        sql = sql & vbCrLf & " ) "
        cn_Synchro.Execute(sql, Missing.Value, )
        ' Old views are dropped before they are recreated because CREATE VIEW fails when the name
        ' exists. On a first run these DROPs fail and their errors are skipped.
        sql = "DROP VIEW BilancioLoco "
        cn_Synchro.Execute(sql, Missing.Value, )
        sql = "DROP VIEW BilancioMix "
        cn_Synchro.Execute(sql, Missing.Value, )
        sql = "DROP VIEW BilancioHQ "
        cn_Synchro.Execute(sql, Missing.Value, )

        ' BilancioLoco selects the listed group codes ending in .2 for macro accounts 2 and 3.
        ' Each row gives Id (the macro account) and IdGruppi (the code), which the UPDATEs join to
        ' conti.IdMastro and conti.idgruppi. Example: a group with IDMacroContiCoge = 2 and
        ' IdCodice 'C.I.2' is listed, but the same code under macro 1 is not.
        sql = "CREATE VIEW BilancioLoco as("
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
        cn_Synchro.Execute(sql, Missing.Value, )


        ' BilancioHQ has the same shape as BilancioLoco but uses the matching codes ending in .1,
        ' for example 'B.III.1' under macro 3.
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
        ' From here, errors jump to L0, which resumes at the statement after the failing one, so a
        ' failed CREATE still lets the procedure continue.
        On Error GoTo L0
        cn_Synchro.Execute(sql, Missing.Value, )
        ' BilancioMix takes the listed .3 codes, every macro 2 code starting 'B.I' or 'E.I', every
        ' macro 3 code starting 'E.I', and any group not found in BilancioHQ or BilancioLoco. It
        ' must be created after those two views, since its NOT EXISTS clauses read them.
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
        ' LIKE 'B.I%' fixes only the prefix, so it also matches codes such as 'B.II' or 'B.III.2'.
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
        ' This is the catch-all: a group is added when neither other view holds the same Id and
        ' code. Those views hold only Id 2 and 3, so every group with IDMacroContiCoge = 1 or 4,
        ' for example, lands in BilancioMix. A macro 2 group coded 'D.V.I.2' does not, because
        ' BilancioLoco has it.
        sql = sql & vbCrLf & " OR (NOT Exists (select IdGruppi from BilancioHq where (Id between 2 and 3) and IdGruppi = GruppiCogeRiclCee.idcodice  AND (Id = GruppiCogeRiclCee.IDMacroContiCoge) )"
        sql = sql & vbCrLf & " AND NOT Exists (select IdGruppi from BilancioLoco where (Id between 2 and 3) and IdGruppi = GruppiCogeRiclCee.idcodice  AND (Id = GruppiCogeRiclCee.IDMacroContiCoge) ))"
        sql = sql & vbCrLf & "  )"
        cn_Synchro.Execute(sql, Missing.Value, )
        On Error GoTo L0

        On Error Resume Next
        ' Adds the nullable Loco bit to both tables. Once the column exists, the ALTER fails and
        ' is skipped, so the procedure can run again.
        sql = "Alter TABLE [Partitadoppia] Add"
        sql = sql & vbCrLf & " 	[Loco] [bit] NULL"

        cn_Synchro.Execute(sql, Missing.Value, )
        sql = "Alter TABLE [PartitadoppiaExtra] Add"
        sql = sql & vbCrLf & " 	[Loco] [bit] NULL"

        cn_Synchro.Execute(sql, Missing.Value, )
        On Error GoTo L0
        ' Step 1 sets every in-scope row to Loco = 1, and the later UPDATEs clear it to 0 for
        ' head-office transactions. The IS NULL test is needed because NOT loco = 1 is unknown,
        ' not true, when Loco is NULL, so those rows would otherwise be skipped.
        sql = "UPDATE PARTITADOPPIA SET Loco = 1 "
        sql = sql & vbCrLf & " where ((NOT loco = 1) Or (Loco is NULL)) "
        ' With Id_Progetto = 7, for example, this appends AND (idprogettorendiconto = 7) after the
        ' Loco test.
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
        End If
        cn_Synchro.Execute(sql, Missing.Value, )
        On Error GoTo L0
        ' Step 2 works per transaction, which is identified by NumeroTransazione together with
        ' IdSede. Every row of a transaction gets Loco = 0 when any of its rows posts to an
        ' account whose mastro and group are in BilancioHQ, unless some row posts to a
        ' BilancioLoco account with IdSedeAmm above 1.
        sql = "UPDATE  partitadoppia  set Loco = 0 "
        sql = sql & vbCrLf & " WHERE "
        ' The project filter comes first and ends with AND so that the EXISTS clause can follow it
        ' directly. Without a project, the WHERE clause starts at EXISTS.
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"
            sql = sql & vbCrLf & " AND"
        End If
        sql = sql & vbCrLf & "  EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   partitadoppia AS BB1 "
        sql = sql & vbCrLf & "        INNER JOIN conti AS COT1 ON COT1.IdConto = BB1.IDConto"
        sql = sql & vbCrLf & "        INNER JOIN BilancioHQ BH ON (BH.IdGruppi = COT1.idgruppi) AND (BH.Id = COT1.IdMastro)  "
        ' Partitadoppia here refers to the outer row being updated, which ties each inner match to
        ' that row's own transaction and seat.
        sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB1.IdSede = Partitadoppia.IdSede) "
        sql = sql & vbCrLf & "        )"

        ' This NOT EXISTS guard gives BilancioLoco accounts priority: one local-account row at an
        ' administrative seat above 1 keeps the whole transaction at Loco = 1.
        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & "             (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbCrLf & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"

        On Error GoTo L0
        cn_Synchro.Execute(sql, Missing.Value, )
        ' Step 3 clears Loco in the same way for transactions with a BilancioMix account row whose
        ' own idsedeamm is 1, again unless a BilancioLoco row with IdSedeAmm above 1 exists.
        ' Example: a transaction with one row on a Mix account at seat 1 and one row on a Loco
        ' account at seat 2 keeps Loco = 1.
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
        cn_Synchro.Execute(sql, Missing.Value, )

        ' Step 4 clears every row of a transaction that has a row on the Id_contoApertura()
        ' account with idsedeamm = 1, and no BilancioLoco exception applies. Id_contoApertura() is
        ' called while the text is built, and its result is pasted in.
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
        cn_Synchro.Execute(sql, Missing.Value, )

        ' Step 5 clears transactions that touch any account listed in TabellaContiSpesoSede, with
        ' the same BilancioLoco guard as steps 2 and 3.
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
        sql = sql & vbCrLf & "              FROM   partitadoppia AS BB INNER JOIN"
        sql = sql & vbCrLf & "                             conti AS CC ON BB.IDConto = CC.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                             BilancioLoco AS BL ON CC.IdMastro = BL.Id AND CC.idgruppi = BL.IdGruppi"
        sql = sql & vbCrLf & "              WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) AND (BB.IdSede = Partitadoppia.IdSede) AND (BB.IdSedeAmm > 1)))"
        cn_Synchro.Execute(sql, Missing.Value, )
        ' Step 6 runs after step 4 and sets Loco = 1 again on rows whose own idsedeamm is above 1,
        ' in transactions that hold an Id_contoApertura() row at any seat. Example: an opening row
        ' at seat 1 and a row at seat 2 both become 0 in step 4, and here the seat 2 row goes back
        ' to 1. Moving this step before step 4 would undo that.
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
        cn_Synchro.Execute(sql, Missing.Value, )
        ' Step 7 sets any Loco value that is still NULL to 0, with the same project scope as the
        ' other steps.
        sql = "UPDATE  partitadoppia  set Loco = 0  WHERE Loco is NULL"
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto & ")"

        End If


        cn_Synchro.Execute(sql, Missing.Value, )

        ' Drop errors are ignored when the views are absent. PN_Loco is dropped first because it
        ' selects from PN_HQ.
        On Error Resume Next
        sql = "DROP VIEW PN_Loco "
        cn_Synchro.Execute(sql, Missing.Value, )
        sql = "DROP VIEW PN_HQ "
        cn_Synchro.Execute(sql, Missing.Value, )

        ' PN_HQ exposes the listed partitadoppia columns for rows with Loco = 0. A NULL Loco is
        ' excluded, since NULL = 0 is not true.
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
        sql = sql & vbCrLf & " WHERE Loco = 0"
        sql = sql & vbCrLf & "  )"
        ' Create errors are skipped here as well, so PN_Loco is still attempted if PN_HQ fails.
        On Error Resume Next

        cn_Synchro.Execute(sql, Missing.Value, )




        ' PN_Loco takes every row of each transaction (NumeroTransazione plus IdSede) that has no
        ' row in PN_HQ, whatever the row's own Loco value. As a result, a Loco = 1 row in a
        ' transaction that also has a Loco = 0 row, as step 6 can leave, appears in neither view.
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
        sql = sql & vbCrLf & " ( NOT EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   PN_HQ AS BB1 "
        sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = P.NumeroTransazione) AND (BB1.IdSede = P.IdSede)) "
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  )"
        cn_Synchro.Execute(sql, Missing.Value, )
        ' Clears the shared sql text after the last statement.
        sql = ""
        ' Exit Sub keeps the normal path from running into L0, because Resume Next there without
        ' an active error would raise an error itself.
        Exit Sub

' This is the handler for On Error GoTo L0: it resumes at the statement after the one that failed.
L0:
        Resume Next

    End Sub


End Module
