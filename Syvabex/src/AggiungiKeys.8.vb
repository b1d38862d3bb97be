' Keeps database indexes and one user-tracking table in shape through the shared connection cn,
' with the shared sql variable as a scratch buffer that each step overwrites before passing it to
' cn.Execute. NewUpdateKeys builds a single batch that switches to the database named by Nome_Db
' and reorganizes a fixed list of named indexes across many tables. RigeneraUtentiPd rebuilds
' PartitaDoppiaUsers so that only the newest row for each IdSede and NumeroTransazione remains, by
' copying into a new table, dropping the old one and renaming the copy. RigeneraUtentiPd names no
' database, so it works on whatever database cn currently uses. A USE run earlier on the same
' connection, such as the one in NewUpdateKeys, leaves that set to Nome_Db.
Partial Module AggiungiKeys
    ''' <summary>
    ''' Concatenates every statement into one string and sends it in a single cn.Execute round trip.
    ''' REORGANIZE defragments the leaf level of an existing index in place and keeps it online,
    ''' which makes it lighter than a rebuild. The sub has no error handler, so an error raised by
    ''' cn.Execute propagates to the caller.
    ''' </summary>
    Public Sub NewUpdateKeys()
        ' USE must come first because it sets the database for every following statement in the
        ' batch. The setting also persists on cn for later commands on the same connection.
        sql = " USE " & Nome_Db
        ' Statements are separated only by vbCrLf, which T-SQL accepts without semicolons. Each
        ' line must still start with a space or a line break, so the concatenated words never run
        ' together.
        sql &= vbCrLf & " ALTER INDEX  DataReport ON partitadoppia   REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  DataFattura ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  dataTransazione ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idContatto ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idconto ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppo ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idprogetto ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idprogettorendiconto ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idsede ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSedeAmm ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSedeCompetenza ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValuta ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  numerotransazione ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Badge ON partitadoppia    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Loco ON partitadoppia    REORGANIZE "
        ' Table names here differ only in case, as with partitadoppiaCollegate and
        ' partitadoppiacollegate. They resolve to the same table only when the database collation
        ' is case-insensitive, so keep that in mind before renaming anything.
        sql &= vbCrLf & " ALTER INDEX  NumeroTransazione ON partitadoppiaCollegate    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  NumeroTransazione1 ON partitadoppiacollegate    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  NumeroTransazione2 ON partitadoppiacollegate    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  NumeroTransazione3 ON partitadoppiacollegate    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idsede ON partitadoppiacollegate    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  DataReport ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  DataFattura ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  dataTransazione ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idContatto ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idconto ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppo ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idprogetto ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idprogettorendiconto ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idsede ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSedeAmm ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSedeCompetenza ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValuta ON partitadoppiaextra    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  numerotransazione ON partitadoppiaextra    REORGANIZE "
        ' A blank line inside the batch, which does not change what the server executes.
        sql &= vbCrLf & " "
        ' From here the list moves from the transaction tables to the project, account, staff and
        ' balance-sheet tables. Each line names one index and the table that owns it, and the
        ' index must already exist on that table.
        sql &= vbCrLf & " ALTER INDEX  IdAreaBil ON AreaBilProgetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgetto ON AreaBilProgetti   REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdCodice ON GruppiCogeRiclCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDMacroContiCoge ON GruppiCogeRiclCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idconto ON banchesedi  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgetto ON banchesedi  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSede ON banchesedi  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValuta ON banchesedi  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Id ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdDataBilancio ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdDate ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdDateEnd ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdDateProroga ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdDateStart ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValutaReport ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdFinanziatore ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSede ON progetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgetto ON progettitermineHq  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgettoPrincipale ON progettitermine  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Id ON progettitermine  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdStato ON progettitermine  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgetto ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdFunzione ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  DataContratto ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdTipoContributo ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idContatto ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Datastart ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  DataFine ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idTipoContatto ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idValuta ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idConto ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idsede ON Personale  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProposta ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Anno ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSedeCompetenza ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdConto ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValuta ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdRisorsa ON PrevisionaleAnno  REORGANIZE "
        ' Some index and table pairs appear more than once in this list, and each occurrence
        ' simply reorganizes that index again.
        sql &= vbCrLf & " ALTER INDEX  IdProposta ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdConto ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProposta ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdRisorsa ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idsedecompetenza ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValuta ON PrevisionaleAnno  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgetto ON ProventiPartners  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdValuta ON ProventiPartners  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idData ON ProventiPartners  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  idSede ON ProventiPartners  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdConto ON ProventiPartners  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdTipoContributo ON ProventiPartners  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idconto ON conti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdProgetto ON conti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idgruppo ON gruppicoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idcontatto ON contatti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idtipoconto ON conti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idtipoconto ON tipi_di_conto  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idgruppi ON gruppicoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idgruppi ON conti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idmacro ON gruppicoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Idmastro ON conti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaBil ON AreeBilanci      REORGANIZE "
        ' This pair and the IdSede pair below repeat just after, differing only in spacing, so the
        ' same two indexes are reorganized twice.
        sql &= vbCrLf & " ALTER INDEX  NumeroTransazione ON PartitaDoppiaRipartizioni    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSede ON PartitaDoppiaRipartizioni    REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  NumeroTransazione ON PartitaDoppiaRipartizioni  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdSede ON PartitaDoppiaRipartizioni  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdMacroEts ON macroconticoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaEts ON AreaBilOng  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaEts ON AreaBilProgetti  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDMacroP ON PartitaDoppia  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDModuloP ON PartitaDoppia  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDAreaBilP ON PartitaDoppia  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDQuadroP ON PartitaDoppia  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDGruppiP ON PartitaDoppia  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  EtsLocked ON PartitaDoppia  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDMacroP ON PartitaDoppiaEXTRA  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDModuloP ON PartitaDoppiaEXTRA  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDAreaBilP ON PartitaDoppiaEXTRA  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDQuadroP ON PartitaDoppiaEXTRA  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDGruppiP ON PartitaDoppiaEXTRA  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadro ON GruppiCoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaBil ON GruppiCoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDBilCee ON GruppiCoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDBilETS ON GruppiCoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDAreaOng ON GruppiCoge  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaBil ON CONTI  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadro ON CONTI  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaEts ON CONTI  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppiEts ON CONTI  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppoC1 ON GruppiCogeRiclCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppoC2 ON GruppiCogeRiclCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppoC3 ON GruppiCogeRiclCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Id ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdModello ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadro ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdArea ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Par1 ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Par2 ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Par3 ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Par4 ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Par5 ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppi ON BilancioRiclETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdEtsConn ON BilancioRiclETS  REORGANIZE "
        ' New indexes go into this list by appending another ALTER INDEX line in the same form.
        ' Nothing else in the sub needs to change, because the whole string is executed as one
        ' batch.
        sql &= vbCrLf & " ALTER INDEX  IdTipo ON BilancioAreeAttETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdArea ON BilancioAreeAttETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdAreaAdO ON BilancioAreeAttETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Id ON BilancioQuadriETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdModello ON BilancioQuadriETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadro ON BilancioQuadriETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadroCEE ON BilancioQuadriETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdArea ON BilancioQuadriETS  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Id ON BilancioQuadriETS_CashFlow   REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdTipo ON BilancioQuadriETS_CashFlow   REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdOrdine ON BilancioQuadriETS_CashFlow   REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  Id ON BilancioRiclETSConn  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdModello ON BilancioRiclETSConn  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadro ON BilancioRiclETSConn  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdArea ON BilancioRiclETSConn  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGruppi ON BilancioRiclETSConn  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdEcon ON BilancioRiclETSConn  REORGANIZE "

        ' A single statement for BilRendicontoGestionaleConn, set between the BilancioRiclETSConn
        ' and BilancioRiclETSConnOneriCee groups.
        sql &= vbCrLf & " ALTER INDEX  IdEcon ON BilRendicontoGestionaleConn  REORGANIZE "

        sql &= vbCrLf & " ALTER INDEX  IdNum ON BilancioRiclETSConnOneriCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdQuadro ON BilancioRiclETSConnOneriCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IDMacroCee ON BilancioRiclETSConnOneriCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdCodiceNew ON BilancioRiclETSConnOneriCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdCodice ON BilancioRiclETSConnOneriCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdGroup ON BilancioRiclETSConnOneriCee  REORGANIZE "
        sql &= vbCrLf & " ALTER INDEX  IdNumOrigine ON BilancioRiclETSConnOneriCee  REORGANIZE "

        ' The whole accumulated string, including the leading USE, is executed once here.
        cn.Execute(sql)
    End Sub


    ''' <summary>
    ''' Leaves exactly one row in PartitaDoppiaUsers for each IdSede and NumeroTransazione pair,
    ''' keeping the row with the highest ID. A failure after the initial drops is swallowed by the
    ''' L0 handler, so the caller gets no error.
    ''' </summary>
    Public Sub RigeneraUtentiPd()

        sql = " CREATE TABLE PartitaDoppiaUsersTMP("
        sql &= vbCrLf & " ID int IDENTITY(1,1) NOT NULL Default 0,"
        sql &= vbCrLf & " AccessName nvarchar(255) NULL,"
        sql &= vbCrLf & " IdSede int NOT NULL,"
        sql &= vbCrLf & " NumeroTransazione int NULL,"
        sql &= vbCrLf & " DataCorr smalldatetime NULL,"
        sql &= vbCrLf & " Upd bit NOT NULL Default 0"
        sql &= vbCrLf & " )"


        ' Resume Next lets both DROPs go through silently when the tables do not exist yet, for
        ' example on the first run, so leftovers from an earlier interrupted run never block the
        ' CREATE.
        On Error Resume Next
        sql = "DROP TABLE  PartitaDoppiaUsersTMP "
        cn.Execute(sql)
        sql = "DROP TABLE  PartitaDoppiaUsersBadgeTMP "
        cn.Execute(sql)


        ' From here, a failing statement jumps to L0, which leaves the sub without running the
        ' statements that follow.
        On Error GoTo L0
        ' Recreates the working table with a fresh IDENTITY(1,1) column. The old ID values are not
        ' copied, so surviving rows get new IDs from the server, and Upd defaults to 0 when no
        ' value is given.
        sql = " CREATE TABLE PartitaDoppiaUsersTMP("
        sql &= vbCrLf & " ID int IDENTITY(1,1) NOT NULL,"
        sql &= vbCrLf & " AccessName nvarchar(255) NULL,"
        sql &= vbCrLf & " IdSede int NOT NULL,"
        sql &= vbCrLf & " NumeroTransazione int NULL,"
        sql &= vbCrLf & " DataCorr smalldatetime NULL,"
        sql &= vbCrLf & " Upd bit NOT NULL Default 0"
        sql &= vbCrLf & " )"
        cn.Execute(sql)
        ' The column list leaves out ID so that the identity column fills it. The INSERT and
        ' SELECT lists must stay in the same order.
        sql = "INSERT INTO  PartitaDoppiaUsersTMP ("
        sql &= vbCrLf & " AccessName ,"
        sql &= vbCrLf & " IdSede ,"
        sql &= vbCrLf & " NumeroTransazione ,"
        sql &= vbCrLf & " DataCorr ,"
        sql &= vbCrLf & " Upd "
        sql &= vbCrLf & ")"
        sql &= vbCrLf & "SELECT"
        sql &= vbCrLf & " AccessName ,"
        sql &= vbCrLf & " IdSede ,"
        sql &= vbCrLf & " NumeroTransazione ,"
        sql &= vbCrLf & " DataCorr ,"
        sql &= vbCrLf & " Upd "
        sql &= vbCrLf & " FROM PartitaDoppiaUsers"
        sql &= vbCrLf & " WHERE"
        ' This correlated subquery finds, for the outer row's IdSede and NumeroTransazione, the
        ' largest ID, and only that row passes the filter. For example, if rows 3, 7 and 9 all
        ' have IdSede 1 and NumeroTransazione 100, only row 9 is copied. A row whose
        ' NumeroTransazione is NULL never equals anything in the subquery, so Max returns NULL and
        ' that row is not copied.
        sql &= vbCrLf & " ID = (SELECT Max(id) FROM PartitaDoppiaUsers P"
        sql &= vbCrLf & " WHERE IdSede= PartitaDoppiaUsers.IdSede"
        sql &= vbCrLf & " AND NumeroTransazione =PartitaDoppiaUsers.NumeroTransazione"
        sql &= vbCrLf & " )"
        ' After the filter each pair contributes at most one row. Grouping on every selected
        ' column therefore leaves the row count unchanged.
        sql &= vbCrLf & " GROUP BY"
        sql &= vbCrLf & " AccessName ,"
        sql &= vbCrLf & " IdSede ,"
        sql &= vbCrLf & " NumeroTransazione ,"
        sql &= vbCrLf & " DataCorr ,"
        sql &= vbCrLf & " Upd "
        cn.Execute(sql)
        ' The original is dropped only after the copy has succeeded. If the INSERT fails, control
        ' jumps to L0 with PartitaDoppiaUsers still untouched.
        sql = "DROP TABLE  PartitaDoppiaUsers "
        cn.Execute(sql)
        ' sp_rename with the OBJECT class gives the copy the original table's name, so later
        ' queries against PartitaDoppiaUsers read the deduplicated rows. Columns and defaults come
        ' from the CREATE above, not from the dropped table.
        sql = "EXECUTE sp_rename N'PartitaDoppiaUsersTMP', N'PartitaDoppiaUsers', 'OBJECT'"
        cn.Execute(sql)

        ' Leaves before the label on success, so the normal path never falls into the error
        ' branch.
        Exit Sub
L0:
        ' The handler does no logging or cleanup. A working table left behind by a failed run is
        ' removed by the drops at the start of the next call.
        Exit Sub

    End Sub
End Module
