' Brings the schemas of two ADO connections, cn and cn_Synchro, up to the layout the program
' expects, and creates or probes working tables. AggiornaTabelle_Synchro runs a long fixed
' sequence of ALTER, UPDATE, DELETE and CREATE statements under On Error Resume Next, so it can be
' run again and again: a column or table that already exists makes only its own statement fail.
' The Crea procedures build CREATE TABLE text for account lists, budget proposals and budget grids
' and send it to one connection each. The Verifica functions report whether a table opens by
' catching the error of a failed open, and F_TabStdConti and F_TabBudgetTempDb turn an id into a
' table name read from Finanziatore or Progetti. All of them build SQL in shared variables such as
' sql, TblInput and Ssql, so each call overwrites what an earlier call left there.
Imports ADODB
Module funzioniSynchroTabelleStandard
   ''' <summary>
   ''' Statement text for the GruppiCoge and elencosedi steps near the end of
   ''' AggiornaTabelle_Synchro; every other statement in the module is built in sql.
   ''' </summary>
   Dim Ssql As String
    ''' <summary>
    ''' Brings both databases to the current layout. Most statements go to cn_Synchro and part of
    ''' them to cn too. Statements do not depend on each other, except where an UPDATE fills a
    ''' column that an ALTER just before it adds. On a database already up to date, the ALTERs and
    ''' the CREATE fail and are skipped, and the data statements mostly find no NULL or duplicate
    ''' rows left. The Chiuso update and the Else branch on IdWhat, however, rewrite values on every
    ''' run.
    ''' </summary>
    Public Sub AggiornaTabelle_Synchro()

        ' With Resume Next in force, a failing Execute, for instance an ALTER that adds a column
        ' already there, sets Err and execution moves on to the next line; no error reaches the
        ' caller and nothing records which statements failed.
        On Error Resume Next

        On Error Resume Next

        ' Adding a NOT NULL bit with a default gives every existing contact Chiuso = 0. The UPDATE
        ' below then sets 1 on each contact that has a DataScaContr date, so dated contacts end
        ' with 1 and undated ones keep 0.
        sql = "Alter Table contatti add Chiuso bit not Null default '0'"
        cn_Synchro.Execute(sql)
        sql = "UPDATE contatti SET Chiuso =1 where not DataScaContr is null"
        cn_Synchro.Execute(sql)


        sql = "Alter Table contatti add Chiuso bit not Null default '0'"
        cn_Synchro.Execute(sql)
        sql = "UPDATE contatti SET Chiuso =1 where not DataScaContr is null"
        cn.Execute(sql)


        ' The three identity columns are nullable text of up to 20 characters; existing contacts
        ' get NULL in them.
        sql = "Alter Table contatti add ID_Card NvarChar(20) NULL"
        cn_Synchro.Execute(sql)

        sql = "Alter Table contatti add ID_Card NvarChar(20) NULL"
        cn.Execute(sql)

        sql = "Alter Table contatti add ID_NSSF NvarChar(20) NULL"
        cn_Synchro.Execute(sql)
        sql = "Alter Table contatti add ID_WHI NvarChar(20) NULL"
        cn_Synchro.Execute(sql)


        sql = "Alter Table contatti add ID_NSSF NvarChar(20) NULL"
        cn.Execute(sql)

        sql = "Alter Table contatti add ID_WHI NvarChar(20) NULL"
        cn.Execute(sql)


        ' I_Proj is added as nullable without a default, so existing rows start at NULL; the
        ' UPDATE below turns only those NULLs into 0, and rows already holding 0 or 1 keep their
        ' value.
        sql = "ALTER TABLE Contatti ADD I_Proj Bit Null"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "UPDATE Contatti SET I_Proj =0 where I_Proj IS NULL "
        cn.Execute(sql)

        cn_Synchro.Execute(sql)

        ' In the six Cambi tables a missing project id becomes 0, so comparisons such as
        ' IDProgetto = 0 match these rows; a comparison with NULL is never true.
        sql = "Update CambiUN set IDProgetto =0 where idprogetto is null"
        cn_Synchro.Execute(sql)
        sql = "Update CambiUic  set IDProgetto =0 where idprogetto is null"
        cn_Synchro.Execute(sql)
        sql = "Update cambi  set IDProgetto =0 where idprogetto is null"
        cn_Synchro.Execute(sql)
        sql = "Update CambiDiretti  set IDProgetto =0 where idprogetto is null"
        cn_Synchro.Execute(sql)
        sql = "Update CambiFissi  set IDProgetto =0 where idprogetto is null"
        cn_Synchro.Execute(sql)
        sql = "Update CambiStati  set IDProgetto =0 where idprogetto is null"
        cn_Synchro.Execute(sql)

        ' Missing company settings get fixed values, 0 for SocioUnico and 'LN' for both
        ' StatoLiquidazione and OrganoGoverno; rows that already have values keep them.
        sql = " UPDATE datiazienda SET SocioUnico =0 WHERE SocioUnico IS NULL"
        cn_Synchro.Execute(sql)
        sql = " UPDATE datiazienda SET StatoLiquidazione = 'LN' WHERE StatoLiquidazione IS NULL"
        cn_Synchro.Execute(sql)
        sql = " UPDATE datiazienda SET  OrganoGoverno= 'LN' WHERE OrganoGoverno IS NULL"
        cn_Synchro.Execute(sql)

        ' CDir and CFix are added as NOT NULL with default 0, which fills existing rows. The
        ' NULL-to-0 UPDATEs that follow change data only where the column was already present as
        ' nullable, because then the ALTER fails and leaves the NULLs in place.
        sql = " ALTER TABLE GruppiCoge Add CDir Bit Not Null Default 0 "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = " ALTER TABLE GruppiCoge Add CFix Bit Not Null Default 0 "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)


        cn.Execute("UPDATE GruppiCoge SET CDir =0 WHERE CDir IS Null")
        cn.Execute("UPDATE GruppiCoge SET CFix =0 WHERE CFix IS Null")

        cn_Synchro.Execute("UPDATE GruppiCoge SET CDir =0 WHERE CDir IS Null")
        cn_Synchro.Execute("UPDATE GruppiCoge SET CFix =0 WHERE CFix IS Null")

        ' IdWhat is a nullable int added on cn_Synchro only, and every assignment of it below also
        ' targets cn_Synchro.
        sql = " ALTER TABLE progetti ADD IdWhat int NULL"
        cn_Synchro.Execute(sql)


        ' Runs whatever V_vellalor holds: a project still without IdWhat and with IdValutaReport
        ' 1001 gets 1. In the Else branch below, this value can be replaced right away.
        cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 1 WHERE IdWhat IS NULL AND IdValutaReport = 1001")

        ' With V_vellalor False, only rows still NULL are filled, so values set earlier are kept.
        ' The other branch reclassifies rows on every run.
        If V_vellalor = False Then
            ' Only the IdValutaReport > 1001 case is filled here, so a project whose
            ' IdValutaReport is below 1001 or NULL keeps IdWhat NULL.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 3 WHERE IdWhat IS NULL AND IdValutaReport > 1001")

        Else
            ' Trace for the Else branch: a project with IdValutaReport 1001 and at least one Cambi
            ' row gets 3, replacing any value, including the 1 set above; one with 1001 and no
            ' Cambi rows keeps its value. A project with IdValutaReport 1005 and a CambiFissi row
            ' also carrying 1005 ends at 7; if its CambiFissi rows carry other values or none
            ' exist, it ends at 5.
            cn_Synchro.Execute("UPDATE Progetti SET IdWhat = 3 where IdValutaReport = 1001 and  exists(Select idProgetto from Cambi where idProgetto =progetti.id)")
            cn_Synchro.Execute("UPDATE Progetti SET IdWhat = 5 where IdValutaReport > 1001 and not exists(Select idProgetto from CambiFissi where idProgetto =progetti.id)")

            ' The 7 and 5 conditions are complementary for each project above 1001, so together
            ' they assign every such project, and the result does not depend on the order of these
            ' two lines.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 7 where IdValutaReport > 1001 AND EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 5 where IdValutaReport > 1001 AND NOT EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
            ' The NOT tests exclude rows holding 7 or 1, and also every row whose IdWhat is NULL,
            ' since a comparison with NULL is never true.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat =3 where IdValutaReport =1001 AND EXISTS (SELECT IdProgetto From Cambi CF where idProgetto=Progetti.id) and not IdWhat = 7 and not IdWhat = 1")
            ' These run before UseDDoc is added at 110. On a database where that column does not
            ' exist yet, only the UseDDoc UPDATE fails and is skipped; the column's default then
            ' gives 1.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 1 where Id = 10000001 ")
            cn_Synchro.Execute("UPDATE PROGETTI Set UseDDoc=1 where Id = 10000001 ")

        End If
        ' Both flags default to 1, so existing projects get 1 when the columns are created; the
        ' two UPDATEs act only where a column already existed as nullable and still holds NULLs.
        sql = " ALTER TABLE progetti ADD UseDReport Bit Not NULL Default 1"
        cn_Synchro.Execute(sql)
        sql = " ALTER TABLE progetti ADD UseDDoc Bit Not NULL Default 1"
        cn_Synchro.Execute(sql)
        cn_Synchro.Execute("UPDATE PROGETTI Set UseDReport = 1 WHERE UseDReport  IS NULL")
        cn_Synchro.Execute("UPDATE PROGETTI Set UseDDoc = 1 WHERE UseDDoc  IS NULL")


        ' FieldPrev starts at 0 for existing projects; the UPDATE matters only where the column
        ' already existed with NULLs.
        sql = "ALTER TABLE progetti ADD FieldPrev Bit Not NULL Default 0"
        cn_Synchro.Execute(sql)
        cn_Synchro.Execute("UPDATE PROGETTI Set FieldPrev = 0 where FieldPrev IS NULL")

        ' Copies idSede into IdSedeLocale where the local site is NULL or 0, on both connections.
        ' Once this has run, a repeat leaves values unchanged, since any row still matched gets
        ' the same idSede again.
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn_Synchro.Execute(sql)
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn.Execute(sql)
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn_Synchro.Execute(sql)
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn.Execute(sql)

        ' The three PartitaDoppia tables receive the same NrRes, Quantita and Prezzo columns, each
        ' through its own ALTER. Quantita is Decimal(12,2), so it holds at most 9999999999.99;
        ' Prezzo is Decimal(18,2).
        sql = "ALTER TABLE PartitaDoppia ADD NrRes Int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD NrRes Int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD NrRes Int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppia ADD Quantita  Decimal(12,2) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD Quantita  Decimal(12,2) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD Quantita  Decimal(12,2) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppia ADD Prezzo  Decimal(18,2) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD Prezzo  Decimal(18,2) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD Prezzo  Decimal(18,2) NULL"
        cn_Synchro.Execute(sql)


        sql = "ALTER TABLE   PartitaDoppia ADD   NrPr nvarchar(20) NULL"
        cn_Synchro.Execute(sql)

        ' Each Banche column is added by a separate ALTER, so a column that is already present
        ' fails only its own statement; a single ALTER with several columns would fail as a whole
        ' and add none. IBAN is char(34), so a shorter value is stored padded with trailing spaces
        ' to 34 characters.
        sql = "ALTER TABLE Banche ADD"
        sql = sql & vbCrLf & " IDSede int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE Banche ADD"
        sql = sql & vbCrLf & " IdValuta int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE Banche ADD"
        sql = sql & vbCrLf & " CIN nvarchar(3) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE Banche ADD"
        sql = sql & vbCrLf & " IBAN char(34) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE Banche ADD"
        sql = sql & vbCrLf & " SWIFT nvarchar(23) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE BancheSedi ADD nomeconto nvarchar(100) NULL"
        cn_Synchro.Execute(sql)

        ' Account rows with no BudgetItem are removed from CONTITITOLI on both connections.
        sql = "DELETE FROM CONTITITOLI WHERE  (BudgetItem IS NULL)"
        cn.Execute(sql)
        sql = "DELETE FROM CONTITITOLI WHERE  (BudgetItem IS NULL)"
        cn_Synchro.Execute(sql)

        ' Id_Source starts as a copy of IdSede for each site still without one, so sites that
        ' existed before the column point to themselves.
        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn_Synchro.Execute(sql)
        sql = "UPDATE Sede Set Id_Source = IdSede  Where Id_Source is NULL"
        cn_Synchro.Execute(sql)


        ' Currency rows with no id are deleted on cn_Synchro only.
        cn_Synchro.Execute("Delete from valute where id is null ")

        ' Removes every row whose NomeTabella and budgetitem pair occurs more than once, except the
        ' one with the lowest Id. Of two rows with the same table and item, the one with the higher
        ' Id goes, while a pair that occurs once stays. Rows with NULL in either column never match
        ' the equality test, so they are never deleted here.
        sql = "delete FROM  dizionario WHERE  ((SELECT        COUNT(Id) AS Expr1"
        sql = sql & vbCrLf & " FROM  dizionario AS D"
        sql = sql & vbCrLf & "  WHERE   (NomeTabella = Dizionario.NomeTabella) AND (budgetitem =  dizionario.budgetitem) AND (Id < dizionario.Id)) > 0)"
        cn_Synchro.Execute(sql)


        ' NrPr is requested again here on cn_Synchro and also on cn; where the column is already
        ' there, the ALTER fails and is skipped.
        sql = "ALTER TABLE   PartitaDoppia ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE   PartitaDoppia ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn.Execute(sql)

        ' These contatti steps repeat the ones at the top, now on both connections. Because the
        ' UPDATE runs on every call, a contact with a DataScaContr date is set back to Chiuso = 1
        ' even if it was changed to 0 since the last run.
        sql = "Alter Table contatti add Chiuso bit not Null default '0'"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "UPDATE contatti SET Chiuso =1 where not DataScaContr is null"
        cn.Execute(sql)

        cn_Synchro.Execute(sql)
        sql = "Alter Table contatti add ID_Card Nvarchar(20) Null "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "Alter Table contatti add ID_NSSF Nvarchar(20) Null "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "Alter Table contatti add ID_WHI Nvarchar(20) Null "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' This SWIFT column on Contatti is nvarchar(50), separate from the nvarchar(23) SWIFT
        ' column added to Banche above.
        sql = "ALTER TABLE Contatti ADD"
        sql = sql & vbCrLf & " SWIFT nvarchar(50) NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE  gruppicoge ADD BExcl bit NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        ' The ReportLocked flag on partitadoppia, DateReportLocked on Progetti and idPrevidenza
        ' below are added on cn_Synchro only.
        sql = "Alter table partitadoppia add   [ReportLocked] [bit] NULL"
        cn_Synchro.Execute(sql)
        sql = "Alter table Progetti add [DateReportLocked] [smalldatetime] NULL"
        cn_Synchro.Execute(sql)

        cn_Synchro.Execute("ALTER TABLE  partitadoppia  ADD idPrevidenza int NULL")

        ' Ledger, Master and the three IdGruppoC columns are nullable text added to
        ' GruppiCogeRiclCee on both connections.
        sql = "ALTER  TABLE  GruppiCogeRiclCee ADD Ledger nvarchar (255)  NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "ALTER  TABLE  GruppiCogeRiclCee ADD Master nvarchar (255)  NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "ALTER  TABLE  GruppiCogeRiclCee ADD IdGruppoC1 nvarchar (25)  NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "ALTER  TABLE  GruppiCogeRiclCee ADD IdGruppoC2 nvarchar (25)  NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "ALTER  TABLE  GruppiCogeRiclCee ADD IdGruppoC3 nvarchar (25)  NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' From here on, statements are kept in the module field Ssql instead of sql. Each
        ' GruppiCoge column is nullable, so existing rows get NULL and no UPDATE in this routine
        ' fills them.
        Ssql = "ALTER TABLE GruppiCoge add IdQuadro int NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        Ssql = "ALTER  TABLE  GruppiCoge ADD IdEcon INT  NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        Ssql = "ALTER  TABLE  GruppiCoge ADD IdBilETS INT  NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        Ssql = "ALTER  TABLE  GruppiCoge ADD IDecon INT  NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        Ssql = "ALTER  TABLE  GruppiCoge ADD IDAreaBil INT  NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        Ssql = "ALTER  TABLE  GruppiCoge ADD IDBilCee INT  NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        ' DataDefPSlip is added before it is seeded from idDataInvio. In the reverse order, on a
        ' database without the column, the UPDATE would fail and be skipped, and the values would
        ' stay NULL until the next run.
        Ssql = "ALTER  TABLE  elencosedi ADD DataDefPSlip smalldatetime NULL"

        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)


        Ssql = "UPDATE  elencosedi SET DataDefPSlip=idDataInvio WHERE DataDefPSlip IS NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)

        ' Rows of Stati with no description are deleted on both connections.
        cn_Synchro.Execute("DELETE FROM Stati  WHERE DescStato IS NULL")
        cn.Execute("DELETE FROM Stati  WHERE DescStato IS NULL")

        'Qui   oneri = importi bustepaga
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri0=0 where  Oneri0 IS NULL")
        ' Together with the line above, this clears NULLs from the ten columns Oneri0 to Oneri4
        ' and OneriONG0 to OneriONG4; an expression that adds them would otherwise be NULL
        ' whenever any one of them is.
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri1=0 where  Oneri1 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri2=0 where  Oneri2 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri3=0 where  Oneri3 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri4=0 where  Oneri4 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG0=0 where  OneriONG0 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG1=0 where  OneriONG1 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG2=0 where  OneriONG2 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG3=0 where  OneriONG3 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG4=0 where  OneriONG4 IS NULL")

        ' Deletes each ContattiSedi row whose contact and site pair already appears as IdContatto
        ' and IdSede of a contatti row. Example: with a contatti row (IdContatto 5, IdSede 2), the
        ' ContattiSedi row (5, 2) is deleted and (5, 3) stays.
        sql = "delete"
        sql = sql & vbCrLf & "FROM  ContattiSedi"
        sql = sql & vbCrLf & "WHERE EXISTS"
        sql = sql & vbCrLf & "        (SELECT IdContatto"
        sql = sql & vbCrLf & "           FROM contatti"
        sql = sql & vbCrLf & "           WHERE  (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' A NULL IdConto1 on Progetti becomes 0 on both connections.
        sql = "UPDATE Progetti set IdConto1 = 0 where idconto1 is NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' ContiRes is created on cn_Synchro only. If the table already exists, the CREATE fails
        ' and is skipped, so an existing ContiRes keeps its columns, and a column added to this
        ' list reaches only databases that lack the table.
        sql = "CREATE TABLE ContiRes ("
        sql = sql & vbCrLf & " ID int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto int  NULL"
        sql = sql & vbCrLf & ", CDiretto Bit NOT NULL Default 1"
        sql = sql & vbCrLf & ", Partner nvarchar(30) NULL"
        sql = sql & vbCrLf & ", NrAtt INT NULL"
        ' The loop appends Res1 to Res20; for i = 3 the added text is ", Res3 Decimal(18,2) NULL".
        ' With the five fixed columns before and OtherRes after, the table has 26 columns.
        For i = 1 To 20
            sql = sql & vbCrLf & ", Res" & i & " Decimal(18,2) NULL"
        Next i
        sql = sql & vbCrLf & ", OtherRes  Decimal(18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn_Synchro.Execute(sql)

    End Sub
    ''' <summary>
    ''' Returns True when a SELECT * on NomeTabella opens on cn. Any error from Open, whether the
    ''' table is missing, the name is malformed or the connection fails, jumps to the label and
    ''' yields False, so False does not say which. A name for which IsNt returns True gives False
    ''' without touching the database.
    ''' </summary>
    Public Function VerificaTabellaInMainDB(ByRef NomeTabella As String) As Boolean
        Dim TblTest As New ADODB.Recordset
        VerificaTabellaInMainDB = False
        If IsNt(NomeTabella) = True Then Exit Function

        'verifica tabella input esista

        On Error GoTo TabellaInput_non_trovabile
        TblTest.Open(" Select * from " & NomeTabella, cn)
        TblTest.Close()
        TblTest = Nothing
        Return True
