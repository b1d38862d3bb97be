' Sets up and fills the tables that assign each account in conti to a balance-sheet area, then
' recomputes IdGruppoC in GruppiCogeRiclCee. The single routine first creates the area tables,
' then copies group and macro codes from Gruppicoge onto conti, then writes the fixed area list
' 0–5. It then rebuilds the account-to-area links in AreaBilOng through an ordered chain of
' inserts followed by overriding updates. Every statement goes through the shared sql string and
' the cn connection or the rrcd1 recordset. Errors are silently skipped until the final block,
' where each error is shown and then skipped.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Module GestioneBilanci
    ''' <summary>
    ''' Steps run in a fixed order: schema, conti codes, area list, AreaBilOng links, then
    ''' IdGruppoC. The area rules read the idgruppi and idmastro values written just before them.
    ''' </summary>
    Public Sub Aggiorna_idAreaBilaOng()
        ' Every failing statement is skipped until the handler changes further down, so CREATE
        ' TABLE on a table that already exists just moves on to the next step.
        On Error Resume Next
        sql = "create table "
        sql = sql + vbCrLf + " AreeProgetti "
        sql = sql + vbCrLf + " ("
        sql += vbCrLf + " IdAutonumber int not null identity(1,1),"
        sql += vbCrLf + " Codice  nvarchar(255) null ,Descrizione nvarchar(255) null"
        sql += vbCrLf + " ) "
        Call EseguiSqlComm(sql)
        sql = "create table "
        sql = sql + vbCrLf + " AreeBilanci "
        sql = sql + vbCrLf + " ("
        sql = sql + vbCrLf + " IdAreaBil int null,"
        sql = sql + vbCrLf + " Descrizione nvarchar(100) null"
        sql = sql + vbCrLf + " ) "
        ' AreeBilanci has no identity column; its rows are keyed by the fixed IdAreaBil values 0–5
        ' written below.
        Call EseguiSqlComm(sql)
        sql = "create table "
        sql = sql + vbCrLf + " AreaBilProgetti "
        sql = sql + vbCrLf + " ("
        sql += vbCrLf + " idAutonumber int not null identity(1,1),"
        sql = sql + vbCrLf + " Idprogetto int  null ,"
        sql = sql + vbCrLf + " IdAreaBil int null,"
        sql += vbCrLf + " CoFin Bit not null default '1'"
        sql = sql + vbCrLf + " ) "
        Call EseguiSqlComm(sql)
        '------------------
        sql = "Alter table "
        sql = sql + vbCrLf + " AreaBilProgetti "
        ' Adds CoFin to an AreaBilProgetti created before that column existed; when the column is
        ' already there, the error is ignored.
        sql += vbCrLf + " add CoFin Bit not null default '1'"
        sql = sql + vbCrLf + "  "
        Call EseguiSqlComm(sql)
        '------------------------------------------------------------------
        sql = "select "
        sql += vbCrLf + " conti.IdGruppoCoge,gruppicoge.idgruppi, gruppicoge.idmacro"
        sql += vbCrLf + " from conti"
        sql += vbCrLf + " inner join gruppicoge"
        sql += vbCrLf + " on gruppicoge.idgruppo = conti.idgruppocoge"
        If Id_SedeGlobale > 1 Then
            sql += vbCrLf + " WHERE gruppicoge.idmacro =3 AND (gruppicoge.IDGruppi like 'C.IV.%.2')"
        End If
        sql += vbCrLf + " group by"
        sql += vbCrLf + " conti.IdGruppoCoge,gruppicoge.idgruppi, gruppicoge.idmacro"
        ' The NOT … IS NULL guard keeps an account's current idgruppi when its IdGruppoCoge has no
        ' Gruppicoge row, instead of blanking it.
        sql = "update conti set idgruppi = (Select IdGruppi from Gruppicoge Where idgruppo = conti.IdGruppoCoge) where not (Select IdGruppi from Gruppicoge Where idgruppo = conti.IdGruppoCoge) IS NULL"
        cn.Execute(sql)
        ' idmastro, copied from IdMacro, is the value the area rules below filter on (1, 4, 2–3,
        ' >4).
        sql = "update conti set idmastro = (Select IdMacro from Gruppicoge Where idgruppo = conti.IdGruppoCoge) WHERE NOT (Select IdMacro from Gruppicoge Where idgruppo = conti.IdGruppoCoge) IS NULL"
        cn.Execute(sql)

        ' Each area is upserted: if the id is missing it is added, and the description is
        ' overwritten either way, so repeated runs leave exactly one row per id 0–5.
        rrcd1.Open("select * from areebilanci where IdAreaBil = 0")
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idareabil").Value = 0
        End If
        rrcd1.Fields("descrizione").Value = "Voci Patrimoniali"
        rrcd1.Update()
        rrcd1.Close()
        rrcd1.Open("select * from areebilanci where IdAreaBil = 1")
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idareabil").Value = 1
        End If
        rrcd1.Fields("descrizione").Value = "Attività Tipiche"
        rrcd1.Update()
        rrcd1.Close()
        rrcd1.Open("select * from areebilanci where IdAreaBil = 2")
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idareabil").Value = 2
        End If
        rrcd1.Fields("descrizione").Value = "Attività Promozionali e di raccolta fondi"
        rrcd1.Update()
        rrcd1.Close()
        rrcd1.Open("select * from areebilanci where IdAreaBil = 3")
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idareabil").Value = 3
        End If
        rrcd1.Fields("descrizione").Value = "Attività Accessorie"
        rrcd1.Update()
        rrcd1.Close()
        rrcd1.Open("select * from areebilanci where IdAreaBil = 4")
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idareabil").Value = 4
        End If
        rrcd1.Fields("descrizione").Value = "Oneri/Proventi Finanziari e Patrimoniali Correnti e Straordinari"
        rrcd1.Update()
        rrcd1.Close()
        rrcd1.Open("select * from areebilanci where IdAreaBil = 5")
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idareabil").Value = 5
        End If
        rrcd1.Fields("descrizione").Value = "Oneri di supporto generale"
        rrcd1.Update()
        rrcd1.Close()
        ' Area 6 is removed if present, leaving only ids 0–5 in AreeBilanci.
        rrcd1.Open("select * from areebilanci where IdAreaBil = 6")
        If Not rrcd1.EOF Then
            rrcd1.Delete()
        End If
        rrcd1.Close()
        '=======================================================================
        sql = "update conti set idgruppi= (select idgruppi from gruppicoge GC where GC.idgruppo=conti.idgruppocoge)"
        sql += vbCrLf + " where idprogetto = 10000001"
        cn.Execute(sql)
        ' All links for project 10000001 accounts are dropped so the rules below rebuild them from
        ' scratch; links of other projects stay and are only added to.
        sql = "delete from Areabilong where exists"
        sql += vbCrLf + " (select idconto from  conti where conti.idconto = AreaBilOng.idconto  "
        sql += vbCrLf + " and conti.idprogetto =10000001 )"
        cn.Execute(sql)
        ' Accounts of projects above 10000001 take their area from AreaBilProgetti. NOT EXISTS
        ' sees only rows present before the statement, so a project with two AreaBilProgetti rows
        ' gives its unlinked accounts two links.
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " AreaBilProgetti.IdAreaBil"
        sql = sql + vbCrLf + " from conti"
        sql = sql + vbCrLf + " inner join areabilprogetti on areabilprogetti.idprogetto= conti.idprogetto"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto >10000001 and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        ' From here each insert skips accounts already linked, so the first rule that matches an
        ' account decides its area; reordering these blocks changes results.
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 1"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        ' A LIKE pattern with no % acts as an exact match: 'A.1.1' matches only that code, not
        ' 'A.1.10'.
        sql = sql + vbCrLf + " and (conti.idgruppi like 'A.1.1') and (conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        '=======================
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 2"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        sql = sql + vbCrLf + " and (conti.idgruppi like 'A.1.2') and (conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 2"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        sql = sql + vbCrLf + " and (conti.idgruppi like 'A.1.3') and (conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        '=======================
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 3"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        ' Area 3 takes idmastro 1 accounts with exactly A.1.4, A.2, A.3 or A.4.
        sql = sql + vbCrLf + " and (conti.idgruppi like 'A.1.4' or conti.idgruppi like 'A.2' or conti.idgruppi like 'A.3' or conti.idgruppi like 'A.4') and (conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        '=======================
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 4"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        sql = sql + vbCrLf + " and (conti.idgruppi like 'A.5') and (conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 4"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        ' These three area-4 rules use prefixes and also accept idmastro 4. For example, idgruppi
        ' 'C.3' with idmastro 4 falls through the A rules and is linked here at the 'C%' rule.
        sql = sql + vbCrLf + " and (conti.idgruppi like 'E.2%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 4"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        sql = sql + vbCrLf + " and (conti.idgruppi like 'D.1%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 4"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        sql = sql + vbCrLf + " and (conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        '========================================================================
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 0"
        sql = sql + vbCrLf + " from conti where "
        sql = sql + vbCrLf + " conti.idmastro between 2 and 3"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        ' Catch-all for project 10000001: an idmastro 1 account with idgruppi 'A.9' matches no
        ' earlier rule and lands in area 5.
        sql = "insert into "
        sql = sql + vbCrLf + " AreaBilOng (idconto, idareabil)"
        sql = sql + vbCrLf + " select "
        sql = sql + vbCrLf + " conti.idconto,"
        sql = sql + vbCrLf + " 5"
        sql = sql + vbCrLf + " from conti"
        sql += vbCrLf + " where "
        sql = sql + vbCrLf + " conti.idprogetto =10000001 "
        sql = sql + vbCrLf + " and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql + vbCrLf + " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        cn.Execute(sql)
        '========================================================================
        sql = "update  "
        sql = sql + vbCrLf + " AreaBilOng set idareabil = 0"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " Exists (select idconto from conti where idconto = AreaBilOng.idconto and idmastro between 2 and 3) "
        cn.Execute(sql)
        ' Accounts with idmastro above 4 are also forced to area 0; idmastro 4 itself keeps its
        ' area.
        sql = "update  "
        sql = sql + vbCrLf + " AreaBilOng set idareabil = 0"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " Exists (select idconto from conti where idconto = AreaBilOng.idconto and idmastro > 4) "
        cn.Execute(sql)
        '******************************************************************************
        sql = "Alter table Gruppicogericlcee  DROP COLUMN IdGruppoC "
        cn.Execute(sql)
        sql = "Alter table Gruppicogericlcee ADD"
        sql = sql + vbCrLf + " IdGruppoC Nvarchar(8) NULL"
        cn.Execute(sql)
        ' The default is the first two characters, e.g. 'B.II' gives 'B.'; the updates below
        ' replace this for specific codes.
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 2)"
        cn.Execute(sql)
        ' For idMacro 2, code 'C.I' keeps its full value instead of 'C.'.
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = IdCodice where IdCodice = 'C.I' and idMacro = 2"
        cn.Execute(sql)
        ' From here each failing update shows its error text and then execution resumes at the
        ' following statement, so the later updates still run.
        On Error GoTo L0
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 4) where  idMacro = 4 and idCodice like 'C.15%' "
        cn.Execute(sql)
        ' C.16 codes keep six characters, e.g. 'C.16.d.x' gives 'C.16.d', while C.15 and C.17 keep
        ' four.
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 6) where  idMacro = 4 and idCodice like 'C.16%' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 4) where  idMacro = 4 and idCodice like 'C.17%' "
        cn.Execute(sql)
        ' The '%18%' to '%21%' patterns match the digits anywhere in the code and run after the
        ' C.16 update, so 'C.16.18' first gets 'C.16.1' then ends as 'C.16'.
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 4) where  idMacro = 4 and idCodice like '%18%' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 4) where  idMacro = 4 and idCodice like '%19%' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 4) where  idMacro = 4 and idCodice like '%20%' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = Left(IdCodice, 4) where  idMacro = 4 and idCodice like '%21%' "
        cn.Execute(sql)
        ' These E codes are matched exactly and keep their whole code.
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = IdCodice where  idMacro = 4 and idCodice like 'E.G' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = IdCodice where  idMacro = 4 and idCodice like 'E.H' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = IdCodice where  idMacro = 4 and idCodice like 'E.I' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = IdCodice where  idMacro = 4 and idCodice like 'E.K' "
        cn.Execute(sql)
        sql = "UPDATE GruppiCogeRiclCee SET IdGruppoC = IdCodice where  idMacro = 4 and idCodice like 'E.Z' "
        cn.Execute(sql)
        ' Leaves before the label so the normal path does not run the handler.
        Exit Sub
L0:
        ' Shows the failing statement's error and continues with the next update.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
