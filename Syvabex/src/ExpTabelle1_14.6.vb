' Copies the rows of several tables from the database named by the module-level Nome_Db into the
' database passed as Nome_Database, with one Export_ sub per table. Each sub rebuilds the shared
' Ssql string as a single INSERT ... SELECT batch and passes it to CreaEseguiSpExport. Some subs
' wrap the insert between the text returned by F_Accendi and F_Spegni for that table; others send
' a bare insert. On any error a sub shows a message box, calls Spegni if its batch was wrapped,
' and resumes at the next statement. Callers must set Nome_Db and open cn first, since the subs
' read them without checks.
Partial Module ExpTabelle1_14
    Sub Export_macroconticoge(ByRef Nome_Database As String)
        ' Errors from the schema change are ignored entirely, so a rerun where the column already
        ' exists, or any other ALTER failure, goes straight on to the copy.
        On Error Resume Next
        ' Uses the separate sql variable and cn directly rather than the export batch; the table
        ' name is unqualified, so it alters macroconticoge in whichever database cn is currently
        ' using, not necessarily Nome_Database.
        sql = "alter table macroconticoge ADD"
        sql = sql & vbCrLf & " ComodoAutoNumber numeric (11, 0) NULL"
        ' Runs at once through cn, before any of the export text is built, so the column exists
        ' (or the attempt has failed silently) before the copy batch is sent.
        cn.Execute(sql)
        ' The handler is switched on only after the ALTER, so from here a failure shows a message
        ' and calls Spegni instead of being skipped silently.
        On Error GoTo errore

        ' Starts from an empty Err so that Err.Description in the handler reports only a failure
        ' raised while building or sending the export.
        Err.Clear()

        ' Plain assignment, not concatenation: it discards whatever the previous export left in
        ' the shared Ssql, and the F_Accendi text for this table opens the batch ahead of the
        ' INSERT.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "macroconticoge")

        ' Target is a three-part name in the caller's database; the column list below is matched
        ' to the SELECT list by position, not by name.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[macroconticoge] ("

        ' Keep this list and the SELECT list in the same order: if Natura and TipoConto were
        ' swapped in only one of them, each row would store its Natura value in TipoConto and the
        ' reverse, or fail if their types differ.
        Ssql = Ssql & vbCrLf & "IDMacro"
        Ssql = Ssql & vbCrLf & " ,Natura"
        Ssql = Ssql & vbCrLf & " ,MacroRaggruppamento"
        Ssql = Ssql & vbCrLf & " ,IdMacroEts  "
        Ssql = Ssql & vbCrLf & " ,TipoConto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        ' SELECT list, mirroring the insert list column for column; ComodoAutoNumber appears in
        ' neither, so the copy does not fill it.
        Ssql = Ssql & vbCrLf & "IDMacro"
        Ssql = Ssql & vbCrLf & " ,Natura"
        Ssql = Ssql & vbCrLf & " ,MacroRaggruppamento"
        Ssql = Ssql & vbCrLf & " ,IdMacroEts  "
        Ssql = Ssql & vbCrLf & " ,TipoConto"
        ' The source database comes from the module-level Nome_Db rather than a parameter, so
        ' Nome_Db must already hold the source name; with no WHERE clause, every row of the source
        ' table is copied.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[macroconticoge]"

        ' Appended after the INSERT so that the F_Spegni text runs in the same batch once the copy
        ' finishes; the final vbCrLf ends the batch text on a new line.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "macroconticoge") & vbCrLf

        ' The whole batch is handed over in one call; this sub never executes any of the export
        ' SQL itself.
        CreaEseguiSpExport(Ssql)

        ' Keeps the normal path from falling through into the handler below.
        Exit Sub
