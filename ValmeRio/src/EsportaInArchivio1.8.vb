' Copies the rows of fifteen tables into the same-named tables under the dbo schema of the
' database whose name is held in NomeArchivio. Each copy is one INSERT ... SELECT statement, built
' from scratch in the shared sql variable, completed with the text returned by S_Da for that table
' and its key column, and then run through F_EseguiSpExportArc. Tables are handled strictly one
' after another in a fixed sequence, and the outcome of one copy never stops the next one.
' Failures are reported only through the ErrArchivia flag, which this code sets to True and never
' clears, and through a message box when a runtime error occurs.
Partial Module EsportaInArchivio1

    ''' <summary>
    ''' Runs the fifteen table copies in a fixed order and returns nothing. The caller learns about
    ''' any problem only by reading ErrArchivia afterwards. A run where every statement succeeds
    ''' leaves the flag as it was on entry, so the caller must reset it before calling if it wants a
    ''' result for this run alone. The variable sql is not declared here, so it is shared state that
    ''' this method overwrites at the start of each table.
    ''' </summary>
    Public Sub EsportaArchivio9()
        ' From here on, any runtime error jumps to the errore label. That handler shows the error,
        ' raises the flag and resumes, so the remaining tables are still attempted.
        On Error GoTo errore
        ' The archive name goes inside square brackets, and each ] in it is doubled, as T-SQL
        ' requires for bracketed identifiers. For example, a name a]b becomes [a]]b], so the name
        ' cannot end the identifier early. The three-part name archive.dbo.table points the insert
        ' at the archive database. This line assigns to sql instead of appending, which throws
        ' away the previous table's statement.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ZoneGeografiche]("
        ' Each entry is placed on its own line with vbCrLf. This keeps the statement readable in
        ' the error message box, and the SQL still runs as one statement.
        sql = sql & vbCrLf & "   [idAutonumber],"

        sql = sql & vbCrLf & "   [Descrizione] "
        ' The insert list and the select list are matched by position, not by name. Both halves
        ' must therefore list the same columns in the same order, or values land in the wrong
        ' target columns.
        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [idAutonumber],"

    sql = sql & vbCrLf & "   [Descrizione] "

    ' The text from S_Da comes directly after the last select column. It therefore has to supply
    ' the rest of the statement after the column list. It receives the source table name and the
    ' name of the table's key column.
    sql = sql & vbCrLf & S_Da("ZoneGeografiche", "IdAutonumber")
        ' Accendi receives the same table name just before the statement for that table is run.
        Accendi("ZoneGeografiche")
        ' A False return from F_EseguiSpExportArc marks the whole export as failed, but execution
        ' moves on to the next table. The flag is never set back to False here, so one failing
        ' table is enough to leave it raised.
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' The conti copy moves 25 columns. It is the one block below where a select item is not a
        ' plain copy of the same-named source column.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[conti]("
        sql = sql & vbCrLf & "   [IdConto],"

        sql = sql & vbCrLf & "   [NumeroConto],"

        sql = sql & vbCrLf & "   [NomeConto],"

        sql = sql & vbCrLf & "   [IDTipoConto],"

        sql = sql & vbCrLf & "   [ContoReport],"

        sql = sql & vbCrLf & "   [IdProgetto],"

        sql = sql & vbCrLf & "   [IdGruppoCoge],"

        ' Spaces before a comma are harmless in SQL. What matters is that there is exactly one
        ' comma between any two names and none after the final name.
        sql = sql & vbCrLf & "   [IdChiave] ,"

        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [Number],"

        sql = sql & vbCrLf & "   [Descrizione],"

        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdMastro],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idgruppi] ,"
        ' Seleziona is the 17th insert column and has no trailing comma, because the lines that
        ' follow switch to the leading-comma style.
        sql = sql & vbCrLf & "   [Seleziona] "

        ' From FirstBudget to Price, each name brings its own separating comma in front. That is
        ' why the entry before FirstBudget must end without one.
        sql = sql & vbCrLf & " ,[FirstBudget]"
        sql = sql & vbCrLf & " ,[Revisions]"
        sql = sql & vbCrLf & " ,[BudgetEuro]"
        sql = sql & vbCrLf & " ,[SpesoEuro]"
        sql = sql & vbCrLf & " ,[IdTitolo]"
        sql = sql & vbCrLf & " ,[UnMisura]"
        sql = sql & vbCrLf & " ,[Quant]"
        sql = sql & vbCrLf & " ,[Price]"
        ' The insert list is closed here after 25 names. The select list below must also yield
        ' exactly 25 items.
        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IdConto],"

        sql = sql & vbCrLf & "   [NumeroConto],"

        sql = sql & vbCrLf & "   [NomeConto],"

        sql = sql & vbCrLf & "   [IDTipoConto],"

        sql = sql & vbCrLf & "   [ContoReport],"

        sql = sql & vbCrLf & "   [IdProgetto],"

        sql = sql & vbCrLf & "   [IdGruppoCoge],"

        sql = sql & vbCrLf & "   [IdChiave] ,"
        sql = sql & vbCrLf & "   [Category],"
        sql = sql & vbCrLf & "   [Number],"

        sql = sql & vbCrLf & "   [Descrizione],"

        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdMastro],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [idgruppi] ,"
        ' The 17th select item is the literal 0 rather than the source Seleziona value. Every
        ' archived conti row therefore gets 0 in Seleziona, whatever the value in the source row.
        ' Because this item has no comma, the next line's leading comma keeps the list valid.
        sql = sql & vbCrLf & "   0 "

        sql = sql & vbCrLf & " ,[FirstBudget]"
        sql = sql & vbCrLf & " ,[Revisions]"
        sql = sql & vbCrLf & " ,[BudgetEuro]"
        sql = sql & vbCrLf & " ,[SpesoEuro]"
        sql = sql & vbCrLf & " ,[IdTitolo]"
        sql = sql & vbCrLf & " ,[UnMisura]"
        sql = sql & vbCrLf & " ,[Quant]"
        sql = sql & vbCrLf & " ,[Price]"
        ' The key column name is passed as "Idconto". S_Da receives it as written.
        sql = sql & vbCrLf & S_Da("conti", "Idconto")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' The key values are copied unchanged. ContiDipendenze.IdConto therefore still matches the
        ' conti.IdConto values copied just before, and the link between the two tables holds in
        ' the archive.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ContiDipendenze]("
        sql = sql & vbCrLf & "   [IDAutonumber],"

        sql = sql & vbCrLf & "   [IdConto],"

        sql = sql & vbCrLf & "   [IDSede],"

        sql = sql & vbCrLf & "   [IdDipendenza]"
        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IDAutonumber],"

        sql = sql & vbCrLf & "   [IdConto],"

        sql = sql & vbCrLf & "   [IDSede],"

        sql = sql & vbCrLf & "   [IdDipendenza]"

        sql = sql & vbCrLf & S_Da("ContiDipendenze", "IdAutonumber")
        Accendi("ContiDipendenze")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' PartitadoppiaCoFinanziatori moves 14 columns. The four Importo and Euro amounts are
        ' copied as stored, with no conversion.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[PartitadoppiaCoFinanziatori]("
        sql = sql & vbCrLf & "   [IdAutonumber],"

        sql = sql & vbCrLf & "   [IdTransazione],"

        sql = sql & vbCrLf & "   [NumeroTransazione],"

        sql = sql & vbCrLf & "   [Idsede],"

        sql = sql & vbCrLf & "   [IdContattoRimborso],"

        sql = sql & vbCrLf & "   [IdContattoRendiconto],"

        sql = sql & vbCrLf & "   [ImportoRendiconto] ,"

        sql = sql & vbCrLf & "   [ImportoRimborso] ,"

        sql = sql & vbCrLf & "   [EuroRendiconto] ,"

        sql = sql & vbCrLf & "   [EuroRimborso] ,"

        sql = sql & vbCrLf & "   [NumeroRiga],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        ' Seleziona is copied here from the source row, unlike in conti, where it is forced to 0.
        sql = sql & vbCrLf & "   [Seleziona]"
        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IdAutonumber],"

        sql = sql & vbCrLf & "   [IdTransazione],"

        sql = sql & vbCrLf & "   [NumeroTransazione],"

        sql = sql & vbCrLf & "   [Idsede],"

        sql = sql & vbCrLf & "   [IdContattoRimborso],"

        sql = sql & vbCrLf & "   [IdContattoRendiconto],"

        sql = sql & vbCrLf & "   [ImportoRendiconto] ,"

        sql = sql & vbCrLf & "   [ImportoRimborso] ,"

        sql = sql & vbCrLf & "   [EuroRendiconto] ,"

        sql = sql & vbCrLf & "   [EuroRimborso] ,"

        sql = sql & vbCrLf & "   [NumeroRiga],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Seleziona]"

        ' The key column passed here is IdAutonumber, the first column of both lists.
        sql = sql & vbCrLf & S_Da("PartitadoppiaCoFinanziatori", "IdAutonumber")
        Accendi("PartitadoppiaCoFinanziatori")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' For CambiUn, both ID, the key handed to S_Da, and the Tasso and TassoCalcolato values
        ' are copied as stored. No rate is recomputed during the copy.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[CambiUn]("
        sql = sql & vbCrLf & "   [ID],"

        sql = sql & vbCrLf & "   [IsoValuta],"

        sql = sql & vbCrLf & "   [IdValuta],"

        sql = sql & vbCrLf & "   [Inizio],"

        sql = sql & vbCrLf & "   [Fine],"

        sql = sql & vbCrLf & "   [Tasso],"

        sql = sql & vbCrLf & "   [IdProgetto] ,"

        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    ' This is the last insert column of CambiUn and has no trailing comma. The ") select" that
    ' follows relies on that.
    sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [ID],"

        sql = sql & vbCrLf & "   [IsoValuta],"

        sql = sql & vbCrLf & "   [IdValuta],"

        sql = sql & vbCrLf & "   [Inizio],"

        sql = sql & vbCrLf & "   [Fine],"

        sql = sql & vbCrLf & "   [Tasso],"

        sql = sql & vbCrLf & "   [IdProgetto] ,"

        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    ' This is the select counterpart of the last insert column. It too has no comma, so the S_Da
    ' text can follow directly.
    sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("CambiUn", "ID")
        Accendi("CambiUn")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' ContiForfait keeps its IDconto values. They match the conti rows archived earlier in
        ' this method.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ContiForfait]("
        sql = sql & vbCrLf & "   [IDAutonumber],"

        sql = sql & vbCrLf & "   [IDconto],"

        sql = sql & vbCrLf & "   [Forfait],"

        sql = sql & vbCrLf & "   [QuotaForfait],"

        sql = sql & vbCrLf & "   [EuroDefinitivo],"

        sql = sql & vbCrLf & "   [Descrizione],"

        sql = sql & vbCrLf & "   [DataReportDefinitivo],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        ' QuotaFissa is the 10th and final column on both sides of the ContiForfait statement.
        sql = sql & vbCrLf & "   [QuotaFissa] "
        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IDAutonumber],"

        sql = sql & vbCrLf & "   [IDconto],"

        sql = sql & vbCrLf & "   [Forfait],"

        sql = sql & vbCrLf & "   [QuotaForfait],"

        sql = sql & vbCrLf & "   [EuroDefinitivo],"

        sql = sql & vbCrLf & "   [Descrizione],"

        sql = sql & vbCrLf & "   [DataReportDefinitivo],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [QuotaFissa] "
        sql = sql & vbCrLf & S_Da("ContiForfait", "IdAutonumber")
        Accendi("ContiForfait")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' PDoppiaDipendenze moves only four columns and has no idSedeLocale, unlike most other
        ' tables here.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[PDoppiaDipendenze]("
        sql = sql & vbCrLf & "   [IDAutonumber],"

        sql = sql & vbCrLf & "   [IDTransazione],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"

        sql = sql & vbCrLf & "   [IdDipendenza]"
        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IDAutonumber],"

        sql = sql & vbCrLf & "   [IDTransazione],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"

        sql = sql & vbCrLf & "   [IdDipendenza]"
        sql = sql & vbCrLf & S_Da("PDoppiaDipendenze", "IdAutonumber")
        Accendi("PDoppiaDipendenze")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' For contributi, the key handed to S_Da is idContributo, not ID. ID is an ordinary copied
        ' column in this table.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[contributi]("
        sql = sql & vbCrLf & "   [idContributo],"

        sql = sql & vbCrLf & "   [ID],"

        sql = sql & vbCrLf & "   [Contribuente] ,"

        sql = sql & vbCrLf & "   [Valore1],"

        sql = sql & vbCrLf & "   [Cash],"

        sql = sql & vbCrLf & "   [ValoreRendicontato],"

        sql = sql & vbCrLf & "   [CashRendicontato],"

        sql = sql & vbCrLf & "   [IdTipoContributo],"

        sql = sql & vbCrLf & "   [ContributoOng],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [idContributo],"

        sql = sql & vbCrLf & "   [ID],"

        sql = sql & vbCrLf & "   [Contribuente] ,"

        sql = sql & vbCrLf & "   [Valore1],"

        sql = sql & vbCrLf & "   [Cash],"

        sql = sql & vbCrLf & "   [ValoreRendicontato],"

        sql = sql & vbCrLf & "   [CashRendicontato],"

        sql = sql & vbCrLf & "   [IdTipoContributo],"

        sql = sql & vbCrLf & "   [ContributoOng],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("contributi", "idContributo")
        Accendi("contributi")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' Personale moves 62 columns. This list uses the leading-comma style from its second entry
        ' on, so the first name carries no comma. For example, Mese1 is column 36 and Spese1 is
        ' column 49. Both must keep those positions in the select list below.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[Personale]("
        sql = sql & vbCrLf & " [idPersona]"
        sql = sql & vbCrLf & " ,[idProgetto]"
        sql = sql & vbCrLf & " ,[Tipo1]"
        sql = sql & vbCrLf & " ,[Cognome]"
        sql = sql & vbCrLf & " ,[Nome]"
        sql = sql & vbCrLf & " ,[IdFunzione]"
        sql = sql & vbCrLf & " ,[Salario]"
        sql = sql & vbCrLf & " ,[DataContratto]"
        sql = sql & vbCrLf & " ,[DurataContratto]"
        sql = sql & vbCrLf & " ,[DataFunzione]"
        sql = sql & vbCrLf & " ,[IdTipoContributo]"
        sql = sql & vbCrLf & " ,[ComodoAutoNumberSede]"
        sql = sql & vbCrLf & " ,[idSedeLocale]"
        sql = sql & vbCrLf & " ,[idContatto]"
        sql = sql & vbCrLf & " ,[Datastart]"
        sql = sql & vbCrLf & " ,[DataFine]"
        sql = sql & vbCrLf & " ,[Anno]"
        sql = sql & vbCrLf & " ,[SalarioPagato]"
        sql = sql & vbCrLf & " ,[Diaria]"
        sql = sql & vbCrLf & " ,[Giorni]"
        sql = sql & vbCrLf & " ,[DiariaMax]"
        sql = sql & vbCrLf & " ,[ImportoNetto]"
        sql = sql & vbCrLf & " ,[DataProrogata]"
        sql = sql & vbCrLf & " ,[CessateFunzioni]"
        sql = sql & vbCrLf & " ,[Donazione]"
        sql = sql & vbCrLf & " ,[ContrMae]"
        sql = sql & vbCrLf & " ,[Annullamento]"
        sql = sql & vbCrLf & " ,[idTipoContatto]"
        sql = sql & vbCrLf & " ,[idValuta]"
        sql = sql & vbCrLf & " ,[idConto]"
        sql = sql & vbCrLf & " ,[Assicurazione]"
        sql = sql & vbCrLf & " ,[tasso]"
        sql = sql & vbCrLf & " ,[idsede]"
        sql = sql & vbCrLf & " ,[Importo]"
        sql = sql & vbCrLf & " ,[Precedente]"
        sql = sql & vbCrLf & " ,[Mese1]"
        sql = sql & vbCrLf & " ,[Mese2]"
        sql = sql & vbCrLf & " ,[Mese3]"
        sql = sql & vbCrLf & " ,[Mese4]"
        sql = sql & vbCrLf & " ,[Mese5]"
        sql = sql & vbCrLf & " ,[Mese6]"
        sql = sql & vbCrLf & " ,[Mese7]"
        sql = sql & vbCrLf & " ,[Mese8]"
        sql = sql & vbCrLf & " ,[Mese9]"
        sql = sql & vbCrLf & " ,[Mese10]"
        sql = sql & vbCrLf & " ,[Mese11]"
        sql = sql & vbCrLf & " ,[Mese12]"
        sql = sql & vbCrLf & " ,[Successivo]"
        sql = sql & vbCrLf & " ,[Spese1]"
        sql = sql & vbCrLf & " ,[Spese2]"
        sql = sql & vbCrLf & " ,[Spese3]"
        sql = sql & vbCrLf & " ,[Spese4]"
        sql = sql & vbCrLf & " ,[Spese5]"
        sql = sql & vbCrLf & " ,[Spese6]"
        sql = sql & vbCrLf & " ,[Spese7]"
        sql = sql & vbCrLf & " ,[Spese8]"
        sql = sql & vbCrLf & " ,[Spese9]"
        sql = sql & vbCrLf & " ,[Spese10]"
        sql = sql & vbCrLf & " ,[Spese11]"
        sql = sql & vbCrLf & " ,[Spese12]"
        sql = sql & vbCrLf & " ,[SpeseP]"
        sql = sql & vbCrLf & " ,[SpeseD]"
        sql = sql & vbCrLf & ") select"
        ' The select list mirrors the insert list entry for entry. Inserting a new column in only
        ' one of the two lists shifts every later value by one position, or makes the column
        ' counts differ.
        sql = sql & vbCrLf & " [idPersona]"
        sql = sql & vbCrLf & " ,[idProgetto]"
        sql = sql & vbCrLf & " ,[Tipo1]"
        sql = sql & vbCrLf & " ,[Cognome]"
        sql = sql & vbCrLf & " ,[Nome]"
        sql = sql & vbCrLf & " ,[IdFunzione]"
        sql = sql & vbCrLf & " ,[Salario]"
        sql = sql & vbCrLf & " ,[DataContratto]"
        sql = sql & vbCrLf & " ,[DurataContratto]"
        sql = sql & vbCrLf & " ,[DataFunzione]"
        sql = sql & vbCrLf & " ,[IdTipoContributo]"
        sql = sql & vbCrLf & " ,[ComodoAutoNumberSede]"
        sql = sql & vbCrLf & " ,[idSedeLocale]"
        sql = sql & vbCrLf & " ,[idContatto]"
        sql = sql & vbCrLf & " ,[Datastart]"
        sql = sql & vbCrLf & " ,[DataFine]"
        sql = sql & vbCrLf & " ,[Anno]"
        sql = sql & vbCrLf & " ,[SalarioPagato]"
        sql = sql & vbCrLf & " ,[Diaria]"
        sql = sql & vbCrLf & " ,[Giorni]"
        sql = sql & vbCrLf & " ,[DiariaMax]"
        sql = sql & vbCrLf & " ,[ImportoNetto]"
        sql = sql & vbCrLf & " ,[DataProrogata]"
        sql = sql & vbCrLf & " ,[CessateFunzioni]"
        sql = sql & vbCrLf & " ,[Donazione]"
        sql = sql & vbCrLf & " ,[ContrMae]"
        sql = sql & vbCrLf & " ,[Annullamento]"
        sql = sql & vbCrLf & " ,[idTipoContatto]"
        sql = sql & vbCrLf & " ,[idValuta]"
        sql = sql & vbCrLf & " ,[idConto]"
        sql = sql & vbCrLf & " ,[Assicurazione]"
        sql = sql & vbCrLf & " ,[tasso]"
        sql = sql & vbCrLf & " ,[idsede]"
        sql = sql & vbCrLf & " ,[Importo]"
        sql = sql & vbCrLf & " ,[Precedente]"
        ' The twelve Mese columns, and the twelve Spese columns further down, are listed one by
        ' one. Each of the 24 names must appear in both lists at the same index.
        sql = sql & vbCrLf & " ,[Mese1]"
        sql = sql & vbCrLf & " ,[Mese2]"
        sql = sql & vbCrLf & " ,[Mese3]"
        sql = sql & vbCrLf & " ,[Mese4]"
        sql = sql & vbCrLf & " ,[Mese5]"
        sql = sql & vbCrLf & " ,[Mese6]"
        sql = sql & vbCrLf & " ,[Mese7]"
        sql = sql & vbCrLf & " ,[Mese8]"
        sql = sql & vbCrLf & " ,[Mese9]"
        sql = sql & vbCrLf & " ,[Mese10]"
        sql = sql & vbCrLf & " ,[Mese11]"
        sql = sql & vbCrLf & " ,[Mese12]"
        sql = sql & vbCrLf & " ,[Successivo]"
        sql = sql & vbCrLf & " ,[Spese1]"
        sql = sql & vbCrLf & " ,[Spese2]"
        sql = sql & vbCrLf & " ,[Spese3]"
        sql = sql & vbCrLf & " ,[Spese4]"
        sql = sql & vbCrLf & " ,[Spese5]"
        sql = sql & vbCrLf & " ,[Spese6]"
        sql = sql & vbCrLf & " ,[Spese7]"
        sql = sql & vbCrLf & " ,[Spese8]"
        sql = sql & vbCrLf & " ,[Spese9]"
        sql = sql & vbCrLf & " ,[Spese10]"
        sql = sql & vbCrLf & " ,[Spese11]"
        sql = sql & vbCrLf & " ,[Spese12]"
        sql = sql & vbCrLf & " ,[SpeseP]"
        sql = sql & vbCrLf & " ,[SpeseD]"
        ' The key passed for Personale is idPersona. The PersonaleAcconti and Personaledettagli
        ' copies that follow keep their Idpersona values unchanged.
        sql = sql & vbCrLf & S_Da("Personale", "idPersona")
        Accendi("Personale")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' In PersonaleAcconti, the idAutoNumber key is the sixth column rather than the first.
        ' Order within the lists only has to agree between insert and select, because S_Da
        ' receives the key name separately.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[PersonaleAcconti]("


        sql = sql & vbCrLf & "   [Idpersona],"

        sql = sql & vbCrLf & "   [Anticipi],"

        sql = sql & vbCrLf & "   [SpesePersonali],"

        sql = sql & vbCrLf & "   [Description] ,"

        sql = sql & vbCrLf & "   [Dataregistrazione],"

        sql = sql & vbCrLf & "   [idAutoNumber],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [Idpersona],"

        sql = sql & vbCrLf & "   [Anticipi],"

        sql = sql & vbCrLf & "   [SpesePersonali],"

        sql = sql & vbCrLf & "   [Description] ,"

        sql = sql & vbCrLf & "   [Dataregistrazione],"

        sql = sql & vbCrLf & "   [idAutoNumber],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & S_Da("PersonaleAcconti", "IdAutonumber")
        Accendi("PersonaleAcconti")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' Personaledettagli follows the same pattern with ten columns. Biglietto is last and has
        ' no comma.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[Personaledettagli]("


        sql = sql & vbCrLf & "   [Idpersona],"

        sql = sql & vbCrLf & "   [Description] ,"

        sql = sql & vbCrLf & "   [DataRientro],"

        sql = sql & vbCrLf & "   [DataRipartenza],"

        sql = sql & vbCrLf & "   [Giorni],"

        sql = sql & vbCrLf & "   [Donazione] ,"

        sql = sql & vbCrLf & "   [idAutoNumber],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Biglietto] "

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [Idpersona],"

        sql = sql & vbCrLf & "   [Description] ,"

        sql = sql & vbCrLf & "   [DataRientro],"

        sql = sql & vbCrLf & "   [DataRipartenza],"

        sql = sql & vbCrLf & "   [Giorni],"

        sql = sql & vbCrLf & "   [Donazione] ,"

        sql = sql & vbCrLf & "   [idAutoNumber],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Biglietto] "

        sql = sql & vbCrLf & S_Da("Personaledettagli", "IdAutonumber")
        Accendi("Personaledettagli")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' Table and column names are written verbatim into the SQL. They must match the database
        ' objects exactly as spelled, including countryrapresentative and CountryRappresentative.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[countryrapresentative]("
        sql = sql & vbCrLf & "   [IdSede],"

        sql = sql & vbCrLf & "   [CountryRappresentative],"

        sql = sql & vbCrLf & "   [IdDateStart],"

        sql = sql & vbCrLf & "   [IdDateEnd],"

        sql = sql & vbCrLf & "   [IdAutoNumber],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale]"

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IdSede],"

        sql = sql & vbCrLf & "   [CountryRappresentative],"

        sql = sql & vbCrLf & "   [IdDateStart],"

        sql = sql & vbCrLf & "   [IdDateEnd],"

        sql = sql & vbCrLf & "   [IdAutoNumber],"

        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
    sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("countryrapresentative", "IdAutonumber")
        Accendi("countryrapresentative")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' PortafoglioCrediti moves nine columns and passes "Id" as its key.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[PortafoglioCrediti]("


        sql = sql & vbCrLf & "   [ID],"

        sql = sql & vbCrLf & "   [IdData],"

        sql = sql & vbCrLf & "   [DataPagamento],"

        sql = sql & vbCrLf & "   [ImportoPagamento],"

        sql = sql & vbCrLf & "   [Note],"

        sql = sql & vbCrLf & "   [IDPagamento],"

        sql = sql & vbCrLf & "   [IDBanca],"

        sql = sql & vbCrLf & "   [Pagato] ,"

        sql = sql & vbCrLf & "   [importopagato]"

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [ID],"

        sql = sql & vbCrLf & "   [IdData],"

        sql = sql & vbCrLf & "   [DataPagamento],"

        sql = sql & vbCrLf & "   [ImportoPagamento],"

        sql = sql & vbCrLf & "   [Note],"

        sql = sql & vbCrLf & "   [IDPagamento],"

        sql = sql & vbCrLf & "   [IDBanca],"

        sql = sql & vbCrLf & "   [Pagato] ,"

        sql = sql & vbCrLf & "   [importopagato]"
        ' The key name given to S_Da here is "Id", while the lists use ID.
        sql = sql & vbCrLf & S_Da("PortafoglioCrediti", "Id")
        Accendi("PortafoglioCrediti")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' BudgetsMaeQuote moves 83 columns: 11 leading columns, then 12 groups of six (Budget,
        ' Variazioni, QuotaPL, QuotaOng, QuotaOngV, QuotaAltri). 11 + 12 × 6 = 83. The select list
        ' below repeats the same 83 names in the same order.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[BudgetsMaeQuote]("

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

        ' Group 1 starts here. Each later group repeats the same six names with the next number,
        ' up to 12.
        sql = sql & vbCrLf & "   [Budget1] ,"

        sql = sql & vbCrLf & "   [Variazioni1] ,"

        sql = sql & vbCrLf & "   [QuotaPL1] ,"

        sql = sql & vbCrLf & "   [QuotaOng1] ,"

        sql = sql & vbCrLf & "   [QuotaOngV1] ,"

        sql = sql & vbCrLf & "   [QuotaAltri1] ,"

        sql = sql & vbCrLf & "   [Budget2] ,"

        sql = sql & vbCrLf & "   [Variazioni2] ,"

        sql = sql & vbCrLf & "   [QuotaPL2] ,"

        sql = sql & vbCrLf & "   [QuotaOng2] ,"

        sql = sql & vbCrLf & "   [QuotaOngV2] ,"

        sql = sql & vbCrLf & "   [QuotaAltri2] ,"

        sql = sql & vbCrLf & "   [Budget3] ,"

        sql = sql & vbCrLf & "   [Variazioni3] ,"

        sql = sql & vbCrLf & "   [QuotaPL3] ,"

        sql = sql & vbCrLf & "   [QuotaOng3] ,"

        sql = sql & vbCrLf & "   [QuotaOngV3] ,"

        sql = sql & vbCrLf & "   [QuotaAltri3] ,"

        sql = sql & vbCrLf & "   [Budget4] ,"

        sql = sql & vbCrLf & "   [Variazioni4] ,"

        sql = sql & vbCrLf & "   [QuotaPL4] ,"

        sql = sql & vbCrLf & "   [QuotaOng4] ,"

        sql = sql & vbCrLf & "   [QuotaOngV4] ,"

        sql = sql & vbCrLf & "   [QuotaAltri4] ,"

        sql = sql & vbCrLf & "   [Budget5] ,"

        sql = sql & vbCrLf & "   [Variazioni5] ,"

        sql = sql & vbCrLf & "   [QuotaPL5] ,"

        sql = sql & vbCrLf & "   [QuotaOng5] ,"

        sql = sql & vbCrLf & "   [QuotaOngV5] ,"

        sql = sql & vbCrLf & "   [QuotaAltri5] ,"

        sql = sql & vbCrLf & "   [Budget6] ,"

        sql = sql & vbCrLf & "   [Variazioni6] ,"

        sql = sql & vbCrLf & "   [QuotaPL6] ,"

        sql = sql & vbCrLf & "   [QuotaOng6] ,"

        sql = sql & vbCrLf & "   [QuotaOngV6] ,"

        sql = sql & vbCrLf & "   [QuotaAltri6] ,"

        sql = sql & vbCrLf & "   [Budget7] ,"

        sql = sql & vbCrLf & "   [Variazioni7] ,"

        sql = sql & vbCrLf & "   [QuotaPL7] ,"

        sql = sql & vbCrLf & "   [QuotaOng7] ,"

        sql = sql & vbCrLf & "   [QuotaOngV7] ,"

        sql = sql & vbCrLf & "   [QuotaAltri7] ,"

        sql = sql & vbCrLf & "   [Budget8] ,"

        sql = sql & vbCrLf & "   [Variazioni8] ,"

        sql = sql & vbCrLf & "   [QuotaPL8] ,"

        sql = sql & vbCrLf & "   [QuotaOng8] ,"

        sql = sql & vbCrLf & "   [QuotaOngV8] ,"

        sql = sql & vbCrLf & "   [QuotaAltri8] ,"

        sql = sql & vbCrLf & "   [Budget9] ,"

        sql = sql & vbCrLf & "   [Variazioni9] ,"

        sql = sql & vbCrLf & "   [QuotaPL9] ,"

        sql = sql & vbCrLf & "   [QuotaOng9] ,"

        sql = sql & vbCrLf & "   [QuotaOngV9] ,"

        sql = sql & vbCrLf & "   [QuotaAltri9] ,"

        sql = sql & vbCrLf & "   [Budget10] ,"

        sql = sql & vbCrLf & "   [Variazioni10] ,"

        sql = sql & vbCrLf & "   [QuotaPL10] ,"

        sql = sql & vbCrLf & "   [QuotaOng10] ,"

        sql = sql & vbCrLf & "   [QuotaOngV10] ,"

        sql = sql & vbCrLf & "   [QuotaAltri10] ,"

        sql = sql & vbCrLf & "   [Budget11] ,"

        sql = sql & vbCrLf & "   [Variazioni11] ,"

        sql = sql & vbCrLf & "   [QuotaPL11] ,"

        sql = sql & vbCrLf & "   [QuotaOng11] ,"

        sql = sql & vbCrLf & "   [QuotaOngV11] ,"

        sql = sql & vbCrLf & "   [QuotaAltri11] ,"

        sql = sql & vbCrLf & "   [Budget12] ,"

        sql = sql & vbCrLf & "   [Variazioni12] ,"

        sql = sql & vbCrLf & "   [QuotaPL12] ,"

        sql = sql & vbCrLf & "   [QuotaOng12] ,"

        sql = sql & vbCrLf & "   [QuotaOngV12] ,"

        ' QuotaAltri12 is the 83rd and final insert column, so it has no trailing comma.
        sql = sql & vbCrLf & "   [QuotaAltri12] "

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

        ' The select-side groups must follow the same numbering and name order as the insert side.
        ' For example, Budget1 is item 12 in both lists.
        sql = sql & vbCrLf & "   [Budget1] ,"

        sql = sql & vbCrLf & "   [Variazioni1] ,"

        sql = sql & vbCrLf & "   [QuotaPL1] ,"

        sql = sql & vbCrLf & "   [QuotaOng1] ,"

        sql = sql & vbCrLf & "   [QuotaOngV1] ,"

        sql = sql & vbCrLf & "   [QuotaAltri1] ,"

        sql = sql & vbCrLf & "   [Budget2] ,"

        sql = sql & vbCrLf & "   [Variazioni2] ,"

        sql = sql & vbCrLf & "   [QuotaPL2] ,"

        sql = sql & vbCrLf & "   [QuotaOng2] ,"

        sql = sql & vbCrLf & "   [QuotaOngV2] ,"

        sql = sql & vbCrLf & "   [QuotaAltri2] ,"

        sql = sql & vbCrLf & "   [Budget3] ,"

        sql = sql & vbCrLf & "   [Variazioni3] ,"

        sql = sql & vbCrLf & "   [QuotaPL3] ,"

        sql = sql & vbCrLf & "   [QuotaOng3] ,"

        sql = sql & vbCrLf & "   [QuotaOngV3] ,"

        sql = sql & vbCrLf & "   [QuotaAltri3] ,"

        sql = sql & vbCrLf & "   [Budget4] ,"

        sql = sql & vbCrLf & "   [Variazioni4] ,"

        sql = sql & vbCrLf & "   [QuotaPL4] ,"

        sql = sql & vbCrLf & "   [QuotaOng4] ,"

        sql = sql & vbCrLf & "   [QuotaOngV4] ,"

        sql = sql & vbCrLf & "   [QuotaAltri4] ,"

        sql = sql & vbCrLf & "   [Budget5] ,"

        sql = sql & vbCrLf & "   [Variazioni5] ,"

        sql = sql & vbCrLf & "   [QuotaPL5] ,"

        sql = sql & vbCrLf & "   [QuotaOng5] ,"

        sql = sql & vbCrLf & "   [QuotaOngV5] ,"

        sql = sql & vbCrLf & "   [QuotaAltri5] ,"

        sql = sql & vbCrLf & "   [Budget6] ,"

        sql = sql & vbCrLf & "   [Variazioni6] ,"

        sql = sql & vbCrLf & "   [QuotaPL6] ,"

        sql = sql & vbCrLf & "   [QuotaOng6] ,"

        sql = sql & vbCrLf & "   [QuotaOngV6] ,"

        sql = sql & vbCrLf & "   [QuotaAltri6] ,"

        sql = sql & vbCrLf & "   [Budget7] ,"

        sql = sql & vbCrLf & "   [Variazioni7] ,"

        sql = sql & vbCrLf & "   [QuotaPL7] ,"

        sql = sql & vbCrLf & "   [QuotaOng7] ,"

        sql = sql & vbCrLf & "   [QuotaOngV7] ,"

        sql = sql & vbCrLf & "   [QuotaAltri7] ,"

        sql = sql & vbCrLf & "   [Budget8] ,"

        sql = sql & vbCrLf & "   [Variazioni8] ,"

        sql = sql & vbCrLf & "   [QuotaPL8] ,"

        sql = sql & vbCrLf & "   [QuotaOng8] ,"

        sql = sql & vbCrLf & "   [QuotaOngV8] ,"

        sql = sql & vbCrLf & "   [QuotaAltri8] ,"

        sql = sql & vbCrLf & "   [Budget9] ,"

        sql = sql & vbCrLf & "   [Variazioni9] ,"

        sql = sql & vbCrLf & "   [QuotaPL9] ,"

        sql = sql & vbCrLf & "   [QuotaOng9] ,"

        sql = sql & vbCrLf & "   [QuotaOngV9] ,"

        sql = sql & vbCrLf & "   [QuotaAltri9] ,"

        sql = sql & vbCrLf & "   [Budget10] ,"

        sql = sql & vbCrLf & "   [Variazioni10] ,"

        sql = sql & vbCrLf & "   [QuotaPL10] ,"

        sql = sql & vbCrLf & "   [QuotaOng10] ,"

        sql = sql & vbCrLf & "   [QuotaOngV10] ,"

        sql = sql & vbCrLf & "   [QuotaAltri10] ,"

        sql = sql & vbCrLf & "   [Budget11] ,"

        sql = sql & vbCrLf & "   [Variazioni11] ,"

        sql = sql & vbCrLf & "   [QuotaPL11] ,"

        sql = sql & vbCrLf & "   [QuotaOng11] ,"

        sql = sql & vbCrLf & "   [QuotaOngV11] ,"

        sql = sql & vbCrLf & "   [QuotaAltri11] ,"

        sql = sql & vbCrLf & "   [Budget12] ,"

        sql = sql & vbCrLf & "   [Variazioni12] ,"

        sql = sql & vbCrLf & "   [QuotaPL12] ,"

        sql = sql & vbCrLf & "   [QuotaOng12] ,"

        sql = sql & vbCrLf & "   [QuotaOngV12] ,"

        sql = sql & vbCrLf & "   [QuotaAltri12] "

        ' The key passed for BudgetsMaeQuote is IdAutonumber, the first column in both lists.
        sql = sql & vbCrLf & S_Da("BudgetsMaeQuote", "IdAutonumber")
        Accendi("BudgetsMaeQuote")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' BudgetsCoFinanziatori is the last table copied. Its four columns include the Perc value,
        ' which is copied as stored.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[BudgetsCoFinanziatori]("


        sql = sql & vbCrLf & "   [IdAutonumber],"

        sql = sql & vbCrLf & "   [IdProgetto],"

        sql = sql & vbCrLf & "   [IdContatto],"

        sql = sql & vbCrLf & "   [Perc] "

        sql = sql & vbCrLf & ") select"

        sql = sql & vbCrLf & "   [IdAutonumber],"

        sql = sql & vbCrLf & "   [IdProgetto],"

        sql = sql & vbCrLf & "   [IdContatto],"

        sql = sql & vbCrLf & "   [Perc] "
        sql = sql & vbCrLf & S_Da("BudgetsCoFinanziatori", "IdAutonumber")
        Accendi("BudgetsCoFinanziatori")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' Without this exit, a run with no error would fall into the handler. It would then show a
        ' message and set ErrArchivia even though nothing failed.
        Exit Sub
errore:
        ' The message shows the error text followed by whatever sql held at that moment. That is
        ' the statement for the table being processed when the error was raised.
        MsgBox(Err.Description & vbCrLf & sql)
        ' This flag is the same one set when F_EseguiSpExportArc returns False, so the caller sees
        ' both kinds of failure the same way.
        ErrArchivia = True
        ' Execution continues at the statement after the one that raised the error, so the
        ' following tables are still attempted. The statement that failed is not retried.
        Resume Next
    End Sub

End Module
