' Copies rows from seven tables (Previsionale, ClientiRibaEmesse, DatiAzienda,
' BudgetsCoFinanziati, DatiGenerali, progettiarchivio and ProgettiAttività) into tables of the
' same name in the dbo schema of the database named by NomeArchivio, one INSERT ... SELECT per
' table. Each statement is built in the shared module variable sql, ending with a tail from S_Da
' for that table and key column. Accendi is called with the table name, then F_EseguiSpExportArc
' runs the statement. A False result or a runtime error sets the shared ErrArchivia flag, and the
' tables are handled one after another in a fixed order.
Partial Module EsportaInArchivio1

    Sub EsportaArchivio5()

        ' Any runtime error from here to Exit Sub jumps to Err_Renamed. The handler reports the
        ' error, sets ErrArchivia and resumes, so one failing table does not stop the export of
        ' the others.
        On Error GoTo Err_Renamed

        ' Doubling "]" keeps NomeArchivio valid inside the bracket-quoted database name. For
        ' example, Arc]1 becomes [Arc]]1], which SQL Server reads back as the single name Arc]1.
        ' Each table block below starts by overwriting sql this way, so nothing from the previous
        ' statement carries over.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[Previsionale]("
        ' Target columns are listed explicitly, and the SELECT list further down repeats them in
        ' the same order. Values map by position, not by name, so a column added to or removed
        ' from one list must be changed at the same position in the other.
        sql += vbCrLf & "   [IdAutoNumber],"
        sql += vbCrLf & "   [IdProgetto],"
        sql += vbCrLf & "   [StartDate],"
        sql += vbCrLf & "   [EndDate],"
        sql += vbCrLf & "   [IdPagamento],"
        sql += vbCrLf & "   [IdValuta],"
        sql += vbCrLf & "   [Tasso],"
        sql += vbCrLf & "   [Budget],"
        sql += vbCrLf & "   [BudgetEuro],"
        sql += vbCrLf & "   [DataScadenza],"
        sql += vbCrLf & "   [ComodoAutoNumberSede],"
        sql += vbCrLf & "   [idsedelocale],"
        sql += vbCrLf & "   [idrisorsa],"
        sql += vbCrLf & "   [idsede],"
        sql += vbCrLf & "   [idsedecompetenza]"
        ' This SELECT column list must match the INSERT list above, entry for entry. If one is
        ' reordered, values land in the wrong target columns, or the statement fails on a count or
        ' type mismatch.
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [IdAutoNumber],"
        sql += vbCrLf & "   [IdProgetto],"
        sql += vbCrLf & "   [StartDate],"
        sql += vbCrLf & "   [EndDate],"
        sql += vbCrLf & "   [IdPagamento],"
        sql += vbCrLf & "   [IdValuta],"
        sql += vbCrLf & "   [Tasso],"
        sql += vbCrLf & "   [Budget],"
        sql += vbCrLf & "   [BudgetEuro],"
        sql += vbCrLf & "   [DataScadenza],"
        sql += vbCrLf & "   [ComodoAutoNumberSede],"
        sql += vbCrLf & "   [idsedelocale],"
        sql += vbCrLf & "   [idrisorsa],"
        sql += vbCrLf & "   [idsede],"
        sql += vbCrLf & "   [idsedecompetenza]"
        ' S_Da supplies the rest of the SELECT for Previsionale, with "IdAutonumber" passed as the
        ' key column. The empty string appended after it adds nothing to the text.
        sql += vbCrLf & S_Da("Previsionale", "IdAutonumber") & ""

        ' Accendi receives the same table name just before the statement for that table runs. The
        ' sequence Accendi, then execute, is repeated for every table.
        Accendi("Previsionale")
        ' A False result from F_EseguiSpExportArc only sets ErrArchivia and the routine carries on
        ' to the next table. The flag is never cleared in this module, so it stays True once any
        ' table fails, even if later tables succeed.
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' ClientiRibaEmesse follows the same pattern, with IdAutonumber as the key passed to S_Da.
        ' The spaces before some commas in these column lists have no effect on the SQL.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClientiRibaEmesse]("
        sql += vbCrLf & "   [IdAutonumber],"
        sql += vbCrLf & "   [IdRiba],"
        sql += vbCrLf & "   [IdContatto],"
        sql += vbCrLf & "   [Blank],"
        sql += vbCrLf & "   [TipoRecord],"
        sql += vbCrLf & "   [IdprogrDistinta],"
        sql += vbCrLf & "   [DataPagamento],"
        sql += vbCrLf & "   [Causale],"
        sql += vbCrLf & "   [Importo],"
        sql += vbCrLf & "   [Segno] ,"
        sql += vbCrLf & "   [Abi] ,"
        sql += vbCrLf & "   [Cab] ,"
        sql += vbCrLf & "   [CCorrente] "
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [IdAutonumber],"
        sql += vbCrLf & "   [IdRiba],"
        sql += vbCrLf & "   [IdContatto],"
        sql += vbCrLf & "   [Blank],"
        sql += vbCrLf & "   [TipoRecord],"
        sql += vbCrLf & "   [IdprogrDistinta],"
        sql += vbCrLf & "   [DataPagamento],"
        sql += vbCrLf & "   [Causale],"
        sql += vbCrLf & "   [Importo],"
        sql += vbCrLf & "   [Segno] ,"
        sql += vbCrLf & "   [Abi] ,"
        sql += vbCrLf & "   [Cab] ,"
        sql += vbCrLf & "   [CCorrente] "
        sql += vbCrLf & S_Da("ClientiRibaEmesse", "IdAutonumber") & ""

        Accendi("ClientiRibaEmesse")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' DatiAzienda uses ID as its first column and passes "Id" rather than "IdAutonumber" to
        ' S_Da. The bracketed [Città] keeps the accented column name intact in the generated text.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[DatiAzienda]("
        sql += vbCrLf & "   [ID],"
        sql += vbCrLf & "   [Nome],"
        sql += vbCrLf & "   [Via],"
        sql += vbCrLf & "   [Città],"
        sql += vbCrLf & "   [CAP],"
        sql += vbCrLf & "   [DataCons],"
        sql += vbCrLf & "   [IdStato],"
        sql += vbCrLf & "   [IdPagamento],"
        sql += vbCrLf & "   [IdIncasso],"
        sql += vbCrLf & "   [Codicefiscale] ,"
        sql += vbCrLf & "   [PartitaIva] ,"
        sql += vbCrLf & "   [ABI],"
        sql += vbCrLf & "   [CAB],"
        sql += vbCrLf & "   [CCORRENTE],"
        sql += vbCrLf & "   [cin] ,"
        sql += vbCrLf & "   [Iban] ,"
        sql += vbCrLf & "   [Bic] ,"
        sql += vbCrLf & "   [Banca] ,"
        sql += vbCrLf & "   [Intestatario] ,"
        sql += vbCrLf & "   [IdTipoAzienda],"
        sql += vbCrLf & "   [ModuloFattura] ,"
        sql += vbCrLf & "   [TelefonoUfficio],"
        sql += vbCrLf & "   [NumeroFax],"
        sql += vbCrLf & "   [IndirizzoPostaElettronica],"
        sql += vbCrLf & "   [SITO]"
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [ID],"
        sql += vbCrLf & "   [Nome],"
        sql += vbCrLf & "   [Via],"
        sql += vbCrLf & "   [Città],"
        sql += vbCrLf & "   [CAP],"
        sql += vbCrLf & "   [DataCons],"
        sql += vbCrLf & "   [IdStato],"
        sql += vbCrLf & "   [IdPagamento],"
        sql += vbCrLf & "   [IdIncasso],"
        sql += vbCrLf & "   [Codicefiscale] ,"
        sql += vbCrLf & "   [PartitaIva] ,"
        sql += vbCrLf & "   [ABI],"
        sql += vbCrLf & "   [CAB],"
        sql += vbCrLf & "   [CCORRENTE],"
        sql += vbCrLf & "   [cin] ,"
        sql += vbCrLf & "   [Iban] ,"
        sql += vbCrLf & "   [Bic] ,"
        sql += vbCrLf & "   [Banca] ,"
        sql += vbCrLf & "   [Intestatario] ,"
        sql += vbCrLf & "   [IdTipoAzienda],"
        sql += vbCrLf & "   [ModuloFattura] ,"
        sql += vbCrLf & "   [TelefonoUfficio],"
        sql += vbCrLf & "   [NumeroFax],"
        sql += vbCrLf & "   [IndirizzoPostaElettronica],"
        sql += vbCrLf & "   [SITO]"
        ' The key column given to S_Da here is "Id", matching the ID column listed first for this
        ' table.
        sql += vbCrLf & S_Da("DatiAzienda", "Id") & ""

        Accendi("DatiAzienda")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' BudgetsCoFinanziati copies its twelve numbered columns Budget1 to Budget12 alongside the
        ' totals. Each numbered column appears once in each list, at the same position.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[BudgetsCoFinanziati]("
        sql += vbCrLf & "   [IdAutonumber],"
        sql += vbCrLf & "   [IdProgetto],"
        sql += vbCrLf & "   [IdContatto],"
        sql += vbCrLf & "   [IdConto],"
        sql += vbCrLf & "   [ContoReport],"
        sql += vbCrLf & "   [BudgetTotale] ,"
        sql += vbCrLf & "   [Perc] ,"
        sql += vbCrLf & "   [BudgetDonor] ,"
        sql += vbCrLf & "   [Budget1] ,"
        sql += vbCrLf & "   [Budget2] ,"
        sql += vbCrLf & "   [Budget3] ,"
        sql += vbCrLf & "   [Budget4] ,"
        sql += vbCrLf & "   [Budget5] ,"
        sql += vbCrLf & "   [Budget6] ,"
        sql += vbCrLf & "   [Budget7] ,"
        sql += vbCrLf & "   [Budget8] ,"
        sql += vbCrLf & "   [Budget9] ,"
        sql += vbCrLf & "   [Budget10] ,"
        sql += vbCrLf & "   [Budget11] ,"
        sql += vbCrLf & "   [Budget12] "
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [IdAutonumber],"
        sql += vbCrLf & "   [IdProgetto],"
        sql += vbCrLf & "   [IdContatto],"
        sql += vbCrLf & "   [IdConto],"
        sql += vbCrLf & "   [ContoReport],"
        sql += vbCrLf & "   [BudgetTotale] ,"
        sql += vbCrLf & "   [Perc] ,"
        sql += vbCrLf & "   [BudgetDonor] ,"
        sql += vbCrLf & "   [Budget1] ,"
        sql += vbCrLf & "   [Budget2] ,"
        sql += vbCrLf & "   [Budget3] ,"
        sql += vbCrLf & "   [Budget4] ,"
        sql += vbCrLf & "   [Budget5] ,"
        sql += vbCrLf & "   [Budget6] ,"
        sql += vbCrLf & "   [Budget7] ,"
        sql += vbCrLf & "   [Budget8] ,"
        sql += vbCrLf & "   [Budget9] ,"
        sql += vbCrLf & "   [Budget10] ,"
        sql += vbCrLf & "   [Budget11] ,"
        sql += vbCrLf & "   [Budget12] "
        sql += vbCrLf & S_Da("BudgetsCoFinanziati", "IdAutonumber") & ""

        Accendi("BudgetsCoFinanziati")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' DatiGenerali is the shortest block, five columns, keyed by "Id" like DatiAzienda.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[DatiGenerali]("
        sql += vbCrLf & "   [ID],"
        sql += vbCrLf & "   [Descrizione] ,"
        sql += vbCrLf & "   [DataCons],"
        sql += vbCrLf & "   [IdPagamento],"
        sql += vbCrLf & "   [Contatore]"
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [ID],"
        sql += vbCrLf & "   [Descrizione] ,"
        sql += vbCrLf & "   [DataCons],"
        sql += vbCrLf & "   [IdPagamento],"
        sql += vbCrLf & "   [Contatore]"
        sql += vbCrLf & S_Da("DatiGenerali", "Id") & ""

        Accendi("DatiGenerali")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' progettiarchivio has 29 columns in each list, so any edit here needs the same careful,
        ' position-by-position matching between the INSERT and SELECT lists.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[progettiarchivio]("
        sql += vbCrLf & "   [ID],"
        sql += vbCrLf & "   [idFinanziatore],"
        sql += vbCrLf & "   [Type],"
        sql += vbCrLf & "   [Number],"
        sql += vbCrLf & "   [LineaFinanziaria],"
        sql += vbCrLf & "   [AmmontareTotale],"
        sql += vbCrLf & "   [ContributoEF],"
        sql += vbCrLf & "   [IdDatePresentazione],"
        sql += vbCrLf & "   [IdDateContratto],"
        sql += vbCrLf & "   [IdDateStart],"
        sql += vbCrLf & "   [IdDateEnd],"
        sql += vbCrLf & "   [ProjectLocation],"
        sql += vbCrLf & "   [idSottoSettore],"
        sql += vbCrLf & "   [TipoProgetto],"
        sql += vbCrLf & "   [Obiettivi],"
        sql += vbCrLf & "   [Risultati],"
        sql += vbCrLf & "   [IdSede],"
        sql += vbCrLf & "   [IdStato],"
        sql += vbCrLf & "   [NumeroTransazione],"
        sql += vbCrLf & "   [IdProgetto],"
        sql += vbCrLf & "   [IdSede1],"
        sql += vbCrLf & "   [Description] ,"
        sql += vbCrLf & "   [ComodoAutoNumber],"
        sql += vbCrLf & "   [ComodoAutoNumberSede],"
        sql += vbCrLf & "   [idSedeLocale],"
        sql += vbCrLf & "   [titoloprogetto],"
        sql += vbCrLf & "   [PartnersContribution],"
        sql += vbCrLf & "   [PercOng],"
        sql += vbCrLf & "   [ContributoONG]"
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [ID],"
        sql += vbCrLf & "   [idFinanziatore],"
        sql += vbCrLf & "   [Type],"
        sql += vbCrLf & "   [Number],"
        sql += vbCrLf & "   [LineaFinanziaria],"
        sql += vbCrLf & "   [AmmontareTotale],"
        sql += vbCrLf & "   [ContributoEF],"
        sql += vbCrLf & "   [IdDatePresentazione],"
        sql += vbCrLf & "   [IdDateContratto],"
        sql += vbCrLf & "   [IdDateStart],"
        sql += vbCrLf & "   [IdDateEnd],"
        sql += vbCrLf & "   [ProjectLocation],"
        sql += vbCrLf & "   [idSottoSettore],"
        sql += vbCrLf & "   [TipoProgetto],"
        sql += vbCrLf & "   [Obiettivi],"
        sql += vbCrLf & "   [Risultati],"
        sql += vbCrLf & "   [IdSede],"
        sql += vbCrLf & "   [IdStato],"
        sql += vbCrLf & "   [NumeroTransazione],"
        sql += vbCrLf & "   [IdProgetto],"
        sql += vbCrLf & "   [IdSede1],"
        sql += vbCrLf & "   [Description] ,"
        sql += vbCrLf & "   [ComodoAutoNumber],"
        sql += vbCrLf & "   [ComodoAutoNumberSede],"
        sql += vbCrLf & "   [idSedeLocale],"
        sql += vbCrLf & "   [titoloprogetto],"
        sql += vbCrLf & "   [PartnersContribution],"
        sql += vbCrLf & "   [PercOng],"
        sql += vbCrLf & "   [ContributoONG]"
        sql += vbCrLf & S_Da("progettiarchivio", "Id") & ""

        Accendi("progettiarchivio")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' The accented table and column names (ProgettiAttività, DescrizioneAttività) are kept
        ' inside brackets, both in the target name and in the column lists.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ProgettiAttività]("
        sql += vbCrLf & "   [IdAutonumber],"
        sql += vbCrLf & "   [IdProposta],"
        sql += vbCrLf & "   [DescrizioneAttività],"
        sql += vbCrLf & "   [StartDate],"
        sql += vbCrLf & "   [EndDate],"
        sql += vbCrLf & "   [Notes],"
        sql += vbCrLf & "   [ComodoAutoNumberSede],"
        sql += vbCrLf & "   [idsedelocale]"
        sql += vbCrLf & ") select"
        sql += vbCrLf & "   [IdAutonumber],"
        sql += vbCrLf & "   [IdProposta],"
        sql += vbCrLf & "   [DescrizioneAttività],"
        sql += vbCrLf & "   [StartDate],"
        sql += vbCrLf & "   [EndDate],"
        sql += vbCrLf & "   [Notes],"
        sql += vbCrLf & "   [ComodoAutoNumberSede],"
        sql += vbCrLf & "   [idsedelocale]"
        sql += vbCrLf & S_Da("ProgettiAttività", "IdAutonumber") & ""

        Accendi("ProgettiAttività")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If


        ' Without this exit, the normal path would fall through into the error handler, show a
        ' message box and set ErrArchivia even when every table succeeded.
        Exit Sub


Err_Renamed:
        ' The message shows the error text followed by the current contents of sql. That is the
        ' statement of the table being handled when the error was raised, which identifies which
        ' table failed.
        MsgBox(Err.Description & vbCrLf & sql)
        ErrArchivia = True
        ' Execution continues with the statement after the one that raised the error, so the
        ' remaining tables are still attempted. ErrArchivia, set just above, records that at least
        ' one step failed.
        Resume Next

    End Sub


    ''' <summary>
    ''' Uses the same error-handling layout as EsportaArchivio5, with its own Err_Renamed label
    ''' local to this Sub.
    ''' </summary>
    Sub EsportaArchivio10()

        On Error GoTo Err_Renamed

        ' The recordset is created with New at declaration, and the routine then reaches Exit Sub
        ' without any further statements.
        Dim rs As New ADODB.Recordset


        Exit Sub


Err_Renamed:
        ' Reports the error together with whatever the shared sql variable holds at that moment.
        ' That may be text left behind by an earlier routine, since this Sub does not assign sql.
        MsgBox(Err.Description & vbCrLf & sql)
        ErrArchivia = True
        Resume Next

    End Sub


End Module
