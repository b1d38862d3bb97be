' Copies whole tables from the source database named by the module-level Nome_Db into the
' same-named tables of the database passed as Nome_Database, with one public Sub per table. Each
' Sub rebuilds the shared module-level string Ssql from scratch as a single INSERT ... SELECT
' batch and hands the finished batch to CreaEseguiSpExport. Most batches are framed by the text
' from F_Accendi before the INSERT and the text from F_Spegni after it, both called with the same
' table name. The column list is written twice, once for the target and once for the source, and
' the two lists match position by position. On a runtime error each Sub shows the error text,
' calls Spegni if it used F_Accendi, and resumes with the next statement; Nome_Db must already be
' set, since no Sub takes the source name as a parameter.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' The target database name arrives ByRef but is only read: it goes between brackets in the
    ''' INSERT target and is passed to F_Accendi, F_Spegni and Spegni. Example: with Nome_Database =
    ''' "Dest" and Nome_Db = "Src", the 26 columns of every row of [Src].[dbo].[DatiAzienda], ID
    ''' included, are appended to [Dest].[dbo].[DatiAzienda].
    ''' </summary>
    Public Sub Export_DatiAzienda(ByRef Nome_Database As String)
        ' Every error, whether raised in F_Accendi, while building the string or in
        ' CreaEseguiSpExport, ends in the same path that shows a message and calls Spegni.
        On Error GoTo errexit
        Err.Clear()
        ' Assigning with "=" rather than "&" discards whatever the previous export left in the
        ' shared Ssql, so each batch holds only this table's statements, with the F_Accendi text
        ' placed ahead of the INSERT.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "DatiAzienda")

        ' Only the target is qualified with Nome_Database, and no WHERE clause follows, so every
        ' source row is copied; nothing here removes rows already present in the target table
        ' first.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[DatiAzienda] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,Via"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,DataCons"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IdIncasso"
        Ssql = Ssql & vbCrLf & " ,Codicefiscale"
        Ssql = Ssql & vbCrLf & " ,PartitaIva"
        Ssql = Ssql & vbCrLf & " ,ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,CCORRENTE"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,Iban"
        Ssql = Ssql & vbCrLf & " ,Bic"
        Ssql = Ssql & vbCrLf & " ,Banca"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,IdTipoAzienda"
        Ssql = Ssql & vbCrLf & " ,ModuloFattura"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,SITO"
        Ssql = Ssql & vbCrLf & " ,Provincia"
        Ssql = Ssql & vbCrLf & " )"
        ' The SELECT list repeats the INSERT list in the same order, because INSERT ... SELECT
        ' pairs columns by position, not by name; adding a column to one list and not the other
        ' shifts every later value or makes the column counts differ.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,Via"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,DataCons"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IdIncasso"
        Ssql = Ssql & vbCrLf & " ,Codicefiscale"
        Ssql = Ssql & vbCrLf & " ,PartitaIva"
        Ssql = Ssql & vbCrLf & " ,ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,CCORRENTE"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,Iban"
        Ssql = Ssql & vbCrLf & " ,Bic"
        Ssql = Ssql & vbCrLf & " ,Banca"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,IdTipoAzienda"
        Ssql = Ssql & vbCrLf & " ,ModuloFattura"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,SITO"
        Ssql = Ssql & vbCrLf & " ,Provincia"

        ' The source is qualified with the module-level Nome_Db, not with the parameter, so the
        ' same Sub copies between whatever pair of databases is current at call time.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[DatiAzienda]"
        ' The F_Spegni text is appended after the SELECT, so it follows the insert within the same
        ' batch and mirrors the F_Accendi text built with the same two arguments.
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "DatiAzienda") & vbCrLf
        ' The statement runs only here, after the whole string has been assembled; nothing is sent
        ' to Nome_Database while Ssql is being built.
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        ' The error text is shown in a modal box and not raised again, so callers get no sign of
        ' the failure apart from this message.
        MsgBox(Err.Description)
        ' Spegni is called directly because the F_Spegni text inside Ssql may never have run if
        ' the batch failed or was never sent.
        Spegni(Nome_Database, "DatiAzienda")
        ' Resume Next continues at the statement after the one that raised the error: after a
        ' failing CreaEseguiSpExport that is Exit Sub, while a failure during string building lets
        ' building continue and the batch is still executed.
        Resume Next
    End Sub
    ''' <summary>
    ''' Uses the same pattern for a five-column table: the batch becomes the F_Accendi text, then
    ''' INSERT INTO [Dest].[dbo].[DatiGenerali] (ID, Descrizione, DataCons, IdPagamento, Contatore),
    ''' then SELECT of the same five columns from [Src].[dbo].[DatiGenerali], then the F_Spegni
    ''' text.
    ''' </summary>
    Public Sub Export_DatiGenerali(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()
        ' The table name passed to F_Accendi, F_Spegni and Spegni is a literal that has to equal
        ' the INSERT target, here DatiGenerali, or the framing would name a different table from
        ' the one written.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "DatiGenerali")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[DatiGenerali] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DataCons"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,Contatore"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DataCons"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,Contatore"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[DatiGenerali]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "DatiGenerali") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "DatiGenerali")
        Resume Next
    End Sub
    ''' <summary>
    ''' No F_Accendi or F_Spegni text frames this batch, and the handler calls no Spegni, so Ssql
    ''' holds only the bare three-column INSERT ... SELECT.
    ''' </summary>
    Public Sub Export_descrizione(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()

        ' Ssql starts directly with the INSERT, again replacing the earlier content of the shared
        ' string.
        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[descrizione] ("
        Ssql = Ssql & vbCrLf & "Description"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Description"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[descrizione]"
        CreaEseguiSpExport(Ssql)
        Exit Sub
' With no framing to undo, the handler only reports the error before resuming.
errexit:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the single description column in the same bare, unframed form as Export_descrizione;
    ''' any other target columns get whatever the target table supplies for columns left out of an
    ''' INSERT.
    ''' </summary>
    Public Sub Export_descrizione_buste_paga(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[descrizione_buste_paga] ("
        Ssql = Ssql & vbCrLf & "description"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "description"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[descrizione_buste_paga]"
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Clears rows from the connection's dizionario table and then copies only rows that have an
    ''' Italiano value, so two separate filters decide what reaches the target.
    ''' </summary>
    Public Sub Export_dizionario(ByRef Nome_Database As String)
        ' Resume Next covers the clean-up alone: if the DELETE raises an error, the export still
        ' goes ahead without reporting it.
        On Error Resume Next

        ' The table name is not qualified, so it resolves in whichever database cn is currently
        ' using rather than by Nome_Database or Nome_Db; rows with NULL budgetitem are deleted
        ' before any copying.
        cn.Execute("DELETE  FROM dizionario WHERE budgetitem IS NULL")

        ' From here on, errors go back to the errexit handler, which also calls Spegni for
        ' dizionario.
        On Error GoTo errexit
        Err.Clear()
        ' The framing begins only after the DELETE, so the DELETE runs on its own through cn and
        ' is not part of the batch sent to CreaEseguiSpExport.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "dizionario")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[dizionario] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Italiano"
        Ssql = Ssql & vbCrLf & " ,Inglese"
        Ssql = Ssql & vbCrLf & " ,Francese"
        Ssql = Ssql & vbCrLf & " ,Spagnolo"
        Ssql = Ssql & vbCrLf & " ,Portoghese"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,budgetitem"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Italiano"
        Ssql = Ssql & vbCrLf & " ,Inglese"
        Ssql = Ssql & vbCrLf & " ,Francese"
        Ssql = Ssql & vbCrLf & " ,Spagnolo"
        Ssql = Ssql & vbCrLf & " ,Portoghese"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,budgetitem"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[dizionario]"
        ' Source rows whose Italiano is NULL are skipped. Example: for three source rows with
        ' Italiano values 'a', NULL and 'b', only the first and third are inserted.
        Ssql = Ssql & vbCrLf & " WHERE NOT Italiano IS NULL"


        ' The WHERE clause must stay ahead of this append so that the F_Spegni text follows a
        ' complete statement and is not read as part of the SELECT.
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "dizionario") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "dizionario")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the five Dodicesimi columns inside the F_Accendi/F_Spegni framing; idsedelocale is
    ''' written in lower case in both lists, which matches the column because bracket-free
    ''' identifiers are compared as the database collation dictates.
    ''' </summary>
    Public Sub Export_Dodicesimi(ByRef Nome_Database As String)

        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "Dodicesimi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[Dodicesimi] ("
        Ssql = Ssql & vbCrLf & "IdPeriodo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Dodicesimi"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdPeriodo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Dodicesimi"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Dodicesimi]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "Dodicesimi") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "Dodicesimi")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies twelve columns of Elencocoordinamenti, from IdAreaGeo through idAutonumber, in the
    ''' framed form, with Spegni in the handler.
    ''' </summary>
    Public Sub Export_Elencocoordinamenti(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "Elencocoordinamenti")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[Elencocoordinamenti] ("
        Ssql = Ssql & vbCrLf & "IdAreaGeo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSedePrincipale"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idstatoCoordinamento"
        Ssql = Ssql & vbCrLf & " ,Coordinamento"
        Ssql = Ssql & vbCrLf & " ,idstatoSede"
        Ssql = Ssql & vbCrLf & " ,Sede"
        Ssql = Ssql & vbCrLf & " ,idstatoDipendenza"
        Ssql = Ssql & vbCrLf & " ,idDipendenza"
        Ssql = Ssql & vbCrLf & " ,Dipendenza"
        ' idAutonumber is listed in both lists, so target rows receive the source values for it;
        ' it is last in each list, so removing it from just one makes the column counts differ.
        Ssql = Ssql & vbCrLf & " ,idAutonumber"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAreaGeo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSedePrincipale"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idstatoCoordinamento"
        Ssql = Ssql & vbCrLf & " ,Coordinamento"
        Ssql = Ssql & vbCrLf & " ,idstatoSede"
        Ssql = Ssql & vbCrLf & " ,Sede"
        Ssql = Ssql & vbCrLf & " ,idstatoDipendenza"
        Ssql = Ssql & vbCrLf & " ,idDipendenza"
        Ssql = Ssql & vbCrLf & " ,Dipendenza"
        Ssql = Ssql & vbCrLf & " ,idAutonumber"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Elencocoordinamenti]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "Elencocoordinamenti") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "Elencocoordinamenti")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies five columns of ElencoFiles in the framed form.
    ''' </summary>
    Public Sub Export_ElencoFiles(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ElencoFiles")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoFiles] ("
        Ssql = Ssql & vbCrLf & "IdTabella"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Fatto"
        Ssql = Ssql & vbCrLf & " ,Numero"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTabella"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Fatto"
        Ssql = Ssql & vbCrLf & " ,Numero"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoFiles]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "ElencoFiles") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ElencoFiles")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the same five columns as ElencoFiles plus Cosa, six in all, into ElencoFilesScadenze.
    ''' </summary>
    Public Sub Export_ElencoFilesScadenze(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ElencoFilesScadenze")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoFilesScadenze] ("
        Ssql = Ssql & vbCrLf & "IdTabella"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Fatto"
        Ssql = Ssql & vbCrLf & " ,Numero"
        Ssql = Ssql & vbCrLf & " ,Cosa"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTabella"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Fatto"
        Ssql = Ssql & vbCrLf & " ,Numero"
        Ssql = Ssql & vbCrLf & " ,Cosa"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoFilesScadenze]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "ElencoFilesScadenze") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ElencoFilesScadenze")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies four columns, idAutonumber first, in the framed form.
    ''' </summary>
    Public Sub Export_ElencoFondi(ByRef Nome_Database As String)
        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ElencoFondi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoFondi] ("
        Ssql = Ssql & vbCrLf & "idAutonumber"
        Ssql = Ssql & vbCrLf & " ,id"
        Ssql = Ssql & vbCrLf & " ,idMacro"
        Ssql = Ssql & vbCrLf & " ,idconto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idAutonumber"
        Ssql = Ssql & vbCrLf & " ,id"
        Ssql = Ssql & vbCrLf & " ,idMacro"
        Ssql = Ssql & vbCrLf & " ,idconto"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoFondi]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "ElencoFondi") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ElencoFondi")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies fourteen columns of elencosedi, from IdSede through DataDefPSlip, in the framed form.
    ''' </summary>
    Public Sub Export_elencosedi(ByRef Nome_Database As String)

        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "elencosedi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[elencosedi] ("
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
        Ssql = Ssql & vbCrLf & " ,DataDefPSlip"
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
        Ssql = Ssql & vbCrLf & " ,DataDefPSlip"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[elencosedi]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "elencosedi") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "elencosedi")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies two columns with no framing and no Spegni in the handler, like Export_descrizione.
    ''' </summary>
    Public Sub Export_ElencoSediBilanci(ByRef Nome_Database As String)

        On Error GoTo errexit
        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoSediBilanci] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Flag"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Flag"
        ' The statement ends at the FROM clause, so Ssql holds exactly one INSERT ... SELECT when
        ' it is executed.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoSediBilanci]"

        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies fifteen columns: the first thirteen are the same as in elencosedi, then idDipendenze
    ''' and IdDipendenza take the place of DataDefPSlip.
    ''' </summary>
    Public Sub Export_ElencoSediDipendenze(ByRef Nome_Database As String)

        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ElencoSediDipendenze")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoSediDipendenze] ("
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
        ' idDipendenze and IdDipendenza are two distinct columns and both appear in each list;
        ' dropping either from only one list makes the counts differ and the statement fail.
        Ssql = Ssql & vbCrLf & " ,idDipendenze"
        Ssql = Ssql & vbCrLf & " ,IdDipendenza"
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
        Ssql = Ssql & vbCrLf & " ,idDipendenze"
        Ssql = Ssql & vbCrLf & " ,IdDipendenza"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoSediDipendenze]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "ElencoSediDipendenze") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ElencoSediDipendenze")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies two columns in the framed form; the leading space before IDAutonumber in both lists
    ''' is ordinary whitespace to SQL and changes nothing.
    ''' </summary>
    Public Sub Export_ElencoTabelle(ByRef Nome_Database As String)

        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ElencoTabelle")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoTabelle] ("
        Ssql = Ssql & vbCrLf & " IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoTabelle]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "ElencoTabelle") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ElencoTabelle")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the same two columns as ElencoTabelle into ElencoTabelleInstallazione, with the same
    ''' framing and the same Spegni call on error.
    ''' </summary>
    Public Sub Export_ElencoTabelleInstallazione(ByRef Nome_Database As String)

        On Error GoTo errexit
        Err.Clear()
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ElencoTabelleInstallazione")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ElencoTabelleInstallazione] ("
        Ssql = Ssql & vbCrLf & "IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ElencoTabelleInstallazione]"
        Ssql = Ssql + vbCrLf & F_Spegni(Nome_Database, "ElencoTabelleInstallazione") & vbCrLf
        CreaEseguiSpExport(Ssql)
        Exit Sub
errexit:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ElencoTabelleInstallazione")
        Resume Next
    End Sub

End Module
