''' <summary>
''' Copies rows of the funzione, gruppicoge and indirizzomail tables from a source database into a
''' target database, filtering source rows by idsedelocale according to Id_SedeGlobale. Each method
''' first builds one INSERT ... SELECT that adds only source rows whose key is not yet in the
''' target, and runs it through CreaEseguiSpImport. If errorImp is True afterwards, the same table
''' is copied again row by row: source rows are read through CnS, target rows are found or added
''' through cn, and the ImportaParziale form shows the table name and progress. Each method ends by
''' calling AggiornaSynchro with a description of the table imported. The module-level Ssql is
''' shared, and each method rebuilds it from scratch, so none relies on what another left in it.
''' </summary>
Module ImportaInHq1
    Dim Ssql As String
    ''' <summary>
    ''' Imports funzione rows keyed by ComodoAutoNumberSede. It drops rows with idsedelocale 1 or
    ''' lower when Id_SedeGlobale is 1. When F_Coordinamento(Id_SedeGlobale) differs from
    ''' VariabiliComuni.Id_sede, it also drops the rows of Id_SedeGlobale itself.
    ''' </summary>
    Public Sub Import_funzione(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errore
        Dim Appolog As Long
        Appolog = Ado_lastCodice(DbOut & ".[dbo].[funzione]")

        Dim ContaRecord As Double
        Dim ContaProgress As Double

        Err.Clear()

        Ssql = ""

        ' The statement uses three-part names, so DbOut and DbSource must be databases reachable
        ' from the connection that runs it; both are concatenated into the text as given.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[funzione] ("
        Ssql = Ssql & vbCrLf & "DescrizioneFunzione"

        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "DescrizioneFunzione"

        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[funzione]"
        Ssql = Ssql & vbCrLf & " where "

        ' The WHERE is assembled from optional pieces, each ending in "and", so the NOT EXISTS
        ' test always closes it. Example: with Id_SedeGlobale = 1 and F_Coordinamento(1) different
        ' from Id_sede, it reads "idsedelocale > 1 and idsedelocale > 1 and not idsedelocale = 1
        ' and NOT Exists (...)". With neither condition true, only the NOT EXISTS test remains.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "

        End If
        If F_Coordinamento(Id_SedeGlobale) <> VariabiliComuni.Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Source rows whose ComodoAutoNumberSede is already in the target are skipped, so a rerun
        ' adds no duplicates; this statement never updates existing target rows.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[funzione]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[funzione].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' When errorImp is True after the set-based statement, the table is copied again row by
        ' row, which inserts missing rows and also overwrites matching ones.
        If errorImp = True Then

            CnS.Open(StringaSynchro)
            ' This select applies the idsedelocale > 1 filter and the F_Coordinamento condition used
            ' by the bulk insert.
            Ssql = "select * from funzione"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) <> VariabiliComuni.Id_sede Then
                ' A WHERE keyword exists only when the Id_SedeGlobale = 1 branch ran, so the same
                ' test picks "and" or "where" as the connector. There is no NOT EXISTS test here,
                ' so every filtered row is visited.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            ' Source rows come through CnS, opened on StringaSynchro, while target rows are read
            ' and written through cn inside the loop.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "funzione"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                ' Moving to the last row before reading RecordCount lets the count cover the whole
                ' result, and MoveFirst then restarts the walk. Example: a Maximum of 100 and 8
                ' rows give a step of 12.5 per row.
                rrcd0.MoveLast()
                ContaRecord = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ContaProgress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ContaProgress
            End If

            ' AndAlso means EOF is read only while the recordset is still open.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " funzione"
                Ssql = Ssql & vbCrLf & " where "

                ' The key is appended without quotes, so it is compared as a number.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede= " & rrcd0!ComodoAutoNumberSede
                rrcd1.Open(Ssql, cn,
                            ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                ' A target row with the same key is overwritten in place, and a new row is added
                ' only when none exists, so the fallback acts as an upsert.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!DescrizioneFunzione = rrcd0!DescrizioneFunzione

                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale

                rrcd1.Update()
                ' ADO raises an error when Close is called on a record still being edited, so any
                ' change that Update left pending is discarded first.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Wrapping the running sum back to 0 keeps Value within the bar's range if the
                ' accumulated Double steps would pass Maximum.
                If ContaProgress + ContaRecord > ImportaParziale.ProgressBar1.Maximum Then
                    ContaProgress = 0
                End If
                ContaProgress = ContaProgress + ContaRecord
                ImportaParziale.ProgressBar1.Value = ContaProgress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Funzioni Staff", "")
        Exit Sub

' Any error shows its message, closes what is open and ends the import, so AggiornaSynchro does
' not run.
errore:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()

    End Sub
    ''' <summary>
    ''' Imports gruppicoge rows keyed by IdGruppo instead of ComodoAutoNumberSede. It applies only
    ''' the Id_SedeGlobale = 1 filter, with no F_Coordinamento condition, and normalises BExcl
    ''' afterwards.
    ''' </summary>
    Public Sub Import_gruppicoge(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errore
        Dim Appolog As Long
        Appolog = Ado_lastCodice(DbOut & ".[dbo].[gruppicoge]")

        Dim ContaRecord As Double
        Dim ContaProgress As Double

        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[gruppicoge] ("
        Ssql = Ssql & vbCrLf & "IDGruppo"
        Ssql = Ssql & vbCrLf & " ,IdGruppi"
        Ssql = Ssql & vbCrLf & " ,IdSottogruppi"
        Ssql = Ssql & vbCrLf & " ,Gruppi"
        Ssql = Ssql & vbCrLf & " ,Sottogruppi"
        Ssql = Ssql & vbCrLf & " ,Dettagli"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Number1"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,BExcl"
        Ssql = Ssql & vbCrLf & " ,CDir "
        Ssql = Ssql & vbCrLf & " ,CFix  "
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaBil "
        Ssql = Ssql & vbCrLf & " , IDBilCee  "
        Ssql = Ssql & vbCrLf & " , IdBilETS   "  'BILANCIO STATO NO PIU USATO
        Ssql = Ssql & vbCrLf & " , IdEcon  "   'BILANCIO ECONOMICO
        Ssql = Ssql & vbCrLf & " , IDAreaOng"      'BILANCIO AREA ONG

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDGruppo"
        Ssql = Ssql & vbCrLf & " ,IdGruppi"
        Ssql = Ssql & vbCrLf & " ,IdSottogruppi"
        Ssql = Ssql & vbCrLf & " ,Gruppi"
        Ssql = Ssql & vbCrLf & " ,Sottogruppi"
        Ssql = Ssql & vbCrLf & " ,Dettagli"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Number1"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,BExcl"
        Ssql = Ssql & vbCrLf & " ,CDir "
        Ssql = Ssql & vbCrLf & " ,CFix  "
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaBil "
        Ssql = Ssql & vbCrLf & " , IDBilCee  "
        Ssql = Ssql & vbCrLf & " , IdBilETS   "  'BILANCIO STATO NO PIU USATO
        Ssql = Ssql & vbCrLf & " , IdEcon  "   'BILANCIO ECONOMICO
        Ssql = Ssql & vbCrLf & " , IDAreaOng"      'BILANCIO AREA ONG


        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
        Ssql = Ssql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then

            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "

        End If
        ' Existence is tested on IdGruppo, so a source row whose IdGruppo is already in the target
        ' is skipped even if its other columns differ.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdGruppo  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[gruppicoge]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdGruppo = [" & DbSource & "].[dbo].[gruppicoge].IdGruppo"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        If errorImp = True Then

            CnS.Open(StringaSynchro)
            ' The fallback filter matches the bulk insert: idsedelocale > 1 only when
            ' Id_SedeGlobale is 1, otherwise every source row.
            Ssql = "select * from gruppicoge"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "gruppicoge"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                ContaRecord = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ContaProgress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ContaProgress
            End If

            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " gruppicoge"
                Ssql = Ssql & vbCrLf & " where "

                Ssql = Ssql & vbCrLf & " IDGruppo = " & rrcd0!Idgruppo
                rrcd1.Open(Ssql, cn,
                            ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    Ssql = Ssql & vbCrLf & " ,CDir "
                    Ssql = Ssql & vbCrLf & " ,CFix  "
                    Ssql = Ssql & vbCrLf & " ,BExcl "
                    ' CDir and CFix are not copied from the source in this loop, so a newly added
                    ' row gets 0 for both, while an existing row keeps its values.
                    rrcd1!CDir = 0
                    rrcd1!CFix = 0
                End If
                rrcd1!IdGruppo = rrcd0!Idgruppo
                rrcd1!IdGruppi = rrcd0!IdGruppi
                rrcd1!IdSottogruppi = rrcd0!IdSottogruppi
                rrcd1!gruppi = rrcd0!gruppi
                rrcd1!sottogruppi = rrcd0!sottogruppi
                rrcd1!Dettagli = rrcd0!Dettagli
                rrcd1!IdMacro = rrcd0!IdMacro
                rrcd1!category = rrcd0!category
                rrcd1!Number = rrcd0!Number
                rrcd1!Number1 = rrcd0!Number1
                rrcd1!BudgetItem = rrcd0!BudgetItem
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1!BExcl = rrcd0!BExcl
                rrcd1!IdBilETS = rrcd0!IdBilETS
                ' A null IdEcon in the source leaves the target field untouched, so an existing
                ' row keeps its IdEcon and a new row receives none from the source.
                If Not IsDBNull(rrcd0!IdEcon) Then
                    rrcd1!IdEcon = rrcd0!IdEcon
                End If

                rrcd1!IDAreaBil = rrcd0!IDAreaBil
                rrcd1!IDBilCee = rrcd0!IDBilCee
                rrcd1!IdQuadro = rrcd0!IdQuadro

                rrcd1!IDAreaOng = rrcd0!IDAreaOng

                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If ContaProgress + ContaRecord > ImportaParziale.ProgressBar1.Maximum Then
                    ContaProgress = 0
                End If
                ContaProgress = ContaProgress + ContaRecord
                ImportaParziale.ProgressBar1.Value = ContaProgress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        ' Runs on cn after either path and turns every null BExcl in gruppicoge into 0, including
        ' rows added by the set-based statement.
        sql = "Update      gruppicoge set  BExcl =0 where bexcl is null"

        cn.Execute(sql)
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Piano Dei Conti", "")
        Exit Sub

errore:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the failing one, so after the message the
        ' method carries on instead of ending as Import_funzione does, and can still reach
        ' AggiornaSynchro.
        Resume Next

    End Sub
    ''' <summary>
    ''' Imports indirizzomail rows with the same key, the same filters and the same fallback as
    ''' Import_funzione, copying the mail, name, area, inclusion, site and project columns.
    ''' </summary>
    Public Sub Import_indirizzomail(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errore
        Dim Appolog As Long
        Appolog = Ado_lastCodice(DbOut & ".[dbo].[indirizzomail]")

        Dim ContaRecord As Double
        Dim ContaProgress As Double

        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[indirizzomail] ("
        Ssql = Ssql & vbCrLf & "IndirizzoMail"

        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,NomeCognome"
        Ssql = Ssql & vbCrLf & " ,Area"
        Ssql = Ssql & vbCrLf & " ,Includi"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogetto"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IndirizzoMail"

        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,NomeCognome"
        Ssql = Ssql & vbCrLf & " ,Area"
        Ssql = Ssql & vbCrLf & " ,Includi"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogetto"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[indirizzomail]"
        Ssql = Ssql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "

        End If
        If F_Coordinamento(Id_SedeGlobale) <> VariabiliComuni.Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[indirizzomail]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated subquery ties each source row to target rows through ComodoAutoNumberSede
        ' alone.
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[indirizzomail].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        If errorImp = True Then

            CnS.Open(StringaSynchro)
            Ssql = "select * from indirizzomail"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) <> VariabiliComuni.Id_sede Then
                ' As in Import_funzione, the connector depends on whether the Id_SedeGlobale = 1
                ' branch already added WHERE.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "indirizzomail"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                ContaRecord = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ContaProgress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ContaProgress
            End If

            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " indirizzomail"
                Ssql = Ssql & vbCrLf & " where "

                Ssql = Ssql & vbCrLf & "  ComodoAutoNumberSede =" & rrcd0!ComodoAutoNumberSede
                rrcd1.Open(Ssql, cn,
                            ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!indirizzomail = rrcd0!indirizzomail

                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale

                rrcd1!NomeCognome = rrcd0!NomeCognome
                rrcd1!Area = rrcd0!Area
                rrcd1!Includi = rrcd0!Includi
                rrcd1!idsede = rrcd0!idsede
                rrcd1!idprogetto = rrcd0!idprogetto

                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If ContaProgress + ContaRecord > ImportaParziale.ProgressBar1.Maximum Then
                    ContaProgress = 0
                End If
                ContaProgress = ContaProgress + ContaRecord
                ImportaParziale.ProgressBar1.Value = ContaProgress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Indirizzi Mail", "")
        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub


    ''' <summary>
    ''' The last identity value that the table Tabella (such as "Db.[dbo].[funzione]") has
    ''' handed out, or 0 when it has none.
    ''' </summary>
    Private Function Ado_lastCodice(ByVal Tabella As String) As Long
        Dim Rs As New ADODB.Recordset
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = cn
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' IDENT_CURRENT receives the table name as a parameter rather than as concatenated text.
        ' In SQL Server it yields NULL when the name does not resolve to a table with an identity
        ' column.
        Cmd.CommandText = "SELECT IDENT_CURRENT(?) AS Codice"
        ' A variable-length parameter needs a positive size, hence the minimum of 1.
        Cmd.Parameters.Append(Cmd.CreateParameter("Tabella", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Tabella)), Tabella))
        Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not Rs.EOF Then
            ' If there is no row, or IsNt rejects the value, the function is never assigned and
            ' returns the Long default of 0.
            If Not IsNt(Rs.Fields("Codice").Value) Then Ado_lastCodice = Rs.Fields("Codice").Value
        End If
        Rs.Close()
    End Function

End Module
