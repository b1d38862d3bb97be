''' <summary>
''' Creates and updates SQL Server stored procedures that fill in missing values in the accounting
''' and budget tables. Each statement is built as text in the shared module field Ssql and sent
''' through EseguiSqlComm, one batch at a time. Genera_Sp drops and recreates four procedures,
''' Amend_Sp rewrites two of them with ALTER, and Sp_Mae creates its procedure only if it is absent
''' and then runs it. None of these routines runs the partitadoppia or DataFattura procedures; they
''' only define them.
''' </summary>
Module Crea_sp
    Dim Ssql As String

    Public Sub Amend_Sp()
        ' Errors from EseguiSqlComm are skipped, so a failing ALTER (for example when the
        ' procedure does not exist yet) does not stop the second one.
        On Error Resume Next
        Ssql = " " & vbCrLf
        ' ALTER replaces the whole body, so after this runs Sp_Rate_partitadoppia no longer zeroes
        ' sospesa in DonazioniAperte and DonazioniRicevute as the body created by Genera_Sp does.
        Ssql = Ssql & " ALTER PROCEDURE [dbo].[Sp_Rate_partitadoppia] AS BEGIN" & vbCrLf
        Ssql = Ssql & " update partitadoppia set importodepositi=0 where importodepositi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppia set importoprelievi=0 where importoprelievi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppia set eurodepositi=0 where eurodepositi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppia set europrelievi=0 where europrelievi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppia set DareRendiconto=0 where DareRendiconto is null " & vbCrLf
        Ssql = Ssql & " update partitadoppia set AvereRendiconto =0 where AvereRendiconto is null " & vbCrLf
        Ssql = Ssql & " update partitadoppia set idcontatto=0 where idcontatto is null" & vbCrLf
        Ssql = Ssql & " End" & vbCrLf
        EseguiSqlComm(Ssql)

        ' The same null-to-zero body, applied to partitadoppiaExtra, which has the same columns.
        Ssql = " " & vbCrLf
        Ssql = Ssql & " ALTER PROCEDURE [dbo].[Sp_Rate_partitadoppiaExtra] AS BEGIN" & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set importodepositi=0 where importodepositi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set importoprelievi=0 where importoprelievi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set eurodepositi=0 where eurodepositi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set europrelievi=0 where europrelievi is null" & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set DareRendiconto=0 where DareRendiconto is null " & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set AvereRendiconto =0 where AvereRendiconto is null " & vbCrLf
        Ssql = Ssql & " update partitadoppiaExtra set idcontatto=0 where idcontatto is null" & vbCrLf
        Ssql = Ssql & " End" & vbCrLf
        EseguiSqlComm(Ssql)
        Exit Sub
        Resume Next
    End Sub

    Public Sub Genera_Sp()
        On Error GoTo L0
        ' This second statement replaces the handler set on the line above, so from here on every
        ' failing call is skipped and execution goes on with the next line.
        On Error Resume Next
        Ssql = " " & vbCrLf
        ' All four drops go in one batch. If a procedure is missing and an error is raised, Resume
        ' Next lets the CREATE steps below still run.
        Ssql = Ssql & " DROP PROCEDURE Sp_DataFattura" & vbCrLf
        Ssql = Ssql & " DROP PROCEDURE Sp_DataFattura2" & vbCrLf
        Ssql = Ssql & " DROP PROCEDURE Sp_Rate_partitadoppia" & vbCrLf
        Ssql = Ssql & " DROP PROCEDURE Sp_Rate_partitadoppiaExtra" & vbCrLf
        EseguiSqlComm(Ssql)
        ' Ssql is reset before each CREATE because SQL Server requires CREATE PROCEDURE to be the
        ' first statement of its batch, so each procedure is sent alone.
        Ssql = ""
        Ssql = Ssql & "CREATE PROCEDURE [Sp_DataFattura]" & vbCrLf
        Ssql = Ssql & " AS" & vbCrLf
        Ssql = Ssql & " BEGIN" & vbCrLf
        ' Rows with no invoice date take their transaction date.
        Ssql = Ssql & " update partitadoppia set datafattura=datatransazione where (datafattura is null)" & vbCrLf
        Ssql = Ssql & " End" & vbCrLf
        EseguiSqlComm(Ssql)
        Ssql = ""
        Ssql = Ssql & "CREATE PROCEDURE [Sp_DataFattura2]" & vbCrLf
        Ssql = Ssql & " AS" & vbCrLf
        Ssql = Ssql & " BEGIN" & vbCrLf
        ' Every row gets the earliest DataFattura among the rows with the same NumeroTransazione
        ' and IdSede. For example, rows of one transaction at one site dated day 10, day 2 and
        ' null all become day 2, because MIN skips nulls. The WHERE repeats the subquery so a
        ' group whose dates are all null is left unchanged.
        Ssql = Ssql & " update   partitadoppia  set DataFattura=" & vbCrLf
        Ssql = Ssql & "                           (SELECT     MIN(DataFattura) AS Expr1" & vbCrLf
        Ssql = Ssql & "                             FROM          partitadoppia AS PPP" & vbCrLf
        Ssql = Ssql & "                             WHERE      " & vbCrLf
        Ssql = Ssql & " (NumeroTransazione = partitadoppia.NumeroTransazione) " & vbCrLf
        Ssql = Ssql & " AND (IdSede = partitadoppia.IdSede))" & vbCrLf
        Ssql = Ssql & " WHERE     " & vbCrLf
        Ssql = Ssql & " (NOT" & vbCrLf
        Ssql = Ssql & "                           ((SELECT     MIN(DataFattura) AS Expr1 " & vbCrLf
        Ssql = Ssql & "                               FROM         partitadoppia AS PPP " & vbCrLf
        Ssql = Ssql & "                               WHERE     " & vbCrLf
        Ssql = Ssql & "                               (NumeroTransazione = partitadoppia.NumeroTransazione) " & vbCrLf
        Ssql = Ssql & "                               AND (IdSede = partitadoppia.IdSede)) IS NULL)) " & vbCrLf
        Ssql = Ssql & " End" & vbCrLf
        EseguiSqlComm(Ssql)
        ' From here the pieces have no vbCrLf. Their leading and trailing spaces keep the SQL
        ' keywords apart.
        Ssql = " CREATE PROCEDURE [Sp_Rate_partitadoppia] "
        Ssql = Ssql & " AS"
        Ssql = Ssql & " BEGIN"
        ' This version also sets null sospesa flags to 0 in the two donation tables. The body
        ' written by Amend_Sp leaves these updates out.
        Ssql = Ssql & "     update DonazioniAperte Set sospesa = 0 where sospesa is null "
        Ssql = Ssql & "     update DonazioniRicevute Set sospesa = 0 where sospesa is null "
        Ssql = Ssql & "     update partitadoppia set importodepositi=0 where importodepositi is null "
        Ssql = Ssql & "     update partitadoppia set importoprelievi=0 where importoprelievi is null "
        Ssql = Ssql & "     update partitadoppia set eurodepositi=0 where eurodepositi is null "
        Ssql = Ssql & "     update partitadoppia set europrelievi=0 where europrelievi is null "
        Ssql = Ssql & "     update partitadoppia set DareRendiconto=0 where DareRendiconto is null "
        Ssql = Ssql & "     update partitadoppia set AvereRendiconto =0 where AvereRendiconto is null "
        Ssql = Ssql & "     update partitadoppia set idcontatto=0 where idcontatto is null "
        Ssql = Ssql & " End"
        EseguiSqlComm(Ssql)
        Ssql = " CREATE PROCEDURE [Sp_Rate_partitadoppiaExtra] "
        Ssql = Ssql & " AS"
        Ssql = Ssql & " BEGIN"
        Ssql = Ssql & "     update partitadoppiaExtra set importodepositi=0 where importodepositi is null "
        Ssql = Ssql & "     update partitadoppiaExtra set importoprelievi=0 where importoprelievi is null "
        Ssql = Ssql & "     update partitadoppiaExtra set eurodepositi=0 where eurodepositi is null "
        Ssql = Ssql & "     update partitadoppiaExtra set europrelievi=0 where europrelievi is null "
        Ssql = Ssql & "     update partitadoppiaExtra set DareRendiconto=0 where DareRendiconto is null "
        Ssql = Ssql & "     update partitadoppiaExtra set AvereRendiconto =0 where AvereRendiconto is null "
        Ssql = Ssql & "     update partitadoppiaExtra set idcontatto=0 where idcontatto is null "
        Ssql = Ssql & " End"
        EseguiSqlComm(Ssql)
        Exit Sub
