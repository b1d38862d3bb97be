' Copies rate rows per currency and period (fixed, InfoEuro, state, Uic and UN tables) and cash
' balances from database DbSource into DbOut. Each routine builds one INSERT ... SELECT in the
' shared module variable Ssql, passes it to CreaEseguiSpImport, and then calls AggiornaSynchro
' with IdSource and a step label. Each copy skips source rows that already have a match in DbOut
' by that table's key, so a rerun does not copy rows already matched. Import_CambiFissi and
' Import_CambiInfoEuro first change rows through both cn and cn_Synchro. Import_cashbalance adds a
' row-by-row pass that reads through CnS and writes through cn. All routines share Ssql, the
' connections and the recordsets, so they must run one at a time.
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports ADODB
Imports Syvabex.ClassiConti.MnemonicodeClass

Partial Module ImportaInHq1

    ''' <summary>
    ''' The routine cleans bad rows on both sides, copies whole projects that DbOut does not yet
    ''' hold, and then repeats the cleanup through cn. Any error jumps to errori, which shows the
    ''' message and resumes at the statement after the failing one, so later steps still run.
    ''' </summary>
    Public Sub Import_CambiFissi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        ' The unqualified table name resolves in whatever database cn is connected to. Rows with
        ' IdValutaReport or IdProgetto equal to 0 are dropped before the copy.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        cn.Execute("Delete from Cambifissi where IdProgetto =0")
        ' This removes rate-1 rows whose IdValuta differs from IdValutaReport, except for id 1002,
        ' which the next statement handles on its own.
        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        ' For id 1002, rate-1 rows are removed only when Inizio falls outside one fixed year, so
        ' that year's rows are kept.
        cn.Execute("DELETE FROM CambiFissi where idValuta <> 1001 and tasso = 1 and idValuta = 1002 and NOT Year(Inizio) = 2024")
        ' The same cleanup runs on the source table through cn_Synchro, but without the
        ' IdValutaReport = 0 delete, so such source rows can still reach the copy.
        cn_Synchro.Execute("Delete from [" & DbSource & "].[dbo].[CambiFissi] where IdProgetto =0")
        cn_Synchro.Execute("DELETE FROM [" & DbSource & "].[dbo].[CambiFissi] where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM [" & DbSource & "].[dbo].[CambiFissi] where idValuta <> 1001 and tasso = 1 and idValuta = 1002 and NOT Year(Inizio) = 2024")
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiFissi] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunge
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiFissi]"
        Ssql = Ssql & vbCrLf & " where "
        ' The match is on IdProgetto alone, so if DbOut holds any row of a project, no source row
        ' of that project is copied. For example, three source periods for project 7 plus one
        ' existing DbOut row for project 7 give zero inserts.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdProgetto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiFissi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProgetto = [" & DbSource & "].[dbo].[CambiFissi].IdProgetto"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        ' These deletes repeat after the insert because the source side kept rows with
        ' IdValutaReport = 0, which the copy can bring over.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        cn.Execute("Delete from cambifissi where IdProgetto =0")
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi Fissi in Valuta", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The routine sets Fine for one fixed period through both connections with errors ignored. It
    ''' then copies InfoEuro rows that start after F_DataBilancio and have no DbOut row with the
    ''' same IsoValuta and Inizio.
    ''' </summary>
    Public Sub Import_CambiInfoEuro(ByRef DbOut As String, ByRef DbSource As String)
        ' With Resume Next, a failure of either update is skipped without a message. The handler
        ' switch below restores the message box for the copy.
        On Error Resume Next
        cn.Execute("Update CambiInfoEuro Set Fine = CONVERT(DATETIME, '2024-04-30 00:00:00', 102) WHERE(Inizio = Convert(DateTime, '2024-04-01 00:00:00', 102))")
        ' The same update runs through cn_Synchro, so the period ends the same way on both
        ' connections before the copy.
        cn_Synchro.Execute("Update CambiInfoEuro Set Fine = CONVERT(DATETIME, '2024-04-30 00:00:00', 102) WHERE(Inizio = Convert(DateTime, '2024-04-01 00:00:00', 102))")


        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiInfoEuro] ("
        Ssql = Ssql & vbCrLf & "IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiInfoEuro]"
        Ssql = Ssql & vbCrLf & " where "
        ' The test is strictly after F_DataBilancio, so a row starting exactly on that date is not
        ' copied. The result of StringaData is pasted into the SQL text.
        Ssql = Ssql & vbCrLf & " inizio  > " & StringaData(Funzioni_datadefinitiva.F_DataBilancio)
        Ssql = Ssql & vbCrLf & " and "
        ' Fine and Tasso are not compared, so a changed rate for a period that already exists in
        ' DbOut is not brought over.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IsoValuta  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiInfoEuro]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IsoValuta = [" & DbSource & "].[dbo].[CambiInfoEuro].IsoValuta"
        Ssql = Ssql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiInfoEuro].inizio"
        Ssql = Ssql & vbCrLf & " and [" & DbSource & "].[dbo].[CambiInfoEuro].Fine > [" & DbSource & "].[dbo].[CambiInfoEuro].Inizio"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi - InforEuro", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The routine copies state rate rows that start after F_DataBilancio and whose IdValuta, Id,
    ''' IdProgetto and Inizio together are not yet in DbOut.
    ''' </summary>
    Public Sub Import_cambistati(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[cambistati] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunge
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        'fine aggiunta
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunge
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        'fine aggiunta
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[cambistati]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " inizio  > " & StringaData(Funzioni_datadefinitiva.F_DataBilancio)
        Ssql = Ssql & vbCrLf & " and "
        ' All four columns form the match key. A source row that differs from every existing row
        ' in any one of them, such as the same IdValuta and Inizio under another IdProgetto, is
        ' copied.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[cambistati]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDValuta = [" & DbSource & "].[dbo].[cambistati].IDValuta"
        Ssql = Ssql & vbCrLf & " and Id = [" & DbSource & "].[dbo].[Cambistati].Id"
        Ssql = Ssql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[Cambistati].IdProgetto"
        Ssql = Ssql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[Cambistati].inizio"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi Stati", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The routine copies Uic rows that start after F_DataBilancio, keyed only by IsoValuta and
    ''' Inizio, even though IdProgetto is copied too.
    ''' </summary>
    Public Sub Import_CambiUic(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiUic] ("
        Ssql = Ssql & vbCrLf & "IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunge
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        'fine aggiunta
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunta
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        'fine aggiunta

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiUic]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " inizio  > " & StringaData(Funzioni_datadefinitiva.F_DataBilancio)
        Ssql = Ssql & vbCrLf & " and "
        ' IdProgetto is not in the key. If DbOut already holds currency X from start D for one
        ' project, a source row with X and D for another project is not copied.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IsoValuta  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiUic]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IsoValuta = [" & DbSource & "].[dbo].[CambiUic].IsoValuta"
        Ssql = Ssql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiUic].inizio"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi - O.E.R.", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' This follows the same pattern as Import_CambiUic on the UN table: rows after F_DataBilancio
    ''' are copied unless DbOut already has the same IsoValuta and Inizio.
    ''' </summary>
    Public Sub Import_CambiUn(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiUn] ("
        Ssql = Ssql & vbCrLf & "IsoValuta"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunge
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        'fine aggiunta
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IsoValuta"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        'aggiunta
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        'fine aggiunta
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiUn]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " inizio  > " & StringaData(Funzioni_datadefinitiva.F_DataBilancio)
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IsoValuta  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiUn]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IsoValuta = [" & DbSource & "].[dbo].[CambiUn].IsoValuta"
        Ssql = Ssql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiUN].inizio"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi UN", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The routine makes two passes. First, a set-based insert adds balances missing from DbOut.
    ''' Second, a loop reads each filtered source row through CnS and writes it through cn, either
    ''' updating the matching row or adding one, so existing balances take the source values.
    ''' </summary>
    Public Sub Import_cashbalance(ByRef DbOut As String, ByRef DbSource As String)
        ' cc is the running progress-bar position and incr is the step per record. Both stay 0
        ' when the source query returns no rows.
        Dim cc As Double, incr As Double
        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[cashbalance] ("
        Ssql = Ssql & vbCrLf & "Date"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Bank"
        Ssql = Ssql & vbCrLf & " ,Cash"
        Ssql = Ssql & vbCrLf & " ,CashOnField"
        Ssql = Ssql & vbCrLf & " ,Suspenses"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Idprogetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Date"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Bank"
        Ssql = Ssql & vbCrLf & " ,Cash"
        Ssql = Ssql & vbCrLf & " ,CashOnField"
        Ssql = Ssql & vbCrLf & " ,Suspenses"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Idprogetto"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[cashbalance]"
        Ssql = Ssql & vbCrLf & " where "
        ' When Id_SedeGlobale is 1, only rows whose idsedelocale is above 1 are copied.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' When F_Coordinamento holds for Id_SedeGlobale and it differs from Id_sede, that office's
        ' own rows are excluded as well. Both filters can apply together. Each filter ends in
        ' "and" so the NOT EXISTS clause can follow.
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' A balance is skipped when DbOut already has a row with the same Date, IdSede, IdValuta
        ' and Idprogetto.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Date  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[cashbalance]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Date = [" & DbSource & "].[dbo].[cashbalance].Date"
        Ssql = Ssql & vbCrLf & " and IdSede = [" & DbSource & "].[dbo].[cashbalance].IdSede"
        Ssql = Ssql & vbCrLf & " and IdValuta = [" & DbSource & "].[dbo].[cashbalance].IdValuta"
        Ssql = Ssql & vbCrLf & " and Idprogetto = [" & DbSource & "].[dbo].[cashbalance].Idprogetto"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        ' CnS must be closed on entry, because opening an already open ADO connection raises an
        ' error. It is closed again after the loop.
        CnS.Open(StringaSynchro)

        Ssql = "select * from cashbalance"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
        End If
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            ' The If chooses the joining word: when the first filter already wrote WHERE, this one
            ' is appended with AND. For example, with Id_SedeGlobale = 3, Id_sede = 5 and
            ' F_Coordinamento true, the text becomes "where idsedelocale > 1 and not idsedelocale
            ' = 3".
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        ' A keyset cursor supports the MoveLast and MoveFirst calls used to size the progress bar.
        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "cashbalance"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' Moving to the end first makes RecordCount usable before the division, and MoveFirst
            ' then returns to the first row for the loop.
            rrcd0.MoveLast()
            ' For example, with a maximum of 100 and 400 rows, incr is 0.25, so the bar advances
            ' about one unit every four rows.
            incr = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            cc = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(cc)
        End If

        ' The State check stops the loop when rrcd0 failed to open, since the handler resumes at
        ' the next statement after an Open error.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " cashbalance"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " Date = " & StringaData(rrcd0.Fields("Date").Value)
            Ssql = Ssql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value
            Ssql = Ssql & vbCrLf & " and idValuta = " & rrcd0.Fields("IdValuta").Value
            ' A null idprogetto is matched with "is null", so only a row without a project for the
            ' same date, office and currency can be the one overwritten.
            If Not IsNt(rrcd0.Fields("idprogetto").Value) Then
                Ssql = Ssql & vbCrLf & " and idprogetto = " & rrcd0.Fields("idprogetto").Value
            Else
                Ssql = Ssql & vbCrLf & " and idprogetto is null"
            End If
            ' An empty result means no matching row exists, so AddNew creates one. Otherwise the
            ' first matching row is overwritten with every source field below.
            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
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
            rrcd1.Update()
            ' rrcd1 is closed on each turn so the same object can be reopened with the next row's
            ' query.
            rrcd1.Close()
            ' The position wraps to zero instead of passing Maximum, because a ProgressBar rejects
            ' a Value above its Maximum. Repeatedly adding a fractional incr can overshoot
            ' slightly.
            If cc + incr > ImportaParziale.ProgressBar1.Maximum Then
                cc = 0
            End If
            cc = cc + incr
            ImportaParziale.ProgressBar1.Value = CInt(cc)
            rrcd0.MoveNext()
        Loop
        ' Closing the reader and CnS here lets a later call open them again.
        rrcd0.Close()
        CnS.Close()
        ' The step is reported only after the update loop has finished, not after the bulk insert.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cash Balances", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
