' Copies rows from accounting tables in the source database named by Nome_Db into the tables of
' the same name in the database passed as Nome_Database, one procedure per table. Each procedure
' builds an INSERT ... SELECT statement in Ssql and hands it to CreaEseguiSpExport. The insert and
' select column lists must match position by position. The partita doppia side tables copy only
' rows whose transaction number and IdSede already exist in the target Partitadoppia table, so
' Partitadoppia must be filled in the target first; the PAut and PDoppiaDipendenze procedures copy
' every source row. Ssql, Nome_Db and the Export flags are not local to these procedures, so one
' export must finish building and handing over its statement before another starts.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' Copies partitadoppiaCollegate rows from Nome_Db into Nome_Database, but only those whose
    ''' parent transaction is already in the target Partitadoppia. If Partitadoppia has not been
    ''' exported yet, the statement runs but inserts nothing.
    ''' </summary>
    Public Sub Export_partitadoppiaCollegate(ByRef Nome_Database As String)

        ' An error in any later statement jumps to the handler at the end. The handler shows the
        ' message and resumes after the failing statement, so the caller never sees an exception.
        On Error GoTo errorExport_partitadoppiaCollegate

        Err.Clear()
        ' Ssql is shared with the other export procedures, so it is emptied before building. Each
        ' piece starts with vbCrLf, so the statement begins with a line break and each column sits
        ' on its own line.
        Ssql = ""
        ' The target name comes from the parameter, while the source database further down comes
        ' from Nome_Db. Both are pasted between square brackets as three-part names, so both
        ' databases must be reachable from the same server connection.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[partitadoppiaCollegate] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione1"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione2"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione3"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,Form"
        Ssql = Ssql & vbCrLf & " )"
        ' INSERT ... SELECT maps columns by position, not by name. Any column added to the insert
        ' list above must be added here at the same place.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione1"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione2"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione3"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,Form"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppiaCollegate]"
        Ssql = Ssql & vbCrLf & " where "

        ' The correlated EXISTS keeps a source row only when the target Partitadoppia has the same
        ' transaction number with the same sede. For example, a source row (NumeroTransazione 10,
        ' IdSede 3) is copied if the target holds (10, 3), but skipped if the target holds only
        ' (10, 4).
        Ssql = Ssql & vbCrLf & " Exists ( select numerotransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        ' The bare numerotransazione and idsede resolve to the inner Partitadoppia table, the
        ' nearest scope. The outer source row is reached through its full three-part name.
        Ssql = Ssql & vbCrLf & " numerotransazione = [" & Nome_Db & "].[dbo].[partitadoppiaCollegate].numerotransazione"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & Nome_Db & "].[dbo].[partitadoppiaCollegate].idsede"
        Ssql = Ssql & vbCrLf & ")"

        ' Only the finished SQL text is passed on. If the call raises an error, the handler's
        ' Resume Next continues at Exit Sub, so this table is skipped and the caller goes on.
        Call CreaEseguiSpExport(Ssql)

        ' Keeps normal flow from falling into the error handler below.
        Exit Sub
errorExport_partitadoppiaCollegate:
        ' Err.Description is shown as it is, with no table name, so the user sees the database
        ' message alone.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Before copying, it makes sure partitadoppiaExtra on the cn connection has the Loco and
    ''' ReportLocked columns and fills their NULLs. Then, like the other partita doppia procedures,
    ''' it copies only rows whose transaction and sede already exist in the target Partitadoppia.
    ''' </summary>
    Public Sub Export_partitadoppiaExtra(ByRef Nome_Database As String)
        ' The ALTER statements fail once the columns already exist. Resume Next ignores those
        ' failures so this preparation can run on every export.
        On Error Resume Next
        ' The table name has no database prefix, so the change applies to whatever database cn
        ' currently points at, not necessarily Nome_Db or Nome_Database.
        sql = "alter table partitadoppiaExtra ADD"
        sql = sql & vbCrLf & " Loco bit NULL"
        cn.Execute(sql)
        sql = "alter table partitadoppiaExtra ADD"
        sql = sql & vbCrLf & " ReportLocked bit NULL"
        cn.Execute(sql)
        ' The backfill runs after both ADDs so the columns exist. Rows with no value get
        ' ReportLocked 0 and Loco 1; rows that already have a value are left alone.
        sql = "UPDATE partitadoppiaExtra SET ReportLocked =0 where ReportLocked IS NULL"
        cn.Execute(sql)
        sql = "UPDATE partitadoppiaExtra SET Loco =1 where Loco IS NULL"
        cn.Execute(sql)

        ' From here errors go to the handler instead of being ignored, so a failed copy is
        ' reported.
        On Error GoTo errorExport_partitadoppiaExtra

        ' Clears any error left over from the ignored ALTER or UPDATE statements above.
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[partitadoppiaExtra] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,Spunta"
        Ssql = Ssql & vbCrLf & " ,Correzione"
        Ssql = Ssql & vbCrLf & " ,Definito"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
        Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,Badge"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,DareRendiconto"
        Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        ' Loco and ReportLocked are read from the source table. The insert fails if the source
        ' database lacks them, which is why the column check above runs first.
        Ssql = Ssql & vbCrLf & " ,Loco"
        Ssql = Ssql & vbCrLf & " ,ReportLocked "
        Ssql = Ssql & vbCrLf & " , NrRes"
        Ssql = Ssql & vbCrLf & ", Quantita " 'numeric
        Ssql = Ssql & vbCrLf & ", Prezzo  " 'numeric
        Ssql = Ssql & vbCrLf & ", NrPr "    'nvarchar
        Ssql = Ssql & vbCrLf & " , IDMacroP  "
        Ssql = Ssql & vbCrLf & " , IDModuloP "
        Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
        Ssql = Ssql & vbCrLf & " , IDQuadroP  "
        Ssql = Ssql & vbCrLf & " , IdBilETSP"
        Ssql = Ssql & vbCrLf & " , IdEconP  "
        Ssql = Ssql & vbCrLf & " , IDGruppiP  "
        Ssql = Ssql & vbCrLf & " )"
        ' Same columns, same order as the insert list. Note that IdSedeCompetenza and IdSedeAmm
        ' come after QuotaDeduzione here, unlike in the Intra statement.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,Spunta"
        Ssql = Ssql & vbCrLf & " ,Correzione"
        Ssql = Ssql & vbCrLf & " ,Definito"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
        Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,Badge"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,DareRendiconto"
        Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Loco"
        Ssql = Ssql & vbCrLf & " ,ReportLocked"
        Ssql = Ssql & vbCrLf & " , NrRes " 'nvarchar
        Ssql = Ssql & vbCrLf & ", Quantita " 'numeric
        Ssql = Ssql & vbCrLf & ", Prezzo  " 'numeric
        Ssql = Ssql & vbCrLf & ", NrPr "    'nvarchar
        Ssql = Ssql & vbCrLf & " , IDMacroP  "
        Ssql = Ssql & vbCrLf & " , IDModuloP "
        Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
        Ssql = Ssql & vbCrLf & " , IDQuadroP  "
        Ssql = Ssql & vbCrLf & " , IdBilETSP"
        Ssql = Ssql & vbCrLf & " , IdEconP  "
        Ssql = Ssql & vbCrLf & " , IDGruppiP  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppiaExtra]"
        Ssql = Ssql & vbCrLf & " where "

        ' Same filter as the other partita doppia tables: only source rows whose
        ' (numerotransazione, idsede) pair is in the target Partitadoppia are copied.
        Ssql = Ssql & vbCrLf & " Exists ( select numerotransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " numerotransazione = [" & Nome_Db & "].[dbo].[partitadoppiaExtra].numerotransazione"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & Nome_Db & "].[dbo].[partitadoppiaExtra].idsede"
        Ssql = Ssql & vbCrLf & ")"

        ' An error from this call ends up at Exit Sub through Resume Next, so the rest of the
        ' export continues.
        Call CreaEseguiSpExport(Ssql)

        Exit Sub
