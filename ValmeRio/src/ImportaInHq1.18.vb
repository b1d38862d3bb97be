' Copies three tables, CambiUn, cashbalance and Cespiti, from a source database into a target
' database by building T-SQL text in the shared sSql and passing it to CreaEseguiSpImport. For
' cashbalance and Cespiti a second pass then reads the same rows through ADODB recordsets: rrcd0
' reads from the synchro database on CnS, and rrcd1 finds or adds and then overwrites the matching
' row on cn. Both recordsets, CnS and the ImportaParziale progress form are module-level state, so
' each routine closes them before the next one reopens them. Cespiti is processed once per local
' site and hands each site to four dependent imports. Every routine records its step with
' AggiornaSynchro.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum


Partial Module ImportaInHq1

    ''' <summary>
    ''' Replaces rows by key. It first deletes target rows whose (IsoValuta, inizio) pair exists in
    ''' the source, then inserts source rows missing from the target on (IsoValuta, inizio, Fine). A
    ''' target row that matches on all three columns also matches on the pair, so it is already
    ''' gone. The insert therefore brings in every source row. For example, target EUR start X rate
    ''' 1.1 and source EUR start X rate 1.2 end with one row at 1.2.
    ''' </summary>
    Public Sub Import_CambiUn(ByRef DbOut As String, ByRef DbSource As String)

        ' With Resume Next in the handler, a failing statement shows its message and execution
        ' continues with the next line, so the INSERT still runs after a failed DELETE.
        On Error GoTo ErrGestione

        Err.Clear()


        sSql = ""
        ' Database names are spliced into three-part [db].[dbo].[table] names, so both databases
        ' must be reachable from the connection that CreaEseguiSpImport uses.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[CambiUn] "
        sSql = sSql & vbCrLf & " WHERE Exists ( select IsoValuta  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiUn]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IsoValuta = [" & DbOut & "].[dbo].[CambiUn].IsoValuta"
        sSql = sSql & vbCrLf & " and inizio = [" & DbOut & "].[dbo].[CambiUn].inizio"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiUn] ("
        sSql = sSql & vbCrLf & "IsoValuta"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & " IsoValuta"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiUn]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IsoValuta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiUn]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IsoValuta = [" & DbSource & "].[dbo].[CambiUn].IsoValuta"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiUN].inizio"
        sSql = sSql & vbCrLf & " and Fine = [" & DbSource & "].[dbo].[CambiUN].Fine"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Cambi UN", "")
        Exit Sub

ErrGestione:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Works in two phases. A set-based INSERT adds source rows that are new on (Date, IdSede,
    ''' IdValuta, Idprogetto). Then a row-by-row pass over the synchro table writes every field onto
    ''' the matching row through cn, or adds it, so existing rows also get the latest values.
    ''' </summary>
    Public Sub Import_cashbalance(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo ErrGestione

        Err.Clear()


        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[cashbalance] ("
        sSql = sSql & vbCrLf & "Date"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Bank"
        sSql = sSql & vbCrLf & " ,Cash"
        sSql = sSql & vbCrLf & " ,CashOnField"
        sSql = sSql & vbCrLf & " ,Suspenses"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdValuta"

        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,Idprogetto"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Date"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Bank"
        sSql = sSql & vbCrLf & " ,Cash"
        sSql = sSql & vbCrLf & " ,CashOnField"
        sSql = sSql & vbCrLf & " ,Suspenses"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdValuta"

        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,Idprogetto"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[cashbalance]"
        sSql = sSql & vbCrLf & " where "
        ' Site filter. When the global site is 1, rows with idsedelocale 1 or null are skipped,
        ' because null > 1 is not true. At a coordination site whose global id differs from
        ' Id_sede, rows of the global site are also skipped. For example, global 3 and Id_sede 5
        ' keep only idsedelocale > 1 and not 3. Each clause ends in " and " so the NOT EXISTS can
        ' follow.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        sSql = sSql & vbCrLf & " NOT Exists ( select Date  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[cashbalance]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Date = [" & DbSource & "].[dbo].[cashbalance].Date"
        sSql = sSql & vbCrLf & " and IdSede = [" & DbSource & "].[dbo].[cashbalance].IdSede"
        sSql = sSql & vbCrLf & " and IdValuta = [" & DbSource & "].[dbo].[cashbalance].IdValuta"
        sSql = sSql & vbCrLf & " and Idprogetto = [" & DbSource & "].[dbo].[cashbalance].Idprogetto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        CnS.Open(StringaSynchro)
        Dim appoggio As Double
        Dim P As Double

        ' Repeats the site filter without NOT EXISTS, so the second pass also revisits rows that
        ' already existed in the target and refreshes them.
        sSql = "select * from cashbalance"
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1"

        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_Sede Then
            ' Opens the WHERE only if the previous block did not. When both conditions hold, the
            ' filter reads "where idsedelocale > 1 and idsedelocale > 1 and not idsedelocale = 1".
            sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & "idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        ' A keyset cursor is used so MoveLast and RecordCount give the real row count needed for
        ' the progress step.
        rrcd0.Open(sSql, CnS, adOpenKeyset, adLockPessimistic)

        If rrcd0.EOF = False Then
            ImportaParziale.Comunica.Text = "cashbalance"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Progress step per row. For example, Maximum 100 and 400 rows give P = 0.25. An empty
            ' recordset never reaches here, so there is no division by zero.
            P = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            appoggio = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = appoggio
        End If
        ' The State check ends the loop when rrcd0 failed to open and the error handler resumed
        ' past it.
        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
            sSql = "select * from "
            sSql = sSql & vbCrLf & " cashbalance"
            sSql = sSql & vbCrLf & " where "
            ' The date is turned into a SQL literal by StringaData. The other keys are
            ' concatenated as raw values, so they must be numeric.
            sSql = sSql & vbCrLf & " Date = " & StringaData(rrcd0.Fields("Date").Value)
            sSql = sSql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value
            sSql = sSql & vbCrLf & " and idvaluta = " & rrcd0.Fields("IdValuta").Value
            ' When IsNt is True for idprogetto, the project is matched with "is null", because "=
            ' NULL" would never match. The row is then found among rows without a project.
            If IsNt(rrcd0.Fields("idprogetto")) = False Then
                sSql = sSql & vbCrLf & " and idprogetto = " & rrcd0.Fields("idprogetto").Value
            Else
                sSql = sSql & vbCrLf & " and idprogetto is null"
            End If

            ' Reads through CnS but looks up and writes through cn, so the found or added row
            ' lives on the connection cn points to.
            rrcd1.Open(sSql, cn, adOpenKeyset, adLockPessimistic)
            ' When the key is not found, AddNew creates a row that the field copies below fill.
            ' Otherwise the copies overwrite the first matching row.
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("Date").Value = rrcd0.Fields("Date").Value
            rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
            rrcd1.Fields("Bank").Value = rrcd0.Fields("Bank").Value
            rrcd1.Fields("Cash").Value = rrcd0.Fields("Cash").Value
            rrcd1.Fields("CashOnField").Value = rrcd0.Fields("CashOnField").Value
            rrcd1.Fields("Suspenses").Value = rrcd0.Fields("Suspenses").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value


            ' Update commits the row and Close frees rrcd1, which is reopened with a new query on
            ' the next iteration.
            rrcd1.Update()
            rrcd1.Close()

            ' Wraps the bar back to zero before the value would pass Maximum, because a
            ' ProgressBar rejects values above its Maximum. For example, with Maximum 100 and P 30
            ' the bar shows 30, 60, 90, then 0+30.
            If appoggio + P > ImportaParziale.ProgressBar1.Maximum Then
                appoggio = 0
            End If
            appoggio = appoggio + P
            ImportaParziale.ProgressBar1.Value = appoggio


            rrcd0.MoveNext()
        End While

        ' CnS and rrcd0 are shared, so they are closed here for later imports to reopen.
        rrcd0.Close()
        CnS.Close()


        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cash Balances", "")
        Exit Sub

ErrGestione:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' First collects the distinct local sites in the synchro Cespiti table into arrInd, applying
    ''' the same site filter as cashbalance. For each site it inserts new assets keyed on IdCespite,
    ''' refreshes every asset of that site row by row, and runs the four dependent imports for that
    ''' site.
    ''' </summary>
    Public Sub Import_Cespiti(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo ErrGestione

        Err.Clear()


        Dim P As Double
        Dim appoggio As Double

        NumInd = 0
        ReDim arrInd(0)
        CnS.Open(StringaSynchro)
        ' Rows without a local site are left out, and GROUP BY returns each site once.
        sSql = "select idsedelocale from Cespiti where not IdSedeLocale is null"
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_Sede Then
            sSql = sSql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        sSql = sSql & vbCrLf & " group by IdSedeLocale "
        With rrcd0
            .Open(sSql, CnS, adOpenKeyset, adLockPessimistic)
            NumInd = 0
            ' With no rows, the list falls back to the own site Id_Sede, so the loop below still
            ' runs once. For example, sites 2, 4 and 7 give arrInd {2,4,7} with NumInd 2, while
            ' none gives {Id_Sede} with NumInd 0.
            If .EOF = False Then
                arrInd(0) = .Fields("idsedelocale").Value
            Else
                arrInd(0) = Id_Sede
            End If
            If .EOF = False Then
                .MoveNext()
            End If
            While .EOF = False
                NumInd = NumInd + 1
                ReDim Preserve arrInd(NumInd)
                arrInd(NumInd) = .Fields("idsedelocale").Value
                .MoveNext()
            End While
            .Close()
            CnS.Close()
        End With
        ' C_Sede is module-level and is passed to the dependent imports, so it must hold the
        ' current site while they run.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)

            sSql = ""

            sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Cespiti] ("
            sSql = sSql & vbCrLf & "IdCespite"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdOrigine"
            sSql = sSql & vbCrLf & " ,IdField"

            sSql = sSql & vbCrLf & " ,DataInizioProcedura"
            sSql = sSql & vbCrLf & " ,DataAcquisto"
            sSql = sSql & vbCrLf & " ,DataInstallazione"

            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,IDConto"
            sSql = sSql & vbCrLf & " ,IDContatto"
            sSql = sSql & vbCrLf & " ,Marca"
            sSql = sSql & vbCrLf & " ,Descrizione"

            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,PrezzoUnitario"
            sSql = sSql & vbCrLf & " ,Quantità"
            sSql = sSql & vbCrLf & " ,QuotaAmm"
            sSql = sSql & vbCrLf & " ,QuotaAmmAcc"
            sSql = sSql & vbCrLf & " ,Importo"
            sSql = sSql & vbCrLf & " ,Euro"
            sSql = sSql & vbCrLf & " ,IDFondo"
            sSql = sSql & vbCrLf & " ,DataTransazione"
            sSql = sSql & vbCrLf & " ,NumeroFattura"
            sSql = sSql & vbCrLf & " ,Titolo"
            sSql = sSql & vbCrLf & " ,IDCondizioni"
            sSql = sSql & vbCrLf & " ,IDCQuota"
            sSql = sSql & vbCrLf & " ,IdSedeCompetenza"


            sSql = sSql & vbCrLf & " ,IdSedeLocale"
            sSql = sSql & vbCrLf & " )"

            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "IdCespite"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdOrigine"
            sSql = sSql & vbCrLf & " ,IdField"
            sSql = sSql & vbCrLf & " ,DataInizioProcedura"
            sSql = sSql & vbCrLf & " ,DataAcquisto"
            sSql = sSql & vbCrLf & " ,DataInstallazione"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,IDConto"

            sSql = sSql & vbCrLf & " ,IDContatto"
            sSql = sSql & vbCrLf & " ,Marca"
            sSql = sSql & vbCrLf & " ,Descrizione"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,PrezzoUnitario"
            sSql = sSql & vbCrLf & " ,Quantità"
            sSql = sSql & vbCrLf & " ,QuotaAmm"
            sSql = sSql & vbCrLf & " ,QuotaAmmAcc"
            sSql = sSql & vbCrLf & " ,Importo"
            sSql = sSql & vbCrLf & " ,Euro"
            sSql = sSql & vbCrLf & " ,IDFondo"

            sSql = sSql & vbCrLf & " ,DataTransazione"
            sSql = sSql & vbCrLf & " ,NumeroFattura"
            sSql = sSql & vbCrLf & " ,Titolo"
            sSql = sSql & vbCrLf & " ,IDCondizioni"
            sSql = sSql & vbCrLf & " ,IDCQuota"
            sSql = sSql & vbCrLf & " ,IdSedeCompetenza"


            sSql = sSql & vbCrLf & " ,IdSedeLocale"
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Cespiti]"
            sSql = sSql & vbCrLf & " where "
            ' Only the current site is filtered here, because the site rules were already applied
            ' when arrInd was built. New rows are detected by IdCespite alone.
            sSql = sSql & vbCrLf & " IdSedeLocale =" & C_Sede
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " NOT Exists ( select IdCespite  "
            sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Cespiti]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdCespite = [" & DbSource & "].[dbo].[Cespiti].IdCespite"
            sSql = sSql & vbCrLf & ")"

            CreaEseguiSpImport(sSql)

            CnS.Open(StringaSynchro)
            sSql = "select * from Cespiti"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdSedeLocale =" & C_Sede
            ' Reads every asset of this site, including ones just inserted, so existing target
            ' rows are brought up to date too.
            rrcd0.Open(sSql, CnS, adOpenKeyset, adLockPessimistic)

            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "Cespiti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                P = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                appoggio = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = appoggio
            End If

            ' Unlike the cashbalance loop, there is no State check. A failed Open jumps to the
            ' handler, which ends the routine.
            While rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " Cespiti"
                sSql = sSql & vbCrLf & " where "
                ' IdCespite is the only lookup key, concatenated as a number.
                sSql = sSql & vbCrLf & " IdCespite = " & rrcd0.Fields("IdCespite").Value
                rrcd1.Open(sSql, cn, adOpenKeyset, adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdCespite").Value = rrcd0.Fields("IdCespite").Value
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idorigine").Value = rrcd0.Fields("idorigine").Value
                rrcd1.Fields("IdField").Value = rrcd0.Fields("IdField").Value

                rrcd1.Fields("DataInizioProcedura").Value = rrcd0.Fields("DataInizioProcedura").Value
                rrcd1.Fields("DataAcquisto").Value = rrcd0.Fields("DataAcquisto").Value
                rrcd1.Fields("DataInstallazione").Value = rrcd0.Fields("DataInstallazione").Value

                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("Marca").Value = rrcd0.Fields("Marca").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value

                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("PrezzoUnitario").Value = rrcd0.Fields("PrezzoUnitario").Value
                rrcd1.Fields("Quantità").Value = rrcd0.Fields("Quantità").Value
                rrcd1.Fields("QuotaAmm").Value = rrcd0.Fields("QuotaAmm").Value
                rrcd1.Fields("QuotaAmmAcc").Value = rrcd0.Fields("QuotaAmmAcc").Value

                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                rrcd1.Fields("Euro").Value = rrcd0.Fields("Euro").Value
                rrcd1.Fields("IDFondo").Value = rrcd0.Fields("IDFondo").Value

                rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd1.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
                rrcd1.Fields("Titolo").Value = rrcd0.Fields("Titolo").Value
                rrcd1.Fields("IDCondizioni").Value = rrcd0.Fields("IDCondizioni").Value
                rrcd1.Fields("IDCQuota").Value = rrcd0.Fields("IDCQuota").Value
                rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value



                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()
                rrcd1.Close()

                If appoggio + P > ImportaParziale.ProgressBar1.Maximum Then
                    appoggio = 0
                End If
                appoggio = appoggio + P
                ImportaParziale.ProgressBar1.Value = appoggio


                rrcd0.MoveNext()
            End While

            rrcd0.Close()
            CnS.Close()

            ' Called once per site after that site's assets are written, with ApriDbSede.Nome_Db
            ' and NomeDbSynchro rather than DbOut and DbSource, plus the site id.
            Import_CespitiAmmortamenti(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)
            Import_CespitiGareOfferte(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)
            Import_CespitiOfferte(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)
            Import_ControlloProceduraAcquisti(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)

            ' Logs one synchro entry per site processed.
            AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cespiti", "")

        Next

        Exit Sub

' This handler has no Resume. It closes the recordsets through ChiudiRecordsetImportHq1 and leaves
' the routine, so any remaining sites are not imported.
ErrGestione:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub


End Module
