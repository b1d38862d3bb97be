' Copies sixteen tables, in a fixed order, from the database named in Nome_Db into the one named
' in NomeArchivio, one step per table inside a single sub. Each step builds an INSERT ... SELECT
' text in sql, passes the table name to Accendi, and hands the text to F_EseguiSpExportArc,
' setting ErrArchivia when that call returns False. Thirteen steps write the whole statement
' inline, while the last three take the remainder of the statement from S_Da. Only the
' partitadoppiaIntra step also reads DataArchivia, to limit its rows by date.
Partial Module EsportaInArchivio1
    ''' <summary>
    ''' Copies each listed table from the working database Nome_Db into the archive database
    ''' NomeArchivio, one INSERT ... SELECT per table. Each statement skips source rows whose key
    ''' already exists in the archive. Running the sub again therefore adds only rows whose keys are
    ''' new. Rows already archived are never updated, even if they have since changed in the working
    ''' database. An empty source table, or one whose keys are all archived, inserts zero rows.
    ''' </summary>
    Public Sub EsportaArchivio2()
        ' The handler ends with Resume Next, so an error in one table's step is shown and flagged,
        ' and execution carries on. The remaining tables are still attempted after a failure.
        On Error GoTo errore

        ' Both database names are placed inside square brackets exactly as they are. They must be
        ' valid bracketed identifiers: a name containing "]" closes the identifier early and
        ' breaks the statement.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ongconti]("
        ' The insert list names every column explicitly. An archive column left out of it gets its
        ' default or NULL, and if it allows neither, the step fails. Only the listed columns take
        ' part in the copy, so an extra column that exists only in the archive does not break the
        ' statement.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [DESSOT] ,"
        sql = sql & vbCrLf & "   [Description],"
        sql = sql & vbCrLf & "   [IdTipoConto],"
        sql = sql & vbCrLf & "   [IdGruppoCoge],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        ' Seleziona is the last entry and has no trailing comma. A column appended after it needs
        ' a comma added to this line and to the matching select line, or the statement no longer
        ' parses.
        sql = sql & vbCrLf & "   [Seleziona] "
        ' Values go into the insert list by position, not by name. Both lists must keep the same
        ' columns in the same order. A column added to one list has to be added to the other at
        ' the same place.
        sql = sql & vbCrLf & ") select"
        ' Eleven columns here, matching the eleven in the insert list above. Each archive column
        ' must be able to hold the values of its working counterpart, or the whole step fails and
        ' no row of this table is inserted.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [DESSOT] ,"
        sql = sql & vbCrLf & "   [Description],"
        sql = sql & vbCrLf & "   [IdTipoConto],"
        sql = sql & vbCrLf & "   [IdGruppoCoge],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Seleziona] "
        ' The working table is named with its database prefix here. The correlated condition below
        ' repeats exactly this three-part name to reach the current outer row, so a renamed source
        ' table has to be changed in both places together.
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ongconti]"
        ' NOT EXISTS is checked against the archive as it stood before this statement started. Two
        ' working rows with the same ID therefore both pass and are both inserted in the same run.
        ' A row whose ID is NULL never matches, because NULL = NULL is not true in SQL, so it is
        ' copied again on every run.
        sql = sql & vbCrLf & " where not exists(select"
        ' The value selected inside NOT EXISTS is never read. Only whether the subquery returns a
        ' row matters, so this column affects the result only by having to exist in the archive
        ' table.
        sql = sql & vbCrLf & "   [ID]"

        ' If NomeArchivio and Nome_Db name the same database, the subquery finds each source row
        ' itself and the step inserts nothing.
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[ongconti]"
        ' Both tables are called ongconti. The correlated condition tells them apart only through
        ' the database-qualified names, so keep the full qualification on both sides of the
        ' comparison.
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[ongconti].[ID]="
        ' Worked example: for a working row with ID 7, the subquery looks for archive rows whose
        ' ID is 7. One match is enough to drop that working row, and no match lets it through.
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[ongconti].[ID])"
        ' Accendi receives the table name just before the statement runs. It is reached for every
        ' table in the order the steps appear, whether or not earlier steps failed.
        Accendi("ongconti")
        ' A False result marks the run as failed but does not stop the sub. This sub only ever
        ' sets ErrArchivia to True and never clears it. A caller that wants the outcome of one run
        ' must reset it beforehand.
        If Not F_EseguiSpExportArc(sql) Then
            ' Example: with IDs 1, 2 and 3 in the working ongconti and IDs 1 and 2 already
            ' archived, only row 3 is inserted. If the statement reports failure instead, the flag
            ' is set and the IvaTipoTrattamento step still follows.
            ErrArchivia = True
        End If


        ' Five columns per list. IdAutoNumber is copied as a plain value, so the archive keeps the
        ' working database's numbering, and the keys of the two databases can be compared directly
        ' by the existence check.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[IvaTipoTrattamento]("
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [Sigla],"
        sql = sql & vbCrLf & "   [Tipo],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [DetrazioneIva] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [Sigla],"
        sql = sql & vbCrLf & "   [Tipo],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [DetrazioneIva] "
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaTipoTrattamento]"
        sql = sql & vbCrLf & " where not exists(select"
        ' The key is written IdAutoNumber in the column lists and IDAutonumber in this check.
        ' These refer to one column only under a case-insensitive collation. The same holds for
        ' IDDebito/IdDebito, id/ID and idAutonumber/IDAutonumber in the steps below.
        sql = sql & vbCrLf & "   [IDAutonumber]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[IvaTipoTrattamento]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[IvaTipoTrattamento].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[IvaTipoTrattamento].[IDAutonumber])"
        Accendi("IvaTipoTrattamento")
        ' ErrArchivia is written but never read inside this sub. No step depends on the outcome of
        ' an earlier one, so a failed ongconti step does not hold this one back.
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Eleven columns per list, keyed on IDDebito. A source row is skipped whenever any
        ' archived row has the same IDDebito, whatever NRrate, RataNr or the amounts hold in
        ' either database.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BudgetVenditeMensili]("
        sql = sql & vbCrLf & "   [IDDebito],"
        sql = sql & vbCrLf & "   [IdBudget],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [AliquotaIva],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDDebito],"
        sql = sql & vbCrLf & "   [IdBudget],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [AliquotaIva],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca]"
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BudgetVenditeMensili]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IdDebito]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[BudgetVenditeMensili]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[BudgetVenditeMensili].[IdDebito]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[BudgetVenditeMensili].[IdDebito])"
        Accendi("BudgetVenditeMensili")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If


        ' IvaTrattamento is a different table from IvaTipoTrattamento above. It has eight columns
        ' per list, adding Articolo, Aliquota and QuotaDetrazione, so the two steps cannot share a
        ' column list.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[IvaTrattamento]("
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [Sigla],"
        sql = sql & vbCrLf & "   [Tipo],"
        sql = sql & vbCrLf & "   [Articolo] ,"
        sql = sql & vbCrLf & "   [Aliquota],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [DetrazioneIva] ,"
        sql = sql & vbCrLf & "   [QuotaDetrazione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [Sigla],"
        sql = sql & vbCrLf & "   [Tipo],"
        sql = sql & vbCrLf & "   [Articolo] ,"
        sql = sql & vbCrLf & "   [Aliquota],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [DetrazioneIva] ,"
        sql = sql & vbCrLf & "   [QuotaDetrazione]"
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaTrattamento]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IDAutonumber]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[IvaTrattamento]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[IvaTrattamento].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[IvaTrattamento].[IDAutonumber])"
        Accendi("IvaTrattamento")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Each list holds 35 columns, IDTransazione through IdSedeAmm. They pair by position, so
        ' an edit must be made at the same place in both lists.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[partitadoppiaIntra]("
        ' IDTransazione is the key. NumeroTransazioneTemp and NumeroTransazione are copied as
        ' ordinary values and play no part in deciding which rows are skipped.
        sql = sql & vbCrLf & "   [IDTransazione],"
        sql = sql & vbCrLf & "   [NumeroTransazioneTemp] ,"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ImportoDepositi] ,"
        sql = sql & vbCrLf & "   [ImportoPrelievi] ,"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [EuroDepositi] ,"
        sql = sql & vbCrLf & "   [EuroPrelievi] ,"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [Spunta],"
        sql = sql & vbCrLf & "   [Correzione],"
        sql = sql & vbCrLf & "   [Definito],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idgruppo],"
        sql = sql & vbCrLf & "   [SezIva],"
        sql = sql & vbCrLf & "   [TipoIva],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [NumeroFatturaAcquisto],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [TraIva],"
        sql = sql & vbCrLf & "   [Aliquota],"
        sql = sql & vbCrLf & "   [QuotaDeduzione],"
        sql = sql & vbCrLf & "   [TassoCambio],"
        sql = sql & vbCrLf & "   [IdSedeCompetenza],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDTransazione],"
        sql = sql & vbCrLf & "   [NumeroTransazioneTemp] ,"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ImportoDepositi] ,"
        sql = sql & vbCrLf & "   [ImportoPrelievi] ,"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [EuroDepositi] ,"
        sql = sql & vbCrLf & "   [EuroPrelievi] ,"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [Spunta],"
        sql = sql & vbCrLf & "   [Correzione],"
        sql = sql & vbCrLf & "   [Definito],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idgruppo],"
        sql = sql & vbCrLf & "   [SezIva],"
        sql = sql & vbCrLf & "   [TipoIva],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [NumeroFatturaAcquisto],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [TraIva],"
        sql = sql & vbCrLf & "   [Aliquota],"
        sql = sql & vbCrLf & "   [QuotaDeduzione],"
        sql = sql & vbCrLf & "   [TassoCambio],"
        sql = sql & vbCrLf & "   [IdSedeCompetenza],"
        sql = sql & vbCrLf & "   [IdSedeAmm]"
        ' The date test further down uses this same qualified name,
        ' [Nome_Db].[dbo].[partitadoppiaIntra], so that it binds to the outer working row rather
        ' than to anything in the subquery.
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppiaIntra]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IdTransazione]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[partitadoppiaIntra]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[partitadoppiaIntra].[IdTransazione]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[partitadoppiaIntra].[IdTransazione]"
        ' This parenthesis closes the NOT EXISTS subquery before the date test is appended. The
        ' date condition therefore filters the outer working rows and is not part of the archive
        ' lookup.
        sql = sql & vbCrLf & " )"
        ' Both conditions must hold. A row is copied only when its key is absent from the archive
        ' and its datatransazione is strictly less than the value MinoreStringaData builds from
        ' DataArchivia. That text is pasted into the statement as it is, so it must already be a
        ' complete SQL expression, quoting included. A row with an unarchived key whose date is
        ' not below that value stays out now and is considered again on a later run.
        sql = sql & vbCrLf & " and [" & Nome_Db & "].[dbo].[partitadoppiaIntra].[datatransazione] < " & ModuliUniversali.MinoreStringaData(DataArchivia)
        Accendi("partitadoppiaIntra")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If



        ' Both lists hold 109 columns, ID through SaldoFin, paired by position. Recount after any
        ' edit. A count mismatch fails the whole statement. Two columns swapped in only one list
        ' keep the count equal and store values in the wrong columns without any error.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProjectManagement]("
        ' The Val-prefixed columns and the unprefixed ones form two parallel groups. Each group
        ' has Precedente variants, twelve numbered Budget/Speso pairs, then Anno, Residuo and
        ' Futuro variants. Keeping this grouping identical in the select list makes a misplaced
        ' entry visible when the two lists are compared.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdProgetto] ,"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValutaOrigine],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [IdTipocontributo],"
        sql = sql & vbCrLf & "   [IdConto] ,"
        sql = sql & vbCrLf & "   [idContatto] ,"
        sql = sql & vbCrLf & "   [idTipoMov] ,"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [ContoReport],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [TipoContributo] ,"
        ' This column name contains a non-ASCII letter, here and in the select list. It reaches
        ' the server unchanged only while the source file keeps an encoding that preserves that
        ' letter. A change of encoding can alter the name and make the whole step fail.
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [IdDonor] ,"
        sql = sql & vbCrLf & "   [ValBudgetPrecedente],"
        sql = sql & vbCrLf & "   [ValSpesoPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetDonorPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetOngPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetOngValPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetPartnersPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetAltriPrecedente],"
        sql = sql & vbCrLf & "   [ValBudget1],"
        sql = sql & vbCrLf & "   [ValSpeso1],"
        sql = sql & vbCrLf & "   [ValBudget2],"
        sql = sql & vbCrLf & "   [ValSpeso2],"
        sql = sql & vbCrLf & "   [ValBudget3],"
        sql = sql & vbCrLf & "   [ValSpeso3],"
        sql = sql & vbCrLf & "   [ValBudget4],"
        sql = sql & vbCrLf & "   [ValSpeso4],"
        sql = sql & vbCrLf & "   [ValBudget5],"
        sql = sql & vbCrLf & "   [ValSpeso5],"
        sql = sql & vbCrLf & "   [ValBudget6],"
        sql = sql & vbCrLf & "   [ValSpeso6],"
        sql = sql & vbCrLf & "   [ValBudget7],"
        sql = sql & vbCrLf & "   [ValSpeso7],"
        sql = sql & vbCrLf & "   [ValBudget8],"
        sql = sql & vbCrLf & "   [ValSpeso8],"
        sql = sql & vbCrLf & "   [ValBudget9],"
        sql = sql & vbCrLf & "   [ValSpeso9],"
        sql = sql & vbCrLf & "   [ValBudget10],"
        sql = sql & vbCrLf & "   [ValSpeso10],"
        sql = sql & vbCrLf & "   [ValBudget11],"
        sql = sql & vbCrLf & "   [ValSpeso11],"
        sql = sql & vbCrLf & "   [ValBudget12],"
        sql = sql & vbCrLf & "   [ValSpeso12],"
        sql = sql & vbCrLf & "   [ValBudgetAnno],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoDonor],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoOng],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoOngVal],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoPartners],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoAltri],"
        sql = sql & vbCrLf & "   [ValSpesoAnno],"
        sql = sql & vbCrLf & "   [ValSpesoResiduo],"
        sql = sql & vbCrLf & "   [ValBudgetFuturo],"
        sql = sql & vbCrLf & "   [ValSpesoFuturo],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoDonor],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoONG],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoONGVal],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoPartners],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoAltri],"
        sql = sql & vbCrLf & "   [BudgetPrecedente],"
        sql = sql & vbCrLf & "   [SpesoPrecedente],"
        sql = sql & vbCrLf & "   [BudgetDonorPrecedente],"
        sql = sql & vbCrLf & "   [BudgetOngPrecedente],"
        sql = sql & vbCrLf & "   [BudgetOngValPrecedente],"
        sql = sql & vbCrLf & "   [BudgetPartnersPrecedente],"
        sql = sql & vbCrLf & "   [BudgetAltriPrecedente],"
        sql = sql & vbCrLf & "   [Budget1],"
        sql = sql & vbCrLf & "   [Speso1],"
        sql = sql & vbCrLf & "   [Budget2],"
        sql = sql & vbCrLf & "   [Speso2],"
        sql = sql & vbCrLf & "   [Budget3],"
        sql = sql & vbCrLf & "   [Speso3],"
        sql = sql & vbCrLf & "   [Budget4],"
        sql = sql & vbCrLf & "   [Speso4],"
        sql = sql & vbCrLf & "   [Budget5],"
        sql = sql & vbCrLf & "   [Speso5],"
        sql = sql & vbCrLf & "   [Budget6],"
        sql = sql & vbCrLf & "   [Speso6],"
        sql = sql & vbCrLf & "   [Budget7],"
        sql = sql & vbCrLf & "   [Speso7],"
        sql = sql & vbCrLf & "   [Budget8],"
        sql = sql & vbCrLf & "   [Speso8],"
        sql = sql & vbCrLf & "   [Budget9],"
        sql = sql & vbCrLf & "   [Speso9],"
        sql = sql & vbCrLf & "   [Budget10],"
        sql = sql & vbCrLf & "   [Speso10],"
        sql = sql & vbCrLf & "   [Budget11],"
        sql = sql & vbCrLf & "   [Speso11],"
        sql = sql & vbCrLf & "   [Budget12],"
        sql = sql & vbCrLf & "   [Speso12],"
        sql = sql & vbCrLf & "   [BudgetAnno],"
        sql = sql & vbCrLf & "   [BudgetAnnoDonor],"
        sql = sql & vbCrLf & "   [BudgetAnnoOng],"
        sql = sql & vbCrLf & "   [BudgetAnnoOngVal],"
        sql = sql & vbCrLf & "   [BudgetAnnoPartners],"
        sql = sql & vbCrLf & "   [BudgetAnnoAltri],"
        sql = sql & vbCrLf & "   [SpesoAnno],"
        sql = sql & vbCrLf & "   [SpesoResiduo],"
        sql = sql & vbCrLf & "   [BudgetFuturo],"
        sql = sql & vbCrLf & "   [SpesoFuturo],"
        sql = sql & vbCrLf & "   [BudgetFuturoDonor],"
        sql = sql & vbCrLf & "   [BudgetFuturoONG],"
        sql = sql & vbCrLf & "   [BudgetFuturoONGVal],"
        sql = sql & vbCrLf & "   [BudgetFuturoPartners],"
        sql = sql & vbCrLf & "   [BudgetFuturoAltri],"
        sql = sql & vbCrLf & "   [FondiDaRicevere],"
        sql = sql & vbCrLf & "   [SaldoFin]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdProgetto] ,"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdValutaOrigine],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [IdTipocontributo],"
        sql = sql & vbCrLf & "   [IdConto] ,"
        sql = sql & vbCrLf & "   [idContatto] ,"
        sql = sql & vbCrLf & "   [idTipoMov] ,"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [ContoReport],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [TipoContributo] ,"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [IdDonor] ,"
        sql = sql & vbCrLf & "   [ValBudgetPrecedente],"
        sql = sql & vbCrLf & "   [ValSpesoPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetDonorPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetOngPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetOngValPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetPartnersPrecedente],"
        sql = sql & vbCrLf & "   [ValBudgetAltriPrecedente],"
        sql = sql & vbCrLf & "   [ValBudget1],"
        sql = sql & vbCrLf & "   [ValSpeso1],"
        sql = sql & vbCrLf & "   [ValBudget2],"
        sql = sql & vbCrLf & "   [ValSpeso2],"
        sql = sql & vbCrLf & "   [ValBudget3],"
        sql = sql & vbCrLf & "   [ValSpeso3],"
        sql = sql & vbCrLf & "   [ValBudget4],"
        sql = sql & vbCrLf & "   [ValSpeso4],"
        sql = sql & vbCrLf & "   [ValBudget5],"
        sql = sql & vbCrLf & "   [ValSpeso5],"
        sql = sql & vbCrLf & "   [ValBudget6],"
        sql = sql & vbCrLf & "   [ValSpeso6],"
        sql = sql & vbCrLf & "   [ValBudget7],"
        sql = sql & vbCrLf & "   [ValSpeso7],"
        sql = sql & vbCrLf & "   [ValBudget8],"
        sql = sql & vbCrLf & "   [ValSpeso8],"
        sql = sql & vbCrLf & "   [ValBudget9],"
        sql = sql & vbCrLf & "   [ValSpeso9],"
        sql = sql & vbCrLf & "   [ValBudget10],"
        sql = sql & vbCrLf & "   [ValSpeso10],"
        sql = sql & vbCrLf & "   [ValBudget11],"
        sql = sql & vbCrLf & "   [ValSpeso11],"
        sql = sql & vbCrLf & "   [ValBudget12],"
        sql = sql & vbCrLf & "   [ValSpeso12],"
        sql = sql & vbCrLf & "   [ValBudgetAnno],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoDonor],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoOng],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoOngVal],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoPartners],"
        sql = sql & vbCrLf & "   [ValBudgetAnnoAltri],"
        sql = sql & vbCrLf & "   [ValSpesoAnno],"
        sql = sql & vbCrLf & "   [ValSpesoResiduo],"
        sql = sql & vbCrLf & "   [ValBudgetFuturo],"
        sql = sql & vbCrLf & "   [ValSpesoFuturo],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoDonor],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoONG],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoONGVal],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoPartners],"
        sql = sql & vbCrLf & "   [ValBudgetFuturoAltri],"
        sql = sql & vbCrLf & "   [BudgetPrecedente],"
        sql = sql & vbCrLf & "   [SpesoPrecedente],"
        sql = sql & vbCrLf & "   [BudgetDonorPrecedente],"
        sql = sql & vbCrLf & "   [BudgetOngPrecedente],"
        sql = sql & vbCrLf & "   [BudgetOngValPrecedente],"
        sql = sql & vbCrLf & "   [BudgetPartnersPrecedente],"
        sql = sql & vbCrLf & "   [BudgetAltriPrecedente],"
        sql = sql & vbCrLf & "   [Budget1],"
        sql = sql & vbCrLf & "   [Speso1],"
        sql = sql & vbCrLf & "   [Budget2],"
        sql = sql & vbCrLf & "   [Speso2],"
        sql = sql & vbCrLf & "   [Budget3],"
        sql = sql & vbCrLf & "   [Speso3],"
        sql = sql & vbCrLf & "   [Budget4],"
        sql = sql & vbCrLf & "   [Speso4],"
        sql = sql & vbCrLf & "   [Budget5],"
        sql = sql & vbCrLf & "   [Speso5],"
        sql = sql & vbCrLf & "   [Budget6],"
        sql = sql & vbCrLf & "   [Speso6],"
        sql = sql & vbCrLf & "   [Budget7],"
        sql = sql & vbCrLf & "   [Speso7],"
        sql = sql & vbCrLf & "   [Budget8],"
        sql = sql & vbCrLf & "   [Speso8],"
        sql = sql & vbCrLf & "   [Budget9],"
        sql = sql & vbCrLf & "   [Speso9],"
        sql = sql & vbCrLf & "   [Budget10],"
        sql = sql & vbCrLf & "   [Speso10],"
        sql = sql & vbCrLf & "   [Budget11],"
        sql = sql & vbCrLf & "   [Speso11],"
        sql = sql & vbCrLf & "   [Budget12],"
        sql = sql & vbCrLf & "   [Speso12],"
        sql = sql & vbCrLf & "   [BudgetAnno],"
        sql = sql & vbCrLf & "   [BudgetAnnoDonor],"
        sql = sql & vbCrLf & "   [BudgetAnnoOng],"
        sql = sql & vbCrLf & "   [BudgetAnnoOngVal],"
        sql = sql & vbCrLf & "   [BudgetAnnoPartners],"
        sql = sql & vbCrLf & "   [BudgetAnnoAltri],"
        sql = sql & vbCrLf & "   [SpesoAnno],"
        sql = sql & vbCrLf & "   [SpesoResiduo],"
        sql = sql & vbCrLf & "   [BudgetFuturo],"
        sql = sql & vbCrLf & "   [SpesoFuturo],"
        sql = sql & vbCrLf & "   [BudgetFuturoDonor],"
        sql = sql & vbCrLf & "   [BudgetFuturoONG],"
        sql = sql & vbCrLf & "   [BudgetFuturoONGVal],"
        sql = sql & vbCrLf & "   [BudgetFuturoPartners],"
        sql = sql & vbCrLf & "   [BudgetFuturoAltri],"
        sql = sql & vbCrLf & "   [FondiDaRicevere],"
        sql = sql & vbCrLf & "   [SaldoFin]"
        ' No DataArchivia condition applies to ProjectManagement. Unlike partitadoppiaIntra, every
        ' row with an unarchived ID is copied, whatever period its figures refer to.
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ProjectManagement]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [ID]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[ProjectManagement]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[ProjectManagement].[ID]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[ProjectManagement].[ID])"
        Accendi("ProjectManagement")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Eleven columns per list, from id to Npassw. Text columns are copied as they are, so each
        ' archive column must be at least as wide as its working counterpart, or a longer value
        ' can make the insert fail.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[link_programma]("
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [NomeAzienda],"
        sql = sql & vbCrLf & "   [Stringa_connessione_sql],"
        sql = sql & vbCrLf & "   [npw_access],"
        sql = sql & vbCrLf & "   [npw_sql],"
        sql = sql & vbCrLf & "   [wzzip],"
        sql = sql & vbCrLf & "   [wzunzip] ,"
        sql = sql & vbCrLf & "   [Nserver] ,"
        sql = sql & vbCrLf & "   [dbname] ,"
        sql = sql & vbCrLf & "   [nRoot] ,"
        sql = sql & vbCrLf & "   [Npassw] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [NomeAzienda],"
        sql = sql & vbCrLf & "   [Stringa_connessione_sql],"
        sql = sql & vbCrLf & "   [npw_access],"
        sql = sql & vbCrLf & "   [npw_sql],"
        sql = sql & vbCrLf & "   [wzzip],"
        sql = sql & vbCrLf & "   [wzunzip] ,"
        sql = sql & vbCrLf & "   [Nserver] ,"
        sql = sql & vbCrLf & "   [dbname] ,"
        sql = sql & vbCrLf & "   [nRoot] ,"
        sql = sql & vbCrLf & "   [Npassw] "
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[link_programma]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [ID]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[link_programma]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[link_programma].[ID]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[link_programma].[ID])"
        Accendi("link_programma")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Eleven columns per list. The existence check below uses IDAutonumber, not
        ' IdNotaDettaglio. IdNotaDettaglio is copied as an ordinary value, so two working rows
        ' sharing it but with different idAutonumber values are both archived.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[NotaDettaglio]("

        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdNota]  ,"
        sql = sql & vbCrLf & "   [PrezzoUnitario],"
        sql = sql & vbCrLf & "   [AliquotaIva] ,"
        sql = sql & vbCrLf & "   [TraIva],"
        sql = sql & vbCrLf & "   [idProgetto],"

        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [QuotaDeduzione]   ,"
        sql = sql & vbCrLf & "   [TassoCambio] ,"
        sql = sql & vbCrLf & "   [IdNotaDettaglio]  "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdNota]  ,"
        sql = sql & vbCrLf & "   [PrezzoUnitario],"
        sql = sql & vbCrLf & "   [AliquotaIva] ,"
        sql = sql & vbCrLf & "   [TraIva],"
        sql = sql & vbCrLf & "   [idProgetto],"

        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [QuotaDeduzione]   ,"
        sql = sql & vbCrLf & "   [TassoCambio] ,"
        sql = sql & vbCrLf & "   [IdNotaDettaglio]  "
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[NotaDettaglio]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IDAutonumber]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[NotaDettaglio]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[NotaDettaglio].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[NotaDettaglio].[IDAutonumber])"

        Accendi("NotaDettaglio")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If


        ' Only two columns. If this step fails, ErrArchivia is set but LottiDettaglio still runs
        ' next. Its rows may then reach the archive without their Lotti rows when no reference is
        ' enforced, or fail in turn when one is.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Lotti]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Lotti]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IDAutonumber]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[Lotti]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[Lotti].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[Lotti].[IDAutonumber])"

        Accendi("Lotti")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' This step runs after Lotti. If the archive enforces a reference from idLotto to Lotti,
        ' the parent rows are therefore already present when these rows arrive.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[LottiDettaglio]("

        ' idLotto is copied as a plain value and is not looked up. It keeps the working database's
        ' Lotti key, which the Lotti step copied unchanged, so the two stay matched in the
        ' archive.
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [idLotto],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [idLotto],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[LottiDettaglio]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IDAutonumber]"
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[LottiDettaglio]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[LottiDettaglio].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[LottiDettaglio].[IDAutonumber])"

        Accendi("LottiDettaglio")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Six columns, keyed on IDMacro, which the existence check writes as Idmacro. Like the
        ' other case differences, these refer to one column only under a case-insensitive
        ' collation.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[macroconticoge]("
        sql = sql & vbCrLf & "   [IDMacro],"
        sql = sql & vbCrLf & "   [Natura] ,"
        sql = sql & vbCrLf & "   [MacroRaggruppamento] ,"
        sql = sql & vbCrLf & "   [ComodoAutonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale],"
        sql = sql & vbCrLf & "   [TipoConto]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDMacro],"
        sql = sql & vbCrLf & "   [Natura] ,"
        sql = sql & vbCrLf & "   [MacroRaggruppamento] ,"
        sql = sql & vbCrLf & "   [ComodoAutonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale],"
        sql = sql & vbCrLf & "   [TipoConto]"
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[macroconticoge]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [Idmacro]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[macroconticoge]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[macroconticoge].[Idmacro]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[macroconticoge].[Idmacro])"
        Accendi("macroconticoge")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If


        ' Same pattern as the other steps. The key is IdAutonumber, and rows already present in
        ' the archive under that key are left as they are.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BustePagaIrpef]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [idbusta],"
        sql = sql & vbCrLf & "   [idConto],"
        sql = sql & vbCrLf & "   [ImportoDare],"
        sql = sql & vbCrLf & "   [ImportoAvere]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [idbusta],"
        sql = sql & vbCrLf & "   [idConto],"
        sql = sql & vbCrLf & "   [ImportoDare],"
        sql = sql & vbCrLf & "   [ImportoAvere]"
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BustePagaIrpef]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [IDAutonumber]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[BustePagaIrpef]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[BustePagaIrpef].[IDAutonumber]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[BustePagaIrpef].[IDAutonumber])"
        Accendi("BustePagaIrpef")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If


        ' The three exchange-rate tables do not share a column set. cambi has ComodoAutoNumber,
        ' CambiDiretti lacks it, and Cambifissi adds IdValutaReport and Dividi. A list copied from
        ' one of these steps into another will not match its target table.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[cambi]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' cambi is read without any date limit, so rate rows of any period are copied as soon as
        ' their ID is new to the archive.
        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[cambi]"
        sql = sql & vbCrLf & " where not exists(select"
        sql = sql & vbCrLf & "   [ID]"

        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[cambi]"
        sql = sql & vbCrLf & " where [" & NomeArchivio & "].[dbo].[cambi].[ID]="
        sql = sql & vbCrLf & " [" & Nome_Db & "].[dbo].[cambi].[ID])"


        Accendi("cambi")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Ten columns per list, with ComodoAutoNumber left out. Both lists end after idSedeLocale
        ' with no trailing comma, because the text from S_Da is appended straight after them.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[CambiDiretti]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"

        ' No FROM clause is written in this step. The statement is completed by the text S_Da
        ' returns for this table and key, appended straight after the last column. That text must
        ' therefore begin with the source clause, or the SELECT has no table to read the columns
        ' from.
        sql = sql & vbCrLf & S_Da("CambiDiretti", "Id")

        ' The full statement for this step is known only after S_Da returns. The text the error
        ' handler shows for this step therefore includes whatever S_Da supplied.
        Accendi("CambiDiretti")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Twelve columns per list. IdValutaReport sits between ComodoAutoNumberSede and
        ' idSedeLocale, and Dividi comes last. The select list must keep those exact positions.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Cambifissi]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [IdValutaReport] ,"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Dividi] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [IdValutaReport] ,"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Dividi] "


        ' The table is passed here as cambiFissi, while the insert targets [Cambifissi]. Both name
        ' one table only under a case-insensitive collation.
        sql = sql & vbCrLf & S_Da("cambiFissi", "Id")
        Accendi("cambiFissi")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Three columns per list. Unlike the two steps before it, the key passed to S_Da here is
        ' IdAutonumber rather than Id, matching the idAutonumber column in the lists.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[NotaDescrizone]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdNota]  ,"
        sql = sql & vbCrLf & "   [descrizione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdNota]  ,"
        sql = sql & vbCrLf & "   [descrizione]"

        ' The key name passed here is the one the existence check for NotaDescrizone is built on.
        ' It must name that table's key column, or already archived rows are not recognised.
        sql = sql & vbCrLf & S_Da("NotaDescrizone", "IdAutonumber")

        Accendi("NotaDescrizone")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Keeps the normal path from falling into the handler. Otherwise a successful run would
        ' still show a message and set ErrArchivia.
        Exit Sub
' Reached only through On Error. Each raised error enters here once, so a run with several failing
' steps shows one message box per failure, and each box must be dismissed before the run
' continues.
errore:
        ' sql is rebuilt from scratch at the start of every step. When the handler runs, it
        ' therefore holds the statement of the step that raised the error, and the message pairs
        ' the error text with that SQL.
        MsgBox(Err.Description & vbCrLf & sql)
        ' The flag is set here as well as after False results. It therefore records both errors
        ' that are raised and statements that report failure through their return value.
        ErrArchivia = True
        ' Resume Next returns to the statement after the one that raised the error. That can be
        ' the rest of the same step, such as Accendi or the execution call, rather than the start
        ' of the next step. It also clears the error, so later steps begin with none pending.
        Resume Next

    End Sub
End Module
