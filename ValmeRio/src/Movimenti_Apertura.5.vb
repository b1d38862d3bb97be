' Rebuilds two work tables named with the NomePc suffix, so each workstation gets its own copies,
' and fills one of them with the ledger rows of the opening transactions for the current
' financial-year date. CaricaTabella first drops and recreates TABApertureDaCancellare and
' TempAperture, then copies matching Partitadoppia rows into TempAperture with a single INSERT …
' SELECT. The method relies on variables it does not declare (sql, cn, NomePc, Datac), so whatever
' they hold when it is called decides which connection and which table names are used.
' TABApertureDaCancellare is only recreated empty here; nothing in this method writes to it.
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in a fixed order: drop and recreate the first table, drop the second, create it again
    ''' with the full column list, then insert. The insert depends on the CREATE before it, and both
    ''' depend on the sql string being rebuilt from scratch at each step.
    ''' </summary>
    Private Sub CaricaTabella()
        ' Errors are ignored from here on, so a DROP on a table that does not exist yet, as on a
        ' workstation's first run, does not stop the method.
        On Error Resume Next
        ' The table is dropped and recreated so that it always starts empty and its IDENTITY
        ' numbering starts again.
        sql = "DROP TABLE TABApertureDaCancellare" & NomePc
        cn.Execute(sql)

        ' Id is numbered by the database from 1 in steps of 1, so callers only ever supply
        ' NumeroTransazione.
        sql = "CREATE TABLE TABApertureDaCancellare" & NomePc & " (Id Int IDENTITY(1,1) NOT NULL, NumeroTransazione Int Not Null)"
        cn.Execute(sql)

        ' This drop is still covered by the error-ignoring mode, so a missing TempAperture table
        ' is not reported.
        sql = "DROP TABLE  TempAperture" & NomePc
        cn.Execute(sql)
        ' From here on any failure jumps to the errore handler, which reports it and then carries
        ' on with the next statement instead of leaving the method.
        On Error GoTo errore
        ' The column names and types follow the Partitadoppia columns copied below. The INSERT
        ' column list and the SELECT list must stay in the same order as each other, so adding a
        ' column means changing the CREATE, the INSERT list and the SELECT list together.
        sql = "CREATE TABLE  TempAperture" & NomePc & " ("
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
        ' Seleziona is the only column here that is not copied from the source; it is NOT NULL
        ' with a default of 0, and the insert sets it to the literal 0.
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
        ' numeric(3, 1) holds values with one decimal digit and at most two digits before the
        ' point, for example 12.5 but not 123.0.
        sql = sql & vbCrLf & ", IDAreaBilP numeric(3, 1) NULL"
        sql = sql & vbCrLf & ", IDQuadroP int NULL"

        sql = sql & vbCrLf & ", IdBilETSP int NULL"
        sql = sql & vbCrLf & ", IdEconP int NULL"
        sql = sql & vbCrLf & ", IDGruppiP nvarchar(25) NULL"
        sql = sql & vbCrLf & ") "

        ' If this CREATE fails, the handler shows the error and execution resumes with the
        ' building of the INSERT, which will then fail against the missing table and be reported
        ' as well.
        cn.Execute(sql)

        ' The INSERT matches columns by position, not by name, so the nth name in this list
        ' receives the nth expression of the SELECT.
        sql = "INSERT INTO TempAperture" & NomePc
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
        ' This literal 0 fills Seleziona, so every copied row starts out unselected whatever the
        ' source row holds.
        sql = sql & vbCrLf & "     ,0"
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
        ' P is the outer source row. The filters below decide which Partitadoppia rows are copied.
        sql = sql & vbCrLf & " FROM Partitadoppia P"
        ' The EXISTS test keeps a row when any row with the same NumeroTransazione and idsede
        ' posts to the opening account. The whole transaction is therefore copied, not only its
        ' opening-account line. For example, if transaction 57 at site 3 has one row on account 10
        ' and one on the opening account, both rows are copied.
        sql = sql & vbCrLf & " WHERE ( EXISTS"
        sql = sql & vbCrLf & "           (SELECT Numerotransazione FROM  PartitaDoppia AS B "
        sql = sql & vbCrLf & "               WHERE"
        sql = sql & vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "                   and B.idsede = P.idsede)"
        ' The account id from Id_contoApertura is concatenated straight into the SQL text, so the
        ' statement changes with its value each time the method runs.
        sql = sql & vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "          )))   "

        ' Datac is assigned here, so after this method it holds the date used for the filter. Only
        ' rows whose DataTransazione equals that date, in the text form produced by StringaData,
        ' are copied.
        Datac = F_DataEsercizio()
        sql = sql & vbCrLf & " AND DataTransazione = " & StringaData(Datac)
        ' Rows whose IdTransazione is already present in the target table are left out, so the
        ' same IdTransazione is not copied into TempAperture twice.
        sql = sql & vbCrLf & " AND (NOT  EXISTS"
        sql = sql & vbCrLf & "           (SELECT IdTransazione FROM TempAperture" & NomePc & " AS C "
        sql = sql & vbCrLf & "               WHERE"
        sql = sql & vbCrLf & "              IdTransazione = P.IdTransazione ))   "

        ' Runs the whole INSERT … SELECT as one statement; on failure control goes to errore with
        ' sql still holding this text.
        cn.Execute(sql)
        ' Leaves before the label so that a successful run does not fall into the error handler.
        Exit Sub
' Shared by every statement after the error mode switch: the CREATE of TempAperture and the final
' INSERT.
errore:
        MsgBox(Err.Description)
        ' sql still holds the statement that failed, so that exact text is what SalvaInTxtComando
        ' receives.
        SalvaInTxtComando(sql)
        ' Resume Next continues with the statement after the one that failed. A failed CREATE
        ' therefore still leads to the INSERT, and a failed INSERT leads to the normal Exit Sub.
        Resume Next

    End Sub

End Class
