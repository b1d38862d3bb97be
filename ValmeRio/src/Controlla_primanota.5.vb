' Records which transactions were picked for removal and copies their ledger rows into an archive
' table. PuliziaApertureSuperflueBis fills a work table, named TABApertureDaCancellare plus
' NomePc, with the distinct NumeroTransazione values marked Seleziona=1 in the TempAperture table
' carrying the same suffix. SalvaApertureSuperflueCancellate then copies the matching
' Partitadoppia rows into partitadoppiaApertureCanc, so it must run after the first sub for the
' same NomePc. Both subs act only when the given date is later than F_DataBilancio(). They share
' the module-level sql string and cn connection, and they route failures to a local L0 handler
' that reports the error and then resumes.
Partial Module Controlla_primanota

    ''' <summary>
    ''' Leaves behind a freshly built work table listing the chosen transaction numbers and makes
    ''' sure the archive table exists; it removes no Partitadoppia rows itself.
    ''' SalvaApertureSuperflueCancellate reads the work table built here.
    ''' </summary>
    Public Sub PuliziaApertureSuperflueBis(ByVal DataEsercizio As Date, ByVal SoloZero As Boolean)
        If IsDate(DataEsercizio) = False Then
            DataEsercizio = F_DataEsercizio()
        Else
        End If
        ' Work happens only when DataEsercizio is strictly later than F_DataBilancio(); passing
        ' exactly that date skips straight to Exit Sub with no table touched.
        If DataEsercizio <= F_DataBilancio() Then
        Else
            ' DROP raises an error when the table is absent, as on the first run for a given
            ' NomePc; Resume Next swallows it so the CREATE below always starts from an empty
            ' table.
            On Error Resume Next
            'cancello tabella temporanea di lavoro se esiste
            sql = "DROP TABLE TABApertureDaCancellare" & NomePc
            cn.Execute(sql)
            ' From here any failure jumps to L0, which reports it and carries on with the next
            ' statement.
            On Error GoTo L0
            ' Id is an identity column numbering rows from 1; NumeroTransazione is the only column
            ' the EXISTS test in SalvaApertureSuperflueCancellate looks up.
            sql = "CREATE TABLE TABApertureDaCancellare" & NomePc & " (Id Int IDENTITY(1,1) NOT NULL, NumeroTransazione Int Not Null)"
            cn.Execute(sql)
            ' GROUP BY collapses duplicate transaction numbers: selected rows numbered 10, 10 and
            ' 12 give two work rows, 10 and 12, with Id values 1 and 2. If no row has Seleziona=1
            ' the table stays empty and the later copy archives nothing.
            sql = "INSERT INTO TABApertureDaCancellare" & NomePc & " (NumeroTransazione) SELECT NumeroTransazione "
            sql = sql & vbCrLf & "FROM TempAperture" & NomePc & "  WHERE Seleziona=1 GROUP BY NumeroTransazione"
            ' If the TempAperture table for this NomePc does not exist, L0 shows the message and
            ' the work table simply stays empty.
            cn.Execute(sql)

            ' CREATE fails once the archive table already exists; Resume Next ignores that, so an
            ' existing table keeps its rows and its current column layout. Any column added here
            ' must also go into the identical definition and both INSERT lists in
            ' SalvaApertureSuperflueCancellate.
            On Error Resume Next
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
            ' Seleziona and EtsLocked are the only NOT NULL columns; the archive INSERT copies
            ' both from Partitadoppia, so a NULL in either source column would be rejected.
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
            sql = sql & vbCrLf & ", IdBilETSP int null"
            sql = sql & vbCrLf & ", IdEconP int NULL"
            sql = sql & vbCrLf & ", IDGruppiP nvarchar(25) NULL"
            sql = sql & vbCrLf & ") "
            ' This runs under Resume Next, so any failure of this CREATE is silent, not only the
            ' already-exists case.
            cn.Execute(sql)
            ' Restores the L0 handler; on success control falls through to Exit Sub, which keeps
            ' the handler code from running.
            On Error GoTo L0
        End If
        Exit Sub
L0:
        ' Shows the error text. Resume Next then continues after the failing statement, so a
        ' failed CREATE of the work table is followed by an INSERT attempt that may raise a second
        ' message.
        MsgBox(Err.Description)
        ' sql still holds the statement that raised the error, because every statement is assigned
        ' to it just before cn.Execute.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies, column for column, every Partitadoppia row whose NumeroTransazione is in the NomePc
    ''' work table and whose IdSede is 1 into partitadoppiaApertureCanc. If the work table does not
    ''' exist the INSERT fails and goes to L0. Nothing checks for rows already archived, so calling
    ''' this twice with the same work table stores the same rows twice.
    ''' </summary>
    Public Sub SalvaApertureSuperflueCancellate(ByVal DataEsercizio As Date)
        If IsDate(DataEsercizio) = False Then
            DataEsercizio = F_DataEsercizio()
        Else
        End If
        ' Same date guard as PuliziaApertureSuperflueBis; calling the two subs with different
        ' dates can leave a work table built but never archived.
        If DataEsercizio <= F_DataBilancio() Then
        Else

            ' Repeats the archive-table creation so this sub works even when the table was never
            ' made; the error raised when it already exists is ignored.
            On Error Resume Next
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
            sql = sql & vbCrLf & ", IdBilETSP int null"
            sql = sql & vbCrLf & ", IdEconP int NULL"
            sql = sql & vbCrLf & ", IDGruppiP nvarchar(25) NULL"
            sql = sql & vbCrLf & ") "
            ' An existing archive table is left as it is. If its columns differ from the lists
            ' below, the INSERT fails under L0.
            cn.Execute(sql)
            On Error GoTo L0

            ' SELECT values are matched to INSERT columns by position, not by name, so both lists
            ' must keep the same order. Swapping two entries with compatible types would store
            ' data in the wrong column without any error.
            sql = "INSERT INTO PartitadoppiaApertureCanc "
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
            sql = sql & vbCrLf & "FROM Partitadoppia"
            ' The work table has only Id and NumeroTransazione, so idsede inside the subquery
            ' binds to the outer Partitadoppia row. For example, transaction 10 with rows at
            ' IdSede 1 and 2 has only its IdSede 1 rows copied.
            sql = sql & vbCrLf & "where exists (Select NumeroTransazione FROM   TABApertureDaCancellare" & NomePc & "  where numeroTransazione = partitadoppia.numeroTransazione and idsede = 1)"
            ' Partitadoppia is only read here; its rows stay in place after the copy.
            cn.Execute(sql)
        End If
        Exit Sub
L0:
        ' Same reporting as in PuliziaApertureSuperflueBis: message, failing SQL passed to
        ' SalvaInTxtComando, then execution resumes after the failing statement.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