errorExport_partitadoppiaExtra:
        MsgBox(Err.Description)
        ' Resumes after the statement that failed.
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies partitadoppiaIntra rows from Nome_Db into Nome_Database, limited to transactions
    ''' already present in the target Partitadoppia. It does no column preparation beforehand, so
    ''' every listed column must already exist in both databases.
    ''' </summary>
    Public Sub Export_partitadoppiaIntra(ByRef Nome_Database As String)

        On Error GoTo ERRORExport_partitadoppiaIntra

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[partitadoppiaIntra] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,Spunta"
        Ssql = Ssql & vbCrLf & " ,Correzione"
        Ssql = Ssql & vbCrLf & " ,Definito"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        ' In this table TassoCambio sits between QuotaDeduzione and IdSedeCompetenza, and the
        ' select list below keeps that same order.
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        ' DValuta and AValuta are copied only for this table.
        Ssql = Ssql & vbCrLf & " ,DValuta"
        Ssql = Ssql & vbCrLf & " ,AValuta"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,Spunta"
        Ssql = Ssql & vbCrLf & " ,Correzione"
        Ssql = Ssql & vbCrLf & " ,Definito"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,DValuta"
        Ssql = Ssql & vbCrLf & " ,AValuta"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppiaIntra]"
        Ssql = Ssql & vbCrLf & " where "

        ' The EXISTS lookup matches on both transaction number and sede, so the same number under
        ' another sede does not qualify.
        Ssql = Ssql & vbCrLf & " Exists ( select numerotransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " numerotransazione = [" & Nome_Db & "].[dbo].[partitadoppiaIntra].numerotransazione"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & Nome_Db & "].[dbo].[partitadoppiaIntra].idsede"
        Ssql = Ssql & vbCrLf & ")"

        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_partitadoppiaIntra:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies PartitaDoppiaRipartizioni rows whose own NumeroTransazione and IdSede are already in
    ''' the target Partitadoppia.
    ''' </summary>
    Public Sub Export_PartitaDoppiaRipartizioni(ByRef Nome_Database As String)

        On Error GoTo ERRORExport_partitadoppiaRipartizioni

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PartitaDoppiaRipartizioni] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        ' Only NumeroTransazione and IdSede are checked against Partitadoppia; the origin pair is
        ' copied without any lookup.
        Ssql = Ssql & vbCrLf & " ,NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & " ,IdSedeOrigine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & " ,IdSedeOrigine"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni]"
        Ssql = Ssql & vbCrLf & " where "

        ' This existence check is the only row filter, so every source row whose transaction is
        ' already in the target gets copied.
        Ssql = Ssql & vbCrLf & " Exists ( select numerotransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " numerotransazione = [" & Nome_Db & "].[dbo].[partitadoppiaRipartizioni].numerotransazione"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & Nome_Db & "].[dbo].[partitadoppiaRipartizioni].idsede"
        Ssql = Ssql & vbCrLf & ")"

        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_partitadoppiaRipartizioni:

        MsgBox(Err.Description)
        ' Resumes after the failing statement, which after a failed export call is Exit Sub.
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies PAut rows from Nome_Db into Nome_Database. Unlike the partita doppia tables, there is
    ''' no existence check against Partitadoppia.
    ''' </summary>
    Public Sub Export_PAut(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo ERRORExport_PAut

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PAut] ("
        ' The thirteen columns below must line up in the same order in the SELECT list.
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,Budget"
        Ssql = Ssql & vbCrLf & " ,RichiestaEuro"
        Ssql = Ssql & vbCrLf & " ,RichiestaLocCurr"
        Ssql = Ssql & vbCrLf & " ,Comments"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,Budget"
        Ssql = Ssql & vbCrLf & " ,RichiestaEuro"
        Ssql = Ssql & vbCrLf & " ,RichiestaLocCurr"
        Ssql = Ssql & vbCrLf & " ,Comments"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[PAut]"
        ' "1=1" makes the WHERE clause valid on its own, so anything appended after it only adds
        ' to it.
        Ssql = Ssql & vbCrLf & " where 1=1 "
        ' The flags are tested in order and the first one that is True wins. Each branch appends
        ' only a line break, so the resulting statement is the same whichever flag is set, and
        ' every PAut row is copied.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportBranch = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportArea = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            Ssql = Ssql & vbCrLf & ""
        End If

        ' The full-table copy is handed over in one statement; any error from it is reported by
        ' the handler and the export moves on.
        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_PAut:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies every PAutLiquidity row from Nome_Db into Nome_Database. It builds the statement the
    ''' same way as the PAut export.
    ''' </summary>
    Public Sub Export_PAutLiquidity(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo ERRORExport_PAutLiquidity

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PAutLiquidity] ("
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,Activity"
        ' Valuta and idValuta are both copied as stored; the statement does not check that they
        ' agree.
        Ssql = Ssql & vbCrLf & " ,Valuta"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,SaldoEuro"
        Ssql = Ssql & vbCrLf & " ,SaldoCurr"
        Ssql = Ssql & vbCrLf & " ,PendingPaimEuro"
        Ssql = Ssql & vbCrLf & " ,PendingPaimCurr"
        Ssql = Ssql & vbCrLf & " ,SaldoContabEuro"
        Ssql = Ssql & vbCrLf & " ,SaldoContabCurr"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,Valuta"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,SaldoEuro"
        Ssql = Ssql & vbCrLf & " ,SaldoCurr"
        Ssql = Ssql & vbCrLf & " ,PendingPaimEuro"
        Ssql = Ssql & vbCrLf & " ,PendingPaimCurr"
        Ssql = Ssql & vbCrLf & " ,SaldoContabEuro"
        Ssql = Ssql & vbCrLf & " ,SaldoContabCurr"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[PAutLiquidity]"
        ' Each branch of the flag test below adds only a line break, so no rows are filtered out.
        Ssql = Ssql & vbCrLf & " where 1=1 "
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportBranch = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportArea = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            Ssql = Ssql & vbCrLf & ""
        End If

        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_PAutLiquidity:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies every PAutPendingPayments row from Nome_Db into Nome_Database. It has no filter and
    ''' reports errors in a message box.
    ''' </summary>
    Public Sub Export_PAutPendingPayments(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo ERRORExport_PAutPendingPayments

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PAutPendingPayments] ("
        Ssql = Ssql & vbCrLf & "PA_nr"
        ' PA_nrOrigine is copied as it stands; no matching PAut row in the target is required.
        Ssql = Ssql & vbCrLf & " ,PA_nrOrigine"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Name"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,RichiestaCurr"
        Ssql = Ssql & vbCrLf & " ,RichiestaLocCurr"
        Ssql = Ssql & vbCrLf & " ,CAccount"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,PA_nrOrigine"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Name"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,RichiestaCurr"
        Ssql = Ssql & vbCrLf & " ,RichiestaLocCurr"
        Ssql = Ssql & vbCrLf & " ,CAccount"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[PAutPendingPayments]"
        ' As in the other PAut exports, the flag branches append nothing but a line break after
        ' this always-true condition.
        Ssql = Ssql & vbCrLf & " where 1=1 "
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportBranch = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportArea = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            Ssql = Ssql & vbCrLf & ""
        End If

        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_PAutPendingPayments:

        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies every PAutRequests row from Nome_Db into Nome_Database with the same INSERT ...
    ''' SELECT pattern.
    ''' </summary>
    Public Sub Export_PAutRequests(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo ERRORExport_PAutRequests

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PAutRequests] ("
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Name"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,RichiestaCurr"
        Ssql = Ssql & vbCrLf & " ,RichiestaLocCurr"
        Ssql = Ssql & vbCrLf & " ,Annexes"
        Ssql = Ssql & vbCrLf & " ,CAccount"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        ' Scegli is the last column in both lists; anything new must be added after it in both,
        ' keeping the positions paired.
        Ssql = Ssql & vbCrLf & " ,Scegli"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "PA_nr"
        Ssql = Ssql & vbCrLf & " ,PAChangeRate"
        Ssql = Ssql & vbCrLf & " ,Name"
        Ssql = Ssql & vbCrLf & " ,Activity"
        Ssql = Ssql & vbCrLf & " ,Ref"
        Ssql = Ssql & vbCrLf & " ,Kind"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,RichiestaCurr"
        Ssql = Ssql & vbCrLf & " ,RichiestaLocCurr"
        Ssql = Ssql & vbCrLf & " ,Annexes"
        Ssql = Ssql & vbCrLf & " ,CAccount"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,Scegli"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[PAutRequests]"
        ' The WHERE clause stays "1=1" in every branch, so the whole table is copied.
        Ssql = Ssql & vbCrLf & " where 1=1 "
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportBranch = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportArea = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            Ssql = Ssql & vbCrLf & ""
        End If

        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_PAutRequests:

        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies every PDoppiaDipendenze row from Nome_Db into Nome_Database. No check is made that
    ''' the referenced transaction already exists in the target.
    ''' </summary>
    Public Sub Export_PDoppiaDipendenze(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo ERRORExport_PDoppiaDipendenze

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PDoppiaDipendenze] ("
        ' The three columns are copied as they are, so the pairing between IDTransazione and
        ' ComodoAutoNumberSede carries over unchanged.
        Ssql = Ssql & vbCrLf & "IDTransazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,iddipendenza"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDTransazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,iddipendenza"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[PDoppiaDipendenze]"
        ' With only line breaks appended below, this condition leaves every source row selected.
        Ssql = Ssql & vbCrLf & " where 1=1 "
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportBranch = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportArea = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            Ssql = Ssql & vbCrLf & ""
        End If

        ' This is the last export in the module; an error here is shown by the handler and
        ' execution resumes at Exit Sub.
        Call CreaEseguiSpExport(Ssql)

        Exit Sub
ERRORExport_PDoppiaDipendenze:

        ' Like the other handlers, it shows only the error text and resumes after the failing
        ' statement.
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
