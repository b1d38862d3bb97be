' Copies lookup tables from one SQL Server database into another. Each routine builds an INSERT
' ... SELECT that adds only the source rows whose key is not yet in DbOut, and hands it to
' CreaEseguiSpImport. The routines share module-level state: the command strings sSql and sql, the
' ADODB connections cn and CnS, the recordsets rrcd0 and rrcd1, and Id_SedeGlobale, which decides
' whether some steps run at all. Import_dizionario then prunes and refreshes the translations in
' place. Import_Elencocoordinamenti follows its bulk insert with a row-by-row upsert from the CnS
' connection that also moves a progress bar.
Imports ADODB

Partial Module ImportaInHq1
    ''' <summary>
    ''' Adds missing translations, deletes entries whose table row no longer exists, then copies
    ''' each language column from the source wherever the source holds a value. DbOut and DbSource
    ''' are database names placed inside brackets to build three-part names such as
    ''' [DbOut].[dbo].[dizionario].
    ''' </summary>
    Public Sub Import_dizionario(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo Pro_Err

        Err.Clear()

        sSql = ""

        ' A source row is inserted only when DbOut has no row with the same NomeTabella and
        ' budgetitem pair and its Italiano is not NULL. For example, a source pair ('Conti', 'A1')
        ' is skipped if DbOut already holds it. A pair with a NULL part never matches, so such a
        ' row is inserted each time this runs.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[dizionario] ("
        sSql = sSql & vbCrLf & "Id"
        sSql = sSql & vbCrLf & " ,Italiano"
        sSql = sSql & vbCrLf & " ,Inglese"
        sSql = sSql & vbCrLf & " ,Francese"
        sSql = sSql & vbCrLf & " ,Spagnolo"
        sSql = sSql & vbCrLf & " ,Portoghese"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,NomeTabella"
        sSql = sSql & vbCrLf & " ,budgetitem"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Id"
        sSql = sSql & vbCrLf & " ,Italiano"
        sSql = sSql & vbCrLf & " ,Inglese"
        sSql = sSql & vbCrLf & " ,Francese"
        sSql = sSql & vbCrLf & " ,Spagnolo"
        sSql = sSql & vbCrLf & " ,Portoghese"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,NomeTabella"
        sSql = sSql & vbCrLf & " ,budgetitem"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select NomeTabella  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[dizionario]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NomeTabella = [" & DbSource & "].[dbo].[dizionario].NomeTabella"
        sSql = sSql & vbCrLf & " and budgetitem = [" & DbSource & "].[dbo].[dizionario].budgetitem"
        sSql = sSql & vbCrLf & ")"

        sSql = sSql & vbCrLf & "AND NOT Italiano IS NULL"

        CreaEseguiSpImport(sSql)

        ' Of a NomeTabella/budgetitem pair that appears more than once, keeps the first row
        ' (lowest IdAutoNumber) and removes the others. A NULL budgetitem never matches itself, so
        ' such rows are never counted as duplicates.
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM            dizionario"
        sql = sql & vbCrLf & " WHERE        ((SELECT        COUNT(budgetitem) AS Expr1"
        sql = sql & vbCrLf & "                             FROM            dizionario AS D"
        sql = sql & vbCrLf & "                             WHERE        (budgetitem = Dizionario.budgetitem) AND (NomeTabella = Dizionario.Nometabella)"
        sql = sql & vbCrLf & "                             AND (IdAutoNumber < Dizionario.IdAutoNumber)) > 0)"
        cn.Execute(sql)


        ' Because AND binds tighter than OR, this deletes GruppiCoge entries whose BudgetItem has
        ' no GruppiCoge row, plus every row with a NULL Italiano whatever its NomeTabella. Like
        ' the deletes around it, it uses unqualified table names, so it acts on the database cn is
        ' connected to.
        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From GruppiCoge  D where BudgetItem=dizionario.BudgetItem) and Nometabella = 'GruppiCoge'"
        sql = sql & vbCrLf & "OR Italiano IS NULL"

        cn.Execute(sql)

        ' A 'Conti' entry is kept only while some Conti row with idprogetto 10000001 has a
        ' Contoreport equal to its BudgetItem.
        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select Contoreport  From Conti  D where Contoreport=dizionario.BudgetItem  and idprogetto = 10000001) and Nometabella = 'Conti'"


        cn.Execute(sql)

        ' Same rule for 'ContiTitoli' entries, matched on BudgetItem with idprogetto 10000001.
        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From ContiTitoli D where BudgetItem=Dizionario.BudgetItem and idprogetto = 10000001)   and Nometabella = 'ContiTitoli'"

        cn.Execute(sql)


        ' Each of the five updates copies one language column from the source row with the same
        ' NomeTabella and budgetitem. The WHERE reads as NOT ((subquery) IS NULL), so a target row
        ' is left untouched when no source row exists or the source value is NULL; an existing
        ' translation is never blanked. The subquery must return at most one row per pair,
        ' otherwise SQL Server raises an error and control jumps to Pro_Err.
        sql = "UPDATE [" & DbOut & "].[dbo].[dizionario] SET"
        sql = sql & vbCrLf & " Italiano ="
        sql = sql & vbCrLf & "  (Select Italiano  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & "  (Select Italiano  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ") IS NULL"

        cn.Execute(sql)


        sql = "UPDATE [" & DbOut & "].[dbo].[dizionario] SET"
        sql = sql & vbCrLf & " Inglese ="
        sql = sql & vbCrLf & "  (Select Inglese  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & "  (Select Inglese  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ") IS NULL"

        cn.Execute(sql)


        sql = "UPDATE [" & DbOut & "].[dbo].[dizionario] SET"
        sql = sql & vbCrLf & " Francese ="
        sql = sql & vbCrLf & "  (Select Francese  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & "  (Select Francese  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ") IS NULL"

        cn.Execute(sql)

        sql = "UPDATE [" & DbOut & "].[dbo].[dizionario] SET"
        sql = sql & vbCrLf & " Spagnolo ="
        sql = sql & vbCrLf & "  (Select Spagnolo  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & "  (Select Spagnolo  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ") IS NULL"

        cn.Execute(sql)

        sql = "UPDATE [" & DbOut & "].[dbo].[dizionario] SET"
        sql = sql & vbCrLf & " Portoghese ="
        sql = sql & vbCrLf & "  (Select Portoghese  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & "  (Select Portoghese  "
        sql = sql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NomeTabella = [" & DbOut & "].[dbo].[dizionario].NomeTabella"
        sql = sql & vbCrLf & " and budgetitem = [" & DbOut & "].[dbo].[dizionario].budgetitem"
        sql = sql & vbCrLf & ") IS NULL"

        cn.Execute(sql)


        ' Reached only when every step above succeeded, since any error jumps straight to Pro_Err
        ' and skips this call.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Dizionari", "")


        Exit Sub
' The handler has no Resume, so the first failing step ends the routine and all later steps are
' skipped. The text passed to SalvaInTxtComando is sql, not sSql.
Pro_Err:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)


    End Sub

    ''' <summary>
    ''' Does nothing when Id_SedeGlobale is 1. Otherwise it adds each source elencosedi row whose
    ''' IdSede is missing in DbOut. The INSERT is placed between the statements returned by
    ''' F_Accendi and F_Spegni for the same table, and all of them go to CreaEseguiSpImport as one
    ''' command.
    ''' </summary>
    Public Sub Import_elencosedi(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo Pro_Err

        Err.Clear()

        If Id_SedeGlobale = 1 Then Exit Sub

        sSql = ""

        ' This assignment replaces the empty string set just above, so the command starts with a
        ' line break followed by the F_Accendi text.
        sSql = vbCrLf & F_Accendi(DbOut, "elencosedi")
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[elencosedi] ("
        sSql = sSql & vbCrLf & "IdSede"
        sSql = sSql & vbCrLf & " ,Città"
        sSql = sSql & vbCrLf & " ,Indirizzo"
        sSql = sSql & vbCrLf & " ,StatoOProvincia"
        sSql = sSql & vbCrLf & " ,CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,TelefonoUfficio"
        sSql = sSql & vbCrLf & " ,NumeroFax"
        sSql = sSql & vbCrLf & " ,IndirizzoPostaElettronica"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idDataInvio"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdSede"
        sSql = sSql & vbCrLf & " ,Città"
        sSql = sSql & vbCrLf & " ,Indirizzo"
        sSql = sSql & vbCrLf & " ,StatoOProvincia"
        sSql = sSql & vbCrLf & " ,CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,TelefonoUfficio"
        sSql = sSql & vbCrLf & " ,NumeroFax"
        sSql = sSql & vbCrLf & " ,IndirizzoPostaElettronica"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idDataInvio"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[elencosedi]"
        sSql = sSql & vbCrLf & " where NOT Exists ( select IdSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[elencosedi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[elencosedi].IdSede"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & F_Spegni(DbOut, "elencosedi") & vbCrLf

        CreaEseguiSpImport(sSql)

        Exit Sub
Pro_Err:
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement, so after a failed CreaEseguiSpImport
        ' the routine still reaches Exit Sub normally.
        Resume Next


    End Sub

    ''' <summary>
    ''' Inserts the coordination rows that DbOut lacks, keyed by IdAreaGeo, IdSedePrincipale and
    ''' idsede. Unless one of the early exits applies, it then upserts every row read through CnS
    ''' into cn one at a time, so existing rows also take those values.
    ''' </summary>
    Public Sub Import_Elencocoordinamenti(ByRef DbOut As String, ByRef DbSource As String)

        Dim num As Double
        Dim st1 As Double

        On Error GoTo Pro_Err

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Elencocoordinamenti] ("
        sSql = sSql & vbCrLf & "IdAreaGeo"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSedePrincipale"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,idstatoCoordinamento"
        sSql = sSql & vbCrLf & " ,Coordinamento"
        sSql = sSql & vbCrLf & " ,idstatoSede"
        sSql = sSql & vbCrLf & " ,Sede"
        sSql = sSql & vbCrLf & " ,idstatoDipendenza"
        sSql = sSql & vbCrLf & " ,idDipendenza"
        sSql = sSql & vbCrLf & " ,Dipendenza"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdAreaGeo"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSedePrincipale"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,idstatoCoordinamento"
        sSql = sSql & vbCrLf & " ,Coordinamento"
        sSql = sSql & vbCrLf & " ,idstatoSede"
        sSql = sSql & vbCrLf & " ,Sede"
        sSql = sSql & vbCrLf & " ,idstatoDipendenza"
        sSql = sSql & vbCrLf & " ,idDipendenza"
        sSql = sSql & vbCrLf & " ,Dipendenza"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Elencocoordinamenti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdAreaGeo  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Elencocoordinamenti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdAreaGeo = [" & DbSource & "].[dbo].[Elencocoordinamenti].IdAreaGeo"
        sSql = sSql & vbCrLf & " and IdSedePrincipale = [" & DbSource & "].[dbo].[Elencocoordinamenti].IdSedePrincipale"
        sSql = sSql & vbCrLf & " and idsede = [" & DbSource & "].[dbo].[Elencocoordinamenti].idsede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Elenco Coordinamenti", "")

        If Id_SedeGlobale = 1 Then Exit Sub

        ' Stops after the bulk insert when Is_Coordinamento And (Id_SedeGlobale <> Id_sede)
        ' evaluates to True; only the remaining cases go on to the row-by-row pass.
        If (Is_Coordinamento And Id_SedeGlobale <> Id_sede) = True Then Exit Sub

        ' CnS is opened here and closed at the end, so it must be closed on entry, since ADO
        ' rejects opening an already open connection. StringaSynchro supplies its connection
        ' string.
        CnS.Open(StringaSynchro)


        sSql = "select * from Elencocoordinamenti"

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ImportaParziale.Comunica.Text = "Elencocoordinamenti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast before reading RecordCount makes the keyset cursor report the full count.
            ' st1 is the progress step per row: with Maximum 100 and 8 rows, st1 = 12.5, and the
            ' bar reaches 100 after the eighth row.
            rrcd0.MoveLast()
            st1 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            num = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = num
        End If

        ' The State test ends the loop when rrcd0 failed to open, a case that Resume Next would
        ' otherwise let through. An empty recordset is at EOF at once, so nothing is copied and
        ' num and st1 stay 0.
        Do Until rrcd0.State <> ObjectStateEnum.adStateOpen OrElse rrcd0.EOF


            sSql = "select * from "
            sSql = sSql & vbCrLf & " Elencocoordinamenti"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdAreaGeo = " & rrcd0.Fields("IdAreaGeo").Value
            sSql = sSql & vbCrLf & " and IdSedePrincipale = " & rrcd0.Fields("IdSedePrincipale").Value
            sSql = sSql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value


            ' rrcd1 reads the matching row on cn with a pessimistic lock, and its fields are
            ' overwritten below. The key values are concatenated into the WHERE clause without
            ' quotes.
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' With no match a new row is added. Otherwise the assignments below overwrite the
            ' existing row, so the values read through CnS win over what cn held.
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            End If

            rrcd1.Fields("IdAreaGeo").Value = rrcd0.Fields("IdAreaGeo").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("IdSedePrincipale").Value = rrcd0.Fields("IdSedePrincipale").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("idstatoCoordinamento").Value = rrcd0.Fields("idstatoCoordinamento").Value
            rrcd1.Fields("Coordinamento").Value = rrcd0.Fields("Coordinamento").Value
            rrcd1.Fields("idstatoSede").Value = rrcd0.Fields("idstatoSede").Value
            rrcd1.Fields("sede").Value = rrcd0.Fields("sede").Value
            rrcd1.Fields("idstatoDipendenza").Value = rrcd0.Fields("idstatoDipendenza").Value
            rrcd1.Fields("iddipendenza").Value = rrcd0.Fields("iddipendenza").Value
            rrcd1.Fields("Dipendenza").Value = rrcd0.Fields("Dipendenza").Value
            rrcd1.Update()
            ' If Update left an edit pending, for example after an error passed over by Resume
            ' Next, CancelUpdate discards it so that Close succeeds and rrcd1 can be reopened for
            ' the next row.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            ' Wraps the bar back to 0 rather than set a Value above Maximum, which the ProgressBar
            ' would reject. Rounding in st1 can push the running total just past Maximum; with 3
            ' rows and Maximum 100, st1 is 33.33... per row.
            If num + st1 > ImportaParziale.ProgressBar1.Maximum Then
                num = 0
            End If
            num = num + st1
            ImportaParziale.ProgressBar1.Value = num

            rrcd0.MoveNext()

        Loop

        rrcd0.Close()
        CnS.Close()
        Exit Sub
Pro_Err:
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement, so a bad row shows a message and the
        ' loop goes on with the next one instead of ending the routine.
        Resume Next


    End Sub

End Module
