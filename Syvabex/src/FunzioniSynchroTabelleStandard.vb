' Brings the tables of two ADODB connections, cn_Synchro and cn, to the columns and default values
' the rest of the program reads, and creates tables named by the caller for budgets and account
' lists. AggiornaTabelle_Synchro runs a fixed list of ALTER, UPDATE, DELETE and CREATE statements
' in order, ignoring every error, so it can be run again and again. F_EseguitaSPSynchro reads a
' yes/no flag kept by description in flagfatto, and F_EseguoSPSynchro sets it, so a caller can
' check a step, run it, then mark it done. The Verifica functions report whether a table opens,
' and the builders append their statement to the shared sql variable and execute it.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Module FunzioniSynchroTabelleStandard
    ''' <summary>
    ''' Holds the statement text for the GruppiCoge and elencosedi changes in
    ''' AggiornaTabelle_Synchro. Being module-level, it keeps the last of those statements after the
    ''' call ends.
    ''' </summary>
    Dim Ssql As String
    ''' <summary>
    ''' Each statement is sent straight to its connection. Most target cn_Synchro, and some are
    ''' repeated on cn so that both databases get the same column. Later steps assume the columns
    ''' added earlier, for example Chiuso before it is filled and UseDReport before it is defaulted.
    ''' </summary>
    Public Sub AggiornaTabelle_Synchro()
        ' Every failing Execute is passed over without a message. An ALTER ... ADD for a column
        ' that already exists fails this way, which lets the whole routine run on every start and
        ' apply only what is still missing.
        On Error Resume Next

        ' Derives the local office number from the lender id. For example, idFinanziatore 300012
        ' gives 300012/100000, which becomes 3. The delete under V_vellalor further down relies on
        ' this value.
        sql = "UPDATE Finanziatore set idSedeLocale = Round(idFinanziatore/100000, 0)"
        cn_Synchro.Execute(Sql)

        ' SQL Server fills existing rows with the default when a NOT NULL column with a default is
        ' added. The UPDATEs that follow only matter where Dividi already existed as a nullable
        ' column, which is the case in which this ALTER fails and is skipped.
        sql = " ALTER Table PartitaDoppia ADD Dividi bit Not NULL  DEFAULT (1)"
        cn_Synchro.Execute(Sql)
        sql = " ALTER Table PartitaDoppiaExtra ADD Dividi bit Not NULL  DEFAULT (1)"
        cn_Synchro.Execute(sql)
        sql = " UPDATE PartitaDoppia Set Dividi = 1 where Dividi is null"
        cn_Synchro.Execute(sql)
        sql = " UPDATE PartitaDoppiaExtra Set Dividi = 1 where Dividi is null"
        cn_Synchro.Execute(sql)

        sql = "Alter Table contatti add Chiuso bit Not Null Default '0'"
        cn_Synchro.Execute(sql)
        ' This runs on every call. Any contact with a DataScaContr value is set back to Chiuso = 1
        ' each time, even if it was reset to 0 in between.
        sql = "UPDATE contatti SET Chiuso =1 where not DataScaContr is null"
        cn_Synchro.Execute(sql)

        sql = "Alter Table contatti add ID_Card Nvarchar(20) Null "
        cn_Synchro.Execute(sql)

        ' A row with IDMacro 7 is removed. A row with IDMacro 3 and Ordine 5 stays. When IDMacro
        ' is null, the NOT BETWEEN test is unknown rather than true, so such a row is removed only
        ' if Ordine is also null.
        cn_Synchro.Execute("DELETE From OrdineBilancio WHERE Not IDMacro  Between 1 AND 6 OR Ordine IS NULL")
        ' Only OrdineBilancio entries are cleared here. The delete on dizionario further down
        ' removes null budgetitem rows for every table.
        cn_Synchro.Execute("DELETE FROM dizionario WHERE (NomeTabella = N'OrdineBilancio') AND (budgetitem IS NULL)")

        ' Once the table exists, this CREATE fails and is skipped, so the column list is fixed by
        ' the first run.
        sql = " CREATE TABLE BustePagaStd2024 ("
        sql = sql & vbCrLf & " Id int  IDENTITY(1, 1) NOT NULL"
        sql = sql & vbCrLf & " ,  IdHq Int Null"
        sql = sql & vbCrLf & " ,  IdTipoAnagrafica Int Null"
        sql = sql & vbCrLf & " ,  IdContoD Int Null"
        sql = sql & vbCrLf & " ,  IdGruppoD Int Null"
        sql = sql & vbCrLf & " ,  IdContoA Int Null"
        sql = sql & vbCrLf & " ,  Description Nvarchar(60) Null"
        sql = sql & vbCrLf & " ,  QuotaOng Bit Not Null Default 0"
        sql = sql & vbCrLf & " ,  IdStato Int Null"
        sql = sql & vbCrLf & " )"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE Contatti"
        ' The column is nullable, so existing rows get null and the UPDATE sets them to 0. Rows
        ' inserted later without I_Proj stay null until the next run.
        sql = sql & vbCrLf & "ADD I_Proj Bit Null"
        cn_Synchro.Execute(sql)
        sql = "UPDATE Contatti SET I_Proj =0 where I_Proj IS NULL "
        cn_Synchro.Execute(sql)

        ' Each column gets its own ALTER so that one column that already exists does not stop the
        ' others from being added. The same pattern is used for Banche, GruppiCogeRiclCee and
        ' GruppiCoge below.
        sql = "ALTER TABLE  BancheSedi ADD"
        sql = sql & vbCrLf & " [Intestatario] [nvarchar](100) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE  BancheSedi ADD"
        sql = sql & vbCrLf & " [Citta] [nvarchar](50) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE  BancheSedi ADD"
        sql = sql & vbCrLf & " [Stato] [char](2) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE  BancheSedi ADD"
        sql = sql & vbCrLf & " [IDStato] [int] NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE  BancheSedi ADD"
        sql = sql & vbCrLf & " [ContoAnticipi] [Bit] NOT NULL Default 0"
        cn_Synchro.Execute(sql)
        sql = "UPDATE  BancheSedi  SET ContoAnticipi=0 where ContoAnticipi IS NULL "
        cn_Synchro.Execute(sql)

        ' The same contatti changes are applied through cn so the other database gets them too. On
        ' cn_Synchro, ID_NSSF and ID_WHI are added only in the later block that runs on both
        ' connections.
        sql = "Alter Table contatti add Chiuso bit not Null default '0'"
        cn.Execute(sql)
        sql = "UPDATE contatti SET Chiuso =1 where not DataScaContr is null"
        cn.Execute(sql)
        sql = "Alter Table contatti add ID_Card Nvarchar(20) Null "
        cn.Execute(sql)
        sql = "Alter Table contatti add ID_NSSF Nvarchar(20) Null "
        cn.Execute(sql)
        sql = "Alter Table contatti add ID_WHI Nvarchar(20) Null "
        cn.Execute(sql)

        sql = "ALTER TABLE Contatti"
        sql = sql & vbCrLf & "ADD I_Proj Bit Null"
        cn.Execute(sql)
        sql = "UPDATE Contatti SET I_Proj =0 where I_Proj IS NULL "
        cn.Execute(sql)


        ' Replaces null project ids in all six exchange-rate tables with 0, so lookups that
        ' compare IDProgetto with a number also match these rows.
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

        ' The tab between the column name and its type is plain whitespace to SQL Server.
        sql = " ALTER Table ProgettiTermine ADD TassoBudget" & vbTab & "decimal(18, 4) NULL"
        cn_Synchro.Execute(sql)

        ' The same statement is sent to both connections, as IdWhat is read from Progetti in both
        ' databases.
        sql = " ALTER TABLE progetti ADD IdWhat int NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' This runs before the branch, on both paths. Under V_vellalor the first statement inside
        ' the branch can then overwrite the 1 with 3.
        cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 1 WHERE IdWhat IS NULL AND IdValutaReport = 1001")
        ' The two branches assign IdWhat differently. Without V_vellalor, only projects whose
        ' IdWhat is still null are filled. With it, the first two statements have no IdWhat
        ' condition, so they overwrite stored values on every run, including the value just set
        ' above. The later statements only touch rows still at 0 or null, so their order decides
        ' which value wins: 7, then 5, then 1.
        If Identificasede.V_vellalor = False Then
            ' Fills 3 only where IdWhat is still null, so values set by earlier runs are kept.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 3 WHERE IdWhat IS NULL AND IdValutaReport > 1001")
        Else

            'PROGETTO TRADIZIONALE IN EURO
            cn_Synchro.Execute("UPDATE Progetti SET IdWhat = 3 where IdValutaReport = 1001 and  exists(Select idProgetto from Cambi where idProgetto =progetti.id) AND NOT Id = 10000001")
            'PROGETTI NE DIVISE DIVERSE DALL'EURO CHE NON AVENDO CAMBIFISSI NON DISPONGONO DI TASSO BUDGET FISSO SUL DOLLARO
            cn_Synchro.Execute("UPDATE Progetti SET IdWhat = 5 where IdValutaReport > 1001 and not exists(Select idProgetto from CambiFissi where idProgetto =progetti.id) AND NOT Id = 10000001")
            'PROGETTI CON DOLLARO FISSO NELLE CONVERSIONI EURO
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 7 where IdValutaReport > 1001 AND EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport) AND (IdWhat =0 or IdWhat IS NULL) AND NOT Id = 10000001")
            ' This repeats the statement above with the same currency and excluded-id conditions,
            ' so euro projects and Id 10000001 are not given 7 here.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 7 where  EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport) AND (IdWhat =0 or IdWhat IS NULL) AND IdValutaReport > 1001 AND NOT Id = 10000001")
            'PROGETTI NON EURO CON TASSO A FORFAIT
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 5 where IdValutaReport > 1001 AND NOT EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport) AND (IdWhat =0 or IdWhat IS NULL) AND NOT Id = 10000001")
            ' The added tests "not IdWhat = 7 and not IdWhat = 1" evaluate to unknown when IdWhat
            ' is null, so such rows are left alone and only rows holding 0 are changed. A row with
            ' IdWhat 0 passes both tests and becomes 1.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 1 where IdValutaReport =1001 AND EXISTS (SELECT IdProgetto From Cambi CF where idProgetto=Progetti.id) AND (IdWhat =0 or IdWhat IS NULL) and not IdWhat = 7 and not IdWhat = 1 AND NOT Id = 10000001")
            ' This runs after the statements that assign 7, which exclude Id 10000001. It reaches
            ' that project whenever its IdWhat is still 0 or null. UseDDoc is set apart, as the
            ' column is added only below.
            cn_Synchro.Execute("UPDATE PROGETTI Set UseDDoc=1 where Id = 10000001 AND (IdWhat =0 or IdWhat IS NULL)")
            ' This must follow the UseDDoc update. If it ran first, IdWhat would already be 1 and
            ' the UseDDoc condition would no longer match that project.
            cn_Synchro.Execute("UPDATE PROGETTI Set IdWhat = 1 where Id = 10000001 AND (IdWhat =0 or IdWhat IS NULL)")
        End If

        ' Existing rows take the default 1 when the column is added. The two UPDATEs below only
        ' matter where the column already existed as nullable.
        sql = " ALTER TABLE progetti ADD UseDReport Bit Not NULL Default 1"
        cn_Synchro.Execute(sql)
        sql = " ALTER TABLE progetti ADD UseDDoc Bit Not NULL Default 1"
        cn_Synchro.Execute(sql)

        cn_Synchro.Execute("UPDATE PROGETTI Set UseDReport = 1 WHERE UseDReport  IS NULL")
        cn_Synchro.Execute("UPDATE PROGETTI Set UseDDoc = 1 WHERE UseDDoc  IS NULL")

        ' FieldPrev defaults to 0, unlike UseDReport and UseDDoc, which default to 1.
        sql = "ALTER TABLE progetti ADD FieldPrev Bit Not NULL Default 0"
        cn_Synchro.Execute(sql)
        cn_Synchro.Execute("UPDATE PROGETTI Set FieldPrev = 0 where FieldPrev IS NULL")

        ' This uses the IdSedeLocale computed at the top. For example, idFinanziatore 200005 gives
        ' 2 and is deleted, while 100007 gives 1 and stays. Rows with a null IdSedeLocale are
        ' kept, because "not null = 1" is unknown.
        If Identificasede.V_vellalor = True Then
            sql = "Delete from Finanziatore where not IdSedelocale =1"
            cn_Synchro.Execute(sql)
        End If

        ' Fills defaults only where the value is null, so values already stored in datiazienda are
        ' kept.
        sql = " UPDATE datiazienda SET SocioUnico =0 WHERE SocioUnico IS NULL"
        cn_Synchro.Execute(sql)
        sql = " UPDATE datiazienda SET StatoLiquidazione = 'LN' WHERE StatoLiquidazione IS NULL"
        cn_Synchro.Execute(sql)
        sql = " UPDATE datiazienda SET  OrganoGoverno= 'LN' WHERE OrganoGoverno IS NULL"
        cn_Synchro.Execute(sql)


        ' A movement with IdSedeLocale 0 or null takes its idSede. For example, idSede 4 gives
        ' IdSedeLocale 4. Rows with a non-zero IdSedeLocale are left alone, on each connection
        ' separately.
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn_Synchro.Execute(sql)
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn.Execute(sql)

        ' CDir and CFix are added on both connections. The four UPDATEs cover databases where the
        ' columns already existed as nullable.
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

        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn_Synchro.Execute(sql)
        sql = "Update Partitadoppia set IdSedeLocale = idSede where idsedelocale is null or idsedelocale =0"
        cn.Execute(sql)

        ' Removes entries without a budget item for every NomeTabella on both connections. The
        ' duplicate delete further down therefore only sees rows with a budgetitem.
        cn_Synchro.Execute("DELETE  FROM dizionario WHERE budgetitem IS NULL")
        cn.Execute("DELETE  FROM dizionario WHERE budgetitem IS NULL")

        ' NrRes, Quantita and Prezzo are each added to all three double-entry tables,
        ' PartitaDoppia, PartitaDoppiaExtra and PartitaDoppiaPSlip, so their column lists stay
        ' aligned.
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

        ' The bank columns are added one per statement, so that an existing one does not block the
        ' rest.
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

        ' Sent to both connections, so rows of CONTITITOLI without a budget item are removed from
        ' each database.
        sql = "DELETE FROM CONTITITOLI WHERE  (BudgetItem IS NULL)"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' Id_Source is filled from IdSede only while it is null, so a value changed afterwards
        ' survives later runs.
        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn_Synchro.Execute(sql)
        sql = "UPDATE Sede Set Id_Source = IdSede  Where Id_Source is NULL"
        cn_Synchro.Execute(sql)


        ' Removes currency rows that have no id at all.
        cn_Synchro.Execute("Delete from valute where id is null ")

        ' This deletes every row of a duplicated (NomeTabella, budgetitem) pair except the one with
        ' the lowest Id. For example, of two rows both holding OrdineBilancio and the same
        ' budgetitem, the one with the higher Id goes. Rows with a null budgetitem never match in the
        ' subquery, and they were already removed above.
        sql = "delete FROM  dizionario WHERE  ((SELECT        COUNT(Id) AS Expr1"
        sql = sql & vbCrLf & " FROM  dizionario AS D"
        sql = sql & vbCrLf & "  WHERE   (NomeTabella = Dizionario.NomeTabella) AND (budgetitem =  dizionario.budgetitem) AND (Id < dizionario.Id)) > 0)"
        cn_Synchro.Execute(sql)


        sql = "ALTER TABLE   PartitaDoppia ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn_Synchro.Execute(sql)

        ' This sends the NrPr column to cn. The two earlier statements only reached cn_Synchro.
        sql = "ALTER TABLE   PartitaDoppia ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn.Execute(sql)

        ' This block runs the contatti changes on both connections. ID_NSSF and ID_WHI reach
        ' cn_Synchro only here.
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

        ' Contatti gets its own SWIFT column, nvarchar(50), separate from the nvarchar(23) one
        ' added to Banche.
        sql = "ALTER TABLE Contatti ADD"
        sql = sql & vbCrLf & " SWIFT nvarchar(50) NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE  gruppicoge ADD BExcl bit NULL"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' ReportLocked goes on movements and DateReportLocked on projects, both nullable with no
        ' default.
        sql = "Alter table partitadoppia add   [ReportLocked] [bit] NULL"
        cn_Synchro.Execute(sql)
        sql = "Alter table Progetti add [DateReportLocked] [smalldatetime] NULL"
        cn_Synchro.Execute(sql)

        cn_Synchro.Execute("ALTER TABLE  partitadoppia  ADD idPrevidenza int NULL")

        ' Each GruppiCogeRiclCee column is added on both connections, one statement at a time.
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

        ' From here on the GruppiCoge columns use Ssql instead of sql, and each is sent to both
        ' connections.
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


        Ssql = "ALTER  TABLE  elencosedi ADD DataDefPSlip smalldatetime NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)
        ' DataDefPSlip starts from idDataInvio only where it is still null, so a date set later is
        ' kept on the next run.
        Ssql = "UPDATE  elencosedi SET DataDefPSlip=idDataInvio WHERE DataDefPSlip IS NULL"
        cn.Execute(Ssql)
        cn_Synchro.Execute(Ssql)

        ' Rows of Stati without a description are removed from both databases.
        cn_Synchro.Execute("DELETE FROM Stati  WHERE DescStato IS NULL")
        cn.Execute("DELETE FROM Stati  WHERE DescStato IS NULL")

        ' Zero-fills the five Oneri and five OneriONG columns of bustetesta one by one, so sums
        ' over them do not meet nulls.
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri0=0 where  Oneri0 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri1=0 where  Oneri1 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri2=0 where  Oneri2 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri3=0 where  Oneri3 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  Oneri4=0 where  Oneri4 IS NULL")

        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG0=0 where  OneriONG0 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG1=0 where  OneriONG1 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG2=0 where  OneriONG2 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG3=0 where  OneriONG3 IS NULL")
        cn_Synchro.Execute("UPDATE      bustetesta Set  OneriONG4=0 where  OneriONG4 IS NULL")

        ' Removes a ContattiSedi link when the same contact and sede pair is already the contact's
        ' own IdSede in contatti. For example, with contatti holding contact 10 at sede 2, the
        ' link (10, 2) is deleted and (10, 3) stays.
        sql = "delete"
        sql = sql & vbCrLf & "FROM  ContattiSedi"
        sql = sql & vbCrLf & "WHERE EXISTS"
        sql = sql & vbCrLf & "        (SELECT IdContatto"
        sql = sql & vbCrLf & "           FROM contatti"
        sql = sql & vbCrLf & "           WHERE  (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' IdConto1 null becomes 0 on both connections.
        cn.Execute("UPDATE Progetti set IdConto1 = 0 where idconto1 is NULL ")
        cn_Synchro.Execute("UPDATE Progetti set IdConto1 = 0 where idconto1 is NULL ")

        ' The CREATE fails and is skipped once ContiRes exists, so the Res columns are fixed by
        ' the first successful run.
        sql = "CREATE TABLE ContiRes ("
        sql = sql & vbCrLf & " ID int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto int  NULL"
        sql = sql & vbCrLf & ", CDiretto Bit NOT NULL Default 1"
        sql = sql & vbCrLf & ", Partner nvarchar(30) NULL"
        sql = sql & vbCrLf & ", NrAtt INT NULL"
        ' Each pass appends one column, so i = 3 adds ", Res3 Decimal(18,2) NULL". The leading
        ' commas let OtherRes and the closing bracket follow the loop without a trailing comma.
        For i = 1 To 20
            sql = sql & vbCrLf & ", Res" & i & " Decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", OtherRes  Decimal(18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn_Synchro.Execute(sql)

    End Sub


    ''' <summary>
    ''' Returns True only when a flagfatto row matches and its SiNo is true. A blank or missing
    ''' Stringa, or no matching row, gives False. Descrizione is compared with LIKE, so % or _ in
    ''' Stringa act as wildcards, and only the first matching row is read.
    ''' </summary>
    Public Function F_EseguitaSPSynchro(ByRef Stringa As String) As Boolean
        F_EseguitaSPSynchro = False
        If IsNt(Stringa) Then Exit Function
        Dim rs As New ADODB.Recordset

        ' Doubling each quote keeps Stringa inside the literal. For example, O'Neil becomes
        ' O''Neil.
        rs.Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn_Synchro, adOpenKeyset, adLockPessimistic)
        If rs.EOF Then
            rs.Close()
            Exit Function
        Else
            If CBool(rs.Fields("SiNo").Value) Then F_EseguitaSPSynchro = True
            rs.Close()
        End If
        rs = Nothing
        Exit Function
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Marks the step named by Stringa as done in flagfatto on cn_Synchro. If no row matches, a new
    ''' one is added with that description. Then SiNo is set to True and saved. With several LIKE
    ''' matches, only the first row is updated. The pessimistic keyset cursor allows the row to be
    ''' changed in place.
    ''' </summary>
    Public Sub F_EseguoSPSynchro(ByRef Stringa As String)
        If IsNt(Stringa) Then Exit Sub
        Dim rs As New ADODB.Recordset

        rs.Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn_Synchro, adOpenKeyset, adLockPessimistic)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("descrizione").Value = Stringa
        End If
        rs.Fields("SiNo").Value = True
        rs.Update()
        rs.Close()
        rs = Nothing

    End Sub
    ''' <summary>
    ''' Reports whether a table named NomeTabella can be read through cn. Any error while opening,
    ''' such as a missing table, jumps to L0 and leaves the result False. A blank name returns False
    ''' without a query.
    ''' </summary>
    Public Function VerificaTabellaInMainDB(ByRef NomeTabella As String) As Boolean
        VerificaTabellaInMainDB = False
        If IsNt(NomeTabella) Then Exit Function
        Dim rs As New ADODB.Recordset
        On Error GoTo L0
        rs.Open(" Select * from " & NomeTabella, cn, adOpenKeyset, adLockPessimistic)
        rs.Close()
        rs = Nothing
        VerificaTabellaInMainDB = True
        Exit Function
L0:
    End Function
    ''' <summary>
    ''' Same test as VerificaTabellaInMainDB but on cn_Synchro, and it passes the name itself as the
    ''' recordset source instead of a SELECT statement.
    ''' </summary>
    Public Function VerificaTabellaInLoco(ByRef NomeTabella As String) As Boolean
        VerificaTabellaInLoco = False
        If IsNt(NomeTabella) Then Exit Function
        Dim rs As New ADODB.Recordset
        On Error GoTo L0
        rs.Open(NomeTabella, cn_Synchro, adOpenKeyset, adLockPessimistic)
        rs.Close()
        rs = Nothing
        VerificaTabellaInLoco = True
        Exit Function
L0:
    End Function
    ''' <summary>
    ''' Builds an account-list table on cn_Synchro with an identity primary key and Seleziona
    ''' defaulting to 0. Errors are ignored, so an existing table is left as it is. Only a table
    ''' named ONGConti gets the extra DESSOT column, and that is the name F_TabStdConti returns for
    ''' a lender of Type ONG.
    ''' </summary>
    Public Function CreaTabellaStd(ByRef TblOutput As String) As String
        On Error Resume Next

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
        sql = sql & vbCrLf & "Seleziona [bit] NULL default '0' "
        sql = sql & vbCrLf & "Primary Key(id)) "
        cn_Synchro.Execute(sql)
    End Function

    ''' <summary>
    ''' Creates the proposal table on cn_Synchro with twelve Budget and twelve BudgetA columns.
    ''' There is no error handler here, so a failure such as an existing table reaches the caller.
    ''' Execute_Progetto_Create builds the same column list on cn, so a change to one list usually
    ''' belongs in both.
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
    ''' Same layout as CreaTabellaPropostaEsportaSql, but executed on cn.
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
    ''' The name is bracketed, so names with spaces or reserved words still work. ID is a plain
    ''' nullable int, not an identity, so callers supply it. Every amount column is NOT NULL with
    ''' default 0, so inserts may leave them out. CreaBudgetArchivio and CreaBudgetCDLoco repeat
    ''' this exact column list.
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
    ''' Creates the budget table in the database named by NomeArchivio under dbo, using a three-part
    ''' name through cn_Synchro. Its columns match CreaTabellaBudget.
    ''' </summary>
    Public Sub CreaBudgetArchivio(ByRef TblOutput As String)
        If IsDBNull(TblOutput) = True Then Exit Sub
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
    ''' Same budget layout created on cn_Synchro in the connection's current database, with the name
    ''' left unbracketed.
    ''' </summary>
    Public Sub CreaBudgetCDLoco(ByRef TblOutput As String)
        If IsDBNull(TblOutput) = True Then Exit Sub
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
    ''' Unlike CreaTabellaStd, the table has no primary key, and Seleziona defaults to 1, so new
    ''' rows start selected. Any error, including an existing table, jumps to L0 and returns
    ''' quietly.
    ''' </summary>
    Public Sub CreaTabellaStdContiCDL(ByRef TblOutput As String)
        On Error GoTo L0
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
L0:

    End Sub
    ''' <summary>
    ''' Returns an empty string when Id_Progetto is blank. Otherwise the result comes straight from
    ''' F_TabBudget for that project.
    ''' </summary>
    Public Function F_NomeBudget() As String
        F_NomeBudget = ""
        If IsNt(Id_Progetto) Then Exit Function
        F_NomeBudget = F_TabBudget(Id_Progetto)
    End Function

    ''' <summary>
    ''' Looks up the lender on cn and adds "Conti" to its Type. For example, Type ONG gives
    ''' ONGConti. No matching row, or a blank id, gives an empty string.
    ''' </summary>
    Public Function F_TabStdConti(ByRef Id_linea_finanziatore As Double) As String
        F_TabStdConti = ""
        If IsNt(Id_linea_finanziatore) Then Exit Function
        TblInput = "select * from Finanziatore where IdFinanziatore = " & Id_linea_finanziatore

        Dim rs As New Recordset
        rs.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            F_TabStdConti = rs.Fields("Type").Value & "Conti"
            rs.Close()
        Else
            F_TabStdConti = ""
            rs.Close()
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Reads the project by id from cn_Synchro and returns its Description, trimmed. The same value
    ''' is also left in Nome_tabella. An unknown id or a blank C_Progetto gives an empty string.
    ''' </summary>
    Public Function F_TabBudgetTempDb(ByRef C_Progetto As Double) As String
        F_TabBudgetTempDb = ""
        If IsNt(C_Progetto) Then Exit Function

        TblInput = "Select * from Progetti where id = " & C_Progetto
        Dim rs As New Recordset
        rs.Open(TblInput, cn_Synchro, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
        Else
            F_TabBudgetTempDb = ""
            rs.Close()
            Exit Function
        End If
        With rs
            Nome_tabella = Trim(.Fields("Description").Value)
        End With
        F_TabBudgetTempDb = Trim(Nome_tabella)
        rs.Close()
    End Function

    ''' <summary>
    ''' Returns True when NomeTabellaBudget opens as a recordset source on cn. Any error leaves
    ''' False. It also overwrites the shared TblInput with the name.
    ''' </summary>
    Public Function VerificaBudgetInSsqlMain(ByRef NomeTabellaBudget As String) As Boolean
        VerificaBudgetInSsqlMain = False
        TblInput = NomeTabellaBudget
        Dim rs As New Recordset
        On Error GoTo L0
        rs.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        VerificaBudgetInSsqlMain = True
        rs.Close()
        rs = Nothing
        Exit Function
L0:
    End Function

End Module
