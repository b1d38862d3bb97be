''' <summary>
''' Generates T-SQL text for stored procedures that turn NULLs into zero or fill in missing invoice
''' dates, and sends each piece of text to the database through EseguiSqlComm. Genera_Sp drops and
''' recreates four procedures. Amend_Sp rewrites the bodies of two of them with ALTER. Sp_Mae
''' creates a fifth procedure only when it is absent, and then runs it. All three subs build their
''' SQL in the shared field Ssql and reset it before each statement, so none of them depends on text
''' left behind by another.
''' </summary>
Module Crea_sp
    ''' <summary>
    ''' Scratch buffer shared by every sub here; each new statement begins with a plain assignment,
    ''' so earlier text is discarded.
    ''' </summary>
    Private Ssql As String
    Public Sub Amend_Sp()
        ' If EseguiSqlComm raises an exception, for instance because a procedure does not exist
        ' yet, it is skipped and the second ALTER is still attempted.
        On Error Resume Next
        Ssql = " " & vbCrLf
        ' Each UPDATE touches only NULL rows, so running the procedure again changes nothing once
        ' the columns are filled.
        Ssql += " ALTER PROCEDURE [dbo].[Sp_Rate_partitadoppia] AS BEGIN" & vbCrLf
        Ssql += " update partitadoppia set importodepositi=0 where importodepositi is null" & vbCrLf
        Ssql += " update partitadoppia set importoprelievi=0 where importoprelievi is null" & vbCrLf
        Ssql += " update partitadoppia set eurodepositi=0 where eurodepositi is null" & vbCrLf
        Ssql += " update partitadoppia set europrelievi=0 where europrelievi is null" & vbCrLf
        Ssql += " update partitadoppia set DareRendiconto=0 where DareRendiconto is null " & vbCrLf
        Ssql += " update partitadoppia set AvereRendiconto =0 where AvereRendiconto is null " & vbCrLf
        Ssql += " update partitadoppia set idcontatto=0 where idcontatto is null" & vbCrLf
        Ssql += " End" & vbCrLf
        EseguiSqlComm(Ssql)
        Ssql = " " & vbCrLf
        Ssql += " ALTER PROCEDURE [dbo].[Sp_Rate_partitadoppiaExtra] AS BEGIN" & vbCrLf
        Ssql += " update partitadoppiaExtra set importodepositi=0 where importodepositi is null" & vbCrLf
        Ssql += " update partitadoppiaExtra set importoprelievi=0 where importoprelievi is null" & vbCrLf
        Ssql += " update partitadoppiaExtra set eurodepositi=0 where eurodepositi is null" & vbCrLf
        Ssql += " update partitadoppiaExtra set europrelievi=0 where europrelievi is null" & vbCrLf
        Ssql += " update partitadoppiaExtra set DareRendiconto=0 where DareRendiconto is null " & vbCrLf
        Ssql += " update partitadoppiaExtra set AvereRendiconto =0 where AvereRendiconto is null " & vbCrLf
        Ssql += " update partitadoppiaExtra set idcontatto=0 where idcontatto is null" & vbCrLf
        Ssql += " End" & vbCrLf
        EseguiSqlComm(Ssql)
        Exit Sub
        Resume Next
    End Sub
    Public Sub Genera_Sp()
        On Error GoTo L0
        ' This second On Error statement replaces the GoTo above, so a failing line is skipped and
        ' the next runs.
        On Error Resume Next
        Ssql = " " & vbCrLf
        ' The drops come before any CREATE because CREATE PROCEDURE fails on an existing name. On
        ' a first install, any exception from dropping a missing procedure is skipped and the
        ' creates still run.
        Ssql += " DROP PROCEDURE Sp_DataFattura" & vbCrLf
        Ssql += " DROP PROCEDURE Sp_DataFattura2" & vbCrLf
        Ssql += " DROP PROCEDURE Sp_Rate_partitadoppia" & vbCrLf
        Ssql += " DROP PROCEDURE Sp_Rate_partitadoppiaExtra" & vbCrLf
        EseguiSqlComm(Ssql)
        Ssql = ""
        Ssql += "CREATE PROCEDURE [Sp_DataFattura]" & vbCrLf
        Ssql += " AS" & vbCrLf
        Ssql += " BEGIN" & vbCrLf

        ' Rows without an invoice date take their transaction date; rows that already have one are
        ' left unchanged.
        Ssql += " update partitadoppia set datafattura=datatransazione where (datafattura is null)" & vbCrLf
        Ssql += " End" & vbCrLf
        EseguiSqlComm(Ssql)

        Ssql = ""
        Ssql += "CREATE PROCEDURE [Sp_DataFattura2]" & vbCrLf

        Ssql += " AS" & vbCrLf
        Ssql += " BEGIN" & vbCrLf
        ' Each row gets the earliest DataFattura among rows sharing its NumeroTransazione and
        ' IdSede. MIN ignores NULLs, so undated rows are filled from their siblings: dates 10 and
        ' 7 plus a NULL all become 7. The WHERE repeats the subquery to skip groups whose dates
        ' are all NULL.
        Ssql += " update   partitadoppia  set DataFattura=" & vbCrLf
        Ssql += "                           (SELECT     MIN(DataFattura) AS Expr1" & vbCrLf
        Ssql += "                             FROM          partitadoppia AS PPP" & vbCrLf
        Ssql += "                             WHERE      " & vbCrLf
        Ssql += " (NumeroTransazione = partitadoppia.NumeroTransazione) " & vbCrLf
        Ssql += " AND (IdSede = partitadoppia.IdSede))" & vbCrLf
        Ssql += " WHERE     " & vbCrLf
        Ssql += " (NOT" & vbCrLf
        Ssql += "                           ((SELECT     MIN(DataFattura) AS Expr1 " & vbCrLf
        Ssql += "                               FROM         partitadoppia AS PPP " & vbCrLf
        Ssql += "                               WHERE     " & vbCrLf
        Ssql += "                               (NumeroTransazione = partitadoppia.NumeroTransazione) " & vbCrLf
        Ssql += "                               AND (IdSede = partitadoppia.IdSede)) IS NULL)) " & vbCrLf
        Ssql += " End" & vbCrLf
        EseguiSqlComm(Ssql)

        ' From here the pieces are joined without line breaks; each one starts with a space so
        ' that keywords such as AS and BEGIN stay separated.
        Ssql = " CREATE PROCEDURE [Sp_Rate_partitadoppia] "
        Ssql += " AS"
        Ssql += " BEGIN"
        ' This body also sets sospesa to zero in the two donation tables; the ALTER version in
        ' Amend_Sp leaves those updates out.
        Ssql += "     update DonazioniAperte Set sospesa = 0 where sospesa is null "
        Ssql += "     update DonazioniRicevute Set sospesa = 0 where sospesa is null "
        Ssql += "     update partitadoppia set importodepositi=0 where importodepositi is null "
        Ssql += "     update partitadoppia set importoprelievi=0 where importoprelievi is null "
        Ssql += "     update partitadoppia set eurodepositi=0 where eurodepositi is null "
        Ssql += "     update partitadoppia set europrelievi=0 where europrelievi is null "
        Ssql += "     update partitadoppia set DareRendiconto=0 where DareRendiconto is null "
        Ssql += "     update partitadoppia set AvereRendiconto =0 where AvereRendiconto is null "
        Ssql += "     update partitadoppia set idcontatto=0 where idcontatto is null "
        Ssql += " End"
        EseguiSqlComm(Ssql)
        Ssql = " CREATE PROCEDURE [Sp_Rate_partitadoppiaExtra] "
        Ssql += " AS"
        Ssql += " BEGIN"
        Ssql += "     update partitadoppiaExtra set importodepositi=0 where importodepositi is null "
        Ssql += "     update partitadoppiaExtra set importoprelievi=0 where importoprelievi is null "
        Ssql += "     update partitadoppiaExtra set eurodepositi=0 where eurodepositi is null "
        Ssql += "     update partitadoppiaExtra set europrelievi=0 where europrelievi is null "
        Ssql += "     update partitadoppiaExtra set DareRendiconto=0 where DareRendiconto is null "
        Ssql += "     update partitadoppiaExtra set AvereRendiconto =0 where AvereRendiconto is null "
        Ssql += "     update partitadoppiaExtra set idcontatto=0 where idcontatto is null "
        Ssql += " End"
        EseguiSqlComm(Ssql)
        Exit Sub
