''' <summary>
''' Builds SQL Server index commands one table and column pair at a time, sends them over the
''' connection cn, and shows each step on Label0 of the Avvio form. AggiungiClustered holds a fixed
''' list of table and column names and passes each pair to Add_Index. Add_Index first tries to
''' rebuild a one-column nonclustered index of that name with DROP_EXISTING, and creates it when the
''' rebuild fails. REORGANIZEKeys holds a second list of fully qualified table names with index
''' names and passes each pair to REORGANIZE_Index, which issues ALTER INDEX ... REORGANIZE. Both
''' workers build their text in the shared sql variable and read Nome_Db, and the reorganize pass
''' acts only on indexes that already exist under those names, as AggiungiClustered creates them.
''' Failures are absorbed pair by pair, and only the ErrHandler of REORGANIZEKeys writes anything to
''' the text log.
''' </summary>
Module AddKeysTutte
    ''' <summary>
    ''' Creates or rebuilds a nonclustered index named Chiave on the single column Chiave of table
    ''' Tabella. It first tries to rebuild an existing index and falls back to a plain create.
    ''' Neither path writes a failure to the text log. Both values are placed inside square brackets
    ''' unchanged, so they must be bare names without brackets, and a name containing "]" would
    ''' break the statement.
    ''' </summary>
    Private Sub Add_Index(ByRef Tabella As String, ByRef Chiave As String)
        ' Example: with Nome_Db "Db1", the pair Acquisti/DataReport shows "Db1 ADD INDEX Acquisti
        ' DataReport".
        My.Forms.Avvio.Label0.Text = Nome_Db & " ADD INDEX " & Tabella & " " & Chiave
        ' Refresh repaints the label immediately. The Execute calls run synchronously, so without
        ' it the form would show no progress until the whole sequence ends.
        My.Forms.Avvio.Label0.Refresh()
        ' From here on, any error jumps to CreaNuovo, including the "index does not exist" error
        ' from the DROP_EXISTING attempt. Errors raised by the two label lines above are not
        ' covered by this handler and go back to AggiungiClustered.
        On Error GoTo CreaNuovo
        ' sql is not local to this procedure, and the following lines append to it. It must be
        ' emptied first, otherwise the previous command text would be sent ahead of this one. The
        ' leading vbCrLf that results is harmless to SQL Server.
        sql = ""
        ' The index is named after its column, so this tool gives each table at most one index per
        ' column. Index names only need to be unique within a table, which lets the same name,
        ' such as IdSede, appear on many tables. Calling Add_Index twice with the same pair
        ' creates the index the first time and rebuilds it the second.
        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        ' [Tabella] is not qualified with a database or schema. It resolves against the current
        ' database of cn and the login's default schema, whereas REORGANIZE_Index names
        ' [Nome_Db].[dbo] explicitly. cn must therefore be positioned on the database named
        ' Nome_Db for the two procedures to act on the same tables.
        sql += vbCrLf & " ("
        ' The key is one column, named by Chiave and sorted ascending. For the pair Acquisti and
        ' IdSede the text so far reads CREATE NONCLUSTERED INDEX [IdSede] ON [Acquisti] ( [IdSede]
        ' Asc ). The same string fills both the index name and the column slot, so a Chiave that
        ' is not a column of Tabella makes the statement fail.
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        ' Closes the column list. The WITH options and then the ON [PRIMARY] clause are appended
        ' after it, and SQL Server expects them in that order, so any new piece of the statement
        ' must go after this line, not before it.
        sql += vbCrLf & " ) "
        ' PAD_INDEX = OFF reserves no extra free space in the intermediate index pages.
        sql += vbCrLf & " WITH (PAD_INDEX  = OFF, "
        ' STATISTICS_NORECOMPUTE = OFF leaves automatic statistics updates enabled for this index.
        sql += vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        ' SORT_IN_TEMPDB = OFF keeps the intermediate sort in the target database, so the working
        ' space for the build comes from that database rather than from tempdb.
        sql += vbCrLf & " SORT_IN_TEMPDB = OFF, "
        ' IGNORE_DUP_KEY only matters for unique indexes. This one is not unique, so duplicate
        ' values in the column are accepted either way.
        sql += vbCrLf & " IGNORE_DUP_KEY = OFF, "
        ' DROP_EXISTING = ON only works when an index with this name already exists on this table.
        ' In that case it rebuilds the index in one step with the definition given here, even if
        ' the old index covered a different column. When no such index exists, SQL Server raises
        ' an error and On Error sends control to CreaNuovo, which creates the index instead.
        sql += vbCrLf & " DROP_EXISTING = ON, "
        ' ONLINE = OFF builds the index while holding locks on the table for the whole build, so
        ' changes to the table wait until it finishes.
        sql += vbCrLf & " ONLINE = OFF, "
        ' Row and page locks stay allowed on the index. If both were OFF, only table-level locks
        ' could be taken through it.
        sql += vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        ' ON [PRIMARY] places the index in the PRIMARY filegroup, wherever the table itself is
        ' stored.
        sql += vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
        ' Sends the complete text, line breaks included, as a single statement on cn. A missing
        ' index is not the only thing that fails here: a missing table or column, or a column
        ' whose type cannot be indexed, also lands in CreaNuovo, where the plain create meets the
        ' same obstacle.
        cn.Execute(sql)
        ' On success the rebuild is complete. Leaving here keeps control from falling into
        ' CreaNuovo, where a second CREATE without DROP_EXISTING would fail on the name that now
        ' exists.
        Exit Sub

' Reached when the DROP_EXISTING attempt failed, most often because no index with this name exists
' yet. The same statement is sent again with DROP_EXISTING = OFF to create the index.
CreaNuovo:
        ' Failures of this second attempt are never logged. These include a missing table or
        ' column, or an existing index that the rebuild above could not handle. AggiungiClustered
        ' also runs under On Error Resume Next, so whichever level absorbs the error, the run
        ' moves on to the next pair.
        On Error Resume Next
        ' sql still holds the DROP_EXISTING = ON text from the failed attempt, and the next line
        ' appends to it, so it is cleared first.
        sql = ""
        ' From here the statement is rebuilt line by line as a copy of the first one.
        ' DROP_EXISTING is the only option that differs, so any other option changed in one copy
        ' must be changed in the other. Otherwise an index created on the first run would differ
        ' from the same index rebuilt on a later run.
        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql += vbCrLf & " ("
        ' The key is the same single ascending column as in the first attempt, so the create path
        ' and the rebuild path produce the same key for a given pair.
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql += vbCrLf & " ) "
        sql += vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql += vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql += vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql += vbCrLf & " IGNORE_DUP_KEY = OFF, "
        ' With OFF, the command fails if an index with this name already exists. This branch
        ' therefore only adds indexes and never replaces one.
        sql += vbCrLf & " DROP_EXISTING = OFF, "
        sql += vbCrLf & " ONLINE = OFF, "
        sql += vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        ' The lock options and the PRIMARY filegroup match the first attempt, so an index created
        ' here and one rebuilt later end up in the same place with the same locking.
        sql += vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
        ' This runs under Resume Next, so a failure here is absorbed and execution moves on to End
        ' Sub. The caller gets a normal return whether or not the index exists afterwards, and
        ' nothing reports which of the two attempts, if either, succeeded.
        cn.Execute(sql)
    End Sub

    ''' <summary>
    ''' Runs ALTER INDEX ... REORGANIZE on the index named Chiave of table Tabella. The parameter
    ''' order is index name first, the reverse of Add_Index. Tabella must be a fully qualified,
    ''' bracketed name such as "[Db1].[dbo].[conti]", because it is pasted into the SQL as is. The
    ''' index must already exist under that name, as Add_Index creates them; otherwise the ALTER
    ''' fails and is dropped at Fine.
    ''' </summary>
    Private Sub REORGANIZE_Index(ByRef Chiave As String, ByRef Tabella As String)
        ' Tabella is passed ByRef, so assigning to it directly would change the caller's variable.
        ' The label text is built on this copy, and Tabella keeps its bracketed form for the SQL
        ' below.
        Dim Testo$ = Tabella
        ' Drops the first character, the opening "[". Tabella must be at least one character long.
        ' An empty string would give Right a negative length, which raises an error before the
        ' handler below is in place. That error would then surface in the caller's ErrHandler
        ' rather than at Fine.
        Testo = Right(Testo, Len(Testo) - 1)
        ' Example: "[Db1].[dbo].[conti]" becomes "Db1].[dbo].[conti]" after the previous line,
        ' "Db1 REORGANIZE conti]" after this one, and "Db1 REORGANIZE conti " after the next. The
        ' label then reads "Db1 REORGANIZE conti  Idconto". If the separator is not written
        ' exactly as "].[dbo].[", the label keeps the raw brackets, but the SQL is unaffected.
        Testo = Replace(Testo, "].[dbo].[", " REORGANIZE ")
        ' Every remaining "]" becomes a space, so the table part of the label ends in at least one
        ' space, plus any trailing spaces the caller left after the closing bracket. A "[" still
        ' in the text, as when the separator did not match, stays as it is.
        Testo = Replace(Testo, "]", " ")
        ' The database name on this label comes from the qualified name passed in, not from
        ' Nome_Db as in Add_Index. For the pair IdSede and "[Db1].[dbo].[banchesedi]" the label
        ' reads "Db1 REORGANIZE banchesedi  IdSede", with two spaces between table and index.
        My.Forms.Avvio.Label0.Text = Testo & " " & Chiave
        ' The label is painted before the ALTER begins, so while a long reorganize runs the label
        ' already names the index being worked on.
        My.Forms.Avvio.Label0.Refresh()
        ' Any error from the ALTER, such as a missing index or table, jumps to Fine, and the
        ' procedure returns normally. Such a failure therefore never reaches the caller's
        ' ErrHandler or the text log.
        On Error GoTo Fine
        ' Emptied because the ALTER text is appended to sql, which may still hold an earlier
        ' command. One example is the last CREATE from Add_Index when AggiungiClustered ran
        ' earlier in the same process.
        sql = ""
        ' Tabella already carries its own brackets, so it is not wrapped again here. Trailing
        ' spaces in the passed name, as in "[...].[partitadoppia]  ", fall outside the brackets
        ' and are ignored by SQL Server.
        sql = sql & vbCrLf & " ALTER INDEX  [" & Chiave & "] ON " & Tabella & "  REORGANIZE "
        ' REORGANIZE compacts and reorders the existing index in place rather than rebuilding it.
        ' It takes none of the options Add_Index sets.
        cn.Execute(sql)
        ' Falling through to Fine would end the procedure the same way, since nothing follows that
        ' label.
        Exit Sub

