' Copies four tables (dizionario, elencosedi, Elencocoordinamenti and finanziatore) from the
' database named by DbSource into the one named by DbOut, using three-part names so both must be
' reachable from the same server. Each import builds an INSERT ... SELECT whose NOT EXISTS clause
' adds only rows whose key is missing from DbOut, passes the text to CreaEseguiSpImport, and most
' record the step with AggiornaSynchro. Elencocoordinamenti and finanziatore then run a second,
' row-by-row pass from the connection opened with StringaSynchro into cn, updating matching rows
' and adding missing ones while driving ImportaParziale's progress bar. Ssql, sql, cn, CnS, rrcd0
' and rrcd1 are not declared here and are shared by every sub. Every error shows a message box and
' resumes at the next statement, so an import never stops halfway.
Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Rows match on the NomeTabella and budgetitem pair rather than Id, so a source row whose pair
    ''' already exists in DbOut is skipped even if its translations differ; existing target text is
    ''' never overwritten.
    ''' </summary>
    Public Sub Import_dizionario(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo Gest_Err
        ' Source rows without budgetitem are deleted before the copy, although the WHERE below
        ' also excludes them.
        cn.Execute("DELETE  FROM [" & DbSource & "].[dbo].[dizionario] WHERE budgetitem IS NULL")
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[dizionario] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Italiano"
        Ssql = Ssql & vbCrLf & " ,Inglese"
        Ssql = Ssql & vbCrLf & " ,Francese"
        Ssql = Ssql & vbCrLf & " ,Spagnolo"
        Ssql = Ssql & vbCrLf & " ,Portoghese"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,NomeTabella"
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
        Ssql = Ssql & vbCrLf & " ,budgetitem"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[dizionario]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select NomeTabella  "
        Ssql = Ssql & vbCrLf & "                    from [" & DbOut & "].[dbo].[dizionario]"
        Ssql = Ssql & vbCrLf & "                    where "
        ' The outer source table has no alias, so the correlated subquery refers to it by its full
        ' three-part name.
        Ssql = Ssql & vbCrLf & "                    NomeTabella = [" & DbSource & "].[dbo].[dizionario].NomeTabella"
        Ssql = Ssql & vbCrLf & "                    and budgetitem = [" & DbSource & "].[dbo].[dizionario].budgetitem"
        Ssql = Ssql & vbCrLf & "            )"
        ' Italiano > '' rejects empty strings as well as NULLs, so a row with Italiano '' is not
        ' copied.
        Ssql = Ssql & vbCrLf & " AND NOT Italiano IS NULL and Italiano > ''"
        Ssql = Ssql & vbCrLf & " AND NOT budgetitem IS NULL "
        CreaEseguiSpImport(Ssql)
        ' This name is not qualified, so it acts on dizionario in whatever database cn is
        ' currently using, which may be neither DbOut nor DbSource.
        cn.Execute("DELETE  FROM dizionario WHERE budgetitem IS NULL")

        ' Where a NomeTabella and budgetitem pair occurs more than once, keeps the first row (lowest
        ' IdAutoNumber). For example, of three rows sharing one pair two are removed.
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM   dizionario"
        sql = sql & vbCrLf & " WHERE        ((SELECT        COUNT(budgetitem) AS Expr1"
        sql = sql & vbCrLf & "           FROM   dizionario AS D"
        sql = sql & vbCrLf & "WHERE      (budgetitem = Dizionario.budgetitem) AND (NomeTabella = Dizionario.Nometabella)"
        sql = sql & vbCrLf & "           AND (IdAutoNumber < Dizionario.IdAutoNumber)) > 0)"
        cn.Execute(sql)
        ' Reached even when the INSERT failed, because Gest_Err resumes at the next statement.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Dizionari")
        Exit Sub
' Resume Next continues after the failing statement, so the only trace of a failure is the message
' box.
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Skipped when Id_SedeGlobale is 1; otherwise sites are keyed on IdSede alone.
    ''' </summary>
    Public Sub Import_elencosedi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo Gest_Err
        Err.Clear()
        If Id_SedeGlobale = 1 Then Exit Sub
        ' The ALTER fails when DataDefPSlip already exists on cn_Synchro's elencosedi, and Resume
        ' Next ignores that failure so the step can run on every import.
        On Error Resume Next
        Ssql = vbCrLf & " ALTER TABLE elencosedi ADD DataDefPSlip smalldatetime NULL"
        cn_Synchro.Execute(Ssql)

        ' The normal handler is restored so later failures are reported again.
        On Error GoTo Gest_Err

        Ssql = ""
        ' This assignment starts Ssql afresh, and the output of F_Accendi and F_Spegni goes into
        ' the same batch, so it runs immediately before and after the INSERT in one call.
        Ssql = vbCrLf & F_Accendi(DbOut, "elencosedi")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[elencosedi] ("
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
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[elencosedi]"
        Ssql = Ssql & vbCrLf & " where NOT Exists ( select IdSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[elencosedi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[elencosedi].IdSede"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & F_Spegni(DbOut, "elencosedi") & vbCrLf
        CreaEseguiSpImport(Ssql)
        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs in two passes: a bulk INSERT of missing rows, then, for sites other than 1 whose
    ''' coordinamento differs from Id_sede, a row-by-row copy that also refreshes rows the INSERT
    ''' left untouched.
    ''' </summary>
    Public Sub Import_Elencocoordinamenti(ByRef DbOut As String, ByRef DbSource As String)

        Dim FaseNum, Passo As Double
        On Error GoTo Gest_Err
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Elencocoordinamenti] ("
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
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[Elencocoordinamenti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The key is the triple IdAreaGeo, IdSedePrincipale and idsede; a row matching only some
        ' of these is treated as new.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdAreaGeo  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Elencocoordinamenti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdAreaGeo = [" & DbSource & "].[dbo].[Elencocoordinamenti].IdAreaGeo"
        Ssql = Ssql & vbCrLf & " and IdSedePrincipale = [" & DbSource & "].[dbo].[Elencocoordinamenti].IdSedePrincipale"
        Ssql = Ssql & vbCrLf & " and idsede = [" & DbSource & "].[dbo].[Elencocoordinamenti].idsede"


        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        If Id_SedeGlobale <> 1 Or F_Coordinamento(Id_SedeGlobale) <> Id_sede Then
        End If
        ' Logged before the row-by-row pass, so the entry is written even if that pass is skipped
        ' or fails.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Elenco Coordinamenti")
        If Id_SedeGlobale = 1 Then Exit Sub
        If F_Coordinamento(Id_SedeGlobale) = Id_sede Then Exit Sub
        CnS.Open(StringaSynchro)
        Ssql = "select * from Elencocoordinamenti"
        ' Cursor type 1 is a keyset cursor and lock type 2 is pessimistic locking.
        rrcd0.Open(Ssql, CnS, 1, 2)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "Elencocoordinamenti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' Moving to the last record before reading RecordCount makes the count cover every
            ' row. With Maximum 100 and 40 rows, Passo is 2.5, so the bar reaches 100 on the
            ' fortieth row.
            rrcd0.MoveLast()
            Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            FaseNum = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = FaseNum
        End If
        ' If Open failed and execution resumed, the recordset stays closed and the State test ends
        ' the loop instead of raising on EOF.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " Elencocoordinamenti"
            Ssql = Ssql & vbCrLf & " where "
            ' Key values are concatenated without quotes, so they must be numeric and non-null to
            ' form valid SQL.
            Ssql = Ssql & vbCrLf & " IdAreaGeo = " & rrcd0.Fields("IdAreaGeo").Value
            Ssql = Ssql & vbCrLf & " and IdSedePrincipale = " & rrcd0.Fields("IdSedePrincipale").Value
            Ssql = Ssql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value

            rrcd1.Open(Ssql, cn, 1, 2)
            ' No match means a new row; otherwise the fields below overwrite the existing one, so
            ' the pass acts as an upsert.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("IdAreaGeo").Value = rrcd0.Fields("IdAreaGeo").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("IdSedePrincipale").Value = rrcd0.Fields("IdSedePrincipale").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("idstatoCoordinamento").Value = rrcd0.Fields("idstatoCoordinamento").Value
            rrcd1.Fields("Coordinamento").Value = rrcd0.Fields("Coordinamento").Value
            rrcd1.Fields("idstatoSede").Value = rrcd0.Fields("idstatoSede").Value
            rrcd1.Fields("Sede").Value = rrcd0.Fields("Sede").Value
            rrcd1.Fields("idstatoDipendenza").Value = rrcd0.Fields("idstatoDipendenza").Value
            rrcd1.Fields("iddipendenza").Value = rrcd0.Fields("iddipendenza").Value
            rrcd1.Fields("Dipendenza").Value = rrcd0.Fields("Dipendenza").Value
            rrcd1.Update()
            ' If Update failed and execution resumed, the record is still being edited;
            ' CancelUpdate discards the pending change so Close and the next row start clean.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            ' Keeps Value within Maximum. With Maximum 100 and Passo 30 the bar shows 30, 60 and
            ' 90, then 90 + 30 exceeds 100, so FaseNum resets to 0 and becomes 30.
            If FaseNum + Passo > ImportaParziale.ProgressBar1.Maximum Then
                FaseNum = 0
            End If
            FaseNum = FaseNum + Passo

            ImportaParziale.ProgressBar1.Value = FaseNum
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Funders are keyed on idFinanziatore. A bulk INSERT of missing rows is followed by a
    ''' row-by-row upsert from the synchro connection, and both use the same site filter.
    ''' </summary>
    Public Sub Import_finanziatore(ByRef DbOut As String, ByRef DbSource As String)
        Dim FaseNum, Passo As Double
        If Id_SedeGlobale = 1 Then Exit Sub
        On Error GoTo Gest_Err
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[finanziatore] ("
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Finanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,NumeroLineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Finanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,NumeroLineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[finanziatore]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' When the site's coordinamento differs from Id_sede, only rows from other sites above 1
        ' are taken. With Id_SedeGlobale 5, rows with idsedelocale 1 or 5 are excluded. Without
        ' the filter, every missing row is copied.
        If F_Coordinamento(Id_SedeGlobale) <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Each optional filter ends in "and", so the NOT EXISTS clause always completes the WHERE.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select idFinanziatore  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[finanziatore]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idFinanziatore = [" & DbSource & "].[dbo].[finanziatore].idFinanziatore"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        CnS.Open(StringaSynchro)
        Ssql = "select * from finanziatore"

        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
        End If
        ' Repeats the INSERT's filter so the row-by-row pass touches the same set of funders.
        If F_Coordinamento(Id_SedeGlobale) <> Id_sede Then
            Ssql = Ssql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        rrcd0.Open(Ssql, CnS, 1, 2)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "finanziatore"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            FaseNum = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = FaseNum
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " finanziatore"
            Ssql = Ssql & vbCrLf & " where "
            ' idFinanziatore is concatenated unquoted and must be numeric.
            Ssql = Ssql & vbCrLf & " idFinanziatore = " & rrcd0.Fields("Idfinanziatore").Value
            rrcd1.Open(Ssql, cn, 1, 2)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("Idfinanziatore").Value = rrcd0.Fields("Idfinanziatore").Value
            rrcd1.Fields("finanziatore").Value = rrcd0.Fields("finanziatore").Value
            rrcd1.Fields("Type").Value = rrcd0.Fields("Type").Value
            rrcd1.Fields("LineaFinanziaria").Value = rrcd0.Fields("LineaFinanziaria").Value
            rrcd1.Fields("NumeroLineaFinanziaria").Value = rrcd0.Fields("NumeroLineaFinanziaria").Value
            rrcd1.Fields("idSottoSettore").Value = rrcd0.Fields("idSottoSettore").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Update()
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            If FaseNum + Passo > ImportaParziale.ProgressBar1.Maximum Then
                FaseNum = 0
            End If
            FaseNum = FaseNum + Passo

            ImportaParziale.ProgressBar1.Value = FaseNum
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' Unlike Elencocoordinamenti, the log entry is written only after the row-by-row pass.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Linee Finanziarie")
        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
