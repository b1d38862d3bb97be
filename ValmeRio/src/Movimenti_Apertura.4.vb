' Builds the working tables for saved opening entries and copies the opening transactions of the
' current financial year into one of them. SalvaAperture first runs CREATE TABLE and ALTER TABLE
' statements with errors ignored, so tables and columns that already exist are simply skipped. It
' then switches to a real error handler for the INSERT…SELECT that copies rows from Partitadoppia.
' The copy is followed by ContaInizio. The command text lives in the shared variable sql and runs
' on the connection cn; both, like NomePc and NomeContabilità, are declared outside this file.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Order matters: the tables must exist, and partitadoppiaAperture must carry IdBilETSP,
    ''' IdEconP and IDGruppiP, before the INSERT runs. Otherwise the INSERT fails and control jumps
    ''' to ERR_SalvaAperture. Each statement overwrites sql, so at any point it holds only the last
    ''' command built.
    ''' </summary>
    Private Sub SalvaAperture()
        ' From here until the On Error GoTo below, every failing Execute is skipped and the next
        ' line runs. This covers a table or column that already exists, but also a closed or
        ' broken connection, which goes unnoticed until the INSERT.
        On Error Resume Next

        'SCRIVO TABELLA APERTURE DA CANCELLARE
        sql = "CREATE TABLE TABApertureDaCancellare" & NomePc & " (Id Int IDENTITY(1,1) NOT NULL, NumeroTransazione Int Not Null)"
        cn.Execute(sql)

        'SCRIVO TABELLA APERTURA CANCELLATA
        On Error Resume Next
        ' Same column list, types and order as partitadoppiaAperture below, which in turn mirrors
        ' the columns read from Partitadoppia. A column added to one of these lists has to be
        ' added to the others to keep the layouts aligned.
        sql = "CREATE TABLE  partitadoppiaApertureCanc ("
        sql = sql & vbCrLf & "IDTransazione int  NULL"
        sql = sql & vbCrLf & ", NumeroTransazione int NULL"
        sql = sql & vbCrLf & ", IdSede int NULL"
        sql = sql & vbCrLf & ", DataTransazione datetime NULL"
        sql = sql & vbCrLf & ", DataReport datetime NULL"
        sql = sql & vbCrLf & ", idgruppo int NULL"
        sql = sql & vbCrLf & ", IDConto int NULL"
        sql = sql & vbCrLf & ", IDContatto int NULL"
        sql = sql & vbCrLf & ", Badge nvarchar(20) NULL"
        sql = sql & vbCrLf & ", IdProgetto int NULL"
        sql = sql & vbCrLf & ", idprogettorendiconto int NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & ", IdSedeAmm int NULL"
        sql = sql & vbCrLf & ", Description nvarchar(60) NULL"
        sql = sql & vbCrLf & ", Ref_Nr nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdValuta int NULL"
        sql = sql & vbCrLf & ", ImportoDepositi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", ImportoPrelievi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", EuroDepositi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", EuroPrelievi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", IsoValuta nvarchar(5) NULL"
        sql = sql & vbCrLf & ", TassoCambio numeric(19, 6) NULL"
        sql = sql & vbCrLf & ", TassoReport numeric(19, 6) NULL"
        sql = sql & vbCrLf & ", DareRendiconto decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", AvereRendiconto decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Loco bit NULL"
        sql = sql & vbCrLf & ", ReportLocked bit NULL"
        sql = sql & vbCrLf & ", SezIva int NULL"
        sql = sql & vbCrLf & ", TipoIva nvarchar(2) NULL"
        sql = sql & vbCrLf & ", NumeroFattura int NULL"
        sql = sql & vbCrLf & ", NumeroFatturaAcquisto nvarchar(15) NULL"
        sql = sql & vbCrLf & ", DataFattura datetime NULL"
        sql = sql & vbCrLf & ", TraIva int NULL"
        sql = sql & vbCrLf & ", Aliquota float NULL"
        sql = sql & vbCrLf & ", QuotaDeduzione float NULL"
        sql = sql & vbCrLf & ", Spunta smallint NULL"
        sql = sql & vbCrLf & ", Correzione smallint NULL"
        sql = sql & vbCrLf & ", Definito smallint NULL"
        sql = sql & vbCrLf & ", NumeroTransazioneTemp nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdProgettoAdmin int NULL"
        sql = sql & vbCrLf & ", ComodoAutoNumberSede int NULL"
        sql = sql & vbCrLf & ", idSedeLocale int NULL"
        sql = sql & vbCrLf & ", IdPrevidenza int NULL"
        sql = sql & vbCrLf & ", IdImpegnoDettaglio int NULL"
        ' Seleziona and EtsLocked are the only NOT NULL columns. The default '0' fills them only
        ' when an INSERT omits them. An INSERT that supplies NULL explicitly is still rejected.
        sql = sql & vbCrLf & ", Seleziona bit NOT NULL Default '0'"
        sql = sql & vbCrLf & ", EuroDepositiInforEuro decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroPrelieviInforEuro decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroDepositiUic decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroPrelieviUic decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroCont decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", eurobilancio decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroReport decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", DiffCambioInforEuro decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", DiffCambioUic decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", DValuta numeric(19, 4) NULL"
        sql = sql & vbCrLf & ", AValuta numeric(19, 4) NULL"
        sql = sql & vbCrLf & ", DareBLoco numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", AvereBLoco numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", idPagamento int NULL"
        sql = sql & vbCrLf & ", TassoBil decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", NrRes int NULL"
        sql = sql & vbCrLf & ", Quantita decimal(12, 2) NULL"
        sql = sql & vbCrLf & ", Prezzo decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", NrPr nvarchar(20) NULL"
        sql = sql & vbCrLf & ", EtsLocked bit NOT NULL  Default '0'"
        sql = sql & vbCrLf & ", IDMacroP int NULL"
        sql = sql & vbCrLf & ", IDModuloP int NULL"
        sql = sql & vbCrLf & ", IDAreaBilP numeric(3, 1) NULL"
        sql = sql & vbCrLf & ", IDQuadroP int NULL"
        sql = sql & vbCrLf & ", IdBilETSP int NULL"
        sql = sql & vbCrLf & ", IdEconP int NULL"
        sql = sql & vbCrLf & ", IDGruppiP nvarchar(25) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        'VALUTO:
        sql = "CREATE TABLE  partitadoppiaAperture ("
        sql = sql & vbCrLf & "IDTransazione int  NULL"
        sql = sql & vbCrLf & ", NumeroTransazione int NULL"
        sql = sql & vbCrLf & ", IdSede int NULL"
        sql = sql & vbCrLf & ", DataTransazione datetime NULL"
        sql = sql & vbCrLf & ", DataReport datetime NULL"
        sql = sql & vbCrLf & ", idgruppo int NULL"
        sql = sql & vbCrLf & ", IDConto int NULL"
        sql = sql & vbCrLf & ", IDContatto int NULL"
        sql = sql & vbCrLf & ", Badge nvarchar(20) NULL"
        sql = sql & vbCrLf & ", IdProgetto int NULL"
        sql = sql & vbCrLf & ", idprogettorendiconto int NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & ", IdSedeAmm int NULL"
        sql = sql & vbCrLf & ", Description nvarchar(60) NULL"
        sql = sql & vbCrLf & ", Ref_Nr nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdValuta int NULL"
        sql = sql & vbCrLf & ", ImportoDepositi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", ImportoPrelievi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", EuroDepositi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", EuroPrelievi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", IsoValuta nvarchar(5) NULL"
        sql = sql & vbCrLf & ", TassoCambio numeric(19, 6) NULL"
        sql = sql & vbCrLf & ", TassoReport numeric(19, 6) NULL"
        sql = sql & vbCrLf & ", DareRendiconto decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", AvereRendiconto decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Loco bit NULL"
        sql = sql & vbCrLf & ", ReportLocked bit NULL"
        sql = sql & vbCrLf & ", SezIva int NULL"
        sql = sql & vbCrLf & ", TipoIva nvarchar(2) NULL"
        sql = sql & vbCrLf & ", NumeroFattura int NULL"
        sql = sql & vbCrLf & ", NumeroFatturaAcquisto nvarchar(15) NULL"
        sql = sql & vbCrLf & ", DataFattura datetime NULL"
        sql = sql & vbCrLf & ", TraIva int NULL"
        sql = sql & vbCrLf & ", Aliquota float NULL"
        sql = sql & vbCrLf & ", QuotaDeduzione float NULL"
        sql = sql & vbCrLf & ", Spunta smallint NULL"
        sql = sql & vbCrLf & ", Correzione smallint NULL"
        sql = sql & vbCrLf & ", Definito smallint NULL"
        sql = sql & vbCrLf & ", NumeroTransazioneTemp nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdProgettoAdmin int NULL"
        sql = sql & vbCrLf & ", ComodoAutoNumberSede int NULL"
        sql = sql & vbCrLf & ", idSedeLocale int NULL"
        sql = sql & vbCrLf & ", IdPrevidenza int NULL"
        sql = sql & vbCrLf & ", IdImpegnoDettaglio int NULL"
        sql = sql & vbCrLf & ", Seleziona bit NOT NULL Default '0'"
        sql = sql & vbCrLf & ", EuroDepositiInforEuro decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroPrelieviInforEuro decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroDepositiUic decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroPrelieviUic decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroCont decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", eurobilancio decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroReport decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", DiffCambioInforEuro decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", DiffCambioUic decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", DValuta numeric(19, 4) NULL"
        sql = sql & vbCrLf & ", AValuta numeric(19, 4) NULL"
        sql = sql & vbCrLf & ", DareBLoco numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", AvereBLoco numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", idPagamento int NULL"
        sql = sql & vbCrLf & ", TassoBil decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", NrRes int NULL"
        sql = sql & vbCrLf & ", Quantita decimal(12, 2) NULL"
        sql = sql & vbCrLf & ", Prezzo decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", NrPr nvarchar(20) NULL"
        sql = sql & vbCrLf & ", EtsLocked bit NOT NULL  Default '0'"
        sql = sql & vbCrLf & ", IDMacroP int NULL"
        sql = sql & vbCrLf & ", IDModuloP int NULL"
        sql = sql & vbCrLf & ", IDAreaBilP numeric(3, 1) NULL"
        sql = sql & vbCrLf & ", IDQuadroP int NULL"
        sql = sql & vbCrLf & ", IdBilETSP int NULL "
        sql = sql & vbCrLf & ", IdEconP int NULL"
        sql = sql & vbCrLf & ", IDGruppiP nvarchar(25) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        ' These three ALTERs add columns that the CREATE above already includes. They matter only
        ' when partitadoppiaAperture exists without them. When a column is already there, the
        ' ALTER fails and On Error Resume Next skips it, so repeated runs are harmless.
        sql = "ALTER TABLE  partitadoppiaAperture ADD IdBilETSP int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE  partitadoppiaAperture ADD IdEconP int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE  partitadoppiaAperture ADD IDGruppiP nvarchar(25) NULL"
        cn.Execute(sql)

        'SCRIVO I DATI
        On Error GoTo ERR_SalvaAperture
        ' INSERT…SELECT pairs columns by position, not by name. The 72 names in the INSERT list
        ' and the 72 in the SELECT list must stay in the same order. Swapping two lines in only
        ' one list silently writes values into the wrong columns whenever the types are
        ' compatible.
        sql = "INSERT INTO PartitadoppiaAperture "
        sql = sql & vbCrLf & "(idTransazione "
        sql = sql & vbCrLf & "     ,NumeroTransazione"
        sql = sql & vbCrLf & "     ,IdSede"
        sql = sql & vbCrLf & "     ,DataTransazione"
        sql = sql & vbCrLf & "     ,DataReport"
        sql = sql & vbCrLf & "     ,idgruppo"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,Badge"
        sql = sql & vbCrLf & "     ,IdProgetto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,Description"
        sql = sql & vbCrLf & "     ,Ref_Nr"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,ImportoDepositi"
        sql = sql & vbCrLf & "     ,ImportoPrelievi"
        sql = sql & vbCrLf & "     ,EuroDepositi"
        sql = sql & vbCrLf & "     ,EuroPrelievi"
        sql = sql & vbCrLf & "     ,IsoValuta"
        sql = sql & vbCrLf & "     ,TassoCambio"
        sql = sql & vbCrLf & "     ,TassoReport"
        sql = sql & vbCrLf & "     ,DareRendiconto"
        sql = sql & vbCrLf & "     ,AvereRendiconto"
        sql = sql & vbCrLf & "     ,Loco"
        sql = sql & vbCrLf & "     ,ReportLocked"
        sql = sql & vbCrLf & "     ,SezIva"
        sql = sql & vbCrLf & "     ,TipoIva"
        sql = sql & vbCrLf & "     ,NumeroFattura"
        sql = sql & vbCrLf & "     ,NumeroFatturaAcquisto"
        sql = sql & vbCrLf & "     ,DataFattura"
        sql = sql & vbCrLf & "     ,TraIva"
        sql = sql & vbCrLf & "     ,Aliquota"
        sql = sql & vbCrLf & "     ,QuotaDeduzione"
        sql = sql & vbCrLf & "     ,Spunta"
        sql = sql & vbCrLf & "     ,Correzione"
        sql = sql & vbCrLf & "     ,Definito"
        sql = sql & vbCrLf & "     ,NumeroTransazioneTemp"
        sql = sql & vbCrLf & "     ,IdProgettoAdmin"
        sql = sql & vbCrLf & "     ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & "     ,idSedeLocale"
        sql = sql & vbCrLf & "     ,IdPrevidenza"
        sql = sql & vbCrLf & "     ,IdImpegnoDettaglio"
        sql = sql & vbCrLf & "     ,Seleziona"
        sql = sql & vbCrLf & "     ,EuroDepositiInforEuro"
        sql = sql & vbCrLf & "     ,EuroPrelieviInforEuro"
        sql = sql & vbCrLf & "     ,EuroDepositiUic"
        sql = sql & vbCrLf & "     ,EuroPrelieviUic"
        sql = sql & vbCrLf & "     ,EuroCont"
        sql = sql & vbCrLf & "     ,eurobilancio"
        sql = sql & vbCrLf & "     ,EuroReport"
        sql = sql & vbCrLf & "     ,DiffCambioInforEuro"
        sql = sql & vbCrLf & "     ,DiffCambioUic"
        sql = sql & vbCrLf & "     ,DValuta"
        sql = sql & vbCrLf & "     ,AValuta"
        sql = sql & vbCrLf & "     ,DareBLoco"
        sql = sql & vbCrLf & "     ,AvereBLoco"
        sql = sql & vbCrLf & "     ,idPagamento"
        sql = sql & vbCrLf & "     ,TassoBil"
        sql = sql & vbCrLf & "     ,NrRes"
        sql = sql & vbCrLf & "     ,Quantita"
        sql = sql & vbCrLf & "     ,Prezzo"
        sql = sql & vbCrLf & "     ,NrPr"
        sql = sql & vbCrLf & "     ,EtsLocked"
        sql = sql & vbCrLf & "     ,IDMacroP"
        sql = sql & vbCrLf & "     ,IDModuloP"
        sql = sql & vbCrLf & "     ,IDAreaBilP"
        sql = sql & vbCrLf & "     ,IDQuadroP"
        sql = sql & vbCrLf & "     ,IdBilETSP "
        sql = sql & vbCrLf & "     ,IdEconP "
        sql = sql & vbCrLf & "     ,IDGruppiP)"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "     idTransazione"
        sql = sql & vbCrLf & "     ,NumeroTransazione"
        sql = sql & vbCrLf & "     ,IdSede"
        sql = sql & vbCrLf & "     ,DataTransazione"
        sql = sql & vbCrLf & "     ,DataReport"
        sql = sql & vbCrLf & "     ,idgruppo"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,Badge"
        sql = sql & vbCrLf & "     ,IdProgetto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,Description"
        sql = sql & vbCrLf & "     ,Ref_Nr"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,ImportoDepositi"
        sql = sql & vbCrLf & "     ,ImportoPrelievi"
        sql = sql & vbCrLf & "     ,EuroDepositi"
        sql = sql & vbCrLf & "     ,EuroPrelievi"
        sql = sql & vbCrLf & "     ,IsoValuta"
        sql = sql & vbCrLf & "     ,TassoCambio"
        sql = sql & vbCrLf & "     ,TassoReport"
        sql = sql & vbCrLf & "     ,DareRendiconto"
        sql = sql & vbCrLf & "     ,AvereRendiconto"
        sql = sql & vbCrLf & "     ,Loco"
        sql = sql & vbCrLf & "     ,ReportLocked"
        sql = sql & vbCrLf & "     ,SezIva"
        sql = sql & vbCrLf & "     ,TipoIva"
        sql = sql & vbCrLf & "     ,NumeroFattura"
        sql = sql & vbCrLf & "     ,NumeroFatturaAcquisto"
        sql = sql & vbCrLf & "     ,DataFattura"
        sql = sql & vbCrLf & "     ,TraIva"
        sql = sql & vbCrLf & "     ,Aliquota"
        sql = sql & vbCrLf & "     ,QuotaDeduzione"
        sql = sql & vbCrLf & "     ,Spunta"
        sql = sql & vbCrLf & "     ,Correzione"
        sql = sql & vbCrLf & "     ,Definito"
        sql = sql & vbCrLf & "     ,NumeroTransazioneTemp"
        sql = sql & vbCrLf & "     ,IdProgettoAdmin"
        sql = sql & vbCrLf & "     ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & "     ,idSedeLocale"
        sql = sql & vbCrLf & "     ,IdPrevidenza"
        sql = sql & vbCrLf & "     ,IdImpegnoDettaglio"
        sql = sql & vbCrLf & "     ,Seleziona"
        sql = sql & vbCrLf & "     ,EuroDepositiInforEuro"
        sql = sql & vbCrLf & "     ,EuroPrelieviInforEuro"
        sql = sql & vbCrLf & "     ,EuroDepositiUic"
        sql = sql & vbCrLf & "     ,EuroPrelieviUic"
        sql = sql & vbCrLf & "     ,EuroCont"
        sql = sql & vbCrLf & "     ,eurobilancio"
        sql = sql & vbCrLf & "     ,EuroReport"
        sql = sql & vbCrLf & "     ,DiffCambioInforEuro"
        sql = sql & vbCrLf & "     ,DiffCambioUic"
        sql = sql & vbCrLf & "     ,DValuta"
        sql = sql & vbCrLf & "     ,AValuta"
        sql = sql & vbCrLf & "     ,DareBLoco"
        sql = sql & vbCrLf & "     ,AvereBLoco"
        sql = sql & vbCrLf & "     ,idPagamento"
        sql = sql & vbCrLf & "     ,TassoBil"
        sql = sql & vbCrLf & "     ,NrRes"
        sql = sql & vbCrLf & "     ,Quantita"
        sql = sql & vbCrLf & "     ,Prezzo"
        sql = sql & vbCrLf & "     ,NrPr"
        sql = sql & vbCrLf & "     ,EtsLocked"
        sql = sql & vbCrLf & "     ,IDMacroP"
        sql = sql & vbCrLf & "     ,IDModuloP"
        sql = sql & vbCrLf & "     ,IDAreaBilP"
        sql = sql & vbCrLf & "     ,IDQuadroP"
        sql = sql & vbCrLf & "     ,IdBilETSP "
        sql = sql & vbCrLf & "     ,IdEconP "
        sql = sql & vbCrLf & "     ,IDGruppiP"
        sql = sql & vbCrLf & "FROM Partitadoppia P"
        ' The EXISTS test selects whole transactions, not single lines. A Partitadoppia row is
        ' copied when at least one row in the NomeContabilità source has the same
        ' NumeroTransazione and idsede and an idconto equal to Id_contoApertura(). Example:
        ' transaction 15 at sede 2 has three lines, one of them on the opening account, so all
        ' three lines pass.
        sql = sql & vbCrLf & " WHERE ( EXISTS"
        ' NomeContabilità is concatenated as a table or view name, not passed as a parameter. It
        ' must hold a name that SQL Server can resolve on cn, or the statement fails and goes to
        ' the handler.
        sql = sql & vbCrLf & "           (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "               WHERE"
        sql = sql & vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "                   and B.idsede = P.idsede)"
        ' Id_contoApertura() is evaluated once, while the string is built, and its result is
        ' written into the SQL as a literal. A later change of the opening account does not affect
        ' a statement that has already been built.
        sql = sql & vbCrLf & "              and (b.idconto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "          ))   "
        ' Datac comes from F_DataEsercizio() and is turned into SQL text by StringaData. The
        ' filter is an exact equality on DataTransazione, so only rows whose stored value equals
        ' that date exactly are picked.
        Datac = F_DataEsercizio()
        sql = sql & vbCrLf & " AND DataTransazione = " & StringaData(Datac)
        ' The NOT EXISTS on IdTransazione makes the copy repeatable. Rows already present in
        ' PartitadoppiaAperture are skipped, so a second run on the same data inserts nothing.
        ' After new opening lines are added, only those lines are copied.
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & "           (SELECT IdTransazione FROM  PartitadoppiaAperture "
        sql = sql & vbCrLf & "               WHERE"
        sql = sql & vbCrLf & "              IdTransazione = P.IdTransazione"
        sql = sql & vbCrLf & "          ))   "
        ' This is the first Execute whose failure is not ignored. A syntax error from the
        ' concatenated values, a missing column or a NULL in a NOT NULL column all end up in
        ' ERR_SalvaAperture.
        cn.Execute(sql)


        ' ContaInizio runs only when the INSERT succeeded. An error raised inside it and not
        ' handled there also comes back to ERR_SalvaAperture, because that handler is still
        ' active.
        ContaInizio()
        ' Exit Sub stops the successful path from falling through into the error block below.
        Exit Sub
' The handler shows Err.Description, then hands the current text of sql to SalvaInTxtComando.
' After a failed INSERT that text is the whole INSERT…SELECT, with the account id, date and table
' name already substituted. The method then ends without resuming, so ContaInizio is skipped.
ERR_SalvaAperture:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Sub
End Class