' Landing point for any failed ALTER. Nothing is recorded, and leaving the procedure clears the
' error state before control returns.
Fine:
    End Sub

    ''' <summary>
    ''' Adds or rebuilds one single-column nonclustered index for each table and column pair listed
    ''' below, in the order listed. Each pair is independent: a failure on one, including a missing
    ''' table or column, does not stop the ones after it and is not logged. Running the procedure
    ''' again rebuilds every index that already exists.
    ''' </summary>
    Sub AggiungiClustered()
        ' Add_Index handles its own SQL errors. This statement covers anything that escapes it,
        ' such as the label update or a failure in its CreaNuovo branch, and resumes with the next
        ' pair.
        On Error Resume Next
        ' Add_Index is called with named arguments, so the order in which the two values are
        ' passed does not matter here. The name "chiave:=" matches the Chiave parameter because
        ' Visual Basic names are not case-sensitive.
        Dim Tabella$ = "Acquisti", Chiave$ = "DataReport"
        ' Add_Index never assigns to its ByRef parameters, so Tabella and Chiave still hold these
        ' values after the call returns.
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Both variables are reassigned before every call. A pair that set only one of them would
        ' silently reuse the other value from the pair before.
        Chiave$ = "DataTransazione" : Tabella = "Acquisti"
        ' With Nome_Db "Db1" this call shows "Db1 ADD INDEX Acquisti DataTransazione". It sends
        ' CREATE NONCLUSTERED INDEX [DataTransazione] ON [Acquisti] ( [DataTransazione] Asc ) with
        ' the options set in Add_Index.
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Chiave$ and Chiave name the same variable, because a String variable may repeat its $
        ' type character on later uses without declaring anything new. Tabella is assigned here
        ' without the character and is likewise the one variable declared above.
        Chiave$ = "IdAcquisto" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' IDConto here and IdConto in other tables differ only in case. Each call creates or
        ' rebuilds an index whose stored name has exactly the case written in Chiave.
        Chiave$ = "IDConto" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContoIva" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgettoAdmin" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeLocale" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "Acquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "Acquisti"
        ' NumeroTransazione closes the Acquisti group. Only the Tabella assignment selects the
        ' target table, so a pair copied from one group into another needs its table name changed
        ' as well as its column.
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Datapagamento is written with a lowercase p here and DataPagamento in other tables. The
        ' index created on this table is named Datapagamento exactly, and under a case-insensitive
        ' collation it finds the column whatever case the column itself uses.
        Chiave$ = "Datapagamento" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAcquisto" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' idprogettorendiconto appears in several tables with different capitals, for example
        ' idprogettoRendiconto in BilancioRiassunto. Each spelling becomes the stored name of that
        ' table's index.
        Chiave$ = "idprogettorendiconto" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsede" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "numerotransazione" : Tabella = "AcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' AreaBilOng gets IdConto and IdAreaBil here, and a third index, IdAreaEts, in the block
        ' near the end of this list.
        Chiave$ = "IdConto" : Tabella = "AreaBilOng"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaBil" : Tabella = "AreaBilOng"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' AreaBilProgetti likewise receives IdAreaEts further down. The reorganize pass touches
        ' IdAreaBil, IdProgetto and IdAreaEts of this table.
        Chiave$ = "IdAreaBil" : Tabella = "AreaBilProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idprogetto" : Tabella = "AreaBilProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' AreeBilanci has a single pair. REORGANIZEKeys also reorganizes its IdAreaBil index,
        ' passing the table name there with four trailing spaces.
        Chiave$ = "IdAreaBil" : Tabella = "AreeBilanci"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaGeo" : Tabella = "AreeGeografiche"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "AreeGeografiche"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedePrincipale" : Tabella = "AreeGeografiche"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The pair AreeGeograficheSede and DataInvio yields the index [DataInvio] ON
        ' [AreeGeograficheSede] ( [DataInvio] Asc ) and the label "Db1 ADD INDEX
        ' AreeGeograficheSede DataInvio".
        Chiave$ = "DataInvio" : Tabella = "AreeGeograficheSede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaGeo" : Tabella = "AreeGeograficheSede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "AreeGeograficheSede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idsede" : Tabella = "AreeStati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "AreeStati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' banche and BancheSedi are separate table names, and the IDConto index is added to each
        ' of them independently.
        Chiave$ = "IDConto" : Tabella = "banche"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "banche"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The reorganize pass writes this table as [banchesedi], all in lowercase, and its first
        ' index there as Idconto.
        Chiave$ = "IDConto" : Tabella = "BancheSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDProgetto" : Tabella = "BancheSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDSede" : Tabella = "BancheSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDValuta" : Tabella = "BancheSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Tables with a single pair, such as beneficiari and bilanciomastri, get exactly one index
        ' from this procedure.
        Chiave$ = "idProgetto" : Tabella = "beneficiari"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdMacro" : Tabella = "bilanciomastri"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The four BilancioRiassunto tables that follow share most of their columns, for example
        ' IdGruppoCoge and IdSedeAmm, and each table gets its own index for each column listed
        ' under it.
        Chiave$ = "IDContatto" : Tabella = "BilancioRiassunto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoCoge" : Tabella = "BilancioRiassunto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettoRendiconto" : Tabella = "BilancioRiassunto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "BilancioRiassunto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSedeCompetenza" : Tabella = "BilancioRiassunto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTipoConto" : Tabella = "BilancioRiassunto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Among these four tables, idareabil, all in lowercase, is listed only for
        ' BilancioRiassuntoDettagliato.
        Chiave$ = "idareabil" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoCoge" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettoRendiconto" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSedeCompetenza" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "BilancioRiassuntoDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoCoge" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettoRendiconto" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSedeCompetenza" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTipoConto" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "BilancioRiassuntoMcs"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoCoge" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettoRendiconto" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSedeCompetenza" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "BilancioRiassuntoMcsDettagliato"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BolleDettaglio gets separate indexes for IdOrdine, IdOrdineDettaglio and
        ' IdOrdineProgressivo. Each covers one column, so none of them orders rows by more than
        ' that single column.
        Chiave$ = "IdArticolo" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idBolla" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFattura" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFatturaDettaglio" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idGruppo" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdineDettaglio" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdineProgressivo" : Tabella = "BolleDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Idbolla here and idBolla in BolleDettaglio and BollePiede become index names with
        ' exactly those cases.
        Chiave$ = "Idbolla" : Tabella = "BolleIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "BolleIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFattura" : Tabella = "BolleIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idlistino" : Tabella = "BolleIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "BolleIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoOrdine" : Tabella = "BolleIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idBolla" : Tabella = "BollePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "BollePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idGruppo" : Tabella = "BollePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "BollePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idOrdinepiede" : Tabella = "BollePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BudgetPagamenti and BudgetVenditeIncassi further down list the same five columns:
        ' DataPagamento, IDBanca, IdConto, IdData and IdDebito. BudgetVenditeIncassi adds NRrate.
        Chiave$ = "DataPagamento" : Tabella = "BudgetPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBanca" : Tabella = "BudgetPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BudgetPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdData" : Tabella = "BudgetPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDebito" : Tabella = "BudgetPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idprogetto" : Tabella = "BudgetRiepilogo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The table name BudgetsAttività contains an accented letter. It goes into the SQL inside
        ' brackets, unchanged, like every other name.
        Chiave$ = "IdContatto" : Tabella = "BudgetsAttività"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BudgetsAttività"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idtipo" : Tabella = "BudgetsAttività"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "BudgetsCoFinanziati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BudgetsCoFinanziati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "BudgetsCoFinanziati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "BudgetsCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "BudgetsCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BudgetsMae gets one index on DataFine and another on DataInizio, each covering its
        ' column alone.
        Chiave$ = "DataFine" : Tabella = "BudgetsMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataInizio" : Tabella = "BudgetsMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "BudgetsMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BudgetsMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "BudgetsMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "BudgetsMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataPagamento" : Tabella = "BudgetVenditeIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBanca" : Tabella = "BudgetVenditeIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BudgetVenditeIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdData" : Tabella = "BudgetVenditeIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDebito" : Tabella = "BudgetVenditeIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NRrate" : Tabella = "BudgetVenditeIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBanca" : Tabella = "BudgetVenditeMensili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdBudget" : Tabella = "BudgetVenditeMensili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "BudgetVenditeMensili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDPagamento" : Tabella = "BudgetVenditeMensili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The busta tables from here are spelled with mixed case, such as bustedettaglio,
        ' BustePagaIrpef and bustetesta, and each goes into the SQL exactly as written.
        Chiave$ = "idbusta" : Tabella = "bustedettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "bustedettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "bustedettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idbusta" : Tabella = "BustePagaIrpef"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "BustePagaIrpef"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "BustePagaLocoLocalCharges"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSede" : Tabella = "BustePagaLocoLocalCharges"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idStato" : Tabella = "BustePagaLocoLocalCharges"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Here and in several later tables, such as CespitiConservazione and progetti, the indexed
        ' column is ID. Add_Index only checks for an existing index named ID, so if another index
        ' under a different name already covers the column, this call adds one more index on it.
        Chiave$ = "ID" : Tabella = "bustetabellacontiutili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "bustetabellacontiutili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "bustetabellacontiutili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' bustetesta gets one index for each column from DataBusta to NumeroTransazione. Every
        ' column listed gets its own one-column index.
        Chiave$ = "DataBusta" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataPagamento" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdBusta" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeLocale" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "bustetesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BusteTestaPagamento shares Datapagamento, IDConto, idprogettorendiconto, idsede,
        ' IdSedeAmm, idValuta and numerotransazione with AcquistiPagamenti, with the same
        ' spellings. Instead of DataReport and IdAcquisto it has IdBusta and IdSedeLocale.
        Chiave$ = "Datapagamento" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdBusta" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsede" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeLocale" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "numerotransazione" : Tabella = "BusteTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "CalcoloForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idconto" : Tabella = "CalcoloForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "CalcoloForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Fine here is a column of cambi and has no link to the Fine label inside
        ' REORGANIZE_Index. The SQL sent is CREATE NONCLUSTERED INDEX [Fine] ON [cambi] ( [Fine]
        ' Asc ) with the usual options.
        Chiave$ = "Fine" : Tabella = "cambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "cambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "cambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "cambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Inizio and Fine receive two separate indexes, so each date column is ordered on its own
        ' and no index covers the pair together.
        Chiave$ = "Inizio" : Tabella = "cambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' CambiDiretti, CambiFissi, cambistati, CambiUic and CambiUn, which follow, all list Fine,
        ' IdProgetto, IdSede, IdValuta and Inizio like cambi. Some of them add extra columns such
        ' as IdValutaReport, ID or IsoValuta.
        Chiave$ = "Fine" : Tabella = "CambiDiretti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "CambiDiretti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "CambiDiretti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "CambiDiretti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Inizio" : Tabella = "CambiDiretti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Fine" : Tabella = "CambiFissi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "CambiFissi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "CambiFissi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "CambiFissi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValutaReport" : Tabella = "CambiFissi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Inizio" : Tabella = "CambiFissi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' CambiInfoEuro has only Fine, Inizio and IsoValuta, so it gets no IdProgetto, IdSede or
        ' IdValuta index from this list.
        Chiave$ = "Fine" : Tabella = "CambiInfoEuro"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Inizio" : Tabella = "CambiInfoEuro"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IsoValuta" : Tabella = "CambiInfoEuro"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Fine" : Tabella = "cambistati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "cambistati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "cambistati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "cambistati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "cambistati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Inizio" : Tabella = "cambistati"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Fine" : Tabella = "CambiUic"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "CambiUic"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "CambiUic"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "CambiUic"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Inizio" : Tabella = "CambiUic"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IsoValuta" : Tabella = "CambiUic"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Fine" : Tabella = "CambiUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "CambiUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "CambiUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "CambiUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Inizio" : Tabella = "CambiUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IsoValuta" : Tabella = "CambiUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Cespiti and the Cespiti tables after it each index an IdCespite column. Each table's
        ' IdCespite index is a separate object.
        Chiave$ = "DataAcquisto" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCespite" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdField" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrigine" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCompetenza" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "Cespiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "CespitiAmmortamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCespite" : Tabella = "CespitiAmmortamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "CespitiAmmortamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "CespitiAmmortamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "CespitiAmmortamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "CespitiConservazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Chiusa and Importo are indexed like any other column. Add_Index builds the same
        ' statement whatever the column type, so the server decides whether the column can be
        ' indexed.
        Chiave$ = "Chiusa" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataAvvio" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataFine" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCespite" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoOfferta" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Importo" : Tabella = "CespitiGareOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataApprovazione" : Tabella = "CespitiOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataOfferta" : Tabella = "CespitiOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCespite" : Tabella = "CespitiOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "CespitiOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoOfferta" : Tabella = "CespitiOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "CespitiOfferte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "CespitiProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "CespitiTipoBene"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' IDFornitore on ClientiCrediti and IdFornitore on the other Clienti tables produce index
        ' names that differ only in case.
        Chiave$ = "DataEmissione" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataRegistrazione" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBanca" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDFornitore" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdPagamento" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgettoRendiconto" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsede" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTransazione" : Tabella = "ClientiCrediti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "dataDistinta" : Tabella = "ClientiFattureAnticipate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "ClientiFattureAnticipate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroDistinta" : Tabella = "ClientiFattureAnticipate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' ClientiImpegniContatore gets one index, on Anno.
        Chiave$ = "Anno" : Tabella = "ClientiImpegniContatore"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataScadenza" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDAttivita" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDGeoProvenienza" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDSede" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTraIva" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Numerotransazione" : Tabella = "ClientiImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataContratto" : Tabella = "ClientiImpegniProgettiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "ClientiImpegniProgettiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdPagamento" : Tabella = "ClientiImpegniProgettiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTraIva" : Tabella = "ClientiImpegniProgettiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataAcquisto" : Tabella = "ClientiImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDAttivita" : Tabella = "ClientiImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "ClientiImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDGeoProvenienza" : Tabella = "ClientiImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTransazione" : Tabella = "ClientiImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "ClientiImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' ClientiIncassi has both DataPagamento and DataPagato, and each gets its own index.
        Chiave$ = "DataPagamento" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataPagato" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBanca" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdData" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDebito" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDPagamento" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettoRendiconto" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsede" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTransazione" : Tabella = "ClientiIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataPagato" : Tabella = "ClientiRateIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBanca" : Tabella = "ClientiRateIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDebito" : Tabella = "ClientiRateIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "ClientiRateIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdRata" : Tabella = "ClientiRateIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTransazione" : Tabella = "ClientiRateIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' IdScadenziario is indexed both here and on FornitoriEmettiPagamenti, as two independent
        ' indexes.
        Chiave$ = "IdFornitore" : Tabella = "ClientiRiba"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdScadenziario" : Tabella = "ClientiRiba"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "ClientiRibaEmesse"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdRiba" : Tabella = "ClientiRibaEmesse"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "comuni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoRimessa" : Tabella = "CondizioniPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' contatti gets IdContatto, IdSede, IdStato and IdTipoAnagrafica. REORGANIZEKeys later
        ' names its IdContatto index as Idcontatto.
        Chiave$ = "IdContatto" : Tabella = "contatti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "contatti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "contatti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoAnagrafica" : Tabella = "contatti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "contattidaelenco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "ContattiSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSede" : Tabella = "ContattiSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' conti gets its first set of indexes here, from ContoReport to IDTitolo. The block near
        ' the end adds four more indexes on the same table.
        Chiave$ = "ContoReport" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' idgruppi, in lowercase, becomes the stored index name. REORGANIZEKeys refers to it as
        ' Idgruppi on [conti].
        Chiave$ = "idgruppi" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoCoge" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdMastro" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTipoConto" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTitolo" : Tabella = "conti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "ContiBadge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "ContiDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDDipendenza" : Tabella = "ContiDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDSede" : Tabella = "ContiDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDconto" : Tabella = "ContiForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idGruppo" : Tabella = "ContiIrap"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppo" : Tabella = "ContiOneriStruttura"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "ContiTitoli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTitolo" : Tabella = "ContiTitoli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "contributi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoContributo" : Tabella = "contributi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' ControlloProceduraAcquisti receives six indexes, from DutyDate to IdValuta.
        Chiave$ = "DutyDate" : Tabella = "ControlloProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "ControlloProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "ControlloProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProcedura" : Tabella = "ControlloProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "ControlloProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "ControlloProceduraAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' datereport gets one index on ID and another on IdData.
        Chiave$ = "ID" : Tabella = "datereport"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdData" : Tabella = "datereport"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idCategoria" : Tabella = "DonatoreCategoria"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonatore" : Tabella = "DonatoreCategoria"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Donatori gets its indexes from DataInizio to idStato. REORGANIZEKeys later addresses
        ' three of them on [donatori]: Idcontatto, DataInizio and idTipoContatto.
        Chiave$ = "DataInizio" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idArea" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idcampagna" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTipoContatto" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idorigine" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsettore" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSottotipo" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idStato" : Tabella = "Donatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTipo" : Tabella = "DonatoriaAreeTipi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaInteresse" : Tabella = "donatoriClassificazioneInteressi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "donatoriClassificazioneInteressi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoInteresse" : Tabella = "donatoriClassificazioneInteressi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonatore" : Tabella = "DonatoriDettagliInteresse"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTipo" : Tabella = "DonatoriDettagliInteresse"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDonatore" : Tabella = "DonatoriFlags"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFlag" : Tabella = "DonatoriFlags"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "DonatoriMailing"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Id" : Tabella = "DonatoriTipoAcesso"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataInizio" : Tabella = "Donazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idArea" : Tabella = "Donazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "Donazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idStato" : Tabella = "Donazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' DonazioniAperte is indexed on sixteen columns, from DataInizio to idStato, each in its
        ' own one-column index.
        Chiave$ = "DataInizio" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataSospensione" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idArea" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idBeneficiario" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContoPartner" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContoSad" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idCorrispondente" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDestinatario" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idPeriodo" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogetto" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idReferente" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSettore" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSottotipo" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSponsor" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idStato" : Tabella = "DonazioniAperte"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTipo" : Tabella = "DonazioniAreeTipi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "DonazioniBeneficiari"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataCampagna" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idcampagna" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idControparte" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazione" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idorigine" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSettore" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSottotipo" : Tabella = "DonazioniDettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' DonazioniIncassi gets nineteen indexes in all, the most for any table in this list apart
        ' from the partitadoppia tables.
        Chiave$ = "DataInizio" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdBeneficiario" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContoCp" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContoOng" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContoPartner" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "iddonatore" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazione" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazioneRicevuta" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idOrigeCompensazione" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idperiodo" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsedeAmm" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsedecompetenza" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' DataFine and DataDonazione are listed after idValuta. The order of the calls only
        ' decides when each index is built, not which indexes exist at the end.
        Chiave$ = "DataFine" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataDonazione" : Tabella = "DonazioniIncassi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' DonazioniInviate gets eleven indexes, from idBanca to IdConto. REORGANIZEKeys addresses
        ' the same eleven.
        Chiave$ = "idBanca" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idCorrispondente" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDistinta" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazione" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idrigaincasso" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataFine" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTrasferimento" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "DonazioniInviate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idBeneficiario" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContoInvii" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idControparte" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazione" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataDonazione" : Tabella = "DonazioniRicevute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataDonazione" : Tabella = "DonazioniRicevuteBenefattori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "DonazioniRicevuteBenefattori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazione" : Tabella = "DonazioniRicevuteBenefattori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "iddonatore" : Tabella = "DonazioniSponsorizzazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDonazione" : Tabella = "DonazioniSponsorizzazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSponsor" : Tabella = "DonazioniSponsorizzazioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' idstatoCoordinamento, idstatoDipendenza and idstatoSede are three distinct columns, so
        ' they get three separate indexes.
        Chiave$ = "IdAreaGeo" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDipendenza" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsede" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedePrincipale" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idstatoCoordinamento" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idstatoDipendenza" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idstatoSede" : Tabella = "Elencocoordinamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "elencosedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Id" : Tabella = "ElencoSediBilanci"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idDataInvio" : Tabella = "ElencoSediDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDipendenza" : Tabella = "ElencoSediDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "ElencoSediDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "ElencoSediDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idFinanziatore" : Tabella = "finanziatore"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSottoSettore" : Tabella = "finanziatore"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDFornitore" : Tabella = "FornitoriAcquisti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDebito" : Tabella = "FornitoriAcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "FornitoriAcquistiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDFornitore" : Tabella = "FornitoriDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Iddebito" : Tabella = "FornitoriEmettiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "FornitoriEmettiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdScadenziario" : Tabella = "FornitoriEmettiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTransazione" : Tabella = "FornitoriEmettiPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDAttivita" : Tabella = "FornitoriImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "FornitoriImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDGeoProvenienza" : Tabella = "FornitoriImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDImpegno" : Tabella = "FornitoriImpegniProgetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "FornitoriImpegniProgettiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDImpegno" : Tabella = "FornitoriImpegniProgettiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDImpegno" : Tabella = "FornitoriImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTransazione" : Tabella = "FornitoriImpegniSpesi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDebito" : Tabella = "FornitoriPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFornitore" : Tabella = "FornitoriPagamenti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' gruppicoge, written in lowercase here, gets IdGruppi, IDGruppo, IDMacro and
        ' IdSottogruppi. The block near the end adds five more indexes to GruppiCoge.
        Chiave$ = "IdGruppi" : Tabella = "gruppicoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDGruppo" : Tabella = "gruppicoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacro" : Tabella = "gruppicoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSottogruppi" : Tabella = "gruppicoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' GruppiCogeRiclCee and GruppiCogeRiclCeeNew share IdCodice, IDMacro, IDMacroContiCoge and
        ' Ordine. Only the first gets IdGroup here, and it also receives IdGruppoC1 to IdGruppoC3
        ' later.
        Chiave$ = "IdCodice" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGroup" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacro" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacroContiCoge" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Ordine" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCodice" : Tabella = "GruppiCogeRiclCeeNew"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacro" : Tabella = "GruppiCogeRiclCeeNew"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacroContiCoge" : Tabella = "GruppiCogeRiclCeeNew"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Ordine" : Tabella = "GruppiCogeRiclCeeNew"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "NotaDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "NotaDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "NotaDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "NotaIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "NoteDiDebito"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "NoteDiDebito"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContoCp" : Tabella = "NoteDiDebito"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDNota" : Tabella = "NoteDiDebito"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacroContiCoge" : Tabella = "OrdineBilancio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Ordine" : Tabella = "OrdineBilancio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "OrdineDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContatto" : Tabella = "ordineIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFattura" : Tabella = "ordineIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "ordineIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "ordineIntestazione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "OrdinePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "OrdinePiede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Partitadoppia gets seventeen indexes in this group, and six more are added in the block
        ' near the end under the spelling PartitaDoppia.
        Chiave$ = "Badge" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ComodoAutonumberSede" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataFattura" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idgruppo" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCompetenza" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeLocale" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Loco comes after NumeroTransazione and is listed only for Partitadoppia, not for
        ' partitadoppiaExtra or partitadoppiaFiFo.
        Chiave$ = "Loco" : Tabella = "Partitadoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContattoRendiconto" : Tabella = "PartitadoppiaCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdContattoRimborso" : Tabella = "PartitadoppiaCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idsede" : Tabella = "PartitadoppiaCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTransazione" : Tabella = "PartitadoppiaCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "PartitadoppiaCoFinanziatori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' NumeroTransazione and NumeroTransazione1 to NumeroTransazione3 of partitadoppiaCollegate
        ' each get their own index, rather than one index over all four columns.
        Chiave$ = "IDSede" : Tabella = "partitadoppiaCollegate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "partitadoppiaCollegate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione1" : Tabella = "partitadoppiaCollegate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione2" : Tabella = "partitadoppiaCollegate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione3" : Tabella = "partitadoppiaCollegate"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PartitaDoppiaDiffCambi gets twelve indexes, from DataReport to NumeroTransazione.
        Chiave$ = "DataReport" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idgruppo" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCompetenza" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "PartitaDoppiaDiffCambi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PartitaDoppiaDiffCambiEco also gets twelve. It has IdProgettoAdmin where
        ' PartitaDoppiaDiffCambi has DataReport.
        Chiave$ = "DataTransazione" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idgruppo" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgettoAdmin" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCompetenza" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "PartitaDoppiaDiffCambiEco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' partitadoppiaExtra gets nineteen indexes. It lacks Loco, which Partitadoppia has, and
        ' adds IdOrigine, IdProgettoAdmin and NumeroTransazioneTemp.
        Chiave$ = "Badge" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ComodoAutonumberSede" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataFattura" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idgruppo" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrigine" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgettoAdmin" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCompetenza" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeLocale" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazioneTemp" : Tabella = "partitadoppiaExtra"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' partitadoppiaFiFo has the largest group, twenty-one indexes. badge is written in
        ' lowercase here and Badge on the other two tables.
        Chiave$ = "badge" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ComodoAutonumberSede" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataTransazione" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idgruppo" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdImpegnoDettaglio" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrigine" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgettoAdmin" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCompetenza" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeCosto" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeLocale" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IsoValuta" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "partitadoppiaFiFo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PartitaDoppiaRipartizioni indexes IdSede and NumeroTransazione together with their
        ' Origine counterparts, IdSedeOrigine and NumeroTransazioneOrigine, one index per column.
        Chiave$ = "IdSede" : Tabella = "PartitaDoppiaRipartizioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeOrigine" : Tabella = "PartitaDoppiaRipartizioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "PartitaDoppiaRipartizioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazioneOrigine" : Tabella = "PartitaDoppiaRipartizioni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "PercipientiDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdPercipienti" : Tabella = "PercipientiDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "PercipientiDettaglio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "PercipientiIrpef"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idPercipienti" : Tabella = "PercipientiIrpef"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSede" : Tabella = "PercipientiIrpef"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "PercipientiIrpef"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PercipientiTesta gets twelve indexes, from DataFattura to NumeroTransazione.
        Chiave$ = "DataFattura" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataPagamento" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataPercipienti" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContatto" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdPercipienti" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroFattura" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "PercipientiTesta"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PercipientiTestaPagamento follows the lowercase spellings used on the other Pagamento
        ' tables, such as idprogettorendiconto and numerotransazione.
        Chiave$ = "Datapagamento" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataReport" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDgruppo" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdPercipienti" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idprogettorendiconto" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idsede" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "numerotransazione" : Tabella = "PercipientiTestaPagamento"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Personale gets fourteen indexes. REORGANIZEKeys reorganizes eleven of them and leaves
        ' out Anno, DataFunzione and DataProrogata.
        Chiave$ = "Anno" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataContratto" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataFine" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataFunzione" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataProrogata" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Datastart" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idContatto" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idConto" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdFunzione" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsede" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTipoContatto" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoContributo" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "Personale"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idpersona" : Tabella = "PersonaleAcconti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idpersona" : Tabella = "Personaledettagli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PrevisionaleAnno and PrevisionaleDebiti list the same six columns, with ANNO written in
        ' capitals in both.
        Chiave$ = "ANNO" : Tabella = "PrevisionaleAnno"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "PrevisionaleAnno"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProposta" : Tabella = "PrevisionaleAnno"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdRisorsa" : Tabella = "PrevisionaleAnno"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsedecompetenza" : Tabella = "PrevisionaleAnno"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "PrevisionaleAnno"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ANNO" : Tabella = "PrevisionaleDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "PrevisionaleDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProposta" : Tabella = "PrevisionaleDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdRisorsa" : Tabella = "PrevisionaleDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsedecompetenza" : Tabella = "PrevisionaleDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "PrevisionaleDebiti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "ProgetiTipoSpesa"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' progetti gets nine indexes, from ID to IdValutaReport. REORGANIZEKeys addresses all
        ' nine, writing ID as Id.
        Chiave$ = "ID" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDataBilancio" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDate" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDateEnd" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDateProroga" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDateStart" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idFinanziatore" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValutaReport" : Tabella = "progetti"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idFinanziatore" : Tabella = "progettiarchivio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "progettiarchivio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "progettiarchivio"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Id" : Tabella = "ProgettiDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDSede" : Tabella = "ProgettiDipendenze"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "ProgettiReports"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idProgetto" : Tabella = "ProgettiSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSede" : Tabella = "ProgettiSedi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdNatura" : Tabella = "progettiServizi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Idprogetto" : Tabella = "progettiServizi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "progettitermine"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDStato" : Tabella = "progettitermine"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgettoPrincipale" : Tabella = "progettitermine"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The reorganize list writes this table as progettitermineHq.
        Chiave$ = "IdProgetto" : Tabella = "ProgettiTermineHq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "id" : Tabella = "ProgettiTitoli"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Anno" : Tabella = "ProgettiTransfers"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "ProgettiTransfers"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeDestino" : Tabella = "ProgettiTransfers"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeInvio" : Tabella = "ProgettiTransfers"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "ProgettiTransfers"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' ProjectFlussi gets eight indexes, starting with one on the column Data.
        Chiave$ = "Data" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipocontributo" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idTipoMov" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValuta" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdValutaOrigine" : Tabella = "ProjectFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "ProjectTipiFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idGruppi" : Tabella = "ProjectTipiFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdMacro" : Tabella = "ProjectTipiFlussi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "ProventiForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idData" : Tabella = "ProventiForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "ProventiForfait"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' ProventiPartners gets seven indexes. REORGANIZEKeys reorganizes six of them, all except
        ' Anno.
        Chiave$ = "Anno" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idData" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idSede" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoContributo" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "ProventiPartners"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAutonumberOrigine" : Tabella = "ProventiRicavi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "ProventiRicavi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idData" : Tabella = "ProventiRicavi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "ProventiRicavi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdRisorsa" : Tabella = "ProventiRicavi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoContributo" : Tabella = "ProventiRicavi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' sede gets idDataInvio, IdSede and IdStato.
        Chiave$ = "idDataInvio" : Tabella = "sede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "sede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdStato" : Tabella = "sede"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSettore" : Tabella = "sottosettori"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The TabellaContiUtili tables from here index ID or id together with IDConto, except
        ' TabellaContiUtiliFlag, which has IdConto only.
        Chiave$ = "ID" : Tabella = "tabellacontiutili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "tabellacontiutili"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "id" : Tabella = "TabellaContiUtiliContributi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "TabellaContiUtiliContributi"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "ID" : Tabella = "TabellaContiUtiliFatture"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "TabellaContiUtiliFatture"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdConto" : Tabella = "TabellaContiUtiliFlag"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "id" : Tabella = "TabellaContiUtiliTransfersHq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "TabellaContiUtiliTransfersHq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' TabellaMae and TabellaUn list the same five columns, and TabellaUn adds idValuta.
        Chiave$ = "datafine" : Tabella = "TabellaMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataInizio" : Tabella = "TabellaMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idconto" : Tabella = "TabellaMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDprogetto" : Tabella = "TabellaMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idtipoconto" : Tabella = "TabellaMae"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "datafine" : Tabella = "TabellaUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "DataInizio" : Tabella = "TabellaUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idconto" : Tabella = "TabellaUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDprogetto" : Tabella = "TabellaUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idtipoconto" : Tabella = "TabellaUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idValuta" : Tabella = "TabellaUn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' tipi_di_conto sits inside brackets like every table name, so the underscores need no
        ' further quoting.
        Chiave$ = "IdFinanziatore" : Tabella = "tipi_di_conto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTipoConto" : Tabella = "tipi_di_conto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDConto" : Tabella = "tipoanagrafica"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoAnagrafica" : Tabella = "tipoanagrafica"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "id" : Tabella = "TipoAnagraficaCPartite"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDTipoContatto" : Tabella = "tipocontatto"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipoContributo" : Tabella = "tipocontributo"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Transfershq gets fifteen indexes, from ID to numerotransazionedc.
        Chiave$ = "ID" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContoBanca" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContoDC" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDContoSpese" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDate" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdDestinazione" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrigine" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgetto" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdProgettoAdmin" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' IdSede1 is a distinct column from IdSede, so it gets its own index, named IdSede1.
        Chiave$ = "IdSede1" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSedeAmm" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "idsedelocale" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "NumeroTransazione" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "numerotransazionedc" : Tabella = "Transfershq"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' valute gets Id and IdSede, and valuteLoco gets the same two plus IdOld.
        Chiave$ = "Id" : Tabella = "valute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "valute"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Id" : Tabella = "valuteLoco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOld" : Tabella = "valuteLoco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdSede" : Tabella = "valuteLoco"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' macroconticoge gets one index here, IdMacroEts, which REORGANIZEKeys also reorganizes.
        Chiave$ = "IdMacroEts" : Tabella = "macroconticoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The pairs from here on add columns to tables already handled above, such as AreaBilOng,
        ' AreaBilProgetti, PartitaDoppia, GruppiCoge and CONTI. Because the index name is the
        ' column name, a new column adds a separate index. Listing a column again would only
        ' rebuild the same index a second time.
        Chiave$ = "IdAreaEts" : Tabella = "AreaBilOng"
        ' This call shows "Db1 ADD INDEX AreaBilOng IdAreaEts" and builds CREATE NONCLUSTERED
        ' INDEX [IdAreaEts] ON [AreaBilOng] ( [IdAreaEts] Asc ).
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaEts" : Tabella = "AreaBilProgetti"
        ' The same IdAreaEts index name is used on AreaBilProgetti. It is a separate index because
        ' it belongs to a different table.
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' "PartitaDoppia" here and "Partitadoppia" above resolve to the same table only if the
        ' database collation is case-insensitive. The same holds for PartitaDoppiaEXTRA and
        ' partitadoppiaExtra, GruppiCoge and gruppicoge, and CONTI and conti. Under a
        ' case-sensitive collation these names would not match the existing tables, and the calls
        ' would fail without any trace.
        Chiave$ = "IDMacroP" : Tabella = "PartitaDoppia"
        ' The first of six PartitaDoppia columns in this block. All six are also reorganized on
        ' [PartitaDoppia] in REORGANIZEKeys.
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDModuloP" : Tabella = "PartitaDoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDAreaBilP" : Tabella = "PartitaDoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDQuadroP" : Tabella = "PartitaDoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDGruppiP" : Tabella = "PartitaDoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' EtsLocked is added for PartitaDoppia only. The PartitaDoppiaEXTRA pairs below stop at
        ' IDGruppiP.
        Chiave$ = "EtsLocked" : Tabella = "PartitaDoppia"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' PartitaDoppiaEXTRA gets IDMacroP, IDModuloP, IDAreaBilP, IDQuadroP and IDGruppiP, the
        ' same order as the PartitaDoppia pairs above.
        Chiave$ = "IDMacroP" : Tabella = "PartitaDoppiaEXTRA"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDModuloP" : Tabella = "PartitaDoppiaEXTRA"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDAreaBilP" : Tabella = "PartitaDoppiaEXTRA"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDQuadroP" : Tabella = "PartitaDoppiaEXTRA"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDGruppiP" : Tabella = "PartitaDoppiaEXTRA"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' GruppiCoge gets five more indexes here: IdQuadro, IdAreaBil, IDBilCee, IDBilETS and
        ' IDAreaOng.
        Chiave$ = "IdQuadro" : Tabella = "GruppiCoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaBil" : Tabella = "GruppiCoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBilCee" : Tabella = "GruppiCoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDBilETS" : Tabella = "GruppiCoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDAreaOng" : Tabella = "GruppiCoge"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' CONTI gets four more indexes here: IdAreaBil, IdQuadro, IdAreaEts and IdGruppiEts.
        Chiave$ = "IdAreaBil" : Tabella = "CONTI"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdQuadro" : Tabella = "CONTI"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaEts" : Tabella = "CONTI"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppiEts" : Tabella = "CONTI"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' IdGruppoC1, IdGruppoC2 and IdGruppoC3 are three columns and get three separate
        ' one-column indexes.
        Chiave$ = "IdGruppoC1" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoC2" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppoC3" : Tabella = "GruppiCogeRiclCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' The value "Id " ends with a space, which lands inside the brackets of both the index
        ' name and the column, giving CREATE NONCLUSTERED INDEX [Id ] ON [BilancioRiclETS] ( [Id ]
        ' Asc ). REORGANIZEKeys writes this index name as Id.
        Chiave$ = "Id " : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdModello" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdQuadro" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdArea" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' Par1 to Par5 get five separate indexes, one per column, not one index over all five.
        Chiave$ = "Par1" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Par2" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Par3" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Par4" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Par5" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppi" : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' "IdEtsConn " also carries a trailing space into the brackets, so the text holds
        ' [IdEtsConn ] in both places. The reorganize list writes it as IdEtsConn.
        Chiave$ = "IdEtsConn " : Tabella = "BilancioRiclETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BilancioRelazioneDiMissione gets IdTipo, and BilancioRelazioneDiMissioneAnni, below,
        ' gets IdNum, IdTipo and Anno.
        Chiave$ = "IdTipo" : Tabella = "BilancioRelazioneDiMissione"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdNum" : Tabella = "BilancioRelazioneDiMissioneAnni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipo" : Tabella = "BilancioRelazioneDiMissioneAnni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "Anno" : Tabella = "BilancioRelazioneDiMissioneAnni"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipo" : Tabella = "BilancioAreeAttETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdArea" : Tabella = "BilancioAreeAttETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdAreaAdO" : Tabella = "BilancioAreeAttETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BilancioQuadriETS gets five indexes, from Id to IdArea, including IdQuadroCEE.
        Chiave$ = "Id" : Tabella = "BilancioQuadriETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdModello" : Tabella = "BilancioQuadriETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdQuadro" : Tabella = "BilancioQuadriETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdQuadroCEE" : Tabella = "BilancioQuadriETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdArea" : Tabella = "BilancioQuadriETS"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BilancioQuadriETS_CashFlow is written here with no space. REORGANIZEKeys writes it with
        ' a space before the closing bracket.
        Chiave$ = "Id" : Tabella = "BilancioQuadriETS_CashFlow"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdTipo" : Tabella = "BilancioQuadriETS_CashFlow"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdOrdine" : Tabella = "BilancioQuadriETS_CashFlow"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BilancioRiclETSConn gets six indexes, from Id to IdEcon.
        Chiave$ = "Id" : Tabella = "BilancioRiclETSConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdModello" : Tabella = "BilancioRiclETSConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdQuadro" : Tabella = "BilancioRiclETSConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdArea" : Tabella = "BilancioRiclETSConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGruppi" : Tabella = "BilancioRiclETSConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdEcon" : Tabella = "BilancioRiclETSConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' IdEcon is indexed on BilRendicontoGestionaleConn as well as on BilancioRiclETSConn, as
        ' two independent indexes.
        Chiave$ = "IdEcon" : Tabella = "BilRendicontoGestionaleConn"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        ' BilancioRiclETSConnOneriCee gets eight indexes, from IdNum to IdNumOneri. REORGANIZEKeys
        ' lists the same eight in the same order.
        Chiave$ = "IdNum" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdQuadro" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IDMacroCee" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCodiceNew" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdCodice" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdGroup" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdNumOrigine" : Tabella = "BilancioRiclETSConnOneriCee"
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

        Chiave$ = "IdNumOneri" : Tabella = "BilancioRiclETSConnOneriCee"
        ' After this pair the procedure reaches End Sub. Its Resume Next setting ends with it and
        ' does not carry over to the caller.
        Add_Index(Tabella:=Tabella, chiave:=Chiave)

    End Sub

    ''' <summary>
    ''' Reorganizes a fixed subset of the indexes that AggiungiClustered creates, one ALTER INDEX
    ''' per pair, in the order listed. Indexes that do not exist are skipped silently inside
    ''' REORGANIZE_Index. Only errors raised outside that procedure's own handler reach ErrHandler
    ''' below.
    ''' </summary>
    Public Sub REORGANIZEKeys()
        ' ErrHandler logs the command text and resumes after the failing call, so a single bad
        ' pair never ends the run.
        On Error GoTo ErrHandler
        ' The local names are the reverse of REORGANIZE_Index's parameters. Tabella$ holds the
        ' column (index) name and Chiave$ holds the fully qualified table. Every call below passes
        ' them by position, so the column lands in the Chiave parameter and the table in Tabella,
        ' which is what the ALTER INDEX needs. Swapping the arguments, or switching to named
        ' arguments that reuse these local names, would put the table name where the index name
        ' belongs. Every command would then fail and be dropped silently at Fine.
        Dim Tabella$ = "DataReport", Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia] "
        ' With Nome_Db "Db1" and one trailing space, the label reads "Db1 REORGANIZE partitadoppia
        ' DataReport", with three spaces. The SQL is ALTER INDEX  [DataReport] ON
        ' [Db1].[dbo].[partitadoppia]   REORGANIZE.
        REORGANIZE_Index(Tabella, Chiave)

        ' From this pair on, the table string has two trailing spaces instead of one. They sit
        ' outside the brackets and only widen the gap in the label and in the SQL.
        Tabella$ = "DataFattura" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)


        Tabella$ = "dataTransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)


        Tabella$ = "idContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppo" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idprogetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idprogettorendiconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idsede" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeAmm" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeCompetenza" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "numerotransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        ' Badge is reorganized on partitadoppia only. The partitadoppiaextra pairs below do not
        ' include it, although Add_Index creates Badge on that table too.
        Tabella$ = "Badge" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppia]  "
        REORGANIZE_Index(Tabella, Chiave)

        ' For this pair the label reads "Db1 REORGANIZE partitadoppiaCollegate
        ' NumeroTransazione": three spaces from the bracket and the two trailing spaces, and one
        ' more from the separator.
        Tabella$ = "NumeroTransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaCollegate]  "
        REORGANIZE_Index(Tabella, Chiave)


        ' partitadoppiacollegate is written in lowercase from here, while the pair above wrote
        ' partitadoppiaCollegate.
        Tabella$ = "NumeroTransazione1" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiacollegate]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "NumeroTransazione2" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiacollegate]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "NumeroTransazione3" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiacollegate]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idsede" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiacollegate]  "
        REORGANIZE_Index(Tabella, Chiave)

        ' partitadoppiaextra gets thirteen pairs, from DataReport to numerotransazione. These are
        ' the same columns as the partitadoppia pairs above, without Badge.
        Tabella$ = "DataReport" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataFattura" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "dataTransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)


        Tabella$ = "idContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppo" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idprogetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idprogettorendiconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idsede" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeAmm" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeCompetenza" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "numerotransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[partitadoppiaextra]  "
        REORGANIZE_Index(Tabella, Chiave)

        ' There are no trailing spaces from here: "[Db1].[dbo].[AreaBilOng]" gives the label "Db1
        ' REORGANIZE AreaBilOng  IdAreaBil", with two spaces.
        Tabella$ = "IdAreaBil" : Chiave$ = "[" & Nome_Db & "].[dbo].[AreaBilOng]"
        REORGANIZE_Index(Tabella, Chiave)
        Tabella$ = "IdAreaBil" : Chiave$ = "[" & Nome_Db & "].[dbo].[AreaBilProgetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[AreaBilProgetti] "
        REORGANIZE_Index(Tabella, Chiave)

        ' GruppiCogeRiclCee is reorganized on IdCodice and IDMacroContiCoge here, and on
        ' IdGruppoC1 to IdGruppoC3 near the end.
        Tabella$ = "IdCodice" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCogeRiclCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDMacroContiCoge" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCogeRiclCee]"
        REORGANIZE_Index(Tabella, Chiave)

        ' banchesedi is the table Add_Index writes as BancheSedi. All four of its indexes are
        ' reorganized here.
        Tabella$ = "Idconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[banchesedi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[banchesedi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSede" : Chiave$ = "[" & Nome_Db & "].[dbo].[banchesedi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[banchesedi]"
        REORGANIZE_Index(Tabella, Chiave)

        ' progetti: all nine indexes that AggiungiClustered creates on this table are listed,
        ' though not in the same order.
        Tabella$ = "Id" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDataBilancio" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDate" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDateEnd" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDateProroga" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDateStart" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValutaReport" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdFinanziatore" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSede" : Chiave$ = "[" & Nome_Db & "].[dbo].[progetti]"
        REORGANIZE_Index(Tabella, Chiave)

        ' progettitermineHq here is the table that Add_Index writes as ProgettiTermineHq.
        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[progettitermineHq]"
        REORGANIZE_Index(Tabella, Chiave)

        ' progettitermine is reorganized on IdProgettoPrincipale, Id and IdStato, the three
        ' indexes AggiungiClustered gives it.
        Tabella$ = "IdProgettoPrincipale" : Chiave$ = "[" & Nome_Db & "].[dbo].[progettitermine]"
        REORGANIZE_Index(Tabella, Chiave)
        Tabella$ = "Id" : Chiave$ = "[" & Nome_Db & "].[dbo].[progettitermine]"
        REORGANIZE_Index(Tabella, Chiave)
        Tabella$ = "IdStato" : Chiave$ = "[" & Nome_Db & "].[dbo].[progettitermine]"
        REORGANIZE_Index(Tabella, Chiave)

        ' Personale: eleven pairs, from IdProgetto to idsede.
        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdFunzione" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataContratto" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdTipoContributo" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Datastart" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataFine" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idTipoContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idsede" : Chiave$ = "[" & Nome_Db & "].[dbo].[Personale]"
        REORGANIZE_Index(Tabella, Chiave)


        ' PrevisionaleAnno: six distinct indexes in this first run, after which some of them are
        ' listed again.
        Tabella$ = "IdProposta" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Anno" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeCompetenza" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdRisorsa" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        ' Some pairs appear more than once, here and for PartitaDoppiaRipartizioni further down.
        ' Each repeat simply reorganizes the same index again.
        Tabella$ = "IdProposta" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdProposta" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdRisorsa" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idsedecompetenza" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[PrevisionaleAnno]"
        REORGANIZE_Index(Tabella, Chiave)


        ' ProventiPartners: six pairs, all of its indexes from AggiungiClustered except Anno.
        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[ProventiPartners]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdValuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[ProventiPartners]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idData" : Chiave$ = "[" & Nome_Db & "].[dbo].[ProventiPartners]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idSede" : Chiave$ = "[" & Nome_Db & "].[dbo].[ProventiPartners]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[ProventiPartners]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdTipoContributo" : Chiave$ = "[" & Nome_Db & "].[dbo].[ProventiPartners]"
        REORGANIZE_Index(Tabella, Chiave)


        ' Index names in this list are often spelled with different case from the ones Add_Index
        ' created, for example Idconto here against IdConto there. They refer to the same index
        ' only under a case-insensitive collation. Otherwise the ALTER finds no such index and is
        ' dropped at Fine.
        Tabella$ = "Idconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[conti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[conti]"
        REORGANIZE_Index(Tabella, Chiave)

        ' Idgruppo on gruppicoge corresponds to the IDGruppo index that Add_Index creates on that
        ' table.
        Tabella$ = "Idgruppo" : Chiave$ = "[" & Nome_Db & "].[dbo].[gruppicoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Idcontatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[contatti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Idtipoconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[conti]"
        REORGANIZE_Index(Tabella, Chiave)

        ' The same index name, Idtipoconto, is reorganized on two tables, conti and tipi_di_conto.
        ' Each ALTER names its own table, so the two calls reach two different indexes.
        Tabella$ = "Idtipoconto" : Chiave$ = "[" & Nome_Db & "].[dbo].[tipi_di_conto]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Idgruppi" : Chiave$ = "[" & Nome_Db & "].[dbo].[gruppicoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Idgruppi" : Chiave$ = "[" & Nome_Db & "].[dbo].[conti]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Idmacro" : Chiave$ = "[" & Nome_Db & "].[dbo].[gruppicoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Idmastro" : Chiave$ = "[" & Nome_Db & "].[dbo].[conti]"
        REORGANIZE_Index(Tabella, Chiave)

        ' donatori: three of the indexes AggiungiClustered creates on Donatori.
        Tabella$ = "Idcontatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[donatori]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataInizio" : Chiave$ = "[" & Nome_Db & "].[dbo].[donatori]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idTipoContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[donatori]"
        REORGANIZE_Index(Tabella, Chiave)

        ' DonazioniRicevute: seven pairs, covering all seven of this table's indexes from
        ' AggiungiClustered.
        Tabella$ = "Idcontatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Iddonazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataDonazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdBeneficiario" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContoInvii" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdControparte" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniRicevute]"
        REORGANIZE_Index(Tabella, Chiave)

        ' DonazioniAperte: twelve of its sixteen indexes. DataSospensione, idPeriodo, idSettore
        ' and idSottotipo are not listed.
        Tabella$ = "IdCorrispondente" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdBeneficiario" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataInizio" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdArea" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdStato" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSponsor" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContoSad" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContoPartner" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDestinatario" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdReferente" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniAperte]"
        REORGANIZE_Index(Tabella, Chiave)

        ' DonazioniIncassi: seventeen pairs, all of its indexes from AggiungiClustered except
        ' iddonatore and idValuta.
        Tabella$ = "IdDonazioneRicevuta" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdDonazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataInizio" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataFine" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataDonazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdBeneficiario" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeamm" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContocp" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdProgetto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContoOng" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdPeriodo" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContoPartner" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "idOrigeCompensazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataReport" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSedeCompetenza" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniIncassi]"
        REORGANIZE_Index(Tabella, Chiave)

        ' DonazioniInviate: eleven pairs, the same set AggiungiClustered creates for this table.
        Tabella$ = "IdDonazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdContatto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdBanca" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "NumeroTransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSede" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataFine" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataTrasferimento" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdRigaIncasso" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdConto" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        ' Four trailing spaces here make the label read "Db1 REORGANIZE DonazioniInviate
        ' IdDistinta", with six spaces. The SQL only gains spaces between the table name and
        ' REORGANIZE.
        Tabella$ = "IdDistinta" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]    "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdCorrispondente" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniInviate]"
        REORGANIZE_Index(Tabella, Chiave)

        ' DonazioniDettagli: four pairs. The idcampagna, idSettore and idSottotipo indexes from
        ' AggiungiClustered are not listed.
        Tabella$ = "IdDonazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniDettagli]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdOrigine" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniDettagli]    "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdControparte" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniDettagli]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "DataCampagna" : Chiave$ = "[" & Nome_Db & "].[dbo].[DonazioniDettagli]    "
        REORGANIZE_Index(Tabella, Chiave)

        ' The four trailing spaces give the label "Db1 REORGANIZE AreeBilanci      IdAreaBil".
        Tabella$ = "IdAreaBil" : Chiave$ = "[" & Nome_Db & "].[dbo].[AreeBilanci]    "
        REORGANIZE_Index(Tabella, Chiave)

        ' These PartitaDoppiaRipartizioni pairs, with two trailing spaces, send the same ALTER
        ' text as the pairs below apart from those spaces, so both reach the same two indexes.
        Tabella$ = "NumeroTransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSede" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni]  "
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "NumeroTransazione" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdSede" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni]"
        REORGANIZE_Index(Tabella, Chiave)

        ' From here the pairs follow the additions made near the end of AggiungiClustered,
        ' starting with IdMacroEts on macroconticoge.
        Tabella$ = "IdMacroEts" : Chiave$ = "[" & Nome_Db & "].[dbo].[macroconticoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdAreaEts" : Chiave$ = "[" & Nome_Db & "].[dbo].[AreaBilOng]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdAreaEts" : Chiave$ = "[" & Nome_Db & "].[dbo].[AreaBilProgetti]"
        REORGANIZE_Index(Tabella, Chiave)

        ' PartitaDoppia: the six columns added in the late block of AggiungiClustered, in the same
        ' order.
        Tabella$ = "IDMacroP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppia]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDModuloP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppia]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDAreaBilP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppia]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDQuadroP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppia]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDGruppiP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppia]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "EtsLocked" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppia]"
        REORGANIZE_Index(Tabella, Chiave)

        ' PartitaDoppiaEXTRA: five pairs, with no EtsLocked, matching what AggiungiClustered
        ' creates for it.
        Tabella$ = "IDMacroP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaEXTRA]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDModuloP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaEXTRA]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDAreaBilP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaEXTRA]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDQuadroP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaEXTRA]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDGruppiP" : Chiave$ = "[" & Nome_Db & "].[dbo].[PartitaDoppiaEXTRA]"
        REORGANIZE_Index(Tabella, Chiave)

        ' GruppiCoge: the five indexes from the late block, in the same order.
        Tabella$ = "IdQuadro" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdAreaBil" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDBilCee" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDBilETS" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCoge]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDAreaOng" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCoge]"
        REORGANIZE_Index(Tabella, Chiave)

        ' CONTI: the four indexes from the late block, in the same order.
        Tabella$ = "IdAreaBil" : Chiave$ = "[" & Nome_Db & "].[dbo].[CONTI]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdQuadro" : Chiave$ = "[" & Nome_Db & "].[dbo].[CONTI]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdAreaEts" : Chiave$ = "[" & Nome_Db & "].[dbo].[CONTI]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppiEts" : Chiave$ = "[" & Nome_Db & "].[dbo].[CONTI]"
        REORGANIZE_Index(Tabella, Chiave)

        ' IdGruppoC1 to IdGruppoC3 are three separate indexes and are reorganized one at a time.
        Tabella$ = "IdGruppoC1" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCogeRiclCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppoC2" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCogeRiclCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppoC3" : Chiave$ = "[" & Nome_Db & "].[dbo].[GruppiCogeRiclCee]"
        REORGANIZE_Index(Tabella, Chiave)

        ' BilancioRiclETS: eleven pairs in the same order as in AggiungiClustered. Id and
        ' IdEtsConn are written here without the trailing space their AggiungiClustered values
        ' carry.
        Tabella$ = "Id" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdModello" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdQuadro" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdArea" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Par1" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Par2" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Par3" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Par4" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Par5" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppi" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdEtsConn" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdTipo" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioAreeAttETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdArea" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioAreeAttETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdAreaAdO" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioAreeAttETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "Id" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdModello" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdQuadro" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdQuadroCEE" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdArea" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS]"
        REORGANIZE_Index(Tabella, Chiave)

        ' The space here sits inside the closing bracket, so it becomes part of the delimited
        ' table name sent to SQL Server. The label reads "Db1 REORGANIZE
        ' BilancioQuadriETS_CashFlow   Id", with three spaces.
        Tabella$ = "Id" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS_CashFlow ]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdTipo" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS_CashFlow ]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdOrdine" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioQuadriETS_CashFlow ]"
        REORGANIZE_Index(Tabella, Chiave)

        ' BilancioRiclETSConn: six pairs, from Id to IdEcon, as in AggiungiClustered.
        Tabella$ = "Id" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConn]"
        REORGANIZE_Index(Tabella, Chiave)


        Tabella$ = "IdModello" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConn]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdQuadro" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConn]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdArea" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConn]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGruppi" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConn]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdEcon" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConn]"
        REORGANIZE_Index(Tabella, Chiave)

        ' IdEcon is reorganized separately on BilRendicontoGestionaleConn, which has its own
        ' IdEcon index.
        Tabella$ = "IdEcon" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilRendicontoGestionaleConn]"
        REORGANIZE_Index(Tabella, Chiave)

        ' BilancioRiclETSConnOneriCee: eight pairs, from IdNum to IdNumOneri.
        Tabella$ = "IdNum" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdQuadro" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IDMacroCee" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdCodiceNew" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdCodice" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdGroup" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        Tabella$ = "IdNumOrigine" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        ' The last pair. After it, control reaches the Exit Sub below.
        Tabella$ = "IdNumOneri" : Chiave$ = "[" & Nome_Db & "].[dbo].[BilancioRiclETSConnOneriCee]"
        REORGANIZE_Index(Tabella, Chiave)

        ' Keeps the normal path out of ErrHandler. Falling into it would write the last command to
        ' the log as if it had failed. It would then execute Resume Next with no error pending,
        ' which is itself a runtime error.
        Exit Sub


' Reached by errors that escape REORGANIZE_Index, such as those from its label lines or the Right
' call. SalvaInTxtComando receives the text currently held in sql.
ErrHandler:
        ' Errors reach this handler only from REORGANIZE_Index's label lines or its Right call,
        ' before that procedure empties sql. The text logged is therefore whatever sql held before
        ' the failing call, normally the ALTER of the previous pair, not a command for the pair
        ' that failed.
        SalvaInTxtComando(sql)
        ' Resume Next continues with the statement after the call that failed, so the remaining
        ' pairs are still processed.
        Resume Next
    End Sub

End Module
