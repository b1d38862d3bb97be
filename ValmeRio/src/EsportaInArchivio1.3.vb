' Copies rows from the site database named by ApriDbSede.Nome_Db into the archive database named
' by NomeArchivio, using one INSERT … SELECT per table. Each statement adds only the rows whose
' key the archive does not yet hold, so a run can be repeated without duplicating rows. Several
' header tables take only rows dated strictly before DataArchivia. Their dependent tables take
' only rows whose header is already in the archive, which fixes the order of the steps. Archived
' projects are also refreshed field by field through ADO recordsets on the shared cn_Synchro
' connection. Any failed statement or runtime error sets the shared ErrArchivia flag, and the run
' continues with the next table.
Partial Module EsportaInArchivio1


    ''' <summary>
    ''' Runs the whole copy as one fixed sequence and takes no arguments. It reads and writes sql,
    ''' NomeArchivio, DataArchivia, ApriDbSede, cn, cn_Synchro, rrcd0, rrcd1 and ErrArchivia, none
    ''' of which are declared here. ErrArchivia is only ever set to True and never cleared, so after
    ''' the call it shows whether any step failed since the caller last reset it. Each step appends
    ''' only missing keys, so calling again after a partial failure copies only what was missed. The
    ''' exception is the project refresh, which rewrites every archived project on each call.
    ''' </summary>
    Public Sub EsportaArchivio0()
        ' The handler at ErrDb ends with Resume Next, so a runtime error anywhere below shows its
        ' message, sets ErrArchivia and continues at the next statement. That includes an error
        ' inside the project loop. A failure in one table's step therefore never stops the later
        ' tables from being attempted.
        On Error GoTo ErrDb
        ' Like every step below, this copy skips rows the archive already holds. A FlagFatto row
        ' counts as archived when both of its columns match a row in the archive.
        sql = " INSERT INTO [" & NomeArchivio & "].[DBO].[FlagFatto]"
        sql = sql & vbCrLf & " ([Descrizione]"
        sql = sql & vbCrLf & " ,[SiNo])"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " [Descrizione]"
        sql = sql & vbCrLf & " ,[SiNo]"
        ' Nothing in this method deletes from the site database, so rows copied to the archive
        ' stay on the site as well.
        sql = sql & vbCrLf & " FROM [" & ApriDbSede.Nome_Db & "].dbo.FlagFatto"
        ' The correlated NOT EXISTS is the duplicate guard used in every step. The inner query
        ' refers to the outer row by the outer table's full site-database name. Example: the site
        ' holds (A,1) and (B,0) and the archive already holds (A,1); only (B,0) is inserted.
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[FlagFatto]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[FlagFatto].[Descrizione]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[FlagFatto].[Descrizione]"
        sql = sql & vbCrLf & " and [" & NomeArchivio & "].[dbo].[FlagFatto].[SiNo]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[FlagFatto].[SiNo])"
        ' F_EseguiSpExportArc returns False when the statement does not succeed. That result only
        ' sets ErrArchivia, and execution moves on. A failed table therefore misses its new rows
        ' in this run, while the later tables are still copied. The same check ends every step
        ' below.
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PROGETTI
        sql = "Insert into [" & NomeArchivio & "].[dbo].[progetti]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [idFinanziatore],"
        sql = sql & vbCrLf & "   [Type] ,"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [TitoloBreve],"
        sql = sql & vbCrLf & "   [IdDateStart],"
        sql = sql & vbCrLf & "   [IdDateProroga],"
        sql = sql & vbCrLf & "   [IdDateEnd],"
        sql = sql & vbCrLf & "   [Report],"
        sql = sql & vbCrLf & "   [ProjectLocation],"
        sql = sql & vbCrLf & "   [KindOfProject],"
        sql = sql & vbCrLf & "   [Mese1],"
        sql = sql & vbCrLf & "   [Mese2],"
        sql = sql & vbCrLf & "   [Mese3],"
        sql = sql & vbCrLf & "   [Mese4],"
        sql = sql & vbCrLf & "   [PrimoReport],"
        sql = sql & vbCrLf & "   [Revision],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [IDConto2],"
        sql = sql & vbCrLf & "   [IDConto3],"
        sql = sql & vbCrLf & "   [IDConto4],"
        sql = sql & vbCrLf & "   [IDConto5],"
        sql = sql & vbCrLf & "   [IDConto6],"
        sql = sql & vbCrLf & "   [IDConto7],"
        sql = sql & vbCrLf & "   [IDConto8],"
        sql = sql & vbCrLf & "   [IDConto9],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Chiuso],"
        sql = sql & vbCrLf & "   [IdValutaReport],"
        sql = sql & vbCrLf & "   [IDConto10],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdDataBilancio],"
        sql = sql & vbCrLf & "   [Infoeuro] ,"
        sql = sql & vbCrLf & "   [QuotaOng],"
        sql = sql & vbCrLf & "   [QuotaTerzi],"
        sql = sql & vbCrLf & "   [QuotaVal],"
        sql = sql & vbCrLf & "   [MesiExtra],"
        sql = sql & vbCrLf & "   [DateReportLocked]"
        ' The select list matches the insert list position by position. A new column must go into
        ' both lists at the same position, and into the field-by-field refresh below; otherwise
        ' archived projects keep that column unchanged on later runs.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [idFinanziatore],"
        sql = sql & vbCrLf & "   [Type] ,"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [TitoloBreve],"
        sql = sql & vbCrLf & "   [IdDateStart],"
        sql = sql & vbCrLf & "   [IdDateProroga],"
        sql = sql & vbCrLf & "   [IdDateEnd],"
        sql = sql & vbCrLf & "   [Report],"
        sql = sql & vbCrLf & "   [ProjectLocation],"
        sql = sql & vbCrLf & "   [KindOfProject],"
        sql = sql & vbCrLf & "   [Mese1],"
        sql = sql & vbCrLf & "   [Mese2],"
        sql = sql & vbCrLf & "   [Mese3],"
        sql = sql & vbCrLf & "   [Mese4],"
        sql = sql & vbCrLf & "   [PrimoReport],"
        sql = sql & vbCrLf & "   [Revision],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [IDConto2],"
        sql = sql & vbCrLf & "   [IDConto3],"
        sql = sql & vbCrLf & "   [IDConto4],"
        sql = sql & vbCrLf & "   [IDConto5],"
        sql = sql & vbCrLf & "   [IDConto6],"
        sql = sql & vbCrLf & "   [IDConto7],"
        sql = sql & vbCrLf & "   [IDConto8],"
        sql = sql & vbCrLf & "   [IDConto9],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Chiuso],"
        sql = sql & vbCrLf & "   [IdValutaReport],"
        sql = sql & vbCrLf & "   [IDConto10],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdDataBilancio],"
        sql = sql & vbCrLf & "   [Infoeuro] ,"
        sql = sql & vbCrLf & "   [QuotaOng],"
        sql = sql & vbCrLf & "   [QuotaTerzi],"
        sql = sql & vbCrLf & "   [QuotaVal],"
        sql = sql & vbCrLf & "   [MesiExtra],"
        sql = sql & vbCrLf & "   [DateReportLocked]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[progetti]"
        ' The guard checks ID alone. A project already archived is not inserted again even if its
        ' site row has changed; the recordset pass that follows carries such changes into the
        ' archive.
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [ID]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[progetti]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[progetti].[ID]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[progetti].[ID])"
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        ' cn_Synchro is closed and reopened on the archive database. This makes the plain table
        ' name progetti, opened below, resolve to the archive table and not the site one. The new
        ' connection string is ConnServer with DATABase= appended, so ConnServer must end where
        ' another key=value pair can follow.
        cn_Synchro.Close()
        sql = ApriDbSede.ConnServer & "DATABase=" & NomeArchivio
        cn_Synchro.Open(sql)
        With rrcd1
            ' A keyset cursor with pessimistic locking gives an updatable recordset over every
            ' archive project, including the ones inserted just above. Each row is locked while it
            ' is being edited.
            .Open("progetti", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            While rrcd1.EOF = False
                ' For each archive project, the site row with the same id is fetched through cn.
                ' The table name is unqualified, so cn must be connected to the site database. The
                ' id is placed in the text without quotes, so this depends on a numeric id.
                ' Example: for id 42 the query is select * from progetti where id = 42.
                rrcd0.Open("select * from progetti where id = " & .Fields("id").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' A project that no longer exists on the site gives an empty recordset. Its
                ' archived row is left exactly as it was, so the archive keeps projects that were
                ' removed from the site.
                If rrcd0.EOF = False Then
                    ' Each column named in the INSERT above is overwritten with the current site
                    ' value. id is written back with the same value it was looked up by, so the
                    ' key does not change.
                    .Fields("id").Value = rrcd0.Fields("id").Value
                    .Fields("IdFinanziatore").Value = rrcd0.Fields("IdFinanziatore").Value
                    .Fields("Type").Value = rrcd0.Fields("Type").Value
                    .Fields("Number").Value = rrcd0.Fields("Number").Value
                    .Fields("Description").Value = rrcd0.Fields("Description").Value
                    ' The casing of field names differs from the INSERT, for example titolobreve
                    ' and TitoloBreve. ADO looks up fields by name without regard to case, so both
                    ' refer to the same column.
                    .Fields("titolobreve").Value = rrcd0.Fields("titolobreve").Value
                    .Fields("IdDateStart").Value = rrcd0.Fields("IdDateStart").Value
                    .Fields("IdDateProroga").Value = rrcd0.Fields("IdDateProroga").Value
                    .Fields("IdDateEnd").Value = rrcd0.Fields("IdDateEnd").Value
                    .Fields("Report").Value = rrcd0.Fields("Report").Value
                    .Fields("projectlocation").Value = rrcd0.Fields("projectlocation").Value
                    .Fields("kindofproject").Value = rrcd0.Fields("kindofproject").Value
                    .Fields("mese1").Value = rrcd0.Fields("mese1").Value
                    .Fields("mese2").Value = rrcd0.Fields("mese2").Value
                    .Fields("mese3").Value = rrcd0.Fields("mese3").Value
                    .Fields("mese4").Value = rrcd0.Fields("mese4").Value
                    .Fields("primoreport").Value = rrcd0.Fields("primoreport").Value
                    .Fields("Revision").Value = rrcd0.Fields("Revision").Value
                    .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    .Fields("Iddate").Value = rrcd0.Fields("Iddate").Value
                    .Fields("idconto1").Value = rrcd0.Fields("idconto1").Value
                    .Fields("idconto2").Value = rrcd0.Fields("idconto2").Value
                    .Fields("idconto3").Value = rrcd0.Fields("idconto3").Value
                    .Fields("idconto4").Value = rrcd0.Fields("idconto4").Value
                    .Fields("idconto5").Value = rrcd0.Fields("idconto5").Value
                    .Fields("idconto6").Value = rrcd0.Fields("idconto6").Value
                    .Fields("idconto7").Value = rrcd0.Fields("idconto7").Value
                    .Fields("IDConto8").Value = rrcd0.Fields("IDConto8").Value
                    .Fields("IDConto9").Value = rrcd0.Fields("IDConto9").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    .Fields("chiuso").Value = rrcd0.Fields("chiuso").Value
                    .Fields("IdValutaReport").Value = rrcd0.Fields("IdValutaReport").Value
                    .Fields("IDConto10").Value = rrcd0.Fields("IDConto10").Value
                    .Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                    .Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                    .Fields("idDataBilancio").Value = rrcd0.Fields("idDataBilancio").Value
                    .Fields("InfoEuro").Value = rrcd0.Fields("InfoEuro").Value
                    .Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
                    .Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
                    .Fields("QuotaVal").Value = rrcd0.Fields("QuotaVal").Value
                    .Fields("mesiExtra").Value = rrcd0.Fields("mesiExtra").Value
                    .Fields("DateReportLocked").Value = rrcd0.Fields("DateReportLocked").Value

                    ' Update commits the edited row to the archive. It runs only when a site match
                    ' was found, so projects with no match are never written.
                    .Update()
                End If
                ' rrcd0 is closed on every pass, whether or not it matched. The next pass reopens
                ' the same recordset object, and ADO does not allow Open on a recordset that is
                ' still open.
                rrcd0.Close()
                ' Moving forward inside the loop is what ends it: EOF becomes True after the last
                ' archive row, and the While test stops.
                .MoveNext()
            End While
            ' rrcd1 is closed before its connection is closed, which releases the recordset and
            ' its row locks first.
            .Close()
        End With
        ' cn_Synchro is reopened on ConnServer alone, dropping the archive database selection.
        ' Later code that uses this shared connection is then not left pointed at the archive.
        cn_Synchro.Close()
        cn_Synchro.Open(ApriDbSede.ConnServer)

        'PROGETTITERMINE
        sql = "Insert into [" & NomeArchivio & "].[dbo].[progettitermine]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Giorni],"
        sql = sql & vbCrLf & "   [Audit] ,"
        sql = sql & vbCrLf & "   [dataAudit],"
        sql = sql & vbCrLf & "   [UltimoReport],"
        sql = sql & vbCrLf & "   [dataRendiconto],"
        sql = sql & vbCrLf & "   [IDstato]  ,"
        sql = sql & vbCrLf & "   [TassoBudget],"
        sql = sql & vbCrLf & "   [Rendiconto] ,"
        sql = sql & vbCrLf & "   [IdProgettoPrincipale] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Giorni],"
        sql = sql & vbCrLf & "   [Audit] ,"
        sql = sql & vbCrLf & "   [dataAudit],"
        sql = sql & vbCrLf & "   [UltimoReport],"
        sql = sql & vbCrLf & "   [dataRendiconto],"
        sql = sql & vbCrLf & "   [IDstato]  ,"
        sql = sql & vbCrLf & "   [TassoBudget],"
        sql = sql & vbCrLf & "   [Rendiconto] ,"
        sql = sql & vbCrLf & "   [IdProgettoPrincipale] "
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[progettitermine]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [ID]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[progettitermine]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[progettitermine].[ID]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[progettitermine].[ID])"
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PROGETTITERMINEHQ
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiTermineHq]("
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [GiorniValutazione],"
        sql = sql & vbCrLf & "   [GiorniMonitoraggio] ,"
        sql = sql & vbCrLf & "   [DataAudit],"
        sql = sql & vbCrLf & "   [GiorniFinalReport]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [GiorniValutazione],"
        sql = sql & vbCrLf & "   [GiorniMonitoraggio] ,"
        sql = sql & vbCrLf & "   [DataAudit],"
        sql = sql & vbCrLf & "   [GiorniFinalReport]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTermineHq]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IdProgetto]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[ProgettiTermineHq]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[ProgettiTermineHq].[IdProgetto]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTermineHq].[IdProgetto])"
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'DATEREPORT
        sql = "Insert into [" & NomeArchivio & "].[dbo].[datereport]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [KindOfReport],"
        sql = sql & vbCrLf & "   [Periodo],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [KindOfReport],"
        sql = sql & vbCrLf & "   [Periodo],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' The select list ends without a FROM of its own. The text from S_Da, built from the table
        ' name and the key column given as its second argument, therefore has to supply the source
        ' table and the filter. Later steps append AND conditions to the same kind of text, so it
        ' must end inside a WHERE clause that AND can extend.
        sql = sql & vbCrLf & S_Da("datereport", "IdAutonumber")
        ' Accendi gets the same table name the statement targets. From here on, every step calls
        ' it after the SQL text is complete and before the text is executed. The FlagFatto,
        ' progetti, progettitermine and ProgettiTermineHq steps do not call it.
        Accendi("datereport")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PROGETTIDETTAGLIOATTIVITÀ
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiDettaglioAttività]("
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [IdPropostaAutoNumber],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Durata],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [UMisura] ,"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [QuantitaBudget],"
        sql = sql & vbCrLf & "   [PrezzoBudget],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [QuantitaALavoro],"
        sql = sql & vbCrLf & "   [PrezzoALavoro],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [idsedecompetenza],"
        sql = sql & vbCrLf & "   [IdDonor],"
        sql = sql & vbCrLf & "   [idContatto]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [IdPropostaAutoNumber],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Durata],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [UMisura] ,"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [QuantitaBudget],"
        sql = sql & vbCrLf & "   [PrezzoBudget],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [QuantitaALavoro],"
        sql = sql & vbCrLf & "   [PrezzoALavoro],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [idsedecompetenza],"
        sql = sql & vbCrLf & "   [IdDonor],"
        sql = sql & vbCrLf & "   [idContatto]"
        sql = sql & vbCrLf & S_Da("ProgettiDettaglioAttività", "IdAutonumber")
        Accendi("ProgettiDettaglioAttività")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True


        'Budgets2024
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BudgetsMae]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataInizio],"
        sql = sql & vbCrLf & "   [DataFine],"
        sql = sql & vbCrLf & "   [Interim],"
        sql = sql & vbCrLf & "   [ResiduoImpegnato] ,"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [BudgetTotale] ,"
        sql = sql & vbCrLf & "   [Variazioni] ,"
        sql = sql & vbCrLf & "   [Compensazioni] ,"
        sql = sql & vbCrLf & "   [CostoTotale] ,"
        sql = sql & vbCrLf & "   [CostoMae] ,"
        sql = sql & vbCrLf & "   [OngMonetario] ,"
        sql = sql & vbCrLf & "   [OngValorizzato] ,"
        sql = sql & vbCrLf & "   [Terzi] ,"
        sql = sql & vbCrLf & "   [Altri] ,"
        sql = sql & vbCrLf & "   [CostoTotaleLoco] ,"
        sql = sql & vbCrLf & "   [CostoTotaleNonLoco] ,"
        sql = sql & vbCrLf & "   [ImportoAmmissibile] ,"
        sql = sql & vbCrLf & "   [ImportoNonAmmissibile] ,"
        sql = sql & vbCrLf & "   [ResiduoAttivo] ,"
        sql = sql & vbCrLf & "   [ResiduoImpegnato1] ,"
        sql = sql & vbCrLf & "   [SpeseAnticipate] ,"
        sql = sql & vbCrLf & "   [QuotaTerzi],"
        sql = sql & vbCrLf & "   [QuotaOng],"
        sql = sql & vbCrLf & "   [QuotaAltri],"
        sql = sql & vbCrLf & "   [QuotaOngV] ,"
        sql = sql & vbCrLf & "   [CostoTotaleCash],"
        sql = sql & vbCrLf & "   [CostoTotaleRipartito],"
        sql = sql & vbCrLf & "   [CostoTotaleADebito],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [CostoFornitori],"
        sql = sql & vbCrLf & "   [FornitoriPrecedente],"
        sql = sql & vbCrLf & "   [FornitoriIncrementi],"
        sql = sql & vbCrLf & "   [FornitoriDecrementi],"
        sql = sql & vbCrLf & "   [FornitoriSaldo],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [BudgetDisponibile]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataInizio],"
        sql = sql & vbCrLf & "   [DataFine],"
        sql = sql & vbCrLf & "   [Interim],"
        sql = sql & vbCrLf & "   [ResiduoImpegnato] ,"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [BudgetTotale] ,"
        sql = sql & vbCrLf & "   [Variazioni] ,"
        sql = sql & vbCrLf & "   [Compensazioni] ,"
        sql = sql & vbCrLf & "   [CostoTotale] ,"
        sql = sql & vbCrLf & "   [CostoMae] ,"
        sql = sql & vbCrLf & "   [OngMonetario] ,"
        sql = sql & vbCrLf & "   [OngValorizzato] ,"
        sql = sql & vbCrLf & "   [Terzi] ,"
        sql = sql & vbCrLf & "   [Altri] ,"
        sql = sql & vbCrLf & "   [CostoTotaleLoco] ,"
        sql = sql & vbCrLf & "   [CostoTotaleNonLoco] ,"
        sql = sql & vbCrLf & "   [ImportoAmmissibile] ,"
        sql = sql & vbCrLf & "   [ImportoNonAmmissibile] ,"
        sql = sql & vbCrLf & "   [ResiduoAttivo] ,"
        sql = sql & vbCrLf & "   [ResiduoImpegnato1] ,"
        sql = sql & vbCrLf & "   [SpeseAnticipate] ,"
        sql = sql & vbCrLf & "   [QuotaTerzi],"
        sql = sql & vbCrLf & "   [QuotaOng],"
        sql = sql & vbCrLf & "   [QuotaAltri],"
        sql = sql & vbCrLf & "   [QuotaOngV] ,"
        sql = sql & vbCrLf & "   [CostoTotaleCash],"
        sql = sql & vbCrLf & "   [CostoTotaleRipartito],"
        sql = sql & vbCrLf & "   [CostoTotaleADebito],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [CostoFornitori],"
        sql = sql & vbCrLf & "   [FornitoriPrecedente],"
        sql = sql & vbCrLf & "   [FornitoriIncrementi],"
        sql = sql & vbCrLf & "   [FornitoriDecrementi],"
        sql = sql & vbCrLf & "   [FornitoriSaldo],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [BudgetDisponibile]"
        sql = sql & vbCrLf & S_Da("BudgetsMae", "IdAutonumber")
        Accendi("BudgetsMae")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True


        'ACQUISTI
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Acquisti]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdAcquisto],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ImportoAcquisto],"
        sql = sql & vbCrLf & "   [Arrotondamento],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [IdContoIva]"
        sql = sql & vbCrLf & ",   [Iva]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdAcquisto],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ImportoAcquisto],"
        sql = sql & vbCrLf & "   [Arrotondamento],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [IdContoIva]"
        sql = sql & vbCrLf & ",   [Iva]"
        sql = sql & vbCrLf & S_Da("Acquisti", "IdAutonumber")
        ' MinoreStringaData turns DataArchivia into text placed right after <, so it must produce
        ' something SQL Server can compare with the column. The test is strict: a purchase dated
        ' exactly on the cutoff stays on the site only. A NULL datatransazione never passes the
        ' test, so undated purchases are never archived.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(DataArchivia)
        Accendi("Acquisti")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'ACQUISTIPAGAMENTI
        sql = "Insert into [" & NomeArchivio & "].[dbo].[AcquistiPagamenti]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdAcquisto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [Datapagamento],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [numerotransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdAcquisto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [Datapagamento],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [numerotransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & S_Da("AcquistiPagamenti", "IdAutonumber")
        ' The link is IdAcquisto, not the purchase's IdAutonumber. Any archived purchase
        ' qualifies, including ones archived by earlier runs. Example: purchase with IdAcquisto 7
        ' is dated before the cutoff and 8 after it; only payments with IdAcquisto 7 are copied.
        sql = sql & vbCrLf & " and  exists (select IdAcquisto from "
        sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[Acquisti]"
        sql = sql & vbCrLf & " where   [" & ApriDbSede.Nome_Db & "].[dbo].[AcquistiPagamenti].[IdAcquisto]"
        sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[Acquisti].[IdAcquisto]"
        sql = sql & vbCrLf & " )"
        Accendi("AcquistiPagamenti")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'BustePaga’s
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BustePaga2024] ("
        ' Here + joins vbCrLf and the literal before & appends the result to sql. Both operands
        ' are strings, so the text is the same as with &.
        sql = sql & vbCrLf + "             IdTransazione"
        sql = sql & vbCrLf + "             ,NumeroTransazione"
        sql = sql & vbCrLf + "             ,IdSede"
        sql = sql & vbCrLf + "             ,IdProg"
        sql = sql & vbCrLf + "             ,IdTipoR"
        sql = sql & vbCrLf + "             ,IdStato"
        sql = sql & vbCrLf + "             ,Ordine"
        sql = sql & vbCrLf + "             ,DataTransazione"
        sql = sql & vbCrLf + "             ,DataReport"
        sql = sql & vbCrLf + "             ,DataFattura"
        sql = sql & vbCrLf + "             ,IDConto"
        sql = sql & vbCrLf + "             ,IDContoCp"
        sql = sql & vbCrLf + "             ,IdProgetto"
        sql = sql & vbCrLf + "             ,IDContatto"
        sql = sql & vbCrLf + "             ,IdProgettoRendiconto"
        sql = sql & vbCrLf + "             ,Badge"
        sql = sql & vbCrLf + "             ,IdValuta"
        sql = sql & vbCrLf + "             ,idGruppo"
        sql = sql & vbCrLf + "             ,IdSedeCompetenza"
        sql = sql & vbCrLf + "             ,idSedeAmm"
        sql = sql & vbCrLf + "             ,idPagamento"
        sql = sql & vbCrLf + "             ,Description"
        sql = sql & vbCrLf + "             ,Ref_Nr"
        sql = sql & vbCrLf + "             ,ImportoDepositi"
        sql = sql & vbCrLf + "             ,ImportoPrelievi"
        sql = sql & vbCrLf + "             ,EuroDepositi"
        sql = sql & vbCrLf + "             ,EuroPrelievi"
        sql = sql & vbCrLf + "             ,PercOneri"
        sql = sql & vbCrLf + "             ,Dare"
        sql = sql & vbCrLf + "             ,Avere"
        sql = sql & vbCrLf + "             ,Differenza"
        sql = sql & vbCrLf + "             ,TassoCambio"
        sql = sql & vbCrLf + "             ,Spunta"
        sql = sql & vbCrLf + "             ,Correzione"
        sql = sql & vbCrLf + "             ,Definito"
        sql = sql & vbCrLf + "             ,QuotaOng"
        sql = sql & vbCrLf + "             ,NrRes"
        sql = sql & vbCrLf + "             ,Quantita"
        sql = sql & vbCrLf + "             ,Prezzo"
        sql = sql & vbCrLf + "             , Seleziona "
        sql = sql & vbCrLf + "             , Acconti "
        sql = sql & vbCrLf + "             , Pagamento  "
        sql = sql & vbCrLf + "             ,NrPr)"
        sql = sql & vbCrLf + "  Select "
        sql = sql & vbCrLf + "        IdTransazione"
        sql = sql & vbCrLf + "        ,NumeroTransazione"
        sql = sql & vbCrLf + "        ,IdSede"
        sql = sql & vbCrLf + "        ,IdProg"
        sql = sql & vbCrLf + "        ,IdTipoR"
        sql = sql & vbCrLf + "        ,IdStato"
        sql = sql & vbCrLf + "        ,Ordine"
        sql = sql & vbCrLf + "        ,DataTransazione"
        sql = sql & vbCrLf + "        ,DataReport"
        sql = sql & vbCrLf + "        ,DataFattura"
        sql = sql & vbCrLf + "        ,IDConto"
        sql = sql & vbCrLf + "        ,IDContoCp"
        sql = sql & vbCrLf + "        ,IdProgetto"
        sql = sql & vbCrLf + "        ,IDContatto"
        sql = sql & vbCrLf + "        ,IdProgettoRendiconto"
        sql = sql & vbCrLf + "        ,Badge"
        sql = sql & vbCrLf + "        ,IdValuta"
        sql = sql & vbCrLf + "        ,idGruppo"
        sql = sql & vbCrLf + "        ,IdSedeCompetenza"
        sql = sql & vbCrLf + "        ,idSedeAmm"
        sql = sql & vbCrLf + "        ,idPagamento"
        ' Description is cut to its first 60 characters and trimmed on the way in. Example: a
        ' 75-character site description arrives as its first 60 characters without leading or
        ' trailing spaces.
        sql = sql & vbCrLf + "        ,Trim(Left(Description,60))"
        sql = sql & vbCrLf + "        ,Ref_Nr"
        sql = sql & vbCrLf + "        ,ImportoDepositi"
        sql = sql & vbCrLf + "        ,ImportoPrelievi"
        sql = sql & vbCrLf + "        ,EuroDepositi"
        sql = sql & vbCrLf + "        ,EuroPrelievi"
        sql = sql & vbCrLf + "        ,PercOneri"
        sql = sql & vbCrLf + "        ,Dare"
        sql = sql & vbCrLf + "        ,Avere"
        sql = sql & vbCrLf + "        ,Differenza"
        sql = sql & vbCrLf + "        ,TassoCambio"
        sql = sql & vbCrLf + "        ,Spunta"
        sql = sql & vbCrLf + "        ,Correzione"
        sql = sql & vbCrLf + "        ,Definito"
        sql = sql & vbCrLf + "        ,QuotaOng"
        sql = sql & vbCrLf + "        ,NrRes"
        sql = sql & vbCrLf + "        ,Quantita"
        sql = sql & vbCrLf + "        ,Prezzo"
        ' Seleziona is not copied from the site. Every row inserted by this step gets 0 in that
        ' column whatever the site value is.
        sql = sql & vbCrLf + "        ,0 "
        sql = sql & vbCrLf + "        , Acconti "
        sql = sql & vbCrLf + "        , Pagamento  "
        sql = sql & vbCrLf + "        ,NrPr"
        sql = sql & vbCrLf + "    FROM"
        sql = sql & vbCrLf + "    [" & ApriDbSede.Nome_Db & "].[dbo].[BustePaga2024]"
        sql = sql & vbCrLf + "    where Not exists(Select"
        sql = sql & vbCrLf + "   [IdTransazione]"
        sql = sql & vbCrLf + "   from [" & NomeArchivio & "].[dbo].[BustePaga2024]"
        sql = sql & vbCrLf + "   where [" & NomeArchivio & "].[dbo].[BustePaga2024].[IdTransazione]="
        sql = sql & vbCrLf + "   [" & ApriDbSede.Nome_Db & "].[dbo].[BustePaga2024].[IdTransazione])"
        ' The cutoff is joined with And after the NOT EXISTS closes, so both tests apply to the
        ' outer row: its IdTransazione must be new and its invoice date must be before
        ' DataArchivia.
        sql = sql & vbCrLf + "   And datafattura < " & MinoreStringaData(DataArchivia)
        Accendi("BustePaga2024")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'BUSTETESTA
        sql = "Insert into [" & NomeArchivio & "].[dbo].[bustetesta]("
        sql = sql & vbCrLf & "   [IdBustaPaga],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [Debito_Credito] ,"
        sql = sql & vbCrLf & "   [DataBusta],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [InpsDipendente],"
        sql = sql & vbCrLf & "   [InailDipendente],"
        sql = sql & vbCrLf & "   [InpsDatore],"
        sql = sql & vbCrLf & "   [InailDatore],"
        sql = sql & vbCrLf & "   [DetrazioneIrpef],"
        sql = sql & vbCrLf & "   [ConguaglioIrpef],"
        sql = sql & vbCrLf & "   [Debito_CreditoConguaglio] ,"
        sql = sql & vbCrLf & "   [IrpefLorda],"
        sql = sql & vbCrLf & "   [AltreTrattenute],"
        sql = sql & vbCrLf & "   [Acconti],"
        sql = sql & vbCrLf & "   [IdBusta],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [AccontiPagamenti],"
        sql = sql & vbCrLf & "   [Donazione],"
        sql = sql & vbCrLf & "   [NettoInBusta],"
        sql = sql & vbCrLf & "   [IrpefNetta],"
        sql = sql & vbCrLf & "   [AddRegionale],"
        sql = sql & vbCrLf & "   [AddComunale],"
        sql = sql & vbCrLf & "   [ArrPrecedente],"
        sql = sql & vbCrLf & "   [ArrAttuale],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [Oneri0] ,"
        sql = sql & vbCrLf & "   [Oneri1] ,"
        sql = sql & vbCrLf & "   [Oneri2] ,"
        sql = sql & vbCrLf & "   [Oneri3] ,"
        sql = sql & vbCrLf & "   [Oneri4] ,"
        sql = sql & vbCrLf & "   [OneriOng0] ,"
        sql = sql & vbCrLf & "   [OneriOng1] ,"
        sql = sql & vbCrLf & "   [OneriOng2] ,"
        sql = sql & vbCrLf & "   [OneriOng3] ,"
        sql = sql & vbCrLf & "   [OneriOng4] ,"
        sql = sql & vbCrLf & "   [ImponibileInps],"
        sql = sql & vbCrLf & "   [ImponibileInail],"
        sql = sql & vbCrLf & "   [AlInps],"
        sql = sql & vbCrLf & "   [AlInail]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdBustaPaga],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [Debito_Credito] ,"
        sql = sql & vbCrLf & "   [DataBusta],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [InpsDipendente],"
        sql = sql & vbCrLf & "   [InailDipendente],"
        sql = sql & vbCrLf & "   [InpsDatore],"
        sql = sql & vbCrLf & "   [InailDatore],"
        sql = sql & vbCrLf & "   [DetrazioneIrpef],"
        sql = sql & vbCrLf & "   [ConguaglioIrpef],"
        sql = sql & vbCrLf & "   [Debito_CreditoConguaglio] ,"
        sql = sql & vbCrLf & "   [IrpefLorda],"
        sql = sql & vbCrLf & "   [AltreTrattenute],"
        sql = sql & vbCrLf & "   [Acconti],"
        sql = sql & vbCrLf & "   [IdBusta],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [AccontiPagamenti],"
        sql = sql & vbCrLf & "   [Donazione],"
        sql = sql & vbCrLf & "   [NettoInBusta],"
        sql = sql & vbCrLf & "   [IrpefNetta],"
        sql = sql & vbCrLf & "   [AddRegionale],"
        sql = sql & vbCrLf & "   [AddComunale],"
        sql = sql & vbCrLf & "   [ArrPrecedente],"
        sql = sql & vbCrLf & "   [ArrAttuale],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [Oneri0] ,"
        sql = sql & vbCrLf & "   [Oneri1] ,"
        sql = sql & vbCrLf & "   [Oneri2] ,"
        sql = sql & vbCrLf & "   [Oneri3] ,"
        sql = sql & vbCrLf & "   [Oneri4] ,"
        sql = sql & vbCrLf & "   [OneriOng0] ,"
        sql = sql & vbCrLf & "   [OneriOng1] ,"
        sql = sql & vbCrLf & "   [OneriOng2] ,"
        sql = sql & vbCrLf & "   [OneriOng3] ,"
        sql = sql & vbCrLf & "   [OneriOng4] ,"
        sql = sql & vbCrLf & "   [ImponibileInps],"
        sql = sql & vbCrLf & "   [ImponibileInail],"
        sql = sql & vbCrLf & "   [AlInps],"
        sql = sql & vbCrLf & "   [AlInail]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [IdBustaPaga]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[bustetesta]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[bustetesta].[IdBustaPaga]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].[IdBustaPaga])"
        sql = sql & vbCrLf & " And databusta < " & MinoreStringaData(DataArchivia)
        Accendi("bustetesta")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'BUSTEDETTAGLIO
        sql = "Insert into [" & NomeArchivio & "].[dbo].[bustedettaglio]("
        sql = sql & vbCrLf & "   [IdBusta],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [PercentualeProgetto],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdBusta],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [PercentualeProgetto],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[bustedettaglio]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [ID]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[bustedettaglio]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[bustedettaglio].[ID]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[bustedettaglio].[ID])"
        ' This reads the archive after this run's header insert, so headers archived moments ago
        ' count, along with those from earlier runs.
        sql = sql & vbCrLf & " And exists (Select idBusta from "
        sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[BusteTesta]"
        sql = sql & vbCrLf & " where   [" & ApriDbSede.Nome_Db & "].[dbo].[bustedettaglio].[idBusta]"
        sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[BusteTesta].[idBusta]"
        sql = sql & vbCrLf & " )"
        Accendi("bustedettaglio")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'BUSTETESTAPAGAMENTO
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BusteTestaPagamento]("
        sql = sql & vbCrLf & "   [IdBusta],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDgruppo],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [numerotransazione],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [Datapagamento],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdBusta],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDgruppo],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [numerotransazione],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [Datapagamento],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[BusteTestaPagamento]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [ID]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[BusteTestaPagamento]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[BusteTestaPagamento].[ID]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[BusteTestaPagamento].[ID])"
        sql = sql & vbCrLf & " And exists (Select idBusta from "
        sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[BusteTesta]"
        sql = sql & vbCrLf & " where   [" & ApriDbSede.Nome_Db & "].[dbo].[BusteTestaPagamento].[idBusta]"
        sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[BusteTesta].[idBusta]"
        sql = sql & vbCrLf & " )"
        Accendi("BusteTestaPagamento")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'BustePagaLocoLocalCharges
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BustePagaLocoLocalCharges]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [idConto] ,"
        sql = sql & vbCrLf & "   [idSede],"
        sql = sql & vbCrLf & "   [idStato] ,"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Comodoautonumbersede] "
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [idConto] ,"
        sql = sql & vbCrLf & "   [idSede],"
        sql = sql & vbCrLf & "   [idStato] ,"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Comodoautonumbersede] "
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaLocoLocalCharges]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [IDAutonumber]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[BustePagaLocoLocalCharges]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[BustePagaLocoLocalCharges].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaLocoLocalCharges].[IDAutonumber])"
        Accendi("BustePagaLocoLocalCharges")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'BustePagaStd
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BustePagaStd2024]"
        sql = sql & vbCrLf + "            ("
        sql = sql & vbCrLf + "            [ID]"
        sql = sql & vbCrLf + "            ,[IdHq]"
        sql = sql & vbCrLf + "            ,[IdContoD]"
        sql = sql & vbCrLf + "            ,[IdGruppoD]"
        sql = sql & vbCrLf + "            ,[IdContoA]"
        sql = sql & vbCrLf + "            ,[Description]"
        sql = sql & vbCrLf + "            ,[QuotaOng]"
        sql = sql & vbCrLf + "            ,[IdStato])"
        sql = sql & vbCrLf + "      SELECT"
        sql = sql & vbCrLf + "            [ID]"
        sql = sql & vbCrLf + "            ,[IdHq]"
        sql = sql & vbCrLf + "            ,[IdContoD]"
        sql = sql & vbCrLf + "            ,[IdGruppoD]"
        sql = sql & vbCrLf + "            ,[IdContoA]"
        sql = sql & vbCrLf + "            ,[Description]"
        sql = sql & vbCrLf + "            ,[QuotaOng]"
        sql = sql & vbCrLf + "            ,[IdStato]"
        sql = sql & vbCrLf + "      FROM [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaStd2024]"
        sql = sql & vbCrLf + " where Not exists(Select"
        sql = sql & vbCrLf + "   [ID]"
        sql = sql & vbCrLf + " from [" & NomeArchivio & "].[dbo].[BustePagaStd2024]"
        sql = sql & vbCrLf + " where [" & NomeArchivio & "].[dbo].[BustePagaStd2024].[ID]="
        sql = sql & vbCrLf + " [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaStd2024].[ID])"
        Accendi("BustePagaStd2024")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PERCIPIENTI
        sql = "Insert into [" & NomeArchivio & "].[dbo].[PercipientiTesta]("
        sql = sql & vbCrLf & "   [IdPercipientiPaga],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [Debito_Credito] ,"
        sql = sql & vbCrLf & "   [DataPercipienti],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [InpsDipendente],"
        sql = sql & vbCrLf & "   [InailDipendente],"
        sql = sql & vbCrLf & "   [InpsDatore],"
        sql = sql & vbCrLf & "   [InailDatore],"
        sql = sql & vbCrLf & "   [DetrazioneIrpef],"
        sql = sql & vbCrLf & "   [ConguaglioIrpef],"
        sql = sql & vbCrLf & "   [Debito_CreditoConguaglio] ,"
        sql = sql & vbCrLf & "   [IrpefLorda],"
        sql = sql & vbCrLf & "   [AltreTrattenute],"
        sql = sql & vbCrLf & "   [Acconti],"
        sql = sql & vbCrLf & "   [IdPercipienti],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [AccontiPagamenti],"
        sql = sql & vbCrLf & "   [Donazione],"
        sql = sql & vbCrLf & "   [NettoInPercipienti],"
        sql = sql & vbCrLf & "   [IrpefNetta],"
        sql = sql & vbCrLf & "   [AddRegionale],"
        sql = sql & vbCrLf & "   [AddComunale],"
        sql = sql & vbCrLf & "   [ArrPrecedente],"
        sql = sql & vbCrLf & "   [ArrAttuale],"
        sql = sql & vbCrLf & "   [ImportoIva],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [Oneri0],"
        sql = sql & vbCrLf & "   [Oneri1],"
        sql = sql & vbCrLf & "   [Oneri2],"
        sql = sql & vbCrLf & "   [Oneri3],"
        sql = sql & vbCrLf & "   [Oneri4],"
        sql = sql & vbCrLf & "   [OneriOng0],"
        sql = sql & vbCrLf & "   [OneriOng1],"
        sql = sql & vbCrLf & "   [OneriOng2],"
        sql = sql & vbCrLf & "   [OneriOng3],"
        sql = sql & vbCrLf & "   [OneriOng4]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdPercipientiPaga],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [Debito_Credito] ,"
        sql = sql & vbCrLf & "   [DataPercipienti],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [InpsDipendente],"
        sql = sql & vbCrLf & "   [InailDipendente],"
        sql = sql & vbCrLf & "   [InpsDatore],"
        sql = sql & vbCrLf & "   [InailDatore],"
        sql = sql & vbCrLf & "   [DetrazioneIrpef],"
        sql = sql & vbCrLf & "   [ConguaglioIrpef],"
        sql = sql & vbCrLf & "   [Debito_CreditoConguaglio] ,"
        sql = sql & vbCrLf & "   [IrpefLorda],"
        sql = sql & vbCrLf & "   [AltreTrattenute],"
        sql = sql & vbCrLf & "   [Acconti],"
        sql = sql & vbCrLf & "   [IdPercipienti],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [AccontiPagamenti],"
        sql = sql & vbCrLf & "   [Donazione],"
        sql = sql & vbCrLf & "   [NettoInPercipienti],"
        sql = sql & vbCrLf & "   [IrpefNetta],"
        sql = sql & vbCrLf & "   [AddRegionale],"
        sql = sql & vbCrLf & "   [AddComunale],"
        sql = sql & vbCrLf & "   [ArrPrecedente],"
        sql = sql & vbCrLf & "   [ArrAttuale],"
        sql = sql & vbCrLf & "   [ImportoIva],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [Oneri0],"
        sql = sql & vbCrLf & "   [Oneri1],"
        sql = sql & vbCrLf & "   [Oneri2],"
        sql = sql & vbCrLf & "   [Oneri3],"
        sql = sql & vbCrLf & "   [Oneri4],"
        sql = sql & vbCrLf & "   [OneriOng0],"
        sql = sql & vbCrLf & "   [OneriOng1],"
        sql = sql & vbCrLf & "   [OneriOng2],"
        sql = sql & vbCrLf & "   [OneriOng3],"
        sql = sql & vbCrLf & "   [OneriOng4]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiTesta]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [IdPercipientiPaga]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[PercipientiTesta]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[PercipientiTesta].[IdPercipientiPaga]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiTesta].[IdPercipientiPaga])"
        sql = sql & vbCrLf & " And datapercipienti < " & MinoreStringaData(DataArchivia)
        Accendi("PercipientiTesta")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PercipientiTestaPagamento
        sql = "Insert into [" & NomeArchivio & "].[dbo].[PercipientiTestaPagamento]("
        sql = sql & vbCrLf & "   [IdPercipienti],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDgruppo],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [numerotransazione],"
        sql = sql & vbCrLf & "   [Idsede],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [Datapagamento],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdPercipienti],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDgruppo],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [numerotransazione],"
        sql = sql & vbCrLf & "   [Idsede],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [Datapagamento],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiTestaPagamento]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [ID]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[PercipientiTestaPagamento]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[PercipientiTestaPagamento].[ID]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiTestaPagamento].[ID])"
        sql = sql & vbCrLf & " And exists (Select idPercipienti from "
        sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[PercipientiTesta]"
        sql = sql & vbCrLf & " where   [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiTestaPagamento].[idPercipienti]"
        sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[PercipientiTesta].[idPercipienti]"
        sql = sql & vbCrLf & " )"
        Accendi("PercipientiTestaPagamento")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PercipientiIrpef
        sql = "Insert into [" & NomeArchivio & "].[dbo].[PercipientiIrpef]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [idPercipienti],"
        sql = sql & vbCrLf & "   [idConto],"
        sql = sql & vbCrLf & "   [ImportoDare],"
        sql = sql & vbCrLf & "   [ImportoAvere],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [idSede],"
        sql = sql & vbCrLf & "   [ComodoautonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [idPercipienti],"
        sql = sql & vbCrLf & "   [idConto],"
        sql = sql & vbCrLf & "   [ImportoDare],"
        sql = sql & vbCrLf & "   [ImportoAvere],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [idSede],"
        sql = sql & vbCrLf & "   [ComodoautonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale]"
        ' S_Da supplies the source and the guard on IdAutonumber. The appended And adds the
        ' requirement that the header already be archived, exactly as in the payment step above.
        sql = sql & vbCrLf & S_Da("PercipientiIrpef", "IdAutonumber")
        sql = sql & vbCrLf & " And exists (Select idPercipienti from "
        sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[PercipientiTesta]"
        sql = sql & vbCrLf & " where   [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiIrpef].[idPercipienti]"
        sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[PercipientiTesta].[idPercipienti]"
        sql = sql & vbCrLf & " )"
        Accendi("PercipientiIrpef")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'PercipientiDettaglio
        sql = "Insert into [" & NomeArchivio & "].[dbo].[PercipientiDettaglio]("
        sql = sql & vbCrLf & "   [IdPercipienti],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [PercentualeProgetto],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [AliquotaIrpef],"
        sql = sql & vbCrLf & "   [ImpIva] ,"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IdPercipienti],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [PercentualeProgetto],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [AliquotaIrpef],"
        sql = sql & vbCrLf & "   [ImpIva] ,"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin]"
        ' This step passes Id as the key column, not IdAutonumber. It matches the id column that
        ' this table carries in its list.
        sql = sql & vbCrLf & S_Da("PercipientiDettaglio", "Id")
        sql = sql & vbCrLf & " And exists (Select idPercipienti from "
        sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[PercipientiTesta]"
        sql = sql & vbCrLf & " where   [" & ApriDbSede.Nome_Db & "].[dbo].[PercipientiDettaglio].[idPercipienti]"
        sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[PercipientiTesta].[idPercipienti]"
        sql = sql & vbCrLf & " )"
        Accendi("PercipientiDettaglio")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'TransfersHQ
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Transfershq]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [GrossTransferred],"
        sql = sql & vbCrLf & "   [TransferCharges],"
        sql = sql & vbCrLf & "   [NetTransferred],"
        sql = sql & vbCrLf & "   [GrossBirr],"
        sql = sql & vbCrLf & "   [BankCharges],"
        sql = sql & vbCrLf & "   [Received],"
        sql = sql & vbCrLf & "   [ExchangeRate],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IDContoBanca],"
        sql = sql & vbCrLf & "   [IDContoSpese],"
        sql = sql & vbCrLf & "   [Valuta],"
        sql = sql & vbCrLf & "   [ExchangeRateAltraValuta],"
        sql = sql & vbCrLf & "   [AmountInCurrency],"
        sql = sql & vbCrLf & "   [TransferChargesAV],"
        sql = sql & vbCrLf & "   [ValutaCaricata],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdSede1],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idgruppo1],"
        sql = sql & vbCrLf & "   [idgruppo2],"
        sql = sql & vbCrLf & "   [idgruppo3],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [numerotransazionedc],"
        sql = sql & vbCrLf & "   [DCambio],"
        sql = sql & vbCrLf & "   [IDContoDC]"
        sql = sql & vbCrLf & ", [IdOrigine] "
        sql = sql & vbCrLf & ", [IdDestinazione]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [GrossTransferred],"
        sql = sql & vbCrLf & "   [TransferCharges],"
        sql = sql & vbCrLf & "   [NetTransferred],"
        sql = sql & vbCrLf & "   [GrossBirr],"
        sql = sql & vbCrLf & "   [BankCharges],"
        sql = sql & vbCrLf & "   [Received],"
        sql = sql & vbCrLf & "   [ExchangeRate],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IDContoBanca],"
        sql = sql & vbCrLf & "   [IDContoSpese],"
        sql = sql & vbCrLf & "   [Valuta],"
        sql = sql & vbCrLf & "   [ExchangeRateAltraValuta],"
        sql = sql & vbCrLf & "   [AmountInCurrency],"
        sql = sql & vbCrLf & "   [TransferChargesAV],"
        sql = sql & vbCrLf & "   [ValutaCaricata],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdSede1],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idgruppo1],"
        sql = sql & vbCrLf & "   [idgruppo2],"
        sql = sql & vbCrLf & "   [idgruppo3],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [numerotransazionedc],"
        sql = sql & vbCrLf & "   [DCambio],"
        sql = sql & vbCrLf & "   [IDContoDC]"
        sql = sql & vbCrLf & ", [IdOrigine]"
        sql = sql & vbCrLf & ", [IdDestinazione] "
        sql = sql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[Transfershq]"
        sql = sql & vbCrLf & " where Not exists(Select"
        sql = sql & vbCrLf & "   [IDAutonumber]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[Transfershq]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[Transfershq].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & ApriDbSede.Nome_Db & "].[dbo].[Transfershq].[IDAutonumber])"
        ' iddate is compared with the MinoreStringaData text in the same way as the date columns
        ' of the other cutoff tables, so a NULL iddate keeps the row out.
        sql = sql & vbCrLf & " And iddate < " & MinoreStringaData(DataArchivia)
        Accendi("Transfershq")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        'ScadenziarioChiuso
        On Error GoTo ErrDb
        ' The last step copies four columns guarded on IDAutonumber through S_Da, with no date or
        ' parent condition.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ScadenziarioChiuso]("
        sql = sql & vbCrLf & "   [IDAutonumber],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Idcontatto]"
        sql = sql & vbCrLf & ") Select"
        sql = sql & vbCrLf & "   [IDAutonumber],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Idcontatto]"
        sql = sql & vbCrLf & S_Da("ScadenziarioChiuso", "IdAutonumber")
        Accendi("ScadenziarioChiuso")
        If F_EseguiSpExportArc(sql) = False Then ErrArchivia = True

        ' Exit Sub keeps a normal finish from falling into the handler below. Without it, every
        ' run would show a message box and set ErrArchivia even when all steps succeeded.
        Exit Sub

' Reached only through a runtime error. A False from F_EseguiSpExportArc never comes here; each
' step handles it inline.
ErrDb:  'in teoria non deve mai passare da qua
        ' Err.Description holds the message of the error that caused the jump. It is shown to the
        ' user before the flag is set.
        MsgBox(Err.Description)
        ErrArchivia = True
        ' Resume Next continues with the statement after the one that failed. One failing step, or
        ' one failing field in the project refresh, does not stop the rest. The handler stays
        ' active, so later errors also land here.
        Resume Next
    End Sub

End Module
