' Copies tables from the database named by ApriDbSede.Nome_Db into the database whose name each
' method receives, one public method per table. Each method rebuilds the shared Ssql text as a
' single INSERT ... SELECT, with the same columns in the same order on both sides, and passes it
' to ImportaInHq1.CreaEseguiSpExport. For most tables the INSERT is placed between the texts that
' F_Accendi and F_Spegni return for the target database and table name, and those methods also
' call Spegni with the same pair when an error occurs. Errors are shown in a message box, and
' execution then resumes at the statement after the one that failed. No method calls another, so
' the caller decides which tables are exported and in what order.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Copies every row of cambistati from the source database into the same table of
    ''' Nome_Database. The parameter is passed ByRef but is only read here. No F_Accendi or F_Spegni
    ''' text surrounds this statement.
    ''' </summary>
    Public Sub Export_cambistati(ByRef Nome_Database As String)
        ' Any runtime error jumps to errexit. There the description is shown, and Resume Next
        ' continues at the statement after the one that failed, so a failure inside
        ' CreaEseguiSpExport lands on Exit Sub.
        On Error GoTo errexit

        Err.Clear()

        ' Doubling each closing bracket keeps the name a single bracketed identifier. For example,
        ' a database called Db]2 becomes [Db]]2], so the bracket inside the name cannot end the
        ' quoting early.
        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[cambistati] ("

        ' The INSERT column list and the SELECT list below are matched by position, not by name. A
        ' column that is added, removed or moved here must change at the same position in both
        ' lists, or values land in the wrong columns.
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        ' The source side always reads ApriDbSede.Nome_Db at the moment of the call, so it must
        ' already name the source database before any Export_ method runs. With no WHERE clause,
        ' every source row is copied.
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[cambistati]"

        ' Ssql as built above is the only input this method gives the call. If a row clashes with
        ' a key the target enforces, the single INSERT statement fails as a whole and none of its
        ' rows are added.
        ImportaInHq1.CreaEseguiSpExport(Ssql)


        Exit Sub
errexit:
        MsgBox(Err.Description)
        ' Resume Next returns to the line after the failing one, so when the error comes from the
        ' call above, the method leaves through Exit Sub.
        Resume Next
    End Sub

    ''' <summary>
    ''' Same full-table copy as Export_cambistati, but for CambiUic. Here the INSERT is framed by
    ''' the texts returned by F_Accendi and F_Spegni for the target database and this table name, so
    ''' both texts run in the same batch, immediately before and after the insert.
    ''' </summary>
    Public Sub Export_CambiUic(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()

        ' Assigning Ssql afresh discards whatever an earlier export left in it. F_Accendi's text
        ' comes first, so whatever it does is already in effect when the INSERT runs.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "CambiUic")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CambiUic] ("

        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' The table name read here, the one written above and the one passed to F_Accendi,
        ' F_Spegni and Spegni must all stay spelled identically for the framing to apply to the
        ' same table.
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CambiUic]"
        ' F_Spegni's text goes after the FROM clause and receives the same two arguments as
        ' F_Accendi, which closes the frame within the same batch.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "CambiUic") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        ' On an error, Spegni is called directly with the same database and table name that framed
        ' the batch. Resume Next then continues at the statement after the failing one, which is
        ' Exit Sub when the failure came from CreaEseguiSpExport.
        Call Spegni(Nome_Database, "CambiUic")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same framed full-table copy as Export_CambiUic, this time for CambiUn. Its key column is ID
    ''' rather than IdAutonumber, and IsoValuta and IdValuta come in a different order; the order
    ''' only has to agree between the two lists inside this method.
    ''' </summary>
    Public Sub Export_CambiUn(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "CambiUn")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CambiUn] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CambiUn]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "CambiUn") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "CambiUn")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies CespitiGareOfferte rows, but only those whose IdCespite is not yet present in the
    ''' target database's Cespiti table. This statement carries no F_Accendi or F_Spegni text.
    ''' </summary>
    Public Sub Export_CespitiGareOfferte(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()
        Ssql = vbCrLf
        ' This assignment replaces the line break set just above, so the text begins directly with
        ' INSERT.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CespitiGareOfferte] ("

        Ssql = Ssql & vbCrLf & " IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,DataAvvio"
        Ssql = Ssql & vbCrLf & " ,Chiusa"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,DataAvvio"
        Ssql = Ssql & vbCrLf & " ,Chiusa"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CespitiGareOfferte]"
        ' The filter is a correlated NOT EXISTS. Inside the subquery the bare IdCespite resolves
        ' to the Cespiti column, and it is compared with the outer source row, which is named by
        ' its full three-part name.
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Not Exists ( select IdCespite  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Cespiti]"
        Ssql = Ssql & vbCrLf & " where "
        ' Worked case: if the target Cespiti holds IdCespite 7 but not 9, a source row with
        ' IdCespite 7 is skipped and one with IdCespite 9 is inserted. A source row with a NULL
        ' IdCespite never matches, so it is always inserted.
        Ssql = Ssql & vbCrLf & " IdCespite = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CespitiGareOfferte].IdCespite"
        Ssql = Ssql & vbCrLf & ")"

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "CespitiGareOfferte")
        Resume Next
    End Sub

    ''' <summary>
    ''' Unfiltered, unframed copy of CespitiProceduraAcquisti. Like Export_cambistati, its error
    ''' path only shows the message and makes no Spegni call.
    ''' </summary>
    Public Sub Export_CespitiProceduraAcquisti(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()
        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CespitiProceduraAcquisti] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Minimo"
        Ssql = Ssql & vbCrLf & " ,Massimo"
        Ssql = Ssql & vbCrLf & " ,Finanziatore"
        Ssql = Ssql & vbCrLf & " ,IdTipo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Minimo"
        Ssql = Ssql & vbCrLf & " ,Massimo"
        Ssql = Ssql & vbCrLf & " ,Finanziatore"
        Ssql = Ssql & vbCrLf & " ,IdTipo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' Every source row is copied, including its ID values, so the target receives the same ID
        ' numbers the source holds.
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CespitiProceduraAcquisti]"

        ImportaInHq1.CreaEseguiSpExport(Ssql)


        Exit Sub
errexit:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies only the ID and Descrizione columns of CespitiTipoBene. Any other column the target
    ''' table has is filled by its default or NULL, and the INSERT fails if such a column allows
    ''' neither.
    ''' </summary>
    Public Sub Export_CespitiTipoBene(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CespitiTipoBene] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CespitiTipoBene]"

        ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed full copy of comuni. IdAutoNumber appears in both lists, so the target receives the
    ''' source's values for that column as they are.
    ''' </summary>
    Public Sub Export_comuni(ByRef Nome_Database As String)


        On Error GoTo errexit
        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "comuni")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[comuni] ("

        Ssql = Ssql & vbCrLf & "DES_COMUNE"
        Ssql = Ssql & vbCrLf & " ,DES_PROVIN"
        Ssql = Ssql & vbCrLf & " ,COD_CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "DES_COMUNE"
        Ssql = Ssql & vbCrLf & " ,DES_PROVIN"
        Ssql = Ssql & vbCrLf & " ,COD_CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[comuni]"
        ' The trailing line break follows F_Spegni's text, as in every other framed method of this
        ' module.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "comuni") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "comuni")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed copy of CondizioniPagamento with twenty-one columns: Scadenza1 to Scadenza12,
    ''' Oltre12, and RataAnticipo last in both lists. A new column must likewise be added at
    ''' matching positions in the INSERT list and in the SELECT list.
    ''' </summary>
    Public Sub Export_CondizioniPagamento(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "CondizioniPagamento")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CondizioniPagamento] ("

        Ssql = Ssql & vbCrLf & "IDPagamento"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        ' IDDecorrenza and IdTipoRimessa are copied unchanged, so they keep matching the rows that
        ' Export_CondizioniPagamentoDecorrenza and Export_CondizioniPagamentoTipoIncasso copy with
        ' their own ids unchanged.
        Ssql = Ssql & vbCrLf & " ,IDDecorrenza"
        Ssql = Ssql & vbCrLf & " ,Scadenza1"
        Ssql = Ssql & vbCrLf & " ,Scadenza2"
        Ssql = Ssql & vbCrLf & " ,Scadenza3"
        Ssql = Ssql & vbCrLf & " ,Scadenza4"
        Ssql = Ssql & vbCrLf & " ,Scadenza5"
        Ssql = Ssql & vbCrLf & " ,Scadenza6"
        Ssql = Ssql & vbCrLf & " ,Scadenza7"
        Ssql = Ssql & vbCrLf & " ,Scadenza8"
        Ssql = Ssql & vbCrLf & " ,Scadenza9"
        Ssql = Ssql & vbCrLf & " ,Scadenza10"
        Ssql = Ssql & vbCrLf & " ,Scadenza11"
        Ssql = Ssql & vbCrLf & " ,Scadenza12"
        Ssql = Ssql & vbCrLf & " ,Oltre12"
        Ssql = Ssql & vbCrLf & " ,IdTipoRimessa"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,RataAnticipo"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDPagamento"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,IDDecorrenza"
        Ssql = Ssql & vbCrLf & " ,Scadenza1"
        Ssql = Ssql & vbCrLf & " ,Scadenza2"
        Ssql = Ssql & vbCrLf & " ,Scadenza3"
        Ssql = Ssql & vbCrLf & " ,Scadenza4"
        Ssql = Ssql & vbCrLf & " ,Scadenza5"
        Ssql = Ssql & vbCrLf & " ,Scadenza6"
        Ssql = Ssql & vbCrLf & " ,Scadenza7"
        Ssql = Ssql & vbCrLf & " ,Scadenza8"
        Ssql = Ssql & vbCrLf & " ,Scadenza9"
        Ssql = Ssql & vbCrLf & " ,Scadenza10"
        Ssql = Ssql & vbCrLf & " ,Scadenza11"
        Ssql = Ssql & vbCrLf & " ,Scadenza12"
        Ssql = Ssql & vbCrLf & " ,Oltre12"
        Ssql = Ssql & vbCrLf & " ,IdTipoRimessa"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,RataAnticipo"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CondizioniPagamento]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "CondizioniPagamento") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "CondizioniPagamento")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed full copy of CondizioniPagamentoDecorrenza, eleven columns, including GiornoScadenza
    ''' to GiornoScadenza3 and mese1 to mese3. All values are copied as stored.
    ''' </summary>
    Public Sub Export_CondizioniPagamentoDecorrenza(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "CondizioniPagamentoDecorrenza")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CondizioniPagamentoDecorrenza] ("

        Ssql = Ssql & vbCrLf & "IDDecorrenza"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza1"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza2"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza3"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,mese1"
        Ssql = Ssql & vbCrLf & " ,mese2"
        Ssql = Ssql & vbCrLf & " ,mese3"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDDecorrenza"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza1"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza2"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza3"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,mese1"
        Ssql = Ssql & vbCrLf & " ,mese2"
        Ssql = Ssql & vbCrLf & " ,mese3"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CondizioniPagamentoDecorrenza]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "CondizioniPagamentoDecorrenza") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "CondizioniPagamentoDecorrenza")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed copy of the four columns of CondizioniPagamentoTipoIncasso. The error path calls
    ''' Spegni with this same table name.
    ''' </summary>
    Public Sub Export_CondizioniPagamentoTipoIncasso(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "CondizioniPagamentoTipoIncasso")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[CondizioniPagamentoTipoIncasso] ("

        Ssql = Ssql & vbCrLf & "IdTipoRimessa"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTipoRimessa"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[CondizioniPagamentoTipoIncasso]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "CondizioniPagamentoTipoIncasso") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "CondizioniPagamentoTipoIncasso")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed copy of the two columns of ContiIrap, IdAutonumber and idGruppo, with every source
    ''' row included.
    ''' </summary>
    Public Sub Export_ContiIrap(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "ContiIrap")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ContiIrap] ("

        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,idGruppo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,idGruppo"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ContiIrap]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "ContiIrap") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)


        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "ContiIrap")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed full copy of ControlloProceduraAcquisti with fourteen columns. Amount and AmountEuro
    ''' are copied as stored; nothing is recomputed from Quantita and Prezzo.
    ''' </summary>
    Public Sub Export_ControlloProceduraAcquisti(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "ControlloProceduraAcquisti")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ControlloProceduraAcquisti] ("

        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,DutyDate"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,IdProcedura"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Quantita"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,Amount"
        Ssql = Ssql & vbCrLf & " ,AmountEuro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,DutyDate"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,IdProcedura"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Quantita"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,Amount"
        Ssql = Ssql & vbCrLf & " ,AmountEuro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ControlloProceduraAcquisti]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "ControlloProceduraAcquisti") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "ControlloProceduraAcquisti")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed full copy of countryrapresentative. The table name and the column
    ''' CountryRappresentative are spelled differently, and each spelling is passed verbatim into
    ''' the SQL and to F_Accendi, F_Spegni and Spegni, so neither may be changed on its own.
    ''' </summary>
    Public Sub Export_countryrapresentative(ByRef Nome_Database As String)
        On Error GoTo errexit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "countryrapresentative")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[countryrapresentative] ("

        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,CountryRappresentative"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,CountryRappresentative"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[countryrapresentative]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "countryrapresentative") & vbCrLf

        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "countryrapresentative")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed copy of the four DateBilancio columns. The dates move inside the server-side INSERT
    ''' ... SELECT, so no date text is formatted or parsed on the client.
    ''' </summary>
    Public Sub Export_DateBilancio(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "DateBilancio")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[DateBilancio] ("

        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataIntermedia"
        Ssql = Ssql & vbCrLf & " ,DataFine"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataIntermedia"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[DateBilancio]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "DateBilancio") & vbCrLf

        ' As in every method here, the only result is the side effect of this call. Nothing is
        ' returned to the caller, and an error is seen only through the message box.
        ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub
errexit:
        MsgBox(Err.Description)
        Call Spegni(Nome_Database, "DateBilancio")
        Resume Next
    End Sub


End Module
