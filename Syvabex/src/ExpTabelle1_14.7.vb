' Copies every row of a set of dbo reference tables from the database named by the shared Nome_Db
' into the same-named tables of the database passed in, with one public Sub per table. Each Sub
' rebuilds the shared Ssql string from scratch as a single batch. The batch is an INSERT ...
' SELECT with matching column lists on both sides, and the Sub hands it to CreaEseguiSpExport.
' Nine of the eighteen Subs wrap the INSERT between the text returned by F_Accendi and F_Spegni
' for that table, and also call Spegni in their error handler; the other nine send the bare
' INSERT. Nome_Db must already hold the source database name, because no Sub here sets it. Errors
' raised in a body are shown with MsgBox and execution resumes instead of passing the error to the
' caller.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' Builds the settore batch in three parts: the F_Accendi text, an INSERT whose four target
    ''' columns take the four selected source columns by position, and the F_Spegni text.
    ''' Nome_Database names the target and the shared Nome_Db names the source; the parameter is
    ''' passed ByRef but is only read.
    ''' </summary>
    Public Sub Export_settore(ByRef Nome_Database As String)
        ' A runtime error anywhere in the body jumps to errore. Resume Next there returns to the
        ' statement after the failing one, so an error while building Ssql still lets the rest of
        ' the string be built and sent.
        On Error GoTo errore

        ' Resets the Err object so no number or description left by earlier code carries into this
        ' call.
        Err.Clear()

        ' Plain assignment here, not appending, discards whatever the previous export left in the
        ' shared Ssql. The leading vbCrLf starts the batch on a fresh line.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "settore")

        ' Doubling every ] keeps the name inside one bracketed identifier: a target named A]B
        ' becomes [A]]B].[dbo].[settore] instead of closing the bracket after A.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[settore] ("
        Ssql = Ssql & vbCrLf & "Settore"
        Ssql = Ssql & vbCrLf & " ,idAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        ' INSERT ... SELECT pairs columns by position, not by name, so this list must match the
        ' target list above in count and order. A new column has to be added to both lists at the
        ' same place.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Settore"
        Ssql = Ssql & vbCrLf & " ,idAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' The source side uses the shared Nome_Db, escaped the same way. With no WHERE clause,
        ' every row of the source table is selected.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[settore]"

        ' The F_Spegni text follows the INSERT in the same string, so the framing text and the
        ' copy go to CreaEseguiSpExport together.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "settore") & vbCrLf

        ' The whole multi-statement text is passed in one call; nothing else in this Sub touches
        ' the database.
        CreaEseguiSpExport(Ssql)

        ' Ends the normal path so execution does not fall into the handler below.
        Exit Sub