L0:
        Resume Next
    End Sub
    Public Sub Sp_Mae()
        ' Looks in sys.objects for a procedure of type P or PC with this name; an existing Sp_Mae
        ' is kept whatever its body.
        Ssql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[Sp_Mae]') AND type in (N'P', N'PC'))"
        Ssql += " BEGIN"
        ' CREATE PROCEDURE must start its own batch, so inside the IF it is wrapped in
        ' sp_executesql as an N'' literal that closes at the lone quote below. A single quote
        ' added to the body would end that literal early.
        Ssql += " EXEC sp_executesql @statement = N'CREATE PROCEDURE [Sp_Mae]"
        Ssql += " AS"
        Ssql += " BEGIN"
        Ssql += " update progetti set QuotaOng =0 where quotaong is null "
        Ssql += " update progetti set QuotaTerzi =0 where QuotaTerzi is null "
        Ssql += " update progetti set QuotaVal =0 where QuotaVal is null "
        Ssql += "update BudgetsMae set  QuotaTerzi=0 where quotaterzi is NULL "
        Ssql += "update BudgetsMae set  QuotaOng=0 where QuotaOng is NULL "
        Ssql += "update BudgetsMae set  QuotaAltri=0 where QuotaAltri is NULL "
        Ssql += "update BudgetsMae set  QuotaOngV=0 where QuotaOngV is NULL "
        Ssql += "update BudgetsMae set  IdContatto=0 where IdContatto is NULL "
        Ssql += " End"
        Ssql += " '"
        Ssql += " End"
        EseguiSqlComm(Ssql)
        ' A bare procedure name sent as the first statement of a batch runs that procedure. With
        ' no On Error in this sub, any exception from either call reaches the caller.
        EseguiSqlComm("Sp_Mae")
    End Sub
End Module