TabellaInput_non_trovabile:
        Return False
    End Function
    ''' <summary>
    ''' Same test as VerificaTabellaInMainDB but against cn_Synchro, and the name itself is passed
    ''' to Open as the source instead of inside a SELECT.
    ''' </summary>
    Public Function VerificaTabellaInLoco(ByRef NomeTabella As String) As Boolean
        Dim TblTest As New ADODB.Recordset
        VerificaTabellaInLoco = False
        If IsNt(NomeTabella) = True Then Exit Function

        'verifica tabella input esista

        On Error GoTo TabellaInput_non_trovabile
        TblTest.Open(NomeTabella, cn_Synchro)
        TblTest.Close()
        TblTest = Nothing
        Return True
TabellaInput_non_trovabile:
        Return False
    End Function
    ''' <summary>
    ''' Creates an account-list table on cn_Synchro with an identity primary key on id and Seleziona
    ''' defaulting to 0. Resume Next swallows errors, so if the table already exists nothing changes
    ''' and the caller is not told. The name is concatenated unquoted, so it must be a plain
    ''' identifier.
    ''' </summary>
    Public Function CreaTabellaStd(ByRef TblOutput As String) As String


        'TBLoutput può essere transactionprj_con o accounpln

        On Error Resume Next
        sql = "create table " & TblOutput & " ("
        sql = sql & vbCrLf & "id INT identity(1,1) not null , "
        sql = sql & vbCrLf & "category varchar(20) NULL, "
        sql = sql & vbCrLf & "number varchar(20) NULL, "
        sql = sql & vbCrLf & "budgetitem varchar(40) NULL, "
        ' DESSOT is added only when the name equals ONGConti, which is what F_TabStdConti returns
        ' for a funder whose Type is ONG.
        If TblOutput = "ONGConti" Then
            sql = sql & vbCrLf & "DESSOT varchar(50) NULL, "
        End If
        sql = sql & vbCrLf & "idtipoconto INT NULL default '0', "
        sql = sql & vbCrLf & "idgruppocoge INT NULL default '0', "
        sql = sql & vbCrLf & "description varchar(100) NULL, "
        sql = sql & vbCrLf & "Seleziona [bit] NULL default '0' "
        sql = sql & vbCrLf & "Primary Key(id)) "
        cn_Synchro.Execute(sql)
    End Function

    ''' <summary>
    ''' Creates the budget proposal layout on cn_Synchro: twelve Budget and twelve BudgetA amounts,
    ''' each group followed by its total column, then contribution, currency and Tasso fields. There
    ''' is no error handling, so a failing CREATE, for example for a table that already exists,
    ''' raises an error to the caller.
    ''' </summary>
    Public Sub CreaTabellaPropostaEsportaSql(ByRef TblOutput As String)
        sql = "create table " & TblOutput & " ("
        sql = sql & vbCrLf & "id INT  NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & "category varchar(20) NULL,"
        sql = sql & vbCrLf & "numero varchar(20) NULL,"
        sql = sql & vbCrLf & "budgetitem varchar(40) NULL,"
        sql = sql & vbCrLf & "idtipoconto INT  NULL default '0',"
        sql = sql & vbCrLf & "idgruppocoge INT   NULL default '0',"
        sql = sql & vbCrLf & "descrizione varchar(100) NULL,"
        sql = sql & vbCrLf & "Budget1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget7 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget8 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget9 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget10 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget11 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget12 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budgetproposal Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA7 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA8 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA9 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA10 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA11 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA12 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budgetapproved Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "PContribution INT   NULL,"
        sql = sql & vbCrLf & "O_contribution INT   NULL,"
        sql = sql & vbCrLf & "IDValuta INT  NULL,"
        sql = sql & vbCrLf & "IDValuta1 INT  NULL,"
        sql = sql & vbCrLf & "Tasso money  NULL"
        sql = sql & vbCrLf & ")"
        cn_Synchro.Execute(sql)
    End Sub

    ''' <summary>
    ''' Builds the same column list as CreaTabellaPropostaEsportaSql but runs it on cn, so a change
    ''' to either layout has to be made in both to keep the tables on the two connections alike.
    ''' </summary>
    Public Sub Execute_Progetto_Create(ByRef TblOutput As String)

        sql = "create table " & TblOutput & " ("
        sql = sql & vbCrLf & "id INT  NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & "category varchar(20) NULL,"
        sql = sql & vbCrLf & "numero varchar(20) NULL,"
        sql = sql & vbCrLf & "budgetitem varchar(40) NULL,"
        sql = sql & vbCrLf & "idtipoconto INT  NULL default '0',"
        sql = sql & vbCrLf & "idgruppocoge INT   NULL default '0',"
        sql = sql & vbCrLf & "descrizione varchar(100) NULL,"
        sql = sql & vbCrLf & "Budget1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget7 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget8 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget9 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget10 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget11 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budget12 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budgetproposal Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA7 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA8 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA9 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA10 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA11 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "BudgetA12 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "Budgetapproved Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "PContribution INT   NULL,"
        sql = sql & vbCrLf & "O_contribution INT   NULL,"
        sql = sql & vbCrLf & "IDValuta INT  NULL,"
        sql = sql & vbCrLf & "IDValuta1 INT  NULL,"
        sql = sql & vbCrLf & "Tasso money  NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
    End Sub

    ''' <summary>
    ''' Creates a budget grid on cn, with the name in brackets so that names with spaces work. ID is
    ''' a plain nullable int, not an identity, so callers supply it. The money columns are NOT NULL
    ''' with default 0, so an insert that names only some of them gets 0 in the rest.
    ''' </summary>
    Public Sub CreaTabellaBudget(ByRef TblOutput As String)

        sql = "CREATE TABLE [" & TblOutput & "] (ID int NULL ,"
        sql = sql & vbCrLf & "IDConto INT NULL,"
        sql = sql & vbCrLf & "IDValuta INT NULL,"
        sql = sql & vbCrLf & "Numeroconto nvarchar(255)  NULL,"
        sql = sql & vbCrLf & "Nomeconto nvarchar(255) NULL,"
        sql = sql & vbCrLf & "IDTipoConto integer NOT NULL Default 0,"
        sql = sql & vbCrLf & "ContoReport nvarchar(255) NULL,"
        sql = sql & vbCrLf & "Expenses_1_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budgetapproved money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budgetproposal money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "PContribution integer,"
        ' The _6 columns come after PContribution instead of next to the _5 ones, so an INSERT
        ' without a column list or a read by position must follow this order; CreaBudgetArchivio
        ' and CreaBudgetCDLoco use the same order.
        sql = sql & vbCrLf & "Expenses_1_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "O_Contribution integer,"
        sql = sql & vbCrLf & " QuotaTerzi money NOT NULL default 0,"
        sql = sql & vbCrLf & " QuotaOng money NOT NULL default 0,"
        sql = sql & vbCrLf & " QuotaAltri money NOT NULL default 0)"

        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Creates the same grid as CreaTabellaBudget in the database named by NomeArchivio, through a
    ''' three-part name with schema dbo, sent on cn_Synchro; that database must exist and be
    ''' reachable from this connection. There is no error handler, so a failure reaches the caller.
    ''' </summary>
    Public Sub CreaBudgetArchivio(ByRef TblOutput As String)
        If IsDBNull(TblOutput) Then Exit Sub
        'TblOutput coincide col nome del progetto  Tbl_nomeprogetto
        ', Tabella nomeArchivio scelto comprensivo del progetto selezionato
        sql = ""
        sql = "CREATE TABLE [" & NomeArchivio & "].[dbo].[" & TblOutput & "] (ID int  NULL ,"
        sql = sql & vbCrLf & "IDConto INT NULL,"
        sql = sql & vbCrLf & "IDValuta INT NULL,"
            sql = sql & vbCrLf & "Numeroconto nvarchar(255)  NULL,"
            sql = sql & vbCrLf & "Nomeconto nvarchar(255) NULL,"
            sql = sql & vbCrLf & "IDTipoConto integer NOT NULL Default 0,"
            sql = sql & vbCrLf & "ContoReport nvarchar(255) NULL,"
            sql = sql & vbCrLf & "Expenses_1_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budgetapproved money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budgetproposal money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "PContribution integer,"
            sql = sql & vbCrLf & "Expenses_1_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "O_Contribution integer,"
            sql = sql & vbCrLf & " QuotaTerzi money NOT NULL default 0,"
            sql = sql & vbCrLf & " QuotaOng money NOT NULL default 0,"
            sql = sql & vbCrLf & " QuotaAltri money NOT NULL default 0)"

            cn_Synchro.Execute(sql)
    End Sub
    ''' <summary>
    ''' Same grid again, created on cn_Synchro under its plain name without brackets, so TblOutput
    ''' must be a valid unquoted identifier, for instance one without spaces.
    ''' </summary>
    Public Sub CreaBudgetCDLoco(ByRef TblOutput As String)
        If IsDBNull(TblOutput) Then Exit Sub
        'TblOutput coincide col nome del progetto  Tbl_nomeprogetto
        ', Tabella nomeArchivio scelto comprensivo del progetto selezionato
        sql = ""
        sql = "CREATE TABLE " & TblOutput & " (ID int  NULL ,"
        sql = sql & vbCrLf & "IDConto INT NULL,"
        sql = sql & vbCrLf & "IDValuta INT NULL,"
            sql = sql & vbCrLf & "Numeroconto nvarchar(255)  NULL,"
            sql = sql & vbCrLf & "Nomeconto nvarchar(255) NULL,"
            sql = sql & vbCrLf & "IDTipoConto integer NOT NULL Default 0,"
            sql = sql & vbCrLf & "ContoReport nvarchar(255) NULL,"
            sql = sql & vbCrLf & "Expenses_1_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_1_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budgetapproved money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budgetproposal money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Revision5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised1 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised2 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised3 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised4 money NOT NULL default 0,"
            sql = sql & vbCrLf & "BudgetRevised5 money NOT NULL default 0,"
            sql = sql & vbCrLf & "PContribution integer,"
            sql = sql & vbCrLf & "Expenses_1_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Expenses_2_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_1_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "euroexpenses_2_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_1_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "Budget_2_6 money NOT NULL default 0,"
            sql = sql & vbCrLf & "O_Contribution integer,"
            sql = sql & vbCrLf & " QuotaTerzi money NOT NULL default 0,"
            sql = sql & vbCrLf & " QuotaOng money NOT NULL default 0,"
            sql = sql & vbCrLf & " QuotaAltri money NOT NULL default 0)"

            cn_Synchro.Execute(sql)
    End Sub
    ''' <summary>
    ''' Variant of CreaTabellaStd: Seleziona defaults to 1 instead of 0, and id is not declared as a
    ''' primary key. Any error jumps to the empty label at the end, so the sub returns quietly
    ''' whether or not the table was created.
    ''' </summary>
    Public Sub CreaTabellaStdContiCDL(ByRef TblOutput As String)
        On Error GoTo Errore_creazione_tabella

        sql = "create table " & TblOutput & " ("
        sql = sql & vbCrLf & "id INT identity(1,1) not null , "
        sql = sql & vbCrLf & "category varchar(20) NULL, "
        sql = sql & vbCrLf & "number varchar(20) NULL, "
        sql = sql & vbCrLf & "budgetitem varchar(40) NULL, "
        If TblOutput = "ONGConti" Then
            sql = sql & vbCrLf & "DESSOT varchar(50) NULL, "
        End If
        sql = sql & vbCrLf & "idtipoconto INT NULL default '0', "
        sql = sql & vbCrLf & "idgruppocoge INT NULL default '0', "
        sql = sql & vbCrLf & "description varchar(100) NULL, "
        sql = sql & vbCrLf & "Seleziona [bit] NULL default '1' "
        sql = sql & vbCrLf & ") "
        cn_Synchro.Execute(sql)
        Exit Sub
Errore_creazione_tabella:

    End Sub

    ''' <summary>
    ''' Returns the budget table name for the project in Id_Progetto by delegating to F_TabBudget;
    ''' an Id_Progetto for which IsNt returns True gives an empty string.
    ''' </summary>
    Public Function F_NomeBudget() As String
        F_NomeBudget = ""
        If IsNt(Id_Progetto) = True Then Exit Function
        F_NomeBudget = F_TabBudget(Id_Progetto)
    End Function
    ''' <summary>
    ''' Looks up the funder on cn by IdFinanziatore and returns its Type with Conti appended, so
    ''' Type ONG gives ONGConti. An id with no matching funder gives an empty string.
    ''' </summary>
    Public Function F_TabStdConti(ByRef Id_linea_finanziatore As Double) As String
        F_TabStdConti = ""
        If IsNt(Id_linea_finanziatore) = True Then Exit Function
        TblInput = "select * from Finanziatore where IdFinanziatore = "
        ' CStr turns the Double into the id text, so 12 becomes "12" and the query ends with
        ' "IdFinanziatore = 12".
        TblInput = TblInput & CStr(Id_linea_finanziatore)
        Dim TblPrg As New ADODB.Recordset
        TblPrg.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not TblPrg.EOF Then
            F_TabStdConti = TblPrg.Fields("Type").Value & "Conti"
            TblPrg.Close()
        Else
            F_TabStdConti = ""
            TblPrg.Close()


        End If
    End Function
    ''' <summary>
    ''' Reads the project row from cn_Synchro and returns its Description trimmed; an id with no row
    ''' returns an empty string. The shared Nome_tabella is also left holding the same trimmed text.
    ''' </summary>
    Public Function F_TabBudgetTempDb(ByRef C_Progetto As Double) As String
        Dim TblPrg As ADODB.Recordset
        F_TabBudgetTempDb = ""
        If IsNt(C_Progetto) = True Then Exit Function

        TblInput = "Select * from Progetti where id = " & C_Progetto
        TblPrg = New ADODB.Recordset
        TblPrg.Open(TblInput, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With the Then branch empty, a found row simply continues to the With block below; only
        ' the not-found case closes the recordset and leaves early.
        If Not TblPrg.EOF Then
        Else
            F_TabBudgetTempDb = ""
            TblPrg.Close()
            Exit Function
        End If


        With TblPrg
            Nome_tabella = Trim(.Fields("Description").Value)
        End With

        F_TabBudgetTempDb = Trim(Nome_tabella)
        TblPrg.Close()

    End Function
    ''' <summary>
    ''' Returns True if the name opens as an ADO source on cn and False on any error. Unlike the
    ''' other checks it has no IsNt guard, and it overwrites the shared TblInput with the name.
    ''' </summary>
    Public Function VerificaBudgetInSsqlMain(ByRef NomeTabellaBudget As String) As Boolean
        Dim TblTest As New ADODB.Recordset
        VerificaBudgetInSsqlMain = False
        TblInput = NomeTabellaBudget

        'verifica tabella input esista

        On Error GoTo BudgetNonTrovabile
        TblTest.Open(TblInput, cn)
        VerificaBudgetInSsqlMain = True
        TblTest.Close()
        TblTest = Nothing
        Exit Function
BudgetNonTrovabile:
        VerificaBudgetInSsqlMain = False
    End Function

End Module
