' Copies the rows of eight tables from the current source into the tables of the same name under
' the dbo schema of the database named by NomeArchivio. Each table gets one INSERT ... SELECT
' statement built in the shared sql variable: an explicit column list, the same list as the
' select, then the text S_DA returns for the table and its key column. For each table, Accendi is
' called with the table name before F_EseguiSpExportArc runs the statement. Any failure, whether a
' False result or a runtime error caught by the handler, sets the shared ErrArchivia flag. The
' procedure then carries on, so one failed table does not stop the later ones.
Partial Module EsportaInArchivio1
    Public Sub EsportaArchivio7()
        ' With this handler active, a runtime error anywhere below jumps to errore instead of
        ' leaving the procedure. That handler then resumes at the statement after the one that
        ' failed.
        On Error GoTo errore

        ' Doubling each closing bracket keeps the archive name a single bracketed identifier even
        ' if it contains "]". For example, the name Arc]X becomes [Arc]]X], so the bracket cannot
        ' end the identifier early.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ProgettiProposte_2ObiettivoSpecifico]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        ' The insert list and the select list are matched by position, not by name. Any column
        ' added, removed or reordered must change both lists in the same way, or values land in
        ' the wrong columns or the counts differ.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        ' S_DA receives the source table name and its key column name, and its text is appended
        ' directly after the last selected column. That text is what completes the statement.
        sql = sql & vbCrLf & S_DA("ProgettiProposte_2ObiettivoSpecifico", "IdAutonumber")
        ' Accendi is called with the same table name as the statement, and always before
        ' execution. Keep this pairing when adding a table.
        Accendi("ProgettiProposte_2ObiettivoSpecifico")
        ' A False result only raises ErrArchivia. It is never reset to False here, so a failure on
        ' an early table stays flagged even if every later table succeeds.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' This block follows the same pattern with twelve columns. The activity tables are copied
        ' after the specific objectives table and before the detail table.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ProgettiProposte_Attività]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [dettagliAttività],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [dettagliAttività],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne]"
        sql = sql & vbCrLf & S_DA("ProgettiProposte_Attività", "IdAutonumber")
        Accendi("ProgettiProposte_Attività")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' This is the widest block, at twenty-six columns in each list. Here the key column is
        ' written IdAutoNumber in the lists, while S_DA is passed "IdAutonumber".
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ProgettiProposte_AttivitàDettaglio]("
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
        sql = sql & vbCrLf & "   [QuantitaBudget] ,"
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
        sql = sql & vbCrLf & "   [idsedecompetenza]"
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
        sql = sql & vbCrLf & "   [QuantitaBudget] ,"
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
        sql = sql & vbCrLf & "   [idsedecompetenza]"
        sql = sql & vbCrLf & S_DA("ProgettiProposte_AttivitàDettaglio", "IdAutonumber")
        Accendi("ProgettiProposte_AttivitàDettaglio")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The beneficiaries table name is written in a different letter case from the other
        ' ProgettiProposte tables. The same spelling is used in the target, in S_DA and in
        ' Accendi.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[Progettiproposte_beneficiari]("
        sql = sql & vbCrLf & "   [Idautonumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Beneficiari] ,"
        sql = sql & vbCrLf & "   [TipoBeneficio],"
        sql = sql & vbCrLf & "   [Popolazione],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Idautonumber],"
        sql = sql & vbCrLf & "   [idProposta],"
        sql = sql & vbCrLf & "   [Beneficiari] ,"
        sql = sql & vbCrLf & "   [TipoBeneficio],"
        sql = sql & vbCrLf & "   [Popolazione],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_DA("Progettiproposte_beneficiari", "IdAutonumber")
        Accendi("Progettiproposte_beneficiari")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The project areas table has only three columns. It is copied between the beneficiaries
        ' and the budget summary.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[AreeProgetti]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [Codice],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [Codice],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & S_DA("AreeProgetti", "IdAutonumber")

        ' The blank line above does not change the order: the statement is fully built before
        ' Accendi runs for it.
        Accendi("AreeProgetti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The trailing space after TassoCambio in both lists has no effect on the statement. Each
        ' line is still separated by vbCrLf.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[BudgetRiepilogo]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [BudgetValuta],"
        sql = sql & vbCrLf & "   [BudgetEuro],"
        sql = sql & vbCrLf & "   [TassoCambio] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [BudgetValuta],"
        sql = sql & vbCrLf & "   [BudgetEuro],"
        sql = sql & vbCrLf & "   [TassoCambio] "
        sql = sql & vbCrLf & S_DA("BudgetRiepilogo", "IdAutonumber")
        Accendi("BudgetRiepilogo")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True


        ' The lower-case column names here are written identically in both lists. The two lists
        ' therefore still match column for column.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ProgettiProposte_CondizioniEsterne]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [descrizione] ,"
        sql = sql & vbCrLf & "   [comodoautonumbersede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [descrizione] ,"
        sql = sql & vbCrLf & "   [comodoautonumbersede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & S_DA("ProgettiProposte_CondizioniEsterne", "IdAutonumber")
        Accendi("ProgettiProposte_CondizioniEsterne")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        ' The target prefix is assembled from two literals here, but the result is the same
        ' bracketed name as in the other blocks.
        sql = "Insert into " & "[" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ProgettiProposte_Conti]("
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
        ' In the chart-of-accounts table the key is not the first column. It sits thirteenth in
        ' both lists, and the same key name is still passed to S_DA.
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdMastro],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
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
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdMastro],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' S_DA receives "IdAutonumber" even though IdConto is the first column in the lists.
        sql = sql & vbCrLf & S_DA("ProgettiProposte_Conti", "IdAutonumber")
        Accendi("ProgettiProposte_Conti")
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True
        ' This exit is reached after the last table whether or not any table failed. It keeps
        ' normal flow from running into the error handler below.
        Exit Sub
errore:
        ' The message shows the error text followed by the statement held in sql at that moment.
        ' That is the statement being built or run when the error occurred.
        MsgBox(Err.Description & vbCrLf & sql)
        ' Errors caught here set the same flag as a False execution result. The caller sees one
        ' combined indicator for both kinds of failure.
        ErrArchivia = True
        ' Resume Next continues with the statement after the one that raised the error. The
        ' remaining tables are still attempted, and the procedure ends through the Exit Sub above.
        Resume Next
    End Sub
End Module
