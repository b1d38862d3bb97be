' Copies whole tables from the database named by Nome_Db into the tables of the same name in the
' database passed as Nome_Database, with one Sub per table. Each Sub rebuilds the shared Ssql
' string from scratch as a single INSERT INTO target (columns) SELECT columns FROM source
' statement. For every table except bustetabellacontiutili, that statement sits between the text
' F_Accendi and F_Spegni return for the table. The finished text goes to CreaEseguiSpExport, the
' only place the SQL leaves these methods. Errors are shown with MsgBox and, where F_Accendi was
' used, followed by a call to Spegni before execution resumes.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Copies every row of BudgetsAttività from the Nome_Db database into the Nome_Database one.
    ''' Nome_Database is taken ByRef but is only read here, both to name the target table and to
    ''' pass to F_Accendi, F_Spegni and Spegni.
    ''' </summary>
    Public Sub Export_BudgetsAttività(ByRef Nome_Database As String)

        ' Any runtime error from here on jumps to the Errore label instead of leaving the Sub, so
        ' the table name can still be passed to Spegni.
        On Error GoTo Errore


        ' Resets the Err object so that the MsgBox in the handler can only show an error raised
        ' during this call, not one left over from an earlier call.
        Err.Clear()


        ' The first assignment has no "Ssql &", so it discards whatever text an earlier export
        ' left in the shared Ssql. F_Accendi's text comes first so that it is part of the same
        ' string as the INSERT, and the vbCrLf keeps it on its own line.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "BudgetsAttività")


        ' Only the target database name changes between runs; the schema and table name are fixed.
        ' The square brackets let the table name hold its accented letter as written.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BudgetsAttività] ("

        ' The INSERT list and the SELECT list below pair columns by position, not by name, so both
        ' must keep the same order and count. Here each list has 54 entries: 5 leading columns,
        ' then 12 groups of Unita, Prezzo, Budget and PercLoco (48), then Idtipo.
        Ssql = Ssql & vbCrLf & "IdAutonumber"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,IdContatto"

        Ssql = Ssql & vbCrLf & " ,Descrizione"

        Ssql = Ssql & vbCrLf & " ,UnitaMisura"

        Ssql = Ssql & vbCrLf & " ,Unita1"

        Ssql = Ssql & vbCrLf & " ,Prezzo1"

        Ssql = Ssql & vbCrLf & " ,Budget1"

        Ssql = Ssql & vbCrLf & " ,PercLoco1"

        Ssql = Ssql & vbCrLf & " ,Unita2"

        Ssql = Ssql & vbCrLf & " ,Prezzo2"

        Ssql = Ssql & vbCrLf & " ,Budget2"

        Ssql = Ssql & vbCrLf & " ,PercLoco2"

        Ssql = Ssql & vbCrLf & " ,Unita3"

        Ssql = Ssql & vbCrLf & " ,Prezzo3"

        Ssql = Ssql & vbCrLf & " ,Budget3"

        Ssql = Ssql & vbCrLf & " ,PercLoco3"

        Ssql = Ssql & vbCrLf & " ,Unita4"

        Ssql = Ssql & vbCrLf & " ,Prezzo4"

        Ssql = Ssql & vbCrLf & " ,Budget4"

        Ssql = Ssql & vbCrLf & " ,PercLoco4"

        Ssql = Ssql & vbCrLf & " ,Unita5"

        Ssql = Ssql & vbCrLf & " ,Prezzo5"

        Ssql = Ssql & vbCrLf & " ,Budget5"

        Ssql = Ssql & vbCrLf & " ,PercLoco5"

        Ssql = Ssql & vbCrLf & " ,Unita6"

        Ssql = Ssql & vbCrLf & " ,Prezzo6"

        Ssql = Ssql & vbCrLf & " ,Budget6"

        Ssql = Ssql & vbCrLf & " ,PercLoco6"

        Ssql = Ssql & vbCrLf & " ,Unita7"

        Ssql = Ssql & vbCrLf & " ,Prezzo7"

        Ssql = Ssql & vbCrLf & " ,Budget7"

        Ssql = Ssql & vbCrLf & " ,PercLoco7"

        Ssql = Ssql & vbCrLf & " ,Unita8"

        Ssql = Ssql & vbCrLf & " ,Prezzo8"

        Ssql = Ssql & vbCrLf & " ,Budget8"

        Ssql = Ssql & vbCrLf & " ,PercLoco8"

        Ssql = Ssql & vbCrLf & " ,Unita9"

        Ssql = Ssql & vbCrLf & " ,Prezzo9"

        Ssql = Ssql & vbCrLf & " ,Budget9"

        Ssql = Ssql & vbCrLf & " ,PercLoco9"

        Ssql = Ssql & vbCrLf & " ,Unita10"

        Ssql = Ssql & vbCrLf & " ,Prezzo10"

        Ssql = Ssql & vbCrLf & " ,Budget10"

        Ssql = Ssql & vbCrLf & " ,PercLoco10"

        Ssql = Ssql & vbCrLf & " ,Unita11"

        Ssql = Ssql & vbCrLf & " ,Prezzo11"

        Ssql = Ssql & vbCrLf & " ,Budget11"

        Ssql = Ssql & vbCrLf & " ,PercLoco11"

        Ssql = Ssql & vbCrLf & " ,Unita12"

        Ssql = Ssql & vbCrLf & " ,Prezzo12"

        Ssql = Ssql & vbCrLf & " ,Budget12"

        Ssql = Ssql & vbCrLf & " ,PercLoco12"

        ' Idtipo is the 54th and last column in both lists. A column added here must also go into
        ' the SELECT list at the same position.
        Ssql = Ssql & vbCrLf & " ,Idtipo"


        ' Closes the target column list; no VALUES clause follows, so the rows come only from the
        ' SELECT.
        Ssql = Ssql & vbCrLf & " )"


        ' The trailing space and the vbCrLf before each column keep SELECT and the first column
        ' name apart in the generated text.
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAutonumber"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,IdContatto"

        Ssql = Ssql & vbCrLf & " ,Descrizione"

        Ssql = Ssql & vbCrLf & " ,UnitaMisura"

        Ssql = Ssql & vbCrLf & " ,Unita1"

        Ssql = Ssql & vbCrLf & " ,Prezzo1"

        Ssql = Ssql & vbCrLf & " ,Budget1"

        Ssql = Ssql & vbCrLf & " ,PercLoco1"

        Ssql = Ssql & vbCrLf & " ,Unita2"

        Ssql = Ssql & vbCrLf & " ,Prezzo2"

        Ssql = Ssql & vbCrLf & " ,Budget2"

        Ssql = Ssql & vbCrLf & " ,PercLoco2"

        Ssql = Ssql & vbCrLf & " ,Unita3"

        Ssql = Ssql & vbCrLf & " ,Prezzo3"

        Ssql = Ssql & vbCrLf & " ,Budget3"

        Ssql = Ssql & vbCrLf & " ,PercLoco3"

        Ssql = Ssql & vbCrLf & " ,Unita4"

        Ssql = Ssql & vbCrLf & " ,Prezzo4"

        Ssql = Ssql & vbCrLf & " ,Budget4"

        Ssql = Ssql & vbCrLf & " ,PercLoco4"

        Ssql = Ssql & vbCrLf & " ,Unita5"

        Ssql = Ssql & vbCrLf & " ,Prezzo5"

        Ssql = Ssql & vbCrLf & " ,Budget5"

        Ssql = Ssql & vbCrLf & " ,PercLoco5"

        Ssql = Ssql & vbCrLf & " ,Unita6"

        Ssql = Ssql & vbCrLf & " ,Prezzo6"

        Ssql = Ssql & vbCrLf & " ,Budget6"

        Ssql = Ssql & vbCrLf & " ,PercLoco6"

        Ssql = Ssql & vbCrLf & " ,Unita7"

        Ssql = Ssql & vbCrLf & " ,Prezzo7"

        Ssql = Ssql & vbCrLf & " ,Budget7"

        Ssql = Ssql & vbCrLf & " ,PercLoco7"

        Ssql = Ssql & vbCrLf & " ,Unita8"

        Ssql = Ssql & vbCrLf & " ,Prezzo8"

        Ssql = Ssql & vbCrLf & " ,Budget8"

        Ssql = Ssql & vbCrLf & " ,PercLoco8"

        Ssql = Ssql & vbCrLf & " ,Unita9"

        Ssql = Ssql & vbCrLf & " ,Prezzo9"

        Ssql = Ssql & vbCrLf & " ,Budget9"

        Ssql = Ssql & vbCrLf & " ,PercLoco9"

        Ssql = Ssql & vbCrLf & " ,Unita10"

        Ssql = Ssql & vbCrLf & " ,Prezzo10"

        Ssql = Ssql & vbCrLf & " ,Budget10"

        Ssql = Ssql & vbCrLf & " ,PercLoco10"

        Ssql = Ssql & vbCrLf & " ,Unita11"

        Ssql = Ssql & vbCrLf & " ,Prezzo11"

        Ssql = Ssql & vbCrLf & " ,Budget11"

        Ssql = Ssql & vbCrLf & " ,PercLoco11"

        Ssql = Ssql & vbCrLf & " ,Unita12"

        Ssql = Ssql & vbCrLf & " ,Prezzo12"

        Ssql = Ssql & vbCrLf & " ,Budget12"

        Ssql = Ssql & vbCrLf & " ,PercLoco12"

        Ssql = Ssql & vbCrLf & " ,Idtipo"

        ' The source is the same table in the database named by Nome_Db, which these methods read
        ' but never set. There is no WHERE clause, so every source row is selected on each run,
        ' and an empty source table inserts nothing.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BudgetsAttività]"
        ' F_Spegni's text is appended after the FROM clause so that it follows the INSERT within
        ' the same string. The final vbCrLf ends the text with a line break.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "BudgetsAttività") & vbCrLf

        ' The whole text, including the F_Accendi and F_Spegni parts, is passed in one call. The
        ' Sub does nothing with Ssql after this.
        CreaEseguiSpExport(Ssql)

        ' Stops the normal path here so that a successful run does not fall through into the
        ' Errore block.
        Exit Sub
Errore:

        ' Err.Description holds the message of the error that caused the jump.
        MsgBox(Err.Description)
        ' Called with the same database and table names given to F_Accendi and F_Spegni, and only
        ' on the error path.
        Spegni(Nome_Database, "BudgetsAttività")
        ' Resume Next continues with the statement after the one that failed. A failure inside
        ' CreaEseguiSpExport returns to Exit Sub. A failure while building Ssql returns to the
        ' next concatenation, so the rest of the text is still built and passed to
        ' CreaEseguiSpExport.
        Resume Next

    End Sub
    ''' <summary>
    ''' Same pattern as Export_BudgetsAttività for the BudgetsMae table: F_Accendi text, INSERT ...
    ''' SELECT of all rows from Nome_Db, F_Spegni text, one execution, and Spegni on error.
    ''' </summary>
    Public Sub Export_BudgetsMae(ByRef Nome_Database As String)

        On Error GoTo Errore


        Err.Clear()


        ' Overwrites the shared Ssql instead of appending, so nothing from the previous export
        ' carries over.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "BudgetsMae")


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BudgetsMae] ("

        ' Both lists hold 40 columns in the same order, from IdAutonumber to BudgetDisponibile.
        ' ResiduoImpegnato and ResiduoImpegnato1 are separate columns at positions 6 and 24.
        Ssql = Ssql & vbCrLf & "IdAutonumber"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,DataInizio"

        Ssql = Ssql & vbCrLf & " ,DataFine"

        Ssql = Ssql & vbCrLf & " ,Interim"

        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,BudgetItem"

        Ssql = Ssql & vbCrLf & " ,NomeConto"

        Ssql = Ssql & vbCrLf & " ,BudgetTotale"

        Ssql = Ssql & vbCrLf & " ,Variazioni"

        Ssql = Ssql & vbCrLf & " ,Compensazioni"

        Ssql = Ssql & vbCrLf & " ,CostoTotale"

        Ssql = Ssql & vbCrLf & " ,CostoMae"

        Ssql = Ssql & vbCrLf & " ,OngMonetario"

        Ssql = Ssql & vbCrLf & " ,OngValorizzato"

        Ssql = Ssql & vbCrLf & " ,Terzi"

        Ssql = Ssql & vbCrLf & " ,Altri"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleLoco"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleNonLoco"

        Ssql = Ssql & vbCrLf & " ,ImportoAmmissibile"

        Ssql = Ssql & vbCrLf & " ,ImportoNonAmmissibile"

        Ssql = Ssql & vbCrLf & " ,ResiduoAttivo"

        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato1"

        Ssql = Ssql & vbCrLf & " ,SpeseAnticipate"

        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"

        Ssql = Ssql & vbCrLf & " ,QuotaOng"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleCash"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleRipartito"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleADebito"

        Ssql = Ssql & vbCrLf & " ,IdContatto"

        Ssql = Ssql & vbCrLf & " ,CostoFornitori"

        Ssql = Ssql & vbCrLf & " ,FornitoriPrecedente"

        Ssql = Ssql & vbCrLf & " ,FornitoriIncrementi"

        Ssql = Ssql & vbCrLf & " ,FornitoriDecrementi"

        Ssql = Ssql & vbCrLf & " ,FornitoriSaldo"

        Ssql = Ssql & vbCrLf & " ,IdValuta"

        ' BudgetDisponibile is the 40th and last column in both lists.
        Ssql = Ssql & vbCrLf & " ,BudgetDisponibile"


        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAutonumber"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,DataInizio"

        Ssql = Ssql & vbCrLf & " ,DataFine"

        Ssql = Ssql & vbCrLf & " ,Interim"

        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,BudgetItem"

        Ssql = Ssql & vbCrLf & " ,NomeConto"

        Ssql = Ssql & vbCrLf & " ,BudgetTotale"

        Ssql = Ssql & vbCrLf & " ,Variazioni"

        Ssql = Ssql & vbCrLf & " ,Compensazioni"

        Ssql = Ssql & vbCrLf & " ,CostoTotale"

        Ssql = Ssql & vbCrLf & " ,CostoMae"

        Ssql = Ssql & vbCrLf & " ,OngMonetario"

        Ssql = Ssql & vbCrLf & " ,OngValorizzato"

        Ssql = Ssql & vbCrLf & " ,Terzi"

        Ssql = Ssql & vbCrLf & " ,Altri"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleLoco"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleNonLoco"

        Ssql = Ssql & vbCrLf & " ,ImportoAmmissibile"

        Ssql = Ssql & vbCrLf & " ,ImportoNonAmmissibile"

        Ssql = Ssql & vbCrLf & " ,ResiduoAttivo"

        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato1"

        Ssql = Ssql & vbCrLf & " ,SpeseAnticipate"

        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"

        Ssql = Ssql & vbCrLf & " ,QuotaOng"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleCash"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleRipartito"

        Ssql = Ssql & vbCrLf & " ,CostoTotaleADebito"

        Ssql = Ssql & vbCrLf & " ,IdContatto"

        Ssql = Ssql & vbCrLf & " ,CostoFornitori"

        Ssql = Ssql & vbCrLf & " ,FornitoriPrecedente"

        Ssql = Ssql & vbCrLf & " ,FornitoriIncrementi"

        Ssql = Ssql & vbCrLf & " ,FornitoriDecrementi"

        Ssql = Ssql & vbCrLf & " ,FornitoriSaldo"

        Ssql = Ssql & vbCrLf & " ,IdValuta"

        Ssql = Ssql & vbCrLf & " ,BudgetDisponibile"

        ' Reads every row of BudgetsMae in the Nome_Db database, with no filter.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BudgetsMae]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "BudgetsMae") & vbCrLf

        ' Executes the single composed string for BudgetsMae.
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore:

        MsgBox(Err.Description)
        Spegni(Nome_Database, "BudgetsMae")
        ' Resumes after the failing statement, as in the other export Subs.
        Resume Next

    End Sub
    ''' <summary>
    ''' Same pattern for BudgetsMaeQuote. This statement is the widest in the module at 83 columns:
    ''' 11 leading columns from IdAutonumber to Variazioni, then 12 numbered groups of six.
    ''' </summary>
    Public Sub Export_BudgetsMaeQuote(ByRef Nome_Database As String)

        On Error GoTo Errore


        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "BudgetsMaeQuote")


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BudgetsMaeQuote] ("

        ' The first 11 names match the first 11 of BudgetsMae, but each INSERT maps only its own
        ' two lists, so order matters only within this statement.
        Ssql = Ssql & vbCrLf & "IdAutonumber"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,DataInizio"

        Ssql = Ssql & vbCrLf & " ,DataFine"

        Ssql = Ssql & vbCrLf & " ,Interim"

        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,BudgetItem"

        Ssql = Ssql & vbCrLf & " ,NomeConto"

        Ssql = Ssql & vbCrLf & " ,BudgetTotale"

        Ssql = Ssql & vbCrLf & " ,Variazioni"

        ' Each numbered group has six columns in this order: Budget, Variazioni, QuotaPL,
        ' QuotaOng, QuotaOngV and QuotaAltri. For example, Budget3 is column 11 + 2×6 + 1 = 24.
        Ssql = Ssql & vbCrLf & " ,Budget1"

        Ssql = Ssql & vbCrLf & " ,Variazioni1"

        Ssql = Ssql & vbCrLf & " ,QuotaPL1"

        Ssql = Ssql & vbCrLf & " ,QuotaOng1"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV1"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri1"

        Ssql = Ssql & vbCrLf & " ,Budget2"

        Ssql = Ssql & vbCrLf & " ,Variazioni2"

        Ssql = Ssql & vbCrLf & " ,QuotaPL2"

        Ssql = Ssql & vbCrLf & " ,QuotaOng2"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV2"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri2"

        Ssql = Ssql & vbCrLf & " ,Budget3"

        Ssql = Ssql & vbCrLf & " ,Variazioni3"

        Ssql = Ssql & vbCrLf & " ,QuotaPL3"

        Ssql = Ssql & vbCrLf & " ,QuotaOng3"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV3"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri3"

        Ssql = Ssql & vbCrLf & " ,Budget4"

        Ssql = Ssql & vbCrLf & " ,Variazioni4"

        Ssql = Ssql & vbCrLf & " ,QuotaPL4"

        Ssql = Ssql & vbCrLf & " ,QuotaOng4"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV4"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri4"

        Ssql = Ssql & vbCrLf & " ,Budget5"

        Ssql = Ssql & vbCrLf & " ,Variazioni5"

        Ssql = Ssql & vbCrLf & " ,QuotaPL5"

        Ssql = Ssql & vbCrLf & " ,QuotaOng5"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV5"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri5"

        Ssql = Ssql & vbCrLf & " ,Budget6"

        Ssql = Ssql & vbCrLf & " ,Variazioni6"

        Ssql = Ssql & vbCrLf & " ,QuotaPL6"

        Ssql = Ssql & vbCrLf & " ,QuotaOng6"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV6"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri6"

        Ssql = Ssql & vbCrLf & " ,Budget7"

        Ssql = Ssql & vbCrLf & " ,Variazioni7"

        Ssql = Ssql & vbCrLf & " ,QuotaPL7"

        Ssql = Ssql & vbCrLf & " ,QuotaOng7"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV7"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri7"

        Ssql = Ssql & vbCrLf & " ,Budget8"

        Ssql = Ssql & vbCrLf & " ,Variazioni8"

        Ssql = Ssql & vbCrLf & " ,QuotaPL8"

        Ssql = Ssql & vbCrLf & " ,QuotaOng8"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV8"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri8"

        Ssql = Ssql & vbCrLf & " ,Budget9"

        Ssql = Ssql & vbCrLf & " ,Variazioni9"

        Ssql = Ssql & vbCrLf & " ,QuotaPL9"

        Ssql = Ssql & vbCrLf & " ,QuotaOng9"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV9"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri9"

        Ssql = Ssql & vbCrLf & " ,Budget10"

        Ssql = Ssql & vbCrLf & " ,Variazioni10"

        Ssql = Ssql & vbCrLf & " ,QuotaPL10"

        Ssql = Ssql & vbCrLf & " ,QuotaOng10"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV10"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri10"

        Ssql = Ssql & vbCrLf & " ,Budget11"

        Ssql = Ssql & vbCrLf & " ,Variazioni11"

        Ssql = Ssql & vbCrLf & " ,QuotaPL11"

        Ssql = Ssql & vbCrLf & " ,QuotaOng11"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV11"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri11"

        Ssql = Ssql & vbCrLf & " ,Budget12"

        Ssql = Ssql & vbCrLf & " ,Variazioni12"

        Ssql = Ssql & vbCrLf & " ,QuotaPL12"

        Ssql = Ssql & vbCrLf & " ,QuotaOng12"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV12"

        ' QuotaAltri12 is the 83rd column, and the list closes without a trailing comma because
        ' each name carries its comma in front.
        Ssql = Ssql & vbCrLf & " ,QuotaAltri12"

        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAutonumber"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,DataInizio"

        Ssql = Ssql & vbCrLf & " ,DataFine"

        Ssql = Ssql & vbCrLf & " ,Interim"

        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,BudgetItem"

        Ssql = Ssql & vbCrLf & " ,NomeConto"

        Ssql = Ssql & vbCrLf & " ,BudgetTotale"

        Ssql = Ssql & vbCrLf & " ,Variazioni"

        ' The SELECT groups repeat the same six-column order, so Budget1 is again column 12.
        Ssql = Ssql & vbCrLf & " ,Budget1"

        Ssql = Ssql & vbCrLf & " ,Variazioni1"

        Ssql = Ssql & vbCrLf & " ,QuotaPL1"

        Ssql = Ssql & vbCrLf & " ,QuotaOng1"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV1"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri1"

        Ssql = Ssql & vbCrLf & " ,Budget2"

        Ssql = Ssql & vbCrLf & " ,Variazioni2"

        Ssql = Ssql & vbCrLf & " ,QuotaPL2"

        Ssql = Ssql & vbCrLf & " ,QuotaOng2"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV2"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri2"

        Ssql = Ssql & vbCrLf & " ,Budget3"

        Ssql = Ssql & vbCrLf & " ,Variazioni3"

        Ssql = Ssql & vbCrLf & " ,QuotaPL3"

        Ssql = Ssql & vbCrLf & " ,QuotaOng3"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV3"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri3"

        Ssql = Ssql & vbCrLf & " ,Budget4"

        Ssql = Ssql & vbCrLf & " ,Variazioni4"

        Ssql = Ssql & vbCrLf & " ,QuotaPL4"

        Ssql = Ssql & vbCrLf & " ,QuotaOng4"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV4"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri4"

        Ssql = Ssql & vbCrLf & " ,Budget5"

        Ssql = Ssql & vbCrLf & " ,Variazioni5"

        Ssql = Ssql & vbCrLf & " ,QuotaPL5"

        Ssql = Ssql & vbCrLf & " ,QuotaOng5"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV5"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri5"

        Ssql = Ssql & vbCrLf & " ,Budget6"

        Ssql = Ssql & vbCrLf & " ,Variazioni6"

        Ssql = Ssql & vbCrLf & " ,QuotaPL6"

        Ssql = Ssql & vbCrLf & " ,QuotaOng6"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV6"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri6"

        Ssql = Ssql & vbCrLf & " ,Budget7"

        Ssql = Ssql & vbCrLf & " ,Variazioni7"

        Ssql = Ssql & vbCrLf & " ,QuotaPL7"

        Ssql = Ssql & vbCrLf & " ,QuotaOng7"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV7"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri7"

        Ssql = Ssql & vbCrLf & " ,Budget8"

        Ssql = Ssql & vbCrLf & " ,Variazioni8"

        Ssql = Ssql & vbCrLf & " ,QuotaPL8"

        Ssql = Ssql & vbCrLf & " ,QuotaOng8"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV8"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri8"

        Ssql = Ssql & vbCrLf & " ,Budget9"

        Ssql = Ssql & vbCrLf & " ,Variazioni9"

        Ssql = Ssql & vbCrLf & " ,QuotaPL9"

        Ssql = Ssql & vbCrLf & " ,QuotaOng9"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV9"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri9"

        Ssql = Ssql & vbCrLf & " ,Budget10"

        Ssql = Ssql & vbCrLf & " ,Variazioni10"

        Ssql = Ssql & vbCrLf & " ,QuotaPL10"

        Ssql = Ssql & vbCrLf & " ,QuotaOng10"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV10"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri10"

        Ssql = Ssql & vbCrLf & " ,Budget11"

        Ssql = Ssql & vbCrLf & " ,Variazioni11"

        Ssql = Ssql & vbCrLf & " ,QuotaPL11"

        Ssql = Ssql & vbCrLf & " ,QuotaOng11"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV11"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri11"

        Ssql = Ssql & vbCrLf & " ,Budget12"

        Ssql = Ssql & vbCrLf & " ,Variazioni12"

        Ssql = Ssql & vbCrLf & " ,QuotaPL12"

        Ssql = Ssql & vbCrLf & " ,QuotaOng12"

        Ssql = Ssql & vbCrLf & " ,QuotaOngV12"

        Ssql = Ssql & vbCrLf & " ,QuotaAltri12"

        ' Copies all BudgetsMaeQuote rows from the Nome_Db database, with no filter.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BudgetsMaeQuote]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "BudgetsMaeQuote") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore:

        MsgBox(Err.Description)
        ' Passes the BudgetsMaeQuote name, matching the F_Accendi and F_Spegni calls above.
        Spegni(Nome_Database, "BudgetsMaeQuote")
        Resume Next

    End Sub
    ''' <summary>
    ''' Same pattern for BudgetVenditeIncassi, with 14 columns in each list. Its first column is ID
    ''' instead of IdAutonumber, and it is still named as F_Accendi's table.
    ''' </summary>
    Public Sub Export_BudgetVenditeIncassi(ByRef Nome_Database As String)

        On Error GoTo Errore


        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "BudgetVenditeIncassi")


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BudgetVenditeIncassi] ("

        ' ID through importopagato must line up position by position with the SELECT list, for
        ' example Pagato is 13th in both.
        Ssql = Ssql & vbCrLf & "ID"

        Ssql = Ssql & vbCrLf & " ,IdDebito"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,NRrate"

        Ssql = Ssql & vbCrLf & " ,RataNr"

        Ssql = Ssql & vbCrLf & " ,IdData"

        Ssql = Ssql & vbCrLf & " ,DataPagamento"

        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"

        Ssql = Ssql & vbCrLf & " ,Note"

        Ssql = Ssql & vbCrLf & " ,IDPagamento"

        Ssql = Ssql & vbCrLf & " ,IDBanca"

        Ssql = Ssql & vbCrLf & " ,AliquotaIva"

        Ssql = Ssql & vbCrLf & " ,Pagato"

        Ssql = Ssql & vbCrLf & " ,importopagato"


        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"

        Ssql = Ssql & vbCrLf & " ,IdDebito"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,NRrate"

        Ssql = Ssql & vbCrLf & " ,RataNr"

        Ssql = Ssql & vbCrLf & " ,IdData"

        Ssql = Ssql & vbCrLf & " ,DataPagamento"

        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"

        Ssql = Ssql & vbCrLf & " ,Note"

        Ssql = Ssql & vbCrLf & " ,IDPagamento"

        Ssql = Ssql & vbCrLf & " ,IDBanca"

        Ssql = Ssql & vbCrLf & " ,AliquotaIva"

        Ssql = Ssql & vbCrLf & " ,Pagato"

        Ssql = Ssql & vbCrLf & " ,importopagato"

        ' Copies all BudgetVenditeIncassi rows from the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BudgetVenditeIncassi]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "BudgetVenditeIncassi") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore:

        MsgBox(Err.Description)
        ' Uses the same table name passed to F_Accendi and F_Spegni.
        Spegni(Nome_Database, "BudgetVenditeIncassi")
        Resume Next

    End Sub
    ''' <summary>
    ''' Same pattern for BudgetVenditeMensili, with 11 columns starting at IDDebito.
    ''' </summary>
    Public Sub Export_BudgetVenditeMensili(ByRef Nome_Database As String)

        On Error GoTo Errore


        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "BudgetVenditeMensili")


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BudgetVenditeMensili] ("

        ' AliquotaIva comes before IDPagamento here, unlike the BudgetVenditeIncassi lists; only
        ' the two lists inside this statement need to agree.
        Ssql = Ssql & vbCrLf & "IDDebito"

        Ssql = Ssql & vbCrLf & " ,IdBudget"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,NRrate"

        Ssql = Ssql & vbCrLf & " ,RataNr"

        Ssql = Ssql & vbCrLf & " ,DataPagamento"

        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"

        Ssql = Ssql & vbCrLf & " ,Note"

        Ssql = Ssql & vbCrLf & " ,AliquotaIva"

        Ssql = Ssql & vbCrLf & " ,IDPagamento"

        Ssql = Ssql & vbCrLf & " ,IDBanca"


        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IDDebito"

        Ssql = Ssql & vbCrLf & " ,IdBudget"

        Ssql = Ssql & vbCrLf & " ,IdConto"

        Ssql = Ssql & vbCrLf & " ,NRrate"

        Ssql = Ssql & vbCrLf & " ,RataNr"

        Ssql = Ssql & vbCrLf & " ,DataPagamento"

        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"

        Ssql = Ssql & vbCrLf & " ,Note"

        Ssql = Ssql & vbCrLf & " ,AliquotaIva"

        Ssql = Ssql & vbCrLf & " ,IDPagamento"

        Ssql = Ssql & vbCrLf & " ,IDBanca"

        ' Copies all BudgetVenditeMensili rows from the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[BudgetVenditeMensili]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "BudgetVenditeMensili") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore:

        MsgBox(Err.Description)
        ' Passes the same database and table names used by F_Accendi and F_Spegni above.
        Spegni(Nome_Database, "BudgetVenditeMensili")
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies bustetabellacontiutili, the one table in this module exported without F_Accendi or
    ''' F_Spegni text, so the string holds only the INSERT ... SELECT.
    ''' </summary>
    Public Sub Export_bustetabellacontiutili(ByRef Nome_Database As String)

        On Error GoTo Errore


        Err.Clear()


        ' Ssql is reset and starts directly with the INSERT, because no F_Accendi text comes
        ' first.
        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[bustetabellacontiutili] ("

        ' Both lists hold 9 columns. IDConto and IDConto1 are distinct columns at positions 3 and
        ' 7.
        Ssql = Ssql & vbCrLf & "ID"

        Ssql = Ssql & vbCrLf & " ,Description"

        Ssql = Ssql & vbCrLf & " ,IDConto"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"

        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,IDConto1"

        Ssql = Ssql & vbCrLf & " ,Tasso"

        Ssql = Ssql & vbCrLf & " ,IdPagamento"


        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"

        Ssql = Ssql & vbCrLf & " ,Description"

        Ssql = Ssql & vbCrLf & " ,IDConto"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"

        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,IDConto1"

        Ssql = Ssql & vbCrLf & " ,Tasso"

        Ssql = Ssql & vbCrLf & " ,IdPagamento"

        ' The text ends with the FROM clause; no F_Spegni text or trailing line break is appended
        ' for this table.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[bustetabellacontiutili]"

        ' Executes the INSERT ... SELECT on its own.
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore:

        MsgBox(Err.Description)
        ' With no F_Accendi call to pair with, the handler only reports the error before resuming
        ' after the failing statement.
        Resume Next

    End Sub
    ''' <summary>
    ''' Same pattern for CambiInfoEuro, the narrowest statement here, with 5 columns: idAutoNumber,
    ''' IsoValuta, Inizio, Fine and Tasso.
    ''' </summary>
    Public Sub Export_CambiInfoEuro(ByRef Nome_Database As String)

        On Error GoTo Errore


        Err.Clear()


        Ssql = vbCrLf & F_Accendi(Nome_Database, "CambiInfoEuro")


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CambiInfoEuro] ("

        Ssql = Ssql & vbCrLf & "idAutoNumber"

        Ssql = Ssql & vbCrLf & " ,IsoValuta"

        Ssql = Ssql & vbCrLf & " ,Inizio"

        Ssql = Ssql & vbCrLf & " ,Fine"

        Ssql = Ssql & vbCrLf & " ,Tasso"

        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "idAutoNumber"

        Ssql = Ssql & vbCrLf & " ,IsoValuta"

        Ssql = Ssql & vbCrLf & " ,Inizio"

        Ssql = Ssql & vbCrLf & " ,Fine"

        Ssql = Ssql & vbCrLf & " ,Tasso"

        ' Copies all CambiInfoEuro rows from the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[CambiInfoEuro]"
        ' F_Spegni's text follows the FROM clause, closing what F_Accendi opened for
        ' CambiInfoEuro.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "CambiInfoEuro") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore:

        MsgBox(Err.Description)
        ' Passes the CambiInfoEuro name so that the error path makes the same Spegni call as the
        ' other wrapped exports.
        Spegni(Nome_Database, "CambiInfoEuro")
        Resume Next

    End Sub

End Module