L0:
        Resume Next
    End Sub

    Public Sub Sp_Mae()
        ' The procedure is created only when no object named Sp_Mae of type P (SQL) or PC (CLR)
        ' exists. An existing Sp_Mae keeps its current body.
        Ssql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[Sp_Mae]') AND type in (N'P', N'PC'))"
        Ssql = Ssql & " BEGIN"
        ' CREATE PROCEDURE cannot sit inside an IF block directly, so the body is passed as an
        ' N'...' string to sp_executesql. Any quote inside the body would have to be doubled.
        Ssql = Ssql & " EXEC sp_executesql @statement = N'CREATE PROCEDURE [Sp_Mae]"
        Ssql = Ssql & " AS"
        Ssql = Ssql & " BEGIN"
        Ssql = Ssql & " update progetti set QuotaOng =0 where quotaong is null "
        Ssql = Ssql & " update progetti set QuotaTerzi =0 where QuotaTerzi is null "
        Ssql = Ssql & " update progetti set QuotaVal =0 where QuotaVal is null "
        Ssql = Ssql & " update BudgetsMae set  QuotaTerzi=0 where quotaterzi is NULL "
        Ssql = Ssql & " update BudgetsMae set  QuotaOng=0 where QuotaOng is NULL "
        Ssql = Ssql & " update BudgetsMae set  QuotaAltri=0 where QuotaAltri is NULL "
        Ssql = Ssql & " update BudgetsMae set  QuotaOngV=0 where QuotaOngV is NULL "
        Ssql = Ssql & " update BudgetsMae set  IdContatto=0 where IdContatto is NULL "
        Ssql = Ssql & " End"
        ' Closes the string literal opened after @statement, then the IF block's BEGIN.
        Ssql = Ssql & " '"
        Ssql = Ssql & " End"
        EseguiSqlComm(Ssql)
        ' When sent as command text, SQL Server runs a bare procedure name as the first statement
        ' of a batch, so this zeroes the null quotas right after the create step.
        EseguiSqlComm("Sp_Mae")
    End Sub

End Module