errore:
        ' Shows the error text to the user; nothing is logged and no result is returned.
        MsgBox(Err.Description)
        ' Calls Spegni directly with the same database and table name that F_Spegni received,
        ' because on this path the batch may not have been sent.
        Spegni(Nome_Database, "settore")
        ' Continues at the statement after the one that failed; if that was CreaEseguiSpExport,
        ' the next statement is Exit Sub.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same framed pattern as Export_settore, applied to the four columns of settori.
    ''' </summary>
    Public Sub Export_settori(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "settori")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[settori] ("
        Ssql = Ssql & vbCrLf & "idSettore"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idSettore"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[settori]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "settori") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' The table name appears five times in this Sub: in F_Accendi, the INSERT, the FROM,
        ' F_Spegni and here. A copy made for another table must change all five.
        Spegni(Nome_Database, "settori")
        Resume Next

    End Sub

    ''' <summary>
    ''' Framed copy of the five sottosettori columns. IdSottoTipo comes first in both lists, ahead
    ''' of IdSettore.
    ''' </summary>
    Public Sub Export_sottosettori(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "sottosettori")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[sottosettori] ("
        Ssql = Ssql & vbCrLf & "IdSottoTipo"
        Ssql = Ssql & vbCrLf & " ,IdSettore"
        Ssql = Ssql & vbCrLf & " ,SottoTipo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdSottoTipo"
        Ssql = Ssql & vbCrLf & " ,IdSettore"
        Ssql = Ssql & vbCrLf & " ,SottoTipo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[sottosettori]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "sottosettori") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "sottosettori")
        Resume Next

    End Sub

    ''' <summary>
    ''' Framed copy of stati, which has the longest column list of the framed exports at thirteen
    ''' columns.
    ''' </summary>
    Public Sub Export_stati(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "stati")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[stati] ("
        Ssql = Ssql & vbCrLf & "IdStato"
        Ssql = Ssql & vbCrLf & " ,DescStato"
        Ssql = Ssql & vbCrLf & " ,IdNazionaleStato"
        Ssql = Ssql & vbCrLf & " ,DataIstituzioneStato"
        Ssql = Ssql & vbCrLf & " ,DataSoppressioneStato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"

        Ssql = Ssql & vbCrLf & " ,Area"

        ' The trailing spaces after SEPA, USEIban and L_Iban do no harm, because every piece is
        ' also separated by vbCrLf. What matters is that these thirteen names and the SELECT list
        ' below stay in the same order.
        Ssql = Ssql & vbCrLf & " ,SEPA "
        Ssql = Ssql & vbCrLf & " ,USEIban "
        Ssql = Ssql & vbCrLf & " ,ISOIban"
        Ssql = Ssql & vbCrLf & " ,L_Iban "

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdStato"
        Ssql = Ssql & vbCrLf & " ,DescStato"
        Ssql = Ssql & vbCrLf & " ,IdNazionaleStato"
        Ssql = Ssql & vbCrLf & " ,DataIstituzioneStato"
        Ssql = Ssql & vbCrLf & " ,DataSoppressioneStato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Area"


        Ssql = Ssql & vbCrLf & " ,SEPA "
        Ssql = Ssql & vbCrLf & " ,USEIban "
        Ssql = Ssql & vbCrLf & " ,ISOIban"
        Ssql = Ssql & vbCrLf & " ,L_Iban "

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[stati]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "stati") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "stati")
        Resume Next

    End Sub
    ''' <summary>
    ''' Framed copy of the three TabellaContiSpesoSede columns. Its lines use tabs and leading
    ''' commas instead of the spaced style used elsewhere, which SQL treats the same way.
    ''' </summary>
    Public Sub Export_TabellaContiSpesoSede(ByRef Nome_Database As String)
        On Error GoTo errore


        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "TabellaContiSpesoSede")
        ' Here the opening parenthesis follows the table name with no space, which is still valid
        ' T-SQL.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaContiSpesoSede]("
        Ssql = Ssql & vbCrLf & "	id "
        Ssql = Ssql & vbCrLf & ",	idConto "
        Ssql = Ssql & vbCrLf & ",	Sel"
        Ssql = Ssql & vbCrLf & ") "
        Ssql = Ssql & vbCrLf & "SELECT"
        Ssql = Ssql & vbCrLf & "	id "
        Ssql = Ssql & vbCrLf & ",	idConto "
        Ssql = Ssql & vbCrLf & ",	Sel"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaContiSpesoSede]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "TabellaContiSpesoSede") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "TabellaContiSpesoSede")
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies tabellacontiutili without F_Accendi or F_Spegni, so the batch is only the INSERT ...
    ''' SELECT and the handler has no Spegni call.
    ''' </summary>
    Public Sub Export_tabellacontiutili(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()

        ' With no framing text, Ssql starts directly with the INSERT; this first assignment still
        ' replaces the previous content of the shared string.
        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tabellacontiutili] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' IDConto1 is the last column on both sides. Keeping the two lists parallel is what puts
        ' each source value into the column of the same name.
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[tabellacontiutili]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Unframed copy with the same seven column names as tabellacontiutili, but in a different
    ''' order, with Description sixth. Pairing is by position within this one statement, so the
    ''' order only has to agree between its own two lists.
    ''' </summary>
    Public Sub Export_TabellaContiUtiliContributi(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaContiUtiliContributi] ("
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto1"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaContiUtiliContributi]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Unframed copy of TabellaContiUtiliFatture, using the same column order as
    ''' Export_tabellacontiutili.
    ''' </summary>
    Public Sub Export_TabellaContiUtiliFatture(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaContiUtiliFatture] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idconto1"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idconto1"


        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaContiUtiliFatture]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Unlike the other TabellaContiUtili exports, this one frames its two-column copy with
    ''' F_Accendi and F_Spegni and calls Spegni on error.
    ''' </summary>
    Public Sub Export_TabellaContiUtiliFlag(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "TabellaContiUtiliFlag")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaContiUtiliFlag] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdConto"


        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaContiUtiliFlag]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "TabellaContiUtiliFlag") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' The table name here has to match the one given to F_Accendi and F_Spegni above.
        Spegni(Nome_Database, "TabellaContiUtiliFlag")
        Resume Next

    End Sub
    ''' <summary>
    ''' Unframed copy of TabellaContiUtiliTransfersHq, with the same column set and order as
    ''' Export_TabellaContiUtiliContributi.
    ''' </summary>
    Public Sub Export_TabellaContiUtiliTransfersHq(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaContiUtiliTransfersHq] ("
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto1"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaContiUtiliTransfersHq]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Unframed copy of the nine TabellaContiUtiliPSlip columns, including the five short text
    ''' columns IT, EN, FR, ES and Po.
    ''' </summary>
    Public Sub Export_TabellaContiUtiliPSlip(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaContiUtiliPSlip] ("
        Ssql = Ssql & vbCrLf & "   Id "
        Ssql = Ssql & vbCrLf & "   ,KindId "
        Ssql = Ssql & vbCrLf & "   ,Label "
        Ssql = Ssql & vbCrLf & "   ,IT "
        Ssql = Ssql & vbCrLf & "   ,EN "
        Ssql = Ssql & vbCrLf & "   ,FR "
        Ssql = Ssql & vbCrLf & "   ,ES "
        Ssql = Ssql & vbCrLf & "   ,Po "
        ' The target list's closing parenthesis shares this line with IdConto, while the SELECT
        ' list ends on IdConto alone. Both lists still hold the same nine names in the same order.
        Ssql = Ssql & vbCrLf & "    ,IdConto )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "   Id "
        Ssql = Ssql & vbCrLf & "   ,KindId "
        Ssql = Ssql & vbCrLf & "   ,Label "
        Ssql = Ssql & vbCrLf & "   ,IT "
        Ssql = Ssql & vbCrLf & "   ,EN "
        Ssql = Ssql & vbCrLf & "   ,FR "
        Ssql = Ssql & vbCrLf & "   ,ES "
        Ssql = Ssql & vbCrLf & "   ,Po "
        Ssql = Ssql & vbCrLf & "   ,IdConto "

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaContiUtiliPSlip]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Unframed copy of the three TabellaUilityConti columns. The table name is spelled identically
    ''' in the INSERT and the FROM, and it must match the table's real name in both databases.
    ''' </summary>
    Public Sub Export_TabellaUilityConti(ByRef Nome_Database As String)

        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TabellaUilityConti] ("
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,Lunghezza"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,Lunghezza"
        Ssql = Ssql & vbCrLf & " ,Descrizione"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TabellaUilityConti]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Framed copy of the six tabellecontatori columns, including NumeroContatore. Values are
    ''' copied as they stand, so the target rows hold the same numbers as the source rows.
    ''' </summary>
    Public Sub Export_tabellecontatori(ByRef Nome_Database As String)
        On Error GoTo errore


        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "tabellecontatori")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tabellecontatori] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Nomi"
        Ssql = Ssql & vbCrLf & " ,NomeAutonumber"
        Ssql = Ssql & vbCrLf & " ,NumeroContatore"
        Ssql = Ssql & vbCrLf & " ,Pkey"
        Ssql = Ssql & vbCrLf & " ,NomeSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Nomi"
        Ssql = Ssql & vbCrLf & " ,NomeAutonumber"
        Ssql = Ssql & vbCrLf & " ,NumeroContatore"
        Ssql = Ssql & vbCrLf & " ,Pkey"
        Ssql = Ssql & vbCrLf & " ,NomeSedeLocale"


        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[tabellecontatori]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "tabellecontatori") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        ' On failure, Spegni receives the same name as F_Accendi and F_Spegni, keeping the error
        ' path consistent with the batch.
        Spegni(Nome_Database, "tabellecontatori")
        Resume Next
    End Sub

    ''' <summary>
    ''' Framed copy of the three tipilistino columns. idautonumber is written in lower case in both
    ''' lists here.
    ''' </summary>
    Public Sub Export_tipilistino(ByRef Nome_Database As String)
        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "tipilistino")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tipilistino] ("
        Ssql = Ssql & vbCrLf & "idautonumber"
        Ssql = Ssql & vbCrLf & " ,idTipo"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idautonumber"
        Ssql = Ssql & vbCrLf & " ,idTipo"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        ' The FROM line follows the last SELECT column directly, with no blank separator before
        ' the F_Spegni text is appended.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[tipilistino]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "tipilistino") & vbCrLf


        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "tipilistino")
        Resume Next
    End Sub
    ''' <summary>
    ''' Framed copy of the four tipo_infoamministrative columns. The underscore in the name needs no
    ''' escaping inside brackets; only ] is doubled.
    ''' </summary>
    Public Sub Export_tipo_infoamministrative(ByRef Nome_Database As String)
        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "tipo_infoamministrative")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tipo_infoamministrative] ("
        Ssql = Ssql & vbCrLf & "IdTipoInfoAmm"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTipoInfoAmm"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[tipo_infoamministrative]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "tipo_infoamministrative") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "tipo_infoamministrative")
        Resume Next

    End Sub
    ''' <summary>
    ''' Unframed copy of the six tipoanagrafica columns, carrying both IDConto and idconto1 in the
    ''' same relative order on each side.
    ''' </summary>
    Public Sub Export_tipoanagrafica(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tipoanagrafica] ("
        Ssql = Ssql & vbCrLf & "IdTipoAnagrafica"
        Ssql = Ssql & vbCrLf & " ,TipoAnagrafe"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idconto1"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTipoAnagrafica"
        Ssql = Ssql & vbCrLf & " ,TipoAnagrafe"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idconto1"


        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[tipoanagrafica]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Unframed copy of TipoAnagraficaCPartite, the longest list in this module at sixteen columns.
    ''' If a column is added to only one of the two lists, the counts differ and SQL Server rejects
    ''' the INSERT.
    ''' </summary>
    Public Sub Export_TipoAnagraficaCPartite(ByRef Nome_Database As String)
        On Error GoTo errore


        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[TipoAnagraficaCPartite] ("
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,IdIrpef"
        Ssql = Ssql & vbCrLf & " ,IdIrpefReg"
        Ssql = Ssql & vbCrLf & " ,IdIrpefCom"
        Ssql = Ssql & vbCrLf & " ,IdInpsP"
        Ssql = Ssql & vbCrLf & " ,IdInailP"
        Ssql = Ssql & vbCrLf & " ,IdCInpsE"
        Ssql = Ssql & vbCrLf & " ,IdCInailE"
        Ssql = Ssql & vbCrLf & " ,IdGInpsE"
        Ssql = Ssql & vbCrLf & " ,IdGInailE"
        Ssql = Ssql & vbCrLf & " ,IdCIrapE"
        Ssql = Ssql & vbCrLf & " ,IdGIrapE"
        Ssql = Ssql & vbCrLf & " ,IdIrapP"
        Ssql = Ssql & vbCrLf & " ,IdCAltriFondiE"
        Ssql = Ssql & vbCrLf & " ,IdGAltriFondiE"
        Ssql = Ssql & vbCrLf & " ,IdAltriFondiP"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        ' This SELECT list must repeat the sixteen target names above in the same sequence, from
        ' id through IdAltriFondiP.
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,IdIrpef"
        Ssql = Ssql & vbCrLf & " ,IdIrpefReg"
        Ssql = Ssql & vbCrLf & " ,IdIrpefCom"
        Ssql = Ssql & vbCrLf & " ,IdInpsP"
        Ssql = Ssql & vbCrLf & " ,IdInailP"
        Ssql = Ssql & vbCrLf & " ,IdCInpsE"
        Ssql = Ssql & vbCrLf & " ,IdCInailE"
        Ssql = Ssql & vbCrLf & " ,IdGInpsE"
        Ssql = Ssql & vbCrLf & " ,IdGInailE"
        Ssql = Ssql & vbCrLf & " ,IdCIrapE"
        Ssql = Ssql & vbCrLf & " ,IdGIrapE"
        Ssql = Ssql & vbCrLf & " ,IdIrapP"
        Ssql = Ssql & vbCrLf & " ,IdCAltriFondiE"
        Ssql = Ssql & vbCrLf & " ,IdGAltriFondiE"
        Ssql = Ssql & vbCrLf & " ,IdAltriFondiP"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[TipoAnagraficaCPartite]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Unframed copy of the four tipocontatto columns. As in the other unframed Subs, its handler
    ''' only shows the message and resumes.
    ''' </summary>
    Public Sub Export_tipocontatto(ByRef Nome_Database As String)
        On Error GoTo errore

        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tipocontatto] ("
        Ssql = Ssql & vbCrLf & "IDTipoContatto"
        Ssql = Ssql & vbCrLf & " ,TipoContatto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDTipoContatto"
        Ssql = Ssql & vbCrLf & " ,TipoContatto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[tipocontatto]"

        ' One call sends the bare INSERT ... SELECT; Ssql keeps this text until the next export
        ' overwrites it.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
