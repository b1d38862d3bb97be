' Archives the working data by building, table after table, one INSERT ... SELECT text in the
' shared variable sql and handing it to F_EseguiSpExportArc. Each block follows the same path:
' assign the target head using NomeArchivio, append the insert columns, the select keyword and the
' same columns again, append the text S_Da returns, optionally call Accendi with the table name,
' then run the statement. The blocks share sql, NomeArchivio and ErrArchivia, and the third block
' from the end also reads DataArchivia through MinoreStringaData. Two commands on working tables,
' the identity column added to dizionario and the delete on valuteloco, sit at fixed points
' because the copies after them depend on their effect. Raised errors all pass through the single
' handler L0, which returns control to the step after the one that failed.
Partial Module EsportaInArchivio1
    ''' <summary>
    ''' Copies each listed table from the working database into the archive database named by
    ''' NomeArchivio, one INSERT ... SELECT per table, in the order written. Each statement runs on
    ''' its own. A failure is recorded and the next table is still attempted. Nothing in this method
    ''' undoes earlier copies, so a run that fails halfway leaves the tables already copied in the
    ''' archive. Only partitadoppiaextra is limited by date; every other table is copied in full.
    ''' Nothing here clears the archive tables before inserting.
    ''' </summary>
    Public Sub EsportaArchivio8()
        ' Any runtime error jumps to L0, which reports it and resumes with the next statement, so
        ' one bad table does not stop the export of the rest.
        On Error GoTo L0

        ' NomeArchivio is pasted inside square brackets, so a name containing a closing bracket
        ' would end the identifier early. Every insert targets the dbo schema of that database.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Progettiproposte_contributi]("
        ' Key values such as idAutoNumber are copied as they are, so ids referred to by other
        ' archived tables keep the same numbers. SQL Server rejects explicit values for an
        ' identity column unless IDENTITY_INSERT is on for that table.
        sql = sql & vbCrLf & "   [idAutoNumber],"
        ' This table has eight columns on each side. Position 1 of the insert list, idAutoNumber,
        ' receives position 1 of the select list, and so on up to position 8, idSedeLocale. If a
        ' ninth name is added to one list only, SQL Server rejects the statement because the two
        ' column counts differ. If a name is swapped for another one only on one side, the
        ' statement may still run and put values in the wrong columns.
        sql = sql & vbCrLf & "   [idProposta],"
        ' The space before the comma is ignored by SQL, so "[Contribuente] ," and
        ' "[Contribuente]," produce the same list. The square brackets make every name a quoted
        ' identifier, so later names with accented letters, such as Città or DescrizioneAttività,
        ' pass as plain column names without further handling.
        sql = sql & vbCrLf & "   [Contribuente] ,"
        sql = sql & vbCrLf & "   [Valore],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ContributoOng],"
        ' ComodoAutoNumberSede comes before idSedeLocale in every table in this method that has
        ' both columns, though not always next to it: gruppicoge puts BExcl, CDir and CFix between
        ' them. The statements work because each select list repeats the order of its own insert
        ' list. No layout is shared between tables.
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        ' This is the last insert column and has no comma, so the next appended piece, the closing
        ' parenthesis with the select keyword, follows a complete list. A comma here would leave
        ' an empty slot before the parenthesis, and the whole statement would fail to parse.
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' INSERT ... SELECT pairs columns by position, not by name. The select list must name the
        ' same columns in the same order as the insert list above it. Adding a column means adding
        ' it to both lists at the same place.
        sql = sql & vbCrLf & ") select"
        ' The names in the select list are resolved against the source table, which is named by
        ' the text S_Da appends. The insert list is resolved against the archive table. A column
        ' that exists only in the archive therefore fails here, and so does a column that exists
        ' only in the working table.
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Contribuente] ,"
        sql = sql & vbCrLf & "   [Valore],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ContributoOng],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        ' Position 8 of the select list, matching idSedeLocale at position 8 of the insert list.
        ' Like the last insert column, it has no comma, so the S_Da text can follow it directly.
        sql = sql & vbCrLf & "   [idSedeLocale]"

        ' The select list above has no FROM clause. The text S_Da returns is appended on a new
        ' line and has to supply the source table and any condition. Because that text follows
        ' directly after the last select column, the last column must carry no trailing comma. The
        ' same pattern, with a different table and key column, repeats for every table below.
        sql = sql & vbCrLf & S_Da("Progettiproposte_contributi", "IdAutonumber")
        ' Accendi takes the same table name that is passed to S_Da. It is called after the
        ' statement text is complete and before it runs. Several tables below have no such call.
        Accendi("Progettiproposte_contributi")
        ' A False result only sets ErrArchivia; no message is shown for it here, unlike a raised
        ' error. This method sets ErrArchivia to True and never back to False, so the caller has
        ' to clear it before the call and read it afterwards.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' sql is assigned with = rather than extended. This discards the previous table's
        ' statement, which the call above has already run. For example, with NomeArchivio set to
        ' Storico this line yields Insert into [Storico].[dbo].[AreeBilanci]( and is the first of
        ' six fixed lines that come before the S_Da text. Each later line starts with a CRLF.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[AreeBilanci]("
        ' This table has only two columns: IdAreaBil pairs with IdAreaBil and Descrizione with
        ' Descrizione. IdAreaBil is also the column given to S_Da. AreaBilProgetti and AreaBilOng
        ' further down each copy an IdAreaBil column of their own. Their values are carried over
        ' unchanged, exactly as these keys are.
        sql = sql & vbCrLf & "   [IdAreaBil],"
        sql = sql & vbCrLf & "   [Descrizione]"

        ' Only the order of the pieces matters. The blank source line before this one adds nothing
        ' to the SQL text, because every piece brings its own vbCrLf.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAreaBil],"
        sql = sql & vbCrLf & "   [Descrizione]"

        ' No Accendi call for this table, unlike most others here; the statement runs straight
        ' after it is built.
        sql = sql & vbCrLf & S_Da("AreeBilanci", "IdAreaBil")
        ' When F_EseguiSpExportArc returns True, nothing is recorded. A table that is copied
        ' successfully leaves ErrArchivia as it was before this line, and it may already be True
        ' because of an earlier table.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' 18 columns on each side, ending with idAutonumber, which is also the column given to
        ' S_Da.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[gruppicoge]("
        ' IDGruppo opens this 18-column list and idAutonumber closes it. The select side must also
        ' end with idAutonumber at position 18, so that the copied key values land in the
        ' archive's idAutonumber column and not in another one.
        sql = sql & vbCrLf & "   [IDGruppo],"
        sql = sql & vbCrLf & "   [IdGruppi] ,"
        sql = sql & vbCrLf & "   [IdSottogruppi] ,"
        sql = sql & vbCrLf & "   [Gruppi] ,"
        sql = sql & vbCrLf & "   [Sottogruppi] ,"
        sql = sql & vbCrLf & "   [Dettagli] ,"
        sql = sql & vbCrLf & "   [IDMacro],"
        ' The extra spaces between the bracket and the comma have no effect. Category, Number and
        ' Number1 are bracketed like all the other names, so they are taken literally as column
        ' names.
        sql = sql & vbCrLf & "   [Category]  ,"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [Number1],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [BExcl],"
        sql = sql & vbCrLf & "   [CDir],"
        sql = sql & vbCrLf & "   [CFix],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        ' Last of the 18 insert columns, with no comma. The same column is given to S_Da as
        ' IdAutonumber, with a capital A. The insert and select lists use the lower-case spelling.
        sql = sql & vbCrLf & "   [idAutonumber]"

        ' This closes the insert list and opens the select list on one line. No column follows the
        ' select keyword here, so the next appended line supplies the first select item, IDGruppo.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDGruppo],"
        sql = sql & vbCrLf & "   [IdGruppi] ,"
        sql = sql & vbCrLf & "   [IdSottogruppi] ,"
        sql = sql & vbCrLf & "   [Gruppi] ,"
        sql = sql & vbCrLf & "   [Sottogruppi] ,"
        sql = sql & vbCrLf & "   [Dettagli] ,"
        sql = sql & vbCrLf & "   [IDMacro],"
        sql = sql & vbCrLf & "   [Category]  ,"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [Number1],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [BExcl],"
        sql = sql & vbCrLf & "   [CDir],"
        sql = sql & vbCrLf & "   [CFix],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        ' Position 18 of the select list, matching idAutonumber at position 18 of the insert list.
        ' Removing it from one side only would leave 17 values for 18 columns, and the statement
        ' would be rejected.
        sql = sql & vbCrLf & "   [idAutonumber]"

        sql = sql & vbCrLf & S_Da("gruppicoge", "IdAutonumber")
        ' Accendi receives the same table name as S_Da just above. Nothing here derives one
        ' literal from the other. A renamed table needs both literals changed, together with the
        ' name in the insert head.
        Accendi("gruppicoge")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' This table has seven columns. It starts with the same pair as the block at the top of
        ' the method, idAutoNumber and idProposta, and ends with the same pair,
        ' ComodoAutoNumberSede and idSedeLocale. Only the middle three columns, IdData,
        ' KindOfReport and Periodo, are specific to this table.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Progettiproposte_datereport]("
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [KindOfReport],"
        sql = sql & vbCrLf & "   [Periodo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' Here the select keyword follows the last insert column with no blank source line in
        ' between. The resulting SQL text is the same as in the blocks that have one.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [KindOfReport],"
        sql = sql & vbCrLf & "   [Periodo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("Progettiproposte_datereport", "IdAutonumber")
        Accendi("Progettiproposte_datereport")
        ' ErrArchivia is set only by these If lines and by the handler. A failure in this table
        ' produces the same single True value as a failure in any other table. The flag therefore
        ' tells the caller that some table failed, but not which one.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Errors raised while adding the column are ignored. This lets the step repeat on a
        ' database where dizionario already has IdAutonumber, since SQL Server refuses a duplicate
        ' column name and a table may hold only one identity column.
        On Error Resume Next
        ' Unlike the inserts, this alters the working table, not the archive. It has to run before
        ' the dizionario copy, which reads IdAutoNumber and passes IdAutonumber to S_Da. If the
        ' column is still missing after this step, that copy fails and is reported through L0 or
        ' the flag.
        EseguiSqlComm("alter table dizionario add IdAutonumber int not null  identity(1,1)")
        ' Restores the shared handler so that later failures are reported again instead of being
        ' skipped.
        On Error GoTo L0

        ' IdAutoNumber is copied as an explicit value along with the translations. The identity
        ' numbering added above to the working table is not regenerated in the archive by this
        ' insert.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[dizionario]("
        ' dizionario has eleven columns. Id is at position 1 and IdAutoNumber at position 10, and
        ' both are copied. Archive rows therefore carry the same Id and the same IdAutoNumber that
        ' the working rows hold after the column has been added above.
        sql = sql & vbCrLf & "   [Id],"
        ' Italiano, Inglese, Francese, Spagnolo and Portoghese fill positions 2 to 6 on both
        ' sides. If two of them are swapped on one side only, the statement still parses when
        ' their types agree, but each text is stored in the other language column for every
        ' archived row.
        sql = sql & vbCrLf & "   [Italiano],"
        sql = sql & vbCrLf & "   [Inglese],"
        sql = sql & vbCrLf & "   [Francese],"
        sql = sql & vbCrLf & "   [Spagnolo],"
        sql = sql & vbCrLf & "   [Portoghese],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [NomeTabella],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        ' budgetitem closes the insert list at position 11 and has no comma. It is written in
        ' lower case here, while gruppicoge lists a column spelled BudgetItem.
        sql = sql & vbCrLf & "   [budgetitem]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Italiano],"
        sql = sql & vbCrLf & "   [Inglese],"
        sql = sql & vbCrLf & "   [Francese],"
        sql = sql & vbCrLf & "   [Spagnolo],"
        sql = sql & vbCrLf & "   [Portoghese],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [NomeTabella],"
        ' Position 10 of the select list. The column is read from the working dizionario, so the
        ' copy depends on the alter step above having produced it or having found it already
        ' there.
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [budgetitem]"
        ' The column name given to S_Da must exist in the working dizionario table, which is why
        ' the alter above runs first.
        sql = sql & vbCrLf & S_Da("dizionario", "IdAutonumber")
        Accendi("dizionario")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[AreaBilProgetti]("
        ' AreaBilProgetti has four columns: the key, Idprogetto, IdAreaBil and CoFin. The last one
        ' is written with a trailing space instead of a comma, and the space does not affect the
        ' SQL.
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [IdAreaBil],"
        sql = sql & vbCrLf & "   [CoFin] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [IdAreaBil],"
        ' The select list ends with CoFin at position 4 and a trailing space, so the S_Da text
        ' starts on the next line right after a complete list.
        sql = sql & vbCrLf & "   [CoFin] "
        sql = sql & vbCrLf & S_Da("AreaBilProgetti", "IdAutonumber")
        Accendi("AreaBilProgetti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' 54 columns: five descriptive ones, then twelve groups of Unita, Prezzo, Budget and
        ' PercLoco numbered 1 to 12, then Idtipo. The select side has to repeat the twelve groups
        ' in the same order.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[BudgetsAttività]("
        ' Positions 1 to 5 hold IdAutonumber, IdConto, IdContatto, Descrizione and UnitaMisura.
        ' Group n then takes positions 5 + 4(n−1) + 1 to 5 + 4n. For example, group 1 takes 6 to 9
        ' and group 12 takes 50 to 53, which leaves position 54 for Idtipo.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [UnitaMisura],"
        ' Within each numbered group the order is Unita, Prezzo, Budget, PercLoco. The select side
        ' repeats that order, so Budget7, at position 5 + 24 + 3 = 32, is read from Budget7 and
        ' not from a neighbouring column.
        sql = sql & vbCrLf & "   [Unita1] ,"
        sql = sql & vbCrLf & "   [Prezzo1] ,"
        sql = sql & vbCrLf & "   [Budget1] ,"
        sql = sql & vbCrLf & "   [PercLoco1]  ,"
        sql = sql & vbCrLf & "   [Unita2] ,"
        sql = sql & vbCrLf & "   [Prezzo2] ,"
        sql = sql & vbCrLf & "   [Budget2] ,"
        sql = sql & vbCrLf & "   [PercLoco2]  ,"
        sql = sql & vbCrLf & "   [Unita3] ,"
        sql = sql & vbCrLf & "   [Prezzo3] ,"
        sql = sql & vbCrLf & "   [Budget3] ,"
        sql = sql & vbCrLf & "   [PercLoco3]  ,"
        sql = sql & vbCrLf & "   [Unita4] ,"
        sql = sql & vbCrLf & "   [Prezzo4] ,"
        sql = sql & vbCrLf & "   [Budget4] ,"
        sql = sql & vbCrLf & "   [PercLoco4]  ,"
        sql = sql & vbCrLf & "   [Unita5] ,"
        sql = sql & vbCrLf & "   [Prezzo5] ,"
        sql = sql & vbCrLf & "   [Budget5] ,"
        sql = sql & vbCrLf & "   [PercLoco5]  ,"
        sql = sql & vbCrLf & "   [Unita6] ,"
        sql = sql & vbCrLf & "   [Prezzo6] ,"
        sql = sql & vbCrLf & "   [Budget6] ,"
        sql = sql & vbCrLf & "   [PercLoco6]  ,"
        sql = sql & vbCrLf & "   [Unita7] ,"
        sql = sql & vbCrLf & "   [Prezzo7] ,"
        sql = sql & vbCrLf & "   [Budget7] ,"
        sql = sql & vbCrLf & "   [PercLoco7]  ,"
        sql = sql & vbCrLf & "   [Unita8] ,"
        sql = sql & vbCrLf & "   [Prezzo8] ,"
        sql = sql & vbCrLf & "   [Budget8] ,"
        sql = sql & vbCrLf & "   [PercLoco8]  ,"
        sql = sql & vbCrLf & "   [Unita9] ,"
        sql = sql & vbCrLf & "   [Prezzo9] ,"
        sql = sql & vbCrLf & "   [Budget9] ,"
        sql = sql & vbCrLf & "   [PercLoco9]  ,"
        sql = sql & vbCrLf & "   [Unita10] ,"
        sql = sql & vbCrLf & "   [Prezzo10] ,"
        sql = sql & vbCrLf & "   [Budget10] ,"
        sql = sql & vbCrLf & "   [PercLoco10]  ,"
        sql = sql & vbCrLf & "   [Unita11] ,"
        sql = sql & vbCrLf & "   [Prezzo11] ,"
        sql = sql & vbCrLf & "   [Budget11] ,"
        sql = sql & vbCrLf & "   [PercLoco11]  ,"
        sql = sql & vbCrLf & "   [Unita12] ,"
        sql = sql & vbCrLf & "   [Prezzo12] ,"
        sql = sql & vbCrLf & "   [Budget12] ,"
        sql = sql & vbCrLf & "   [PercLoco12]  ,"
        ' Idtipo closes the insert list at position 54 and has no comma, unlike the PercLoco lines
        ' before it, which all end in a comma.
        sql = sql & vbCrLf & "   [Idtipo]"
        sql = sql & vbCrLf & ") select"

        ' The select side starts again at position 1 with IdAutonumber. The blank source line
        ' before it adds nothing to the text.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [UnitaMisura],"
        ' Group 1 on the select side covers positions 6 to 9, the same positions as Unita1 to
        ' PercLoco1 in the insert list.
        sql = sql & vbCrLf & "   [Unita1] ,"
        sql = sql & vbCrLf & "   [Prezzo1] ,"
        sql = sql & vbCrLf & "   [Budget1] ,"
        sql = sql & vbCrLf & "   [PercLoco1]  ,"
        sql = sql & vbCrLf & "   [Unita2] ,"
        sql = sql & vbCrLf & "   [Prezzo2] ,"
        sql = sql & vbCrLf & "   [Budget2] ,"
        sql = sql & vbCrLf & "   [PercLoco2]  ,"
        sql = sql & vbCrLf & "   [Unita3] ,"
        sql = sql & vbCrLf & "   [Prezzo3] ,"
        sql = sql & vbCrLf & "   [Budget3] ,"
        sql = sql & vbCrLf & "   [PercLoco3]  ,"
        sql = sql & vbCrLf & "   [Unita4] ,"
        sql = sql & vbCrLf & "   [Prezzo4] ,"
        sql = sql & vbCrLf & "   [Budget4] ,"
        sql = sql & vbCrLf & "   [PercLoco4]  ,"
        sql = sql & vbCrLf & "   [Unita5] ,"
        sql = sql & vbCrLf & "   [Prezzo5] ,"
        sql = sql & vbCrLf & "   [Budget5] ,"
        sql = sql & vbCrLf & "   [PercLoco5]  ,"
        sql = sql & vbCrLf & "   [Unita6] ,"
        sql = sql & vbCrLf & "   [Prezzo6] ,"
        sql = sql & vbCrLf & "   [Budget6] ,"
        sql = sql & vbCrLf & "   [PercLoco6]  ,"
        sql = sql & vbCrLf & "   [Unita7] ,"
        sql = sql & vbCrLf & "   [Prezzo7] ,"
        sql = sql & vbCrLf & "   [Budget7] ,"
        sql = sql & vbCrLf & "   [PercLoco7]  ,"
        sql = sql & vbCrLf & "   [Unita8] ,"
        sql = sql & vbCrLf & "   [Prezzo8] ,"
        sql = sql & vbCrLf & "   [Budget8] ,"
        sql = sql & vbCrLf & "   [PercLoco8]  ,"
        sql = sql & vbCrLf & "   [Unita9] ,"
        sql = sql & vbCrLf & "   [Prezzo9] ,"
        sql = sql & vbCrLf & "   [Budget9] ,"
        sql = sql & vbCrLf & "   [PercLoco9]  ,"
        sql = sql & vbCrLf & "   [Unita10] ,"
        sql = sql & vbCrLf & "   [Prezzo10] ,"
        sql = sql & vbCrLf & "   [Budget10] ,"
        sql = sql & vbCrLf & "   [PercLoco10]  ,"
        sql = sql & vbCrLf & "   [Unita11] ,"
        sql = sql & vbCrLf & "   [Prezzo11] ,"
        sql = sql & vbCrLf & "   [Budget11] ,"
        sql = sql & vbCrLf & "   [PercLoco11]  ,"
        sql = sql & vbCrLf & "   [Unita12] ,"
        sql = sql & vbCrLf & "   [Prezzo12] ,"
        sql = sql & vbCrLf & "   [Budget12] ,"
        sql = sql & vbCrLf & "   [PercLoco12]  ,"
        ' Idtipo at position 54 ends the select list. A comma here would leave a dangling
        ' separator before the S_Da text.
        sql = sql & vbCrLf & "   [Idtipo]"
        sql = sql & vbCrLf & S_Da("BudgetsAttività", "IdAutonumber")
        Accendi("BudgetsAttività")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' This block has the same four columns as ProgettiProposte_Indicatori further down:
        ' idAutonumber, descrizione, comodoautonumbersede and idsedelocale. The names are written
        ' in lower case here, and the brackets keep them as written.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiProposte_FontiVerifica]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [descrizione] ,"
        sql = sql & vbCrLf & "   [comodoautonumbersede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [descrizione] ,"
        sql = sql & vbCrLf & "   [comodoautonumbersede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & S_Da("ProgettiProposte_FontiVerifica", "IdAutonumber")
        Accendi("ProgettiProposte_FontiVerifica")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' S_Da is given IdPeriodo, the first column, rather than an IdAutonumber column.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Dodicesimi]("
        ' Dodicesimi is both this table's name and its third column. Inside [dbo].[Dodicesimi]( it
        ' names the table, and inside the two lists it names the column.
        ' ProgettiProposte_RisultatiAttesi also has a column called Dodicesimi, at position 11.
        sql = sql & vbCrLf & "   [IdPeriodo],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Dodicesimi],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        ' IdPeriodo opens the select list at position 1, the same position it takes in the insert
        ' list, and it is also the column given to S_Da.
        sql = sql & vbCrLf & "   [IdPeriodo],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Dodicesimi],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & S_Da("Dodicesimi", "IdPeriodo")
        Accendi("Dodicesimi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Bank-slip batches are copied in full, whatever their dates. The Mio columns and the
        ' plain ABI, CAB, CCORRENTE and Cin columns are separate and keep their positions on both
        ' sides.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[RibaDistinte]("
        ' This table has 22 columns. MioABI, MioCAB, MioCCORRENTE and Miocin take positions 4 to
        ' 7. ABI, CAB, CCORRENTE and Cin take positions 15 to 18. Swapping the two groups on one
        ' side only would store each group's values in the other group's columns.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [NumeroDistinta],"
        sql = sql & vbCrLf & "   [dataDistinta],"
        sql = sql & vbCrLf & "   [MioABI] ,"
        sql = sql & vbCrLf & "   [MioCAB] ,"
        sql = sql & vbCrLf & "   [MioCCORRENTE],"
        sql = sql & vbCrLf & "   [Miocin],"
        sql = sql & vbCrLf & "   [CodiceSia],"
        sql = sql & vbCrLf & "   [NumeroRiba],"
        ' IdFornitore at position 10 uses the same name as IDFornitore, the key column of risorse,
        ' which is copied later in this run. Both are copied as stored.
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [ImportoRiba],"
        sql = sql & vbCrLf & "   [ABI] ,"
        sql = sql & vbCrLf & "   [CAB] ,"
        sql = sql & vbCrLf & "   [CCORRENTE],"
        sql = sql & vbCrLf & "   [Cin],"
        sql = sql & vbCrLf & "   [Banca],"
        sql = sql & vbCrLf & "   [NFatture],"
        sql = sql & vbCrLf & "   [idBancaSbf],"
        ' NumeroTransazione closes the list at position 22, with a trailing space in place of a
        ' comma.
        sql = sql & vbCrLf & "   [NumeroTransazione] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [NumeroDistinta],"
        sql = sql & vbCrLf & "   [dataDistinta],"
        sql = sql & vbCrLf & "   [MioABI] ,"
        sql = sql & vbCrLf & "   [MioCAB] ,"
        sql = sql & vbCrLf & "   [MioCCORRENTE],"
        sql = sql & vbCrLf & "   [Miocin],"
        sql = sql & vbCrLf & "   [CodiceSia],"
        sql = sql & vbCrLf & "   [NumeroRiba],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [ImportoRiba],"
        sql = sql & vbCrLf & "   [ABI] ,"
        sql = sql & vbCrLf & "   [CAB] ,"
        sql = sql & vbCrLf & "   [CCORRENTE],"
        sql = sql & vbCrLf & "   [Cin],"
        sql = sql & vbCrLf & "   [Banca],"
        sql = sql & vbCrLf & "   [NFatture],"
        sql = sql & vbCrLf & "   [idBancaSbf],"
        sql = sql & vbCrLf & "   [NumeroTransazione] "
        sql = sql & vbCrLf & S_Da("RibaDistinte", "IdAutonumber")
        Accendi("RibaDistinte")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' This table has three columns: idAutonumber, IdConto and IdAreaBil. The IdAreaBil values
        ' are copied unchanged, just as the IdAreaBil keys of AreeBilanci were earlier in this
        ' run.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[AreaBilOng]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdAreaBil]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdAreaBil]"
        sql = sql & vbCrLf & S_Da("AreaBilOng", "IdAutonumber")
        Accendi("AreaBilOng")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The layout is the same as in ProgettiProposte_FontiVerifica. The two blocks differ only
        ' in the table name, which is written three times in each block: in the insert head, in
        ' the S_Da call and in the Accendi call.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiProposte_Indicatori]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [descrizione] ,"
        sql = sql & vbCrLf & "   [comodoautonumbersede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [descrizione] ,"
        sql = sql & vbCrLf & "   [comodoautonumbersede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & S_Da("ProgettiProposte_Indicatori", "IdAutonumber")
        Accendi("ProgettiProposte_Indicatori")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[Progettiproposte_info_amministrative]("
        ' This table has eight columns, from idAutoNumber to idSedeLocale. Montante and
        ' Progressivo, at positions 5 and 6, are copied as stored, so any numbering held in
        ' Progressivo is the same in the archive as in the working table.
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Data],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [Montante],"
        sql = sql & vbCrLf & "   [Progressivo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Data],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [Montante],"
        sql = sql & vbCrLf & "   [Progressivo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("Progettiproposte_info_amministrative", "IdAutonumber")
        Accendi("Progettiproposte_info_amministrative")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[Progettiproposte_personale]("
        ' This table has 16 columns. The date columns DataContratto, DataFunzione, Datastart and
        ' DataFine take positions 7, 9, 14 and 15. None of them limits which rows are copied.
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Qualifica] ,"
        sql = sql & vbCrLf & "   [IdFunzione],"
        sql = sql & vbCrLf & "   [Salario],"
        sql = sql & vbCrLf & "   [DataContratto],"
        sql = sql & vbCrLf & "   [DurataContratto] ,"
        sql = sql & vbCrLf & "   [DataFunzione],"
        ' IdTipoContributo at position 10 has the same name as the column at position 5 of
        ' Progettiproposte_contributi. Each statement copies its own table's column.
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idContatto],"
        sql = sql & vbCrLf & "   [Datastart],"
        sql = sql & vbCrLf & "   [DataFine],"
        ' Anno closes the insert list at position 16 and has no comma.
        sql = sql & vbCrLf & "   [Anno]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Qualifica] ,"
        sql = sql & vbCrLf & "   [IdFunzione],"
        sql = sql & vbCrLf & "   [Salario],"
        sql = sql & vbCrLf & "   [DataContratto],"
        sql = sql & vbCrLf & "   [DurataContratto] ,"
        sql = sql & vbCrLf & "   [DataFunzione],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idContatto],"
        sql = sql & vbCrLf & "   [Datastart],"
        sql = sql & vbCrLf & "   [DataFine],"
        sql = sql & vbCrLf & "   [Anno]"
        sql = sql & vbCrLf & S_Da("Progettiproposte_personale", "IdAutonumber")
        Accendi("Progettiproposte_personale")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiProposte_RisultatiAttesi]("
        ' This table has 30 columns. IdProposta at position 2 and IdPropostaAutoNumber at position
        ' 3 are separate columns whose names share a prefix. Dropping one of them from one side
        ' only shifts every later value by one place.
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [IdPropostaAutoNumber],"
        ' This accented column name has to be spelled exactly as in the table definitions, on both
        ' sides.
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Durata],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [UMisura] ,"
        sql = sql & vbCrLf & "   [IdRecursivo],"
        sql = sql & vbCrLf & "   [Dodicesimi],"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [QuantitaBudget] ,"
        sql = sql & vbCrLf & "   [PrezzoBudget],"
        sql = sql & vbCrLf & "   [APrecedente],"
        sql = sql & vbCrLf & "   [ASuccessiva],"
        sql = sql & vbCrLf & "   [VincPrecedente] ,"
        sql = sql & vbCrLf & "   [VincSuccessiva] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [QuantitaALavoro],"
        sql = sql & vbCrLf & "   [PrezzoALavoro],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        ' Indicatori and FontiVerifica, at positions 28 and 29, are columns of this table. They
        ' are not the tables ProgettiProposte_Indicatori and ProgettiProposte_FontiVerifica copied
        ' earlier. CondizioniEsterne closes the list at position 30.
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [IdPropostaAutoNumber],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Durata],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [UMisura] ,"
        sql = sql & vbCrLf & "   [IdRecursivo],"
        sql = sql & vbCrLf & "   [Dodicesimi],"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [QuantitaBudget] ,"
        sql = sql & vbCrLf & "   [PrezzoBudget],"
        sql = sql & vbCrLf & "   [APrecedente],"
        sql = sql & vbCrLf & "   [ASuccessiva],"
        sql = sql & vbCrLf & "   [VincPrecedente] ,"
        sql = sql & vbCrLf & "   [VincSuccessiva] ,"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [QuantitaALavoro],"
        sql = sql & vbCrLf & "   [PrezzoALavoro],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        ' Position 30 of the select list, with no comma, matching CondizioniEsterne in the insert
        ' list.
        sql = sql & vbCrLf & "   [CondizioniEsterne]"

        sql = sql & vbCrLf & S_Da("ProgettiProposte_RisultatiAttesi", "IdAutonumber")
        Accendi("ProgettiProposte_RisultatiAttesi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[Progettiproposte_teamprogetti]("
        ' This table has eight columns. Quota at position 3 and IdCapofila at position 6 are
        ' copied as stored. IdRuolo at position 5 has the same name as the key column of ruoloong,
        ' which is copied later in this run.
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Quota],"
        sql = sql & vbCrLf & "   [NomeConsorziato] ,"
        sql = sql & vbCrLf & "   [IdRuolo],"
        sql = sql & vbCrLf & "   [IdCapofila] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Quota],"
        sql = sql & vbCrLf & "   [NomeConsorziato] ,"
        sql = sql & vbCrLf & "   [IdRuolo],"
        sql = sql & vbCrLf & "   [IdCapofila] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("Progettiproposte_teamprogetti", "IdAutonumber")
        Accendi("Progettiproposte_teamprogetti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' S_Da is given Idfunzione, written with a different case from IdFunzione in the lists.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[funzione]("
        ' This table has five columns. ComodoAutoNumber at position 3 and ComodoAutoNumberSede at
        ' position 4 are separate columns whose names differ only in the suffix.
        sql = sql & vbCrLf & "   [IdFunzione],"
        sql = sql & vbCrLf & "   [DescrizioneFunzione] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdFunzione],"
        sql = sql & vbCrLf & "   [DescrizioneFunzione] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("funzione", "Idfunzione")
        Accendi("funzione")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[progettiServizi]("
        ' This table has five columns, keyed by a column named Id rather than IdAutonumber. Id is
        ' also the name passed to S_Da below.
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [IdNatura],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [IdNatura],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("progettiServizi", "Id")
        Accendi("progettiServizi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ContiBadge]("
        ' This table has three columns, idAutonumber, achi and idConto, in the same order on both
        ' sides.
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [achi],"
        sql = sql & vbCrLf & "   [idConto]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [achi],"
        sql = sql & vbCrLf & "   [idConto]"
        sql = sql & vbCrLf & S_Da("ContiBadge", "IdAutonumber")
        Accendi("ContiBadge")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProventiForfait]("
        ' This table has nine columns. percentuale at position 5 sits between IdConto and
        ' Descrizione. ProventiPartners below has no such column, so the two lists cannot be
        ' interchanged without checking every position again.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [idData],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [percentuale],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Importo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [idData],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [percentuale],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Importo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"

        sql = sql & vbCrLf & S_Da("ProventiForfait", "IdAutonumber")
        Accendi("ProventiForfait")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProventiPartners]("
        ' This table has 11 columns. The first four match ProventiForfait. Descrizione and Importo
        ' then move up one place, to 5 and 6, because percentuale is absent. IdTipoContributo,
        ' idSede and idValuta are added at 7, 10 and 11.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [idData],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Importo],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [idSede],"
        sql = sql & vbCrLf & "   [idValuta]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [idData],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Importo],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [idSede],"
        sql = sql & vbCrLf & "   [idValuta]"

        sql = sql & vbCrLf & S_Da("ProventiPartners", "IdAutonumber")

        Accendi("ProventiPartners")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The TabellaContiUtili tables each have their own column set and order. This one adds
        ' Tasso and IdPagamento, so the lists cannot be shared between them.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[bustetabellacontiutili]("
        ' This table has nine columns. The first seven, ID to IDConto1, follow the same order as
        ' tabellacontiutili, and Tasso and IdPagamento take positions 8 and 9.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdPagamento]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdPagamento]"

        sql = sql & vbCrLf & S_Da("bustetabellacontiutili", "Id")
        ' As for AreeBilanci, no Accendi call precedes this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProventiRicavi]("
        ' This table has 12 columns. The first nine are the same, in the same order, as in
        ' ProventiPartners. IdRisorsa, IdAutonumberOrigine and tabellaorigine follow.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [idData],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Importo],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        ' IdAutonumberOrigine at position 11 is a separate column from the key IdAutonumber at
        ' position 1. Only the key is passed to S_Da.
        sql = sql & vbCrLf & "   [IdAutonumberOrigine],"
        sql = sql & vbCrLf & "   [tabellaorigine] "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [idData],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Importo],"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [IdAutonumberOrigine],"
        sql = sql & vbCrLf & "   [tabellaorigine] "

        sql = sql & vbCrLf & S_Da("ProventiRicavi", "IdAutonumber")

        Accendi("ProventiRicavi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[tipoanagrafica]("
        ' This table has six columns. IDConto is at position 3, and idconto1 closes the list at
        ' position 6 with no comma.
        sql = sql & vbCrLf & "   [IdTipoAnagrafica],"
        sql = sql & vbCrLf & "   [TipoAnagrafe] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idconto1]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdTipoAnagrafica],"
        sql = sql & vbCrLf & "   [TipoAnagrafe] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idconto1]"

        sql = sql & vbCrLf & S_Da("tipoanagrafica", "IdTipoAnagrafica")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Unpaid bank slips are copied in full, with no date limit; 21 columns on each side.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[RibaInsolute]("
        ' This table has 21 columns. NRrate at position 6 and RataNr at position 7 are adjacent
        ' columns with similar names. Swapping them on one side would still parse if their types
        ' agree, and would silently exchange the two values in every archived row.
        sql = sql & vbCrLf & "   [IDautonumber],"
        sql = sql & vbCrLf & "   [IdScadenziario],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr] ,"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [DataPresentazione],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [Spese] ,"
        sql = sql & vbCrLf & "   [Interessi] ,"
        sql = sql & vbCrLf & "   [ImportoPagamento] ,"
        sql = sql & vbCrLf & "   [IDBanca],"
        ' Abi and Cab, at positions 15 and 16, are spelled in mixed case here. RibaDistinte and
        ' contatti spell them ABI and CAB. Each list uses its own spelling on both sides.
        sql = sql & vbCrLf & "   [Abi],"
        sql = sql & vbCrLf & "   [Cab],"
        sql = sql & vbCrLf & "   [idTransazione] ,"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [Presentata],"
        sql = sql & vbCrLf & "   [Note] ,"
        sql = sql & vbCrLf & "   [NumeroRiba]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDautonumber],"
        sql = sql & vbCrLf & "   [IdScadenziario],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [NumeroFattura],"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr] ,"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [DataPresentazione],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [Spese] ,"
        sql = sql & vbCrLf & "   [Interessi] ,"
        sql = sql & vbCrLf & "   [ImportoPagamento] ,"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Abi],"
        sql = sql & vbCrLf & "   [Cab],"
        sql = sql & vbCrLf & "   [idTransazione] ,"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [Presentata],"
        sql = sql & vbCrLf & "   [Note] ,"
        sql = sql & vbCrLf & "   [NumeroRiba]"

        sql = sql & vbCrLf & S_Da("RibaInsolute", "IdAutonumber")
        Accendi("RibaInsolute")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[tipocontatto]("
        ' This table has four columns. IDTipoContatto is first and is also the name given to S_Da,
        ' in the same capitals.
        sql = sql & vbCrLf & "   [IDTipoContatto],"
        sql = sql & vbCrLf & "   [TipoContatto] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDTipoContatto],"
        sql = sql & vbCrLf & "   [TipoContatto] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("tipocontatto", "IDTipoContatto")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Exchange rates for every period are copied, not only those before the cut-off date.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[CambiInfoEuro]("
        ' This table has five columns, from idAutoNumber to Tasso. IsoValuta at position 2 is also
        ' a column of CambiUic and stati, and each of those tables is copied by its own statement.
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [IsoValuta] ,"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [IsoValuta] ,"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso]"
        sql = sql & vbCrLf & S_Da("CambiInfoEuro", "IdAutonumber")
        Accendi("CambiInfoEuro")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[tabellacontiutili]("
        ' This table has seven columns. The same order, with Description second, is used by
        ' TabellaContiUtiliFatture below. TabellaContiUtiliContributi and
        ' TabellaContiUtiliTransfersHq move Description to position 6.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IDConto1]"

        sql = sql & vbCrLf & S_Da("tabellacontiutili", "Id")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' 26 columns on each side. The budget and actual figures are copied as stored, with
        ' nothing recalculated here.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProjectFlussi]("
        ' Positions 1 to 14 hold ids, Data and labels, with Città at 14. Positions 15 to 26 hold
        ' twelve figures as six Entrate and Uscite pairs: ValBudget, Val, Budget,
        ' BudgetValorizzati, the plain pair and Valorizzati. In each pair, Entrate comes before
        ' Uscite.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdProgetto] ,"
        sql = sql & vbCrLf & "   [IdSede] ,"
        sql = sql & vbCrLf & "   [IdValutaOrigine] ,"
        sql = sql & vbCrLf & "   [IdValuta] ,"
        sql = sql & vbCrLf & "   [IdTipocontributo] ,"
        sql = sql & vbCrLf & "   [IdConto] ,"
        sql = sql & vbCrLf & "   [idTipoMov] ,"
        sql = sql & vbCrLf & "   [Data],"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [ContoReport],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [TipoContributo] ,"
        sql = sql & vbCrLf & "   [Città] ,"
        ' ValBudgetEntrate starts the figures at position 15. Putting an Uscite column before its
        ' Entrate partner on one side only would swap those two amounts in every archived row.
        sql = sql & vbCrLf & "   [ValBudgetEntrate],"
        sql = sql & vbCrLf & "   [ValBudgetUscite],"
        sql = sql & vbCrLf & "   [ValEntrate],"
        sql = sql & vbCrLf & "   [ValUscite],"
        sql = sql & vbCrLf & "   [BudgetEntrate],"
        sql = sql & vbCrLf & "   [BudgetUscite],"
        sql = sql & vbCrLf & "   [BudgetEntrateValorizzati],"
        sql = sql & vbCrLf & "   [BudgetUsciteValorizzati],"
        sql = sql & vbCrLf & "   [Entrate],"
        sql = sql & vbCrLf & "   [Uscite],"
        sql = sql & vbCrLf & "   [EntrateValorizzati],"
        sql = sql & vbCrLf & "   [UsciteValorizzati]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdProgetto] ,"
        sql = sql & vbCrLf & "   [IdSede] ,"
        sql = sql & vbCrLf & "   [IdValutaOrigine] ,"
        sql = sql & vbCrLf & "   [IdValuta] ,"
        sql = sql & vbCrLf & "   [IdTipocontributo] ,"
        sql = sql & vbCrLf & "   [IdConto] ,"
        sql = sql & vbCrLf & "   [idTipoMov] ,"
        sql = sql & vbCrLf & "   [Data],"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [ContoReport],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [TipoContributo] ,"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [ValBudgetEntrate],"
        sql = sql & vbCrLf & "   [ValBudgetUscite],"
        sql = sql & vbCrLf & "   [ValEntrate],"
        sql = sql & vbCrLf & "   [ValUscite],"
        sql = sql & vbCrLf & "   [BudgetEntrate],"
        sql = sql & vbCrLf & "   [BudgetUscite],"
        sql = sql & vbCrLf & "   [BudgetEntrateValorizzati],"
        sql = sql & vbCrLf & "   [BudgetUsciteValorizzati],"
        sql = sql & vbCrLf & "   [Entrate],"
        sql = sql & vbCrLf & "   [Uscite],"
        sql = sql & vbCrLf & "   [EntrateValorizzati],"
        sql = sql & vbCrLf & "   [UsciteValorizzati]"

        sql = sql & vbCrLf & S_Da("ProjectFlussi", "Id")
        Accendi("ProjectFlussi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Exchange rates per project and office are copied in full; 11 columns on each side.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[CambiUic]("
        ' This table has 11 columns. TassoCalcolato at position 9 is read from the stored column
        ' just like Tasso at position 5, so no rate is worked out during the copy.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IsoValuta] ,"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso] ,"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IsoValuta] ,"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso] ,"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & S_Da("CambiUic", "IdAutonumber")
        Accendi("CambiUic")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' IDConto comes before Description here, unlike tabellacontiutili. This works because both
        ' sides of this statement follow the same order.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[TabellaContiUtiliContributi]("
        ' This table has seven columns. The lower-case id at position 1 is the column passed to
        ' S_Da as Id.
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto1]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto1]"

        sql = sql & vbCrLf & S_Da("TabellaContiUtiliContributi", "Id")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[TabellaContiUtiliFatture]("
        ' This block uses the same seven columns, in the same order, as tabellacontiutili. Only
        ' the last name is written differently, idconto1 in lower case.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idconto1]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idconto1]"

        sql = sql & vbCrLf & S_Da("TabellaContiUtiliFatture", "Id")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiSedi]("
        ' This table has three columns, the same shape as ContattiSedi further down, with
        ' idProgetto in the place of idContatto.
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [idProgetto],"
        sql = sql & vbCrLf & "   [idSede]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [idProgetto],"
        sql = sql & vbCrLf & "   [idSede]"
        sql = sql & vbCrLf & S_Da("ProgettiSedi", "IdAutonumber")
        Accendi("ProgettiSedi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[TabellaContiUtiliTransfersHq]("
        ' The column order is the same as in TabellaContiUtiliContributi: id, IDConto, IdProgetto,
        ' ComodoAutoNumberSede, idSedeLocale, Description and IDConto1.
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto1]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [IDConto1]"

        sql = sql & vbCrLf & S_Da("TabellaContiUtiliTransfersHq", "Id")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[TabellaUilityConti]("
        ' This table has three columns. The table name is spelled TabellaUilityConti here and in
        ' the S_Da call, and the archive must contain a table with that exact spelling.
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [Lunghezza],"
        sql = sql & vbCrLf & "   [Descrizione] "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [Lunghezza],"
        sql = sql & vbCrLf & "   [Descrizione] "

        sql = sql & vbCrLf & S_Da("TabellaUilityConti", "Id")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[IvaSezionaliSigle]("
        ' This table has three columns. Sigla closes both lists with a trailing space instead of a
        ' comma.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdSezionale],"
        sql = sql & vbCrLf & "   [Sigla] "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdSezionale],"
        sql = sql & vbCrLf & "   [Sigla] "

        sql = sql & vbCrLf & S_Da("IvaSezionaliSigle", "IdAutonumber")
        Accendi("IvaSezionaliSigle")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[risorse]("
        ' This table has four columns, keyed by IDFornitore, which is also the name given to S_Da.
        sql = sql & vbCrLf & "   [IDFornitore],"
        sql = sql & vbCrLf & "   [NomeFornitore],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDFornitore],"
        sql = sql & vbCrLf & "   [NomeFornitore],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("risorse", "IDFornitore")
        Accendi("risorse")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ruoloong]("
        ' This table has five columns. The IdRuolo values are copied unchanged, just like the
        ' IdRuolo column of Progettiproposte_teamprogetti earlier.
        sql = sql & vbCrLf & "   [IdRuolo],"
        sql = sql & vbCrLf & "   [Ruolo] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdRuolo],"
        sql = sql & vbCrLf & "   [Ruolo] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("ruoloong", "IdRuolo")
        Accendi("ruoloong")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' S_Da is given IdTabella, the first column.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ElencoFiles]("
        ' This table has five columns, from IdTabella to Numero. ElencoFilesScadenze below repeats
        ' all five in this order before adding Cosa.
        sql = sql & vbCrLf & "   [IdTabella],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Fatto] ,"
        sql = sql & vbCrLf & "   [Numero]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdTabella],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Fatto] ,"
        sql = sql & vbCrLf & "   [Numero]"

        sql = sql & vbCrLf & S_Da("ElencoFiles", "IdTabella")
        Accendi("ElencoFiles")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Same columns as ElencoFiles plus Cosa, which closes both lists.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ElencoFilesScadenze]("
        sql = sql & vbCrLf & "   [IdTabella],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Fatto] ,"
        sql = sql & vbCrLf & "   [Numero],"
        sql = sql & vbCrLf & "   [Cosa] "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdTabella],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Fatto] ,"
        sql = sql & vbCrLf & "   [Numero],"
        sql = sql & vbCrLf & "   [Cosa] "

        sql = sql & vbCrLf & S_Da("ElencoFilesScadenze", "IdTabella")
        Accendi("ElencoFilesScadenze")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Collection schedules are copied in full, with no date limit.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ScadenzeIncassi]("
        ' This table has eight columns, keyed by ID and passed to S_Da as Id. Pagato closes the
        ' list with a trailing space.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [IdTipo],"
        sql = sql & vbCrLf & "   [Pagato] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [IdTipo],"
        sql = sql & vbCrLf & "   [Pagato] "

        sql = sql & vbCrLf & S_Da("ScadenzeIncassi", "Id")
        Accendi("ScadenzeIncassi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' 45 columns, including personal and bank data such as Codicefiscale, PartitaIva, ABI,
        ' CAB, CCORRENTE, Iban and Bic. All of them are copied verbatim into the archive.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[contatti]("
        ' This table has 45 columns. IdAutoNumber at position 1 and IdContatto at position 32 are
        ' two different columns, and S_Da is given the first of them.
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [NomeSocietà] ,"
        sql = sql & vbCrLf & "   [Indirizzo],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [ChiamatoDa] ,"
        sql = sql & vbCrLf & "   [Note],"
        ' Settore1, Settore2 and Settore3 are consecutive at positions 13 to 15 on both sides.
        sql = sql & vbCrLf & "   [Settore1] ,"
        sql = sql & vbCrLf & "   [Settore2] ,"
        sql = sql & vbCrLf & "   [Settore3] ,"
        sql = sql & vbCrLf & "   [IdTipoAnagrafica],"
        sql = sql & vbCrLf & "   [Natoa] ,"
        sql = sql & vbCrLf & "   [ProvinciaNascita],"
        sql = sql & vbCrLf & "   [Il],"
        sql = sql & vbCrLf & "   [Codicefiscale] ,"
        sql = sql & vbCrLf & "   [PartitaIva] ,"
        ' ABI, CAB and CCORRENTE take positions 22 to 24. cin is at position 37, with twelve other
        ' columns in between. The select side keeps the same gap.
        sql = sql & vbCrLf & "   [ABI],"
        sql = sql & vbCrLf & "   [CAB],"
        sql = sql & vbCrLf & "   [CCORRENTE],"
        sql = sql & vbCrLf & "   [ImpHConsulente],"
        sql = sql & vbCrLf & "   [ImportoMensile],"
        sql = sql & vbCrLf & "   [ProvvigioniPM],"
        sql = sql & vbCrLf & "   [ProvvigioniADV],"
        sql = sql & vbCrLf & "   [DataInContr],"
        sql = sql & vbCrLf & "   [DataScaContr],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idpagamento],"
        sql = sql & vbCrLf & "   [IdGruppo],"
        sql = sql & vbCrLf & "   [cin] ,"
        sql = sql & vbCrLf & "   [Iban] ,"
        sql = sql & vbCrLf & "   [Bic] ,"
        sql = sql & vbCrLf & "   [Banca] ,"
        sql = sql & vbCrLf & "   [Intestatario] ,"
        sql = sql & vbCrLf & "   [Mnemo] ,"
        sql = sql & vbCrLf & "   [Sesso] ,"
        ' Badge at position 44 has the same name as a column of partitadoppiaextra, where it is at
        ' position 39. Each statement copies only its own table's column.
        sql = sql & vbCrLf & "   [Badge],"
        sql = sql & vbCrLf & "   [Sito]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [NomeSocietà] ,"
        sql = sql & vbCrLf & "   [Indirizzo],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [ChiamatoDa] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [Settore1] ,"
        sql = sql & vbCrLf & "   [Settore2] ,"
        sql = sql & vbCrLf & "   [Settore3] ,"
        sql = sql & vbCrLf & "   [IdTipoAnagrafica],"
        sql = sql & vbCrLf & "   [Natoa] ,"
        sql = sql & vbCrLf & "   [ProvinciaNascita],"
        sql = sql & vbCrLf & "   [Il],"
        sql = sql & vbCrLf & "   [Codicefiscale] ,"
        sql = sql & vbCrLf & "   [PartitaIva] ,"
        sql = sql & vbCrLf & "   [ABI],"
        sql = sql & vbCrLf & "   [CAB],"
        sql = sql & vbCrLf & "   [CCORRENTE],"
        sql = sql & vbCrLf & "   [ImpHConsulente],"
        sql = sql & vbCrLf & "   [ImportoMensile],"
        sql = sql & vbCrLf & "   [ProvvigioniPM],"
        sql = sql & vbCrLf & "   [ProvvigioniADV],"
        sql = sql & vbCrLf & "   [DataInContr],"
        sql = sql & vbCrLf & "   [DataScaContr],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idpagamento],"
        sql = sql & vbCrLf & "   [IdGruppo],"
        sql = sql & vbCrLf & "   [cin] ,"
        sql = sql & vbCrLf & "   [Iban] ,"
        sql = sql & vbCrLf & "   [Bic] ,"
        sql = sql & vbCrLf & "   [Banca] ,"
        sql = sql & vbCrLf & "   [Intestatario] ,"
        sql = sql & vbCrLf & "   [Mnemo] ,"
        sql = sql & vbCrLf & "   [Sesso] ,"
        sql = sql & vbCrLf & "   [Badge],"
        sql = sql & vbCrLf & "   [Sito]"

        sql = sql & vbCrLf & S_Da("contatti", "IdAutonumber")

        Accendi("contatti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Report list copied in full, including the Visibile setting.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[elencoreports]("
        ' This table has seven columns. Visibile closes both lists with trailing spaces and no
        ' comma.
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [Modulo] ,"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Nome],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [NomeForm],"
        sql = sql & vbCrLf & "   [Visibile]  "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [Modulo] ,"
        sql = sql & vbCrLf & "   [Tipo] ,"
        sql = sql & vbCrLf & "   [Nome],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [NomeForm],"
        sql = sql & vbCrLf & "   [Visibile]  "

        sql = sql & vbCrLf & S_Da("elencoreports", "IdAutonumber")
        Accendi("elencoreports")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' 14 columns on each side, ending with idDataInvio. S_Da is given IdSede.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[elencosedi]("
        ' Positions 1 to 10, IdSede to Note, are the same ten columns in the same order as in
        ' ElencoSediDipendenze, sede and sedecentrale. Only what follows Note differs between
        ' these tables.
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"
        ' ComodoAutoNumber at position 11 appears in this list but not in the other three lists
        ' that share the ten columns above.
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idDataInvio]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idDataInvio]"

        sql = sql & vbCrLf & S_Da("elencosedi", "IdSede")
        Accendi("elencosedi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Same address columns as elencosedi but without ComodoAutoNumber. It adds idDipendenze
        ' and IdDipendenza, two separate columns that differ in their last letter.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ElencoSediDipendenze]("
        ' This table has 15 columns: the ten shared columns, then ComodoAutoNumberSede,
        ' idSedeLocale and idDataInvio at positions 11 to 13, and the two Dipendenz columns at 14
        ' and 15.
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idDataInvio],"
        sql = sql & vbCrLf & "   [idDipendenze],"
        sql = sql & vbCrLf & "   [IdDipendenza]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idDataInvio],"
        sql = sql & vbCrLf & "   [idDipendenze],"
        sql = sql & vbCrLf & "   [IdDipendenza]"

        ' S_Da is given IdDipendenze here, not IdSede, which is the first column of the list.
        sql = sql & vbCrLf & S_Da("ElencoSediDipendenze", "IdDipendenze")
        Accendi("ElencoSediDipendenze")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' This table has 13 columns: the ten shared address columns followed by
        ' ComodoAutoNumberSede, idSedeLocale and idDataInvio. The list is the same as in
        ' elencosedi without ComodoAutoNumber.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[sede]("
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idDataInvio]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idDataInvio]"

        sql = sql & vbCrLf & S_Da("sede", "IdSede")

        ' No Accendi call before this copy, unlike elencosedi and ElencoSediDipendenze above.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' User-access table. The stored password column PaswUtente is copied exactly as it is held
        ' in the working table. There are 28 columns: idAutoNumber, NomeUtente, PaswUtente and
        ' Administrator, eleven A_ permission flags, Disabilita, then six access dates and six
        ' access times.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[AbilitazioneAccessi]("
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [NomeUtente]  ,"
        sql = sql & vbCrLf & "   [PaswUtente],"
        sql = sql & vbCrLf & "   [Administrator] ,"
        ' The eleven A_ flags take positions 5 to 15 and Disabilita takes position 16. Each flag
        ' reaches the column of the same name only because both sides list them in this same
        ' order.
        sql = sql & vbCrLf & "   [A_Inserisci] ,"
        sql = sql & vbCrLf & "   [A_Cancella] ,"
        sql = sql & vbCrLf & "   [A_Iva] ,"
        sql = sql & vbCrLf & "   [A_Bilancio] ,"
        sql = sql & vbCrLf & "   [A_DataBilancio] ,"
        sql = sql & vbCrLf & "   [A_Personale] ,"
        sql = sql & vbCrLf & "   [A_ArchivioStoria] ,"
        sql = sql & vbCrLf & "   [A_PFinanza] ,"
        sql = sql & vbCrLf & "   [A_Synchro] ,"
        sql = sql & vbCrLf & "   [A_EmettiPagamenti] ,"
        sql = sql & vbCrLf & "   [A_Progetta] ,"
        sql = sql & vbCrLf & "   [Disabilita] ,"
        ' Access dates and times are listed from 6 down to 1 on both sides, so positions still
        ' pair 6 with 6. Reordering only one side would shift the access history between slots.
        sql = sql & vbCrLf & "   [DataUltimoAccesso6],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso5],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso4],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso3],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso2],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso1],"
        ' TempoAccesso6 is at position 23 and TempoAccesso1 at position 28, just as
        ' DataUltimoAccesso6 is at 17 and DataUltimoAccesso1 at 22. Each access date stays six
        ' places ahead of its time on both sides.
        sql = sql & vbCrLf & "   [TempoAccesso6],"
        sql = sql & vbCrLf & "   [TempoAccesso5],"
        sql = sql & vbCrLf & "   [TempoAccesso4],"
        sql = sql & vbCrLf & "   [TempoAccesso3],"
        sql = sql & vbCrLf & "   [TempoAccesso2],"
        sql = sql & vbCrLf & "   [TempoAccesso1]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [NomeUtente]  ,"
        sql = sql & vbCrLf & "   [PaswUtente],"
        sql = sql & vbCrLf & "   [Administrator] ,"
        sql = sql & vbCrLf & "   [A_Inserisci] ,"
        sql = sql & vbCrLf & "   [A_Cancella] ,"
        sql = sql & vbCrLf & "   [A_Iva] ,"
        sql = sql & vbCrLf & "   [A_Bilancio] ,"
        sql = sql & vbCrLf & "   [A_DataBilancio] ,"
        sql = sql & vbCrLf & "   [A_Personale] ,"
        sql = sql & vbCrLf & "   [A_ArchivioStoria] ,"
        sql = sql & vbCrLf & "   [A_PFinanza] ,"
        sql = sql & vbCrLf & "   [A_Synchro] ,"
        sql = sql & vbCrLf & "   [A_EmettiPagamenti] ,"
        sql = sql & vbCrLf & "   [A_Progetta] ,"
        sql = sql & vbCrLf & "   [Disabilita] ,"
        sql = sql & vbCrLf & "   [DataUltimoAccesso6],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso5],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso4],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso3],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso2],"
        sql = sql & vbCrLf & "   [DataUltimoAccesso1],"
        sql = sql & vbCrLf & "   [TempoAccesso6],"
        sql = sql & vbCrLf & "   [TempoAccesso5],"
        sql = sql & vbCrLf & "   [TempoAccesso4],"
        sql = sql & vbCrLf & "   [TempoAccesso3],"
        sql = sql & vbCrLf & "   [TempoAccesso2],"
        sql = sql & vbCrLf & "   [TempoAccesso1]"

        sql = sql & vbCrLf & S_Da("AbilitazioneAccessi", "IdAutonumber")
        Accendi("AbilitazioneAccessi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ContattiSedi]("
        ' This table has three columns, in the same order as ProgettiSedi, with idContatto in the
        ' place of idProgetto.
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [idContatto],"
        sql = sql & vbCrLf & "   [idSede]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [idContatto],"
        sql = sql & vbCrLf & "   [idSede]"

        sql = sql & vbCrLf & S_Da("ContattiSedi", "IdAutonumber")
        Accendi("ContattiSedi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Same address columns as sede but without idDataInvio; 12 columns on each side.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[sedecentrale]("
        ' S_Da is given Idsede, with a lower-case s, for the IdSede column at position 1.
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [Indirizzo] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("sedecentrale", "Idsede")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Deletes rows from the working valuteloco table itself, not from the archive. It runs
        ' before the copy below, so rows with a null IdAutoNumber never reach the archive and are
        ' also gone from the working table. If this raises an error, L0 reports it and the copy
        ' still runs.
        EseguiSqlComm("delete from valuteloco where idautonumber is null")

        ' Copied only after the null-IdAutoNumber rows above have been removed, so every archived
        ' row carries a value in IdAutoNumber.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[valuteLoco]("
        ' This table has seven columns. Id at position 1, IdOld at 2 and IdAutoNumber at 5 are
        ' distinct columns. Only IdAutoNumber was cleared of nulls by the delete above, and it is
        ' the one given to S_Da.
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [IdOld],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [IdOld],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("valuteLoco", "IdAutonumber")
        Accendi("valuteLoco")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ElencoTabelleInstallazione]("
        ' This table has two columns, IDAutonumber and NomeTabella, with the key spelled in a
        ' mixed case that differs from the IdAutonumber passed to S_Da.
        sql = sql & vbCrLf & "   [IDAutonumber],"
        sql = sql & vbCrLf & "   [NomeTabella]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDAutonumber],"
        sql = sql & vbCrLf & "   [NomeTabella]"
        sql = sql & vbCrLf & S_Da("ElencoTabelleInstallazione", "IdAutonumber")
        Accendi("ElencoTabelleInstallazione")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Settore is the first column and idAutoNumber the third. The insert order does not depend
        ' on which column S_Da is given.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[settore]("
        ' This table has five columns. ComodoAutoNumber at position 2 and ComodoAutoNumberSede at
        ' position 4 have idAutoNumber between them.
        sql = sql & vbCrLf & "   [Settore] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Settore] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' S_Da is given IdAutonumber, which is not the first column of this list.
        sql = sql & vbCrLf & S_Da("settore", "IdAutonumber")
        Accendi("settore")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[settori]("
        ' This table has five columns, keyed by idSettore. sottosettori below also carries
        ' IdSettore, at position 2 of its list.
        sql = sql & vbCrLf & "   [idSettore],"
        sql = sql & vbCrLf & "   [Tipo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idSettore],"
        sql = sql & vbCrLf & "   [Tipo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("settori", "idSettore")
        Accendi("settori")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Copied in full, with no date limit, although its rows refer to idTransazione. The dated
        ' copy of partitadoppiaextra below therefore does not decide which of these rows reach the
        ' archive.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[partitadoppiaMae]("
        ' This table has five columns. idTransazione at position 2 has the same name as the key of
        ' partitadoppiaextra, and the values are copied unchanged.
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [residuoimpegnato] ,"
        sql = sql & vbCrLf & "   [ComodoautonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [residuoimpegnato] ,"
        sql = sql & vbCrLf & "   [ComodoautonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale]"
        sql = sql & vbCrLf & S_Da("partitadoppiaMae", "IdAutonumber")
        Accendi("partitadoppiaMae")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[sottosettori]("
        ' This table has six columns. IdSottoTipo comes first and is the column given to S_Da.
        sql = sql & vbCrLf & "   [IdSottoTipo],"
        sql = sql & vbCrLf & "   [IdSettore],"
        sql = sql & vbCrLf & "   [SottoTipo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdSottoTipo],"
        sql = sql & vbCrLf & "   [IdSettore],"
        sql = sql & vbCrLf & "   [SottoTipo],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("sottosettori", "IdSottoTipo")
        Accendi("sottosettori")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' F24 debts are copied in full, with no date limit.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[F24Debiti]("
        ' This table has 12 columns. The first eleven names, ID to IDBanca, are the same as the
        ' first eleven of AltriDebitiPagamenti, apart from the spelling IdConto against Idconto.
        ' After that the lists differ: AliquotaIva here, Pagato to idsede there.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [AliquotaIva]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [AliquotaIva]"

        sql = sql & vbCrLf & S_Da("F24Debiti", "Id")
        Accendi("F24Debiti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' DataEmissione and DataRegistrazione are copied but not used to limit the rows.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[AltriDebiti]("
        ' This table has 11 columns, keyed by IdDebito, which is also given to S_Da. F24Debiti and
        ' AltriDebitiPagamenti both carry an IdDebito column at position 2.
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IDconto],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [ImportoDebito],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [idProgettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [DataRegistrazione]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IDconto],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [ImportoDebito],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [idProgettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [DataRegistrazione]"

        sql = sql & vbCrLf & S_Da("AltriDebiti", "IdDebito")
        Accendi("AltriDebiti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' 67 columns: 18 project and budget-line fields, then four runs of twelve numbered columns
        ' (Budget, BudgetRealizzato, BudgetImpegnato, dataPerido), and finally the unnumbered
        ' BudgetRealizzato. Names, including dataPerido, must match the tables exactly as spelled.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[TabellaMae]("
        sql = sql & vbCrLf & "   [idautonumber],"
        sql = sql & vbCrLf & "   [IDprogetto],"
        sql = sql & vbCrLf & "   [DataInizio],"
        sql = sql & vbCrLf & "   [datafine],"
        sql = sql & vbCrLf & "   [idconto],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [idtipoconto],"
        sql = sql & vbCrLf & "   [ContoReport],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [PContribution],"
        sql = sql & vbCrLf & "   [O_Contribution],"
        sql = sql & vbCrLf & "   [QuotaOng],"
        sql = sql & vbCrLf & "   [QuotaTerzi],"
        sql = sql & vbCrLf & "   [QuotaAltri],"
        sql = sql & vbCrLf & "   [FirstBudgetApproved],"
        sql = sql & vbCrLf & "   [revision],"
        sql = sql & vbCrLf & "   [BudgetApproved],"
        ' Budget1 to Budget12 take positions 19 to 30, right after BudgetApproved at position 18.
        ' Budget7 is therefore at position 25 on both sides.
        sql = sql & vbCrLf & "   [Budget1],"
        sql = sql & vbCrLf & "   [Budget2],"
        sql = sql & vbCrLf & "   [Budget3],"
        sql = sql & vbCrLf & "   [Budget4],"
        sql = sql & vbCrLf & "   [Budget5],"
        sql = sql & vbCrLf & "   [Budget6],"
        sql = sql & vbCrLf & "   [Budget7],"
        sql = sql & vbCrLf & "   [Budget8],"
        sql = sql & vbCrLf & "   [Budget9],"
        sql = sql & vbCrLf & "   [Budget10],"
        sql = sql & vbCrLf & "   [Budget11],"
        sql = sql & vbCrLf & "   [Budget12],"
        ' BudgetRealizzato1 to BudgetRealizzato12 take positions 31 to 42, twelve places after the
        ' matching Budget column.
        sql = sql & vbCrLf & "   [BudgetRealizzato1],"
        sql = sql & vbCrLf & "   [BudgetRealizzato2],"
        sql = sql & vbCrLf & "   [BudgetRealizzato3],"
        sql = sql & vbCrLf & "   [BudgetRealizzato4],"
        sql = sql & vbCrLf & "   [BudgetRealizzato5],"
        sql = sql & vbCrLf & "   [BudgetRealizzato6],"
        sql = sql & vbCrLf & "   [BudgetRealizzato7],"
        sql = sql & vbCrLf & "   [BudgetRealizzato8],"
        sql = sql & vbCrLf & "   [BudgetRealizzato9],"
        sql = sql & vbCrLf & "   [BudgetRealizzato10],"
        sql = sql & vbCrLf & "   [BudgetRealizzato11],"
        sql = sql & vbCrLf & "   [BudgetRealizzato12],"
        ' BudgetImpegnato1 to BudgetImpegnato12 take positions 43 to 54.
        sql = sql & vbCrLf & "   [BudgetImpegnato1],"
        sql = sql & vbCrLf & "   [BudgetImpegnato2],"
        sql = sql & vbCrLf & "   [BudgetImpegnato3],"
        sql = sql & vbCrLf & "   [BudgetImpegnato4],"
        sql = sql & vbCrLf & "   [BudgetImpegnato5],"
        sql = sql & vbCrLf & "   [BudgetImpegnato6],"
        sql = sql & vbCrLf & "   [BudgetImpegnato7],"
        sql = sql & vbCrLf & "   [BudgetImpegnato8],"
        sql = sql & vbCrLf & "   [BudgetImpegnato9],"
        sql = sql & vbCrLf & "   [BudgetImpegnato10],"
        sql = sql & vbCrLf & "   [BudgetImpegnato11],"
        sql = sql & vbCrLf & "   [BudgetImpegnato12],"
        ' dataPerido1 to dataPerido12 take positions 55 to 66, which leaves position 67 for the
        ' unnumbered BudgetRealizzato.
        sql = sql & vbCrLf & "   [dataPerido1],"
        sql = sql & vbCrLf & "   [dataPerido2],"
        sql = sql & vbCrLf & "   [dataPerido3],"
        sql = sql & vbCrLf & "   [dataPerido4],"
        sql = sql & vbCrLf & "   [dataPerido5],"
        sql = sql & vbCrLf & "   [dataPerido6],"
        sql = sql & vbCrLf & "   [dataPerido7],"
        sql = sql & vbCrLf & "   [dataPerido8],"
        sql = sql & vbCrLf & "   [dataPerido9],"
        sql = sql & vbCrLf & "   [dataPerido10],"
        sql = sql & vbCrLf & "   [dataPerido11],"
        sql = sql & vbCrLf & "   [dataPerido12],"
        ' BudgetRealizzato without a number is a separate column from BudgetRealizzato1 to 12. It
        ' closes the list, so it takes no trailing comma.
        sql = sql & vbCrLf & "   [BudgetRealizzato]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idautonumber],"
        sql = sql & vbCrLf & "   [IDprogetto],"
        sql = sql & vbCrLf & "   [DataInizio],"
        sql = sql & vbCrLf & "   [datafine],"
        sql = sql & vbCrLf & "   [idconto],"
        sql = sql & vbCrLf & "   [BudgetItem],"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [idtipoconto],"
        sql = sql & vbCrLf & "   [ContoReport],"
        sql = sql & vbCrLf & "   [NomeConto],"
        sql = sql & vbCrLf & "   [PContribution],"
        sql = sql & vbCrLf & "   [O_Contribution],"
        sql = sql & vbCrLf & "   [QuotaOng],"
        sql = sql & vbCrLf & "   [QuotaTerzi],"
        sql = sql & vbCrLf & "   [QuotaAltri],"
        sql = sql & vbCrLf & "   [FirstBudgetApproved],"
        sql = sql & vbCrLf & "   [revision],"
        sql = sql & vbCrLf & "   [BudgetApproved],"
        ' Budget1 is at position 19 on the select side too. The run of twelve has to start at the
        ' same place as in the insert list.
        sql = sql & vbCrLf & "   [Budget1],"
        sql = sql & vbCrLf & "   [Budget2],"
        sql = sql & vbCrLf & "   [Budget3],"
        sql = sql & vbCrLf & "   [Budget4],"
        sql = sql & vbCrLf & "   [Budget5],"
        sql = sql & vbCrLf & "   [Budget6],"
        sql = sql & vbCrLf & "   [Budget7],"
        sql = sql & vbCrLf & "   [Budget8],"
        sql = sql & vbCrLf & "   [Budget9],"
        sql = sql & vbCrLf & "   [Budget10],"
        sql = sql & vbCrLf & "   [Budget11],"
        sql = sql & vbCrLf & "   [Budget12],"
        sql = sql & vbCrLf & "   [BudgetRealizzato1],"
        sql = sql & vbCrLf & "   [BudgetRealizzato2],"
        sql = sql & vbCrLf & "   [BudgetRealizzato3],"
        sql = sql & vbCrLf & "   [BudgetRealizzato4],"
        sql = sql & vbCrLf & "   [BudgetRealizzato5],"
        sql = sql & vbCrLf & "   [BudgetRealizzato6],"
        sql = sql & vbCrLf & "   [BudgetRealizzato7],"
        sql = sql & vbCrLf & "   [BudgetRealizzato8],"
        sql = sql & vbCrLf & "   [BudgetRealizzato9],"
        sql = sql & vbCrLf & "   [BudgetRealizzato10],"
        sql = sql & vbCrLf & "   [BudgetRealizzato11],"
        sql = sql & vbCrLf & "   [BudgetRealizzato12],"
        sql = sql & vbCrLf & "   [BudgetImpegnato1],"
        sql = sql & vbCrLf & "   [BudgetImpegnato2],"
        sql = sql & vbCrLf & "   [BudgetImpegnato3],"
        sql = sql & vbCrLf & "   [BudgetImpegnato4],"
        sql = sql & vbCrLf & "   [BudgetImpegnato5],"
        sql = sql & vbCrLf & "   [BudgetImpegnato6],"
        sql = sql & vbCrLf & "   [BudgetImpegnato7],"
        sql = sql & vbCrLf & "   [BudgetImpegnato8],"
        sql = sql & vbCrLf & "   [BudgetImpegnato9],"
        sql = sql & vbCrLf & "   [BudgetImpegnato10],"
        sql = sql & vbCrLf & "   [BudgetImpegnato11],"
        sql = sql & vbCrLf & "   [BudgetImpegnato12],"
        sql = sql & vbCrLf & "   [dataPerido1],"
        sql = sql & vbCrLf & "   [dataPerido2],"
        sql = sql & vbCrLf & "   [dataPerido3],"
        sql = sql & vbCrLf & "   [dataPerido4],"
        sql = sql & vbCrLf & "   [dataPerido5],"
        sql = sql & vbCrLf & "   [dataPerido6],"
        sql = sql & vbCrLf & "   [dataPerido7],"
        sql = sql & vbCrLf & "   [dataPerido8],"
        sql = sql & vbCrLf & "   [dataPerido9],"
        sql = sql & vbCrLf & "   [dataPerido10],"
        sql = sql & vbCrLf & "   [dataPerido11],"
        sql = sql & vbCrLf & "   [dataPerido12],"
        sql = sql & vbCrLf & "   [BudgetRealizzato]"

        sql = sql & vbCrLf & S_Da("TabellaMae", "IdAutonumber")
        Accendi("TabellaMae")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[F24Gruppi]("
        ' This table has two columns. IdGruppoF24 is the key given to S_Da, and F24Riclassifica
        ' near the end of the run also has an IdGruppoF24 column.
        sql = sql & vbCrLf & "   [IdGruppoF24],"
        sql = sql & vbCrLf & "   [Descrizione] "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdGruppoF24],"
        sql = sql & vbCrLf & "   [Descrizione] "

        sql = sql & vbCrLf & S_Da("F24Gruppi", "IdGruppoF24")
        Accendi("F24Gruppi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Debt payments are copied in full, including those paid after the cut-off date.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[AltriDebitiPagamenti]("
        ' This table has 17 columns. DataPagamento at position 7 and DataPagato at 13 are separate
        ' columns, and so are ImportoPagamento at 8 and ImportoPagato at 14. Each pair is six
        ' places apart on both sides.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [Idconto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [DataPagato],"
        sql = sql & vbCrLf & "   [ImportoPagato],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [Idconto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [DataPagato],"
        sql = sql & vbCrLf & "   [ImportoPagato],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede]"

        sql = sql & vbCrLf & S_Da("AltriDebitiPagamenti", "Id")
        Accendi("AltriDebitiPagamenti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProjectTipiFlussi]("
        ' This table has five columns, from ID to Description. idGruppi and Sigla are followed by
        ' spaces before their commas, and the spaces do not affect the SQL.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdMacro],"
        sql = sql & vbCrLf & "   [idGruppi] ,"
        sql = sql & vbCrLf & "   [Sigla] ,"
        sql = sql & vbCrLf & "   [Description]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdMacro],"
        sql = sql & vbCrLf & "   [idGruppi] ,"
        sql = sql & vbCrLf & "   [Sigla] ,"
        sql = sql & vbCrLf & "   [Description]"

        sql = sql & vbCrLf & S_Da("ProjectTipiFlussi", "Id")
        ' No Accendi call before this copy.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The table name contains an accented letter and is written as is in both the target and
        ' the S_Da call.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[StagionalitàMesi]("
        ' This table has three columns, from ID to ScartoQMediaMese. The key is written ID in the
        ' lists and Id in the S_Da call.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [ScartoMedia],"
        sql = sql & vbCrLf & "   [ScartoQMediaMese]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [ScartoMedia],"
        sql = sql & vbCrLf & "   [ScartoQMediaMese]"

        sql = sql & vbCrLf & S_Da("StagionalitàMesi", "Id")
        Accendi("StagionalitàMesi")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        On Error GoTo L0
        ' Double-entry transactions: 43 columns on each side, from IDTransazione to Prezzo. This
        ' is the table the cut-off date applies to.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[partitadoppiaextra]("
        ' IDTransazione at position 1 is the key passed to S_Da. IdOrigine ends the run of forty
        ' columns at position 40, and NrRes, Quantita and Prezzo take positions 41 to 43.
        sql = sql & vbCrLf & "   [IDTransazione],"
        sql = sql & vbCrLf & "   [NumeroTransazioneTemp] ,"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        ' DataTransazione at position 4 is the column read by the date condition appended after
        ' the S_Da text, where it is written in lower case as datatransazione.
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IdValuta],"
        ' ImportoDepositi and ImportoPrelievi are at positions 8 and 9, and EuroDepositi and
        ' EuroPrelievi at 12 and 13. Each pair must keep its order, because swapping one side
        ' would move amounts between the Depositi and Prelievi columns.
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        ' IdProgetto at position 14, IdProgettoAdmin at 20 and idprogettoRendiconto at 23 are
        ' three distinct columns. They stay apart only because each one keeps the same position on
        ' both sides.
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
        ' IdSede at position 19, IdSedeCompetenza at 34 and IdSedeAmm at 35 are likewise distinct,
        ' and the select side lists them at the same positions.
        sql = sql & vbCrLf & "   [IdSedeCompetenza],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [idpagamento],"
        sql = sql & vbCrLf & "   [IdImpegnoDettaglio],"
        sql = sql & vbCrLf & "   [Seleziona],"
        sql = sql & vbCrLf & "   [Badge],"
        ' IdOrigine at position 40 has a trailing space and no comma. The comma the next column
        ' needs comes at the start of the NrRes line.
        sql = sql & vbCrLf & "   [IdOrigine] "
        ' The last three columns use a leading comma because the IdOrigine line carries none. A
        ' column added after Prezzo also needs a leading comma, and the list must not end in a
        ' comma before ") select".
        sql = sql & vbCrLf & " , [NrRes]"
        sql = sql & vbCrLf & ", [Quantita]"
        sql = sql & vbCrLf & ", [Prezzo] "
        On Error GoTo L0

        sql = sql & vbCrLf & ") select"

        ' The select side starts again with IDTransazione at position 1. The first forty lines of
        ' the select list repeat the insert list line for line.
        sql = sql & vbCrLf & "   [IDTransazione],"
        sql = sql & vbCrLf & "   [NumeroTransazioneTemp] ,"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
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
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [idpagamento],"
        sql = sql & vbCrLf & "   [IdImpegnoDettaglio],"
        sql = sql & vbCrLf & "   [Seleziona],"
        sql = sql & vbCrLf & "   [Badge],"
        sql = sql & vbCrLf & "   [IdOrigine] "
        ' Position 41 of the select list, matching NrRes at position 41 of the insert list, with
        ' the separating comma written at the start of the line.
        sql = sql & vbCrLf & " , [NrRes]"
        ' Same three trailing columns in the same order as the insert list, written in the same
        ' leading-comma style.
        sql = sql & vbCrLf & ",[Quantita] "
        sql = sql & vbCrLf & ",[Prezzo] "
        On Error GoTo L0
        ' S_Da is given IDTransazione in the same capitals as the first column. The date condition
        ' is appended right after this text, so these two appends cannot swap places.
        sql = sql & vbCrLf & S_Da("partitadoppiaextra", "IDTransazione")
        ' The only date limit in this method. A transaction is archived only when datatransazione
        ' is strictly earlier than the value built from DataArchivia, so rows dated exactly at
        ' that value are left out. The text starts with a line break and the word "and", so it
        ' forms valid SQL only if the S_Da text ends in a WHERE condition.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(DataArchivia)
        ' By the time Accendi runs, sql already holds the complete statement with the date
        ' condition, and that is the text F_EseguiSpExportArc receives on the next line.
        Accendi("partitadoppiaextra")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        sql = "Insert into [" & NomeArchivio & "].[dbo].[F24Riclassifica]("
        ' This table has three columns. The IdGruppoF24 values at position 3 are copied unchanged,
        ' as were the IdGruppoF24 keys of F24Gruppi earlier in this run.
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdGruppoF24]"

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdGruppoF24]"

        sql = sql & vbCrLf & S_Da("F24Riclassifica", "Id")
        Accendi("F24Riclassifica")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Last table of the run. Any failure here is still reported before Exit Sub is reached.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[stati]("
        ' This table has ten columns, from IdStato to Area. DataIstituzioneStato and
        ' DataSoppressioneStato at positions 4 and 5 are copied as stored and do not limit the
        ' rows. In this method only partitadoppiaextra is filtered by date.
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [DescStato] ,"
        sql = sql & vbCrLf & "   [IdNazionaleStato],"
        sql = sql & vbCrLf & "   [DataIstituzioneStato],"
        sql = sql & vbCrLf & "   [DataSoppressioneStato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IsoValuta],"
        sql = sql & vbCrLf & "   [Area] "

        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [DescStato] ,"
        sql = sql & vbCrLf & "   [IdNazionaleStato],"
        sql = sql & vbCrLf & "   [DataIstituzioneStato],"
        sql = sql & vbCrLf & "   [DataSoppressioneStato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IsoValuta],"
        sql = sql & vbCrLf & "   [Area] "

        ' S_Da is given IdStato, the first column. This is the last S_Da call of the run, so the
        ' statement built here is the last value sql holds before the method returns.
        sql = sql & vbCrLf & S_Da("stati", "IdStato")
        Accendi("stati")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' Keeps the normal path from falling into the handler, which would otherwise show a
        ' spurious message after the last table.
        Exit Sub
' Error handler shared by every step. It shows the error text together with the current contents
' of sql, sets ErrArchivia and carries on.
L0:
        ' The message box waits for the user, so a run with several failing tables pauses at each
        ' one until it is dismissed. sql holds the most recently built statement. For an error
        ' raised by one of the EseguiSqlComm calls, the box therefore shows the earlier INSERT
        ' rather than the failing command.
        MsgBox(Err.Description & vbCrLf & sql)
        ' Same flag as a False return from F_EseguiSpExportArc, so callers see one indicator for
        ' both kinds of failure.
        ErrArchivia = True
        ' Execution continues at the statement after the one that raised the error. If that
        ' statement was a flag test, the flag has already been set just above.
        Resume Next

    End Sub

End Module