errore:
        ' Shows the text of whatever failed, whether while building the string or in the call, and
        ' then carries on; no error reaches the caller.
        MsgBox(Err.Description)
        ' Calls Spegni for the same table directly, because the F_Spegni text inside a failed
        ' batch may never have run.
        Spegni(Nome_Database, "macroconticoge")
        ' Returns to the statement after the one that failed; when CreaEseguiSpExport raised the
        ' error, that statement is Exit Sub.
        Resume Next
    End Sub
    ''' <summary>
    ''' Same wrapped pattern as the macroconticoge export, but without the schema change beforehand.
    ''' </summary>
    Sub Export_MutuiTipi(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        ' Resets the shared Ssql, with F_Accendi for MutuiTipi opening the batch.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "MutuiTipi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[MutuiTipi] ("

        ' IdAutoNumber is inserted explicitly along with Descrizione, so target rows carry the
        ' same identifier values as the source rows.
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[MutuiTipi]"

        ' Closes the batch with the F_Spegni text for the same table name that F_Accendi received;
        ' the two calls must name the same table.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "MutuiTipi") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Same recovery as the other wrapped exports: Spegni for MutuiTipi runs even when the
        ' batch stopped partway.
        Spegni(Nome_Database, "MutuiTipi")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies idAutonumber and Descrizione of NaturaServizi, using the same wrapped batch and error
    ''' handling as MutuiTipi.
    ''' </summary>
    Sub Export_NaturaServizi(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "NaturaServizi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[NaturaServizi] ("

        Ssql = Ssql & vbCrLf & "idAutonumber"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "idAutonumber"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[NaturaServizi]"

        ' The table name here must match the one given to F_Accendi above and to Spegni in the
        ' handler.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "NaturaServizi") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "NaturaServizi")
        Resume Next
    End Sub
    ''' <summary>
    ''' Takes no parameter, unlike every other export here, and does nothing, so calling it copies
    ''' no rows.
    ''' </summary>
    Sub Export_ongconti()
        'non serve
    End Sub
    ''' <summary>
    ''' Wrapped copy of OrdineBilancio; IDMacroContiCoge and Ordine are copied as stored, with
    ''' nothing renumbered.
    ''' </summary>
    Sub Export_OrdineBilancio(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "OrdineBilancio")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[OrdineBilancio] ("

        Ssql = Ssql & vbCrLf & "IDMacro"
        Ssql = Ssql & vbCrLf & " ,Natura"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge"
        Ssql = Ssql & vbCrLf & " ,Ordine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IDMacro"
        Ssql = Ssql & vbCrLf & " ,Natura"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge"
        Ssql = Ssql & vbCrLf & " ,Ordine"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[OrdineBilancio]"

        ' Ends the batch with the F_Spegni text for OrdineBilancio, in the same execution as the
        ' insert.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "OrdineBilancio") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "OrdineBilancio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Wrapped copy of Periodi; both IdAutonumber and id are copied, so the target keeps both
    ''' columns exactly as in the source.
    ''' </summary>
    Sub Export_Periodi(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "Periodi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[Periodi] ("

        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,id"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Multipli"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,id"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Multipli"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Periodi]"

        ' The F_Spegni text follows the SELECT in the same batch.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "Periodi") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "Periodi")
        Resume Next
    End Sub
    ''' <summary>
    ''' Unlike the wrapped exports, this one sends a bare INSERT ... SELECT with no F_Accendi or
    ''' F_Spegni text, and its handler calls no Spegni.
    ''' </summary>
    Sub Export_ProgetiTipoSpesa(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()


        ' The batch starts directly with the INSERT; the assignment still discards the previous
        ' contents of Ssql.
        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgetiTipoSpesa] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ProgetiTipoSpesa]"

        ' No closing text is appended, so the batch ends with the FROM clause.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Reports and resumes; there is no table-level step to undo for this export.
        Resume Next
    End Sub

    ''' <summary>
    ''' Wrapped copy of ProjectManagement, the widest table here, with the same structure as the
    ''' short wrapped exports.
    ''' </summary>
    Sub Export_ProjectManagement(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "ProjectManagement")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProjectManagement] ("

        ' The insert list runs from ID to SaldoFin; any name added, removed or moved here needs
        ' the same change at the matching position in the SELECT list below, or values shift into
        ' the wrong columns.
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValutaOrigine"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdTipocontributo"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,idContatto"
        Ssql = Ssql & vbCrLf & " ,idTipoMov"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,TipoContributo"
        ' The column name Città contains an accented letter, so edits to this line must keep that
        ' character intact for the name to match.
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,IdDonor"
        ' Each Val-prefixed figure has a plain counterpart later in the list (ValBudget1 and
        ' Budget1, and so on); both sets are copied as stored, and nothing is recomputed.
        Ssql = Ssql & vbCrLf & " ,ValBudgetPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValSpesoPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetDonorPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetOngPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetOngValPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetPartnersPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAltriPrecedente"
        ' Numbered pairs 1 to 12 are listed budget first, then spent; the SELECT list repeats them
        ' in exactly this interleaved order.
        Ssql = Ssql & vbCrLf & " ,ValBudget1"
        Ssql = Ssql & vbCrLf & " ,ValSpeso1"
        Ssql = Ssql & vbCrLf & " ,ValBudget2"
        Ssql = Ssql & vbCrLf & " ,ValSpeso2"
        Ssql = Ssql & vbCrLf & " ,ValBudget3"
        Ssql = Ssql & vbCrLf & " ,ValSpeso3"
        Ssql = Ssql & vbCrLf & " ,ValBudget4"
        Ssql = Ssql & vbCrLf & " ,ValSpeso4"
        Ssql = Ssql & vbCrLf & " ,ValBudget5"
        Ssql = Ssql & vbCrLf & " ,ValSpeso5"
        Ssql = Ssql & vbCrLf & " ,ValBudget6"
        Ssql = Ssql & vbCrLf & " ,ValSpeso6"
        Ssql = Ssql & vbCrLf & " ,ValBudget7"
        Ssql = Ssql & vbCrLf & " ,ValSpeso7"
        Ssql = Ssql & vbCrLf & " ,ValBudget8"
        Ssql = Ssql & vbCrLf & " ,ValSpeso8"
        Ssql = Ssql & vbCrLf & " ,ValBudget9"
        Ssql = Ssql & vbCrLf & " ,ValSpeso9"
        Ssql = Ssql & vbCrLf & " ,ValBudget10"
        Ssql = Ssql & vbCrLf & " ,ValSpeso10"
        Ssql = Ssql & vbCrLf & " ,ValBudget11"
        Ssql = Ssql & vbCrLf & " ,ValSpeso11"
        Ssql = Ssql & vbCrLf & " ,ValBudget12"
        Ssql = Ssql & vbCrLf & " ,ValSpeso12"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnno"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoDonor"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoOng"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoOngVal"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoPartners"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoAltri"
        Ssql = Ssql & vbCrLf & " ,ValSpesoAnno"
        Ssql = Ssql & vbCrLf & " ,ValSpesoResiduo"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturo"
        Ssql = Ssql & vbCrLf & " ,ValSpesoFuturo"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoDonor"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoONG"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoONGVal"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoPartners"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoAltri"
        Ssql = Ssql & vbCrLf & " ,BudgetPrecedente"
        Ssql = Ssql & vbCrLf & " ,SpesoPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetDonorPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetOngPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetOngValPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetPartnersPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetAltriPrecedente"
        Ssql = Ssql & vbCrLf & " ,Budget1"
        Ssql = Ssql & vbCrLf & " ,Speso1"
        Ssql = Ssql & vbCrLf & " ,Budget2"
        Ssql = Ssql & vbCrLf & " ,Speso2"
        Ssql = Ssql & vbCrLf & " ,Budget3"
        Ssql = Ssql & vbCrLf & " ,Speso3"
        Ssql = Ssql & vbCrLf & " ,Budget4"
        Ssql = Ssql & vbCrLf & " ,Speso4"
        Ssql = Ssql & vbCrLf & " ,Budget5"
        Ssql = Ssql & vbCrLf & " ,Speso5"
        Ssql = Ssql & vbCrLf & " ,Budget6"
        Ssql = Ssql & vbCrLf & " ,Speso6"
        Ssql = Ssql & vbCrLf & " ,Budget7"
        Ssql = Ssql & vbCrLf & " ,Speso7"
        Ssql = Ssql & vbCrLf & " ,Budget8"
        Ssql = Ssql & vbCrLf & " ,Speso8"
        Ssql = Ssql & vbCrLf & " ,Budget9"
        Ssql = Ssql & vbCrLf & " ,Speso9"
        Ssql = Ssql & vbCrLf & " ,Budget10"
        Ssql = Ssql & vbCrLf & " ,Speso10"
        Ssql = Ssql & vbCrLf & " ,Budget11"
        Ssql = Ssql & vbCrLf & " ,Speso11"
        Ssql = Ssql & vbCrLf & " ,Budget12"
        Ssql = Ssql & vbCrLf & " ,Speso12"
        Ssql = Ssql & vbCrLf & " ,BudgetAnno"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoDonor"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoOng"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoOngVal"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoPartners"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoAltri"
        Ssql = Ssql & vbCrLf & " ,SpesoAnno"
        Ssql = Ssql & vbCrLf & " ,SpesoResiduo"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturo"
        Ssql = Ssql & vbCrLf & " ,SpesoFuturo"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoDonor"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoONG"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoONGVal"

        Ssql = Ssql & vbCrLf & " ,BudgetFuturoPartners"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoAltri"
        ' FondiDaRicevere and SaldoFin close the list and must also be the last two names in the
        ' SELECT.
        Ssql = Ssql & vbCrLf & " ,FondiDaRicevere"
        Ssql = Ssql & vbCrLf & " ,SaldoFin"
        Ssql = Ssql & vbCrLf & " )"
        ' From here the SELECT list mirrors the insert list above, column for column.
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValutaOrigine"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdTipocontributo"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,idContatto"
        Ssql = Ssql & vbCrLf & " ,idTipoMov"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,TipoContributo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,IdDonor"
        Ssql = Ssql & vbCrLf & " ,ValBudgetPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValSpesoPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetDonorPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetOngPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetOngValPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetPartnersPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAltriPrecedente"
        Ssql = Ssql & vbCrLf & " ,ValBudget1"
        Ssql = Ssql & vbCrLf & " ,ValSpeso1"
        Ssql = Ssql & vbCrLf & " ,ValBudget2"
        Ssql = Ssql & vbCrLf & " ,ValSpeso2"
        Ssql = Ssql & vbCrLf & " ,ValBudget3"
        Ssql = Ssql & vbCrLf & " ,ValSpeso3"
        Ssql = Ssql & vbCrLf & " ,ValBudget4"
        Ssql = Ssql & vbCrLf & " ,ValSpeso4"
        Ssql = Ssql & vbCrLf & " ,ValBudget5"
        Ssql = Ssql & vbCrLf & " ,ValSpeso5"
        Ssql = Ssql & vbCrLf & " ,ValBudget6"
        Ssql = Ssql & vbCrLf & " ,ValSpeso6"
        Ssql = Ssql & vbCrLf & " ,ValBudget7"
        Ssql = Ssql & vbCrLf & " ,ValSpeso7"
        Ssql = Ssql & vbCrLf & " ,ValBudget8"
        Ssql = Ssql & vbCrLf & " ,ValSpeso8"
        Ssql = Ssql & vbCrLf & " ,ValBudget9"
        Ssql = Ssql & vbCrLf & " ,ValSpeso9"
        Ssql = Ssql & vbCrLf & " ,ValBudget10"
        Ssql = Ssql & vbCrLf & " ,ValSpeso10"
        Ssql = Ssql & vbCrLf & " ,ValBudget11"
        Ssql = Ssql & vbCrLf & " ,ValSpeso11"
        Ssql = Ssql & vbCrLf & " ,ValBudget12"
        Ssql = Ssql & vbCrLf & " ,ValSpeso12"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnno"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoDonor"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoOng"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoOngVal"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoPartners"
        Ssql = Ssql & vbCrLf & " ,ValBudgetAnnoAltri"
        Ssql = Ssql & vbCrLf & " ,ValSpesoAnno"
        Ssql = Ssql & vbCrLf & " ,ValSpesoResiduo"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturo"
        Ssql = Ssql & vbCrLf & " ,ValSpesoFuturo"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoDonor"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoONG"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoONGVal"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoPartners"
        Ssql = Ssql & vbCrLf & " ,ValBudgetFuturoAltri"
        Ssql = Ssql & vbCrLf & " ,BudgetPrecedente"
        Ssql = Ssql & vbCrLf & " ,SpesoPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetDonorPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetOngPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetOngValPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetPartnersPrecedente"
        Ssql = Ssql & vbCrLf & " ,BudgetAltriPrecedente"
        Ssql = Ssql & vbCrLf & " ,Budget1"
        Ssql = Ssql & vbCrLf & " ,Speso1"
        Ssql = Ssql & vbCrLf & " ,Budget2"
        Ssql = Ssql & vbCrLf & " ,Speso2"
        Ssql = Ssql & vbCrLf & " ,Budget3"
        Ssql = Ssql & vbCrLf & " ,Speso3"
        Ssql = Ssql & vbCrLf & " ,Budget4"
        Ssql = Ssql & vbCrLf & " ,Speso4"
        Ssql = Ssql & vbCrLf & " ,Budget5"
        Ssql = Ssql & vbCrLf & " ,Speso5"
        Ssql = Ssql & vbCrLf & " ,Budget6"
        Ssql = Ssql & vbCrLf & " ,Speso6"
        Ssql = Ssql & vbCrLf & " ,Budget7"
        Ssql = Ssql & vbCrLf & " ,Speso7"
        Ssql = Ssql & vbCrLf & " ,Budget8"
        Ssql = Ssql & vbCrLf & " ,Speso8"
        Ssql = Ssql & vbCrLf & " ,Budget9"
        Ssql = Ssql & vbCrLf & " ,Speso9"
        Ssql = Ssql & vbCrLf & " ,Budget10"
        Ssql = Ssql & vbCrLf & " ,Speso10"
        Ssql = Ssql & vbCrLf & " ,Budget11"
        Ssql = Ssql & vbCrLf & " ,Speso11"
        Ssql = Ssql & vbCrLf & " ,Budget12"
        Ssql = Ssql & vbCrLf & " ,Speso12"
        Ssql = Ssql & vbCrLf & " ,BudgetAnno"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoDonor"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoOng"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoOngVal"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoPartners"
        Ssql = Ssql & vbCrLf & " ,BudgetAnnoAltri"
        Ssql = Ssql & vbCrLf & " ,SpesoAnno"
        Ssql = Ssql & vbCrLf & " ,SpesoResiduo"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturo"
        Ssql = Ssql & vbCrLf & " ,SpesoFuturo"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoDonor"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoONG"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoONGVal"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoPartners"
        Ssql = Ssql & vbCrLf & " ,BudgetFuturoAltri"
        Ssql = Ssql & vbCrLf & " ,FondiDaRicevere"
        Ssql = Ssql & vbCrLf & " ,SaldoFin"
        ' With no WHERE clause every source row goes in one statement, so a single rejected row
        ' fails the whole INSERT and the handler reports it.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ProjectManagement]"
        ' The F_Spegni text follows directly on the next line of the same batch.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "ProjectManagement") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Spegni runs for ProjectManagement so the table still gets its closing step when the
        ' batch failed.
        Spegni(Nome_Database, "ProjectManagement")
        Resume Next
    End Sub
    ''' <summary>
    ''' Bare INSERT ... SELECT like ProgetiTipoSpesa: no wrapping text, and no Spegni in the
    ''' handler.
    ''' </summary>
    Sub Export_ProjectTipiFlussi(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()


        ' The assignment discards the previous Ssql, and the batch opens directly with the INSERT.
        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProjectTipiFlussi] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdMacro"
        Ssql = Ssql & vbCrLf & " ,idGruppi"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdMacro"
        Ssql = Ssql & vbCrLf & " ,idGruppi"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,Description"
        ' The source table has the same name in the Nome_Db database; all rows are copied.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ProjectTipiFlussi]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Reports the error and resumes at the next statement, so the caller continues even after
        ' a failure.
        Resume Next
    End Sub

    ''' <summary>
    ''' Wrapped copy of ruoloong, with Spegni on failure like the other wrapped exports.
    ''' </summary>
    Sub Export_ruoloong(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "ruoloong")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ruoloong] ("

        Ssql = Ssql & vbCrLf & "IdRuolo"
        Ssql = Ssql & vbCrLf & " ,Ruolo"
        ' ComodoAutoNumberSede and idSedeLocale are copied as plain values; they are the same two
        ' columns that the sede and sedecentrale exports carry.
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdRuolo"
        Ssql = Ssql & vbCrLf & " ,Ruolo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ruoloong]"

        ' Closing text for ruoloong, matching the F_Accendi call that opened the batch.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "ruoloong") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ruoloong")
        Resume Next
    End Sub
    ''' <summary>
    ''' Bare INSERT ... SELECT with no wrapping, and a handler that only reports and resumes.
    ''' </summary>
    Sub Export_sede(ByRef Nome_Database As String)

        On Error GoTo errore

        Err.Clear()


        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[sede] ("

        Ssql = Ssql & vbCrLf & "IdSede"
        ' Città here has the same accented name as in ProjectManagement and must keep that
        ' character.
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' idDataInvio is copied for sede only; the sedecentrale export below has the same columns
        ' without it, so a change to one list does not carry over to the other.
        Ssql = Ssql & vbCrLf & " ,idDataInvio"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idDataInvio"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[sede]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same column set as sede minus idDataInvio, sent as a bare batch with no wrapping.
    ''' </summary>
    Sub Export_sedecentrale(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()


        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[sedecentrale] ("

        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' Nome_Db supplies the source database here, as in every other export.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[sedecentrale]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Resumes after reporting; the copy of sedecentrale is simply abandoned, with nothing to
        ' undo.
        Resume Next
    End Sub

End Module
