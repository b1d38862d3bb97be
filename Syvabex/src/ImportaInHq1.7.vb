' Copies bank account rows from a source database into an output database for two tables, `banche`
' and `BancheSedi`, in two passes per table. The first pass builds an INSERT…SELECT in the shared
' `Ssql` string and hands it to `CreaEseguiSpImport`. That statement adds only rows whose IDConto
' is not yet in the target, filtered by the current site settings. The second pass reads the same
' rows through `CnS` (opened from `StringaSynchro`) into `rrcd0` and upserts each one by IDConto
' through `rrcd1` on `cn`, while driving the progress bar on `ImportaParziale`. Both subs reuse
' the module-level `Ssql`, `rrcd0`, `rrcd1` and `CnS`, so each must close them before the next
' import runs.
Imports ADODB

Partial Module ImportaInHq1

    Public Sub Import_banche(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim IncrementoProgBar As Double


        ' Any failure, including one inside the row loop, jumps to Err_io, which closes the shared
        ' recordsets and rethrows, so the caller still receives the original error.
        On Error GoTo Err_io
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[banche] ("
        Ssql = Ssql & vbCrLf & " IDConto ,"
        Ssql = Ssql & vbCrLf & " IDSede,"
        Ssql = Ssql & vbCrLf & " IdValuta,"
        Ssql = Ssql & vbCrLf & " idProgetto,"
        Ssql = Ssql & vbCrLf & " IdStato,"

        Ssql = Ssql & vbCrLf & " Banca ,"
        Ssql = Ssql & vbCrLf & " Luogo,"
        Ssql = Ssql & vbCrLf & " CIN ,"
        Ssql = Ssql & vbCrLf & " ABI ,"
        Ssql = Ssql & vbCrLf & " CAB ,"
        Ssql = Ssql & vbCrLf & " CC ,"
        Ssql = Ssql & vbCrLf & " IBAN ,"
        Ssql = Ssql & vbCrLf & " SWIFT ,"
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede,"
        Ssql = Ssql & vbCrLf & " idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IDConto ,"

        Ssql = Ssql & vbCrLf & " IDSede,"
        Ssql = Ssql & vbCrLf & " IdValuta,"
        Ssql = Ssql & vbCrLf & " idProgetto,"
        Ssql = Ssql & vbCrLf & " IdStato,"
        Ssql = Ssql & vbCrLf & " Banca ,"
        Ssql = Ssql & vbCrLf & " Luogo,"
        Ssql = Ssql & vbCrLf & " CIN ,"
        Ssql = Ssql & vbCrLf & " ABI ,"
        Ssql = Ssql & vbCrLf & " CAB ,"
        Ssql = Ssql & vbCrLf & " CC ,"
        Ssql = Ssql & vbCrLf & " IBAN ,"
        Ssql = Ssql & vbCrLf & " SWIFT ,"
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede,"
        Ssql = Ssql & vbCrLf & " idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[banche]"
        ' WHERE is always appended, and each site filter ends with "and", so the NOT EXISTS clause
        ' below always completes the condition. When neither filter applies, the condition is NOT
        ' EXISTS alone.
        Ssql = Ssql & vbCrLf & " where "


        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' The plain And evaluates F_Coordinamento on every call. Both filters can apply together:
        ' with Id_SedeGlobale = 1, F_Coordinamento(1) true and Id_sede = 2, the text becomes
        ' "idsedelocale > 1 and idsedelocale > 1 and not idsedelocale = 1 and NOT Exists(...)".
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        ' The subquery is correlated on IDConto, so accounts already present in the target are
        ' skipped and rerunning the import inserts nothing for them.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IDConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[banche]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDConto = [" & DbSource & "].[dbo].[banche].IDConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)


        ' The second pass reads through the connection named by StringaSynchro rather than by the
        ' DbSource name. CnS must be closed on entry, because it is opened here and closed again
        ' after the loop.
        CnS.Open(StringaSynchro)

        Ssql = "select * from banche"

        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "

        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            ' The inline If picks the joining word: when Id_SedeGlobale = 1 the WHERE already
            ' exists, so " and" is added; otherwise this text opens the WHERE. Example:
            ' Id_SedeGlobale = 3, coordinating, Id_sede = 2 gives "select * from banche where
            ' idsedelocale > 1 and not idsedelocale = 3".
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        ' A keyset cursor is used so RecordCount returns a real count after MoveLast.
        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "banche"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True

            rrcd0.MoveLast()
            ' The non-empty check prevents division by zero. For example, Maximum 100 and 8 rows
            ' gives 12.5 per row. On an empty recordset IncrementoProgBar stays 0 and the loop
            ' below does not run.
            IncrementoProgBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount

            Avanzamento = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(Avanzamento)

        End If
        ' The loop also requires the recordset to be open, not only to have rows left.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " banche"
            Ssql = Ssql & vbCrLf & " where "

            ' The IDConto value is concatenated without quotes, so the lookup expects a numeric
            ' key.
            Ssql = Ssql & vbCrLf & " IDConto = " & rrcd0.Fields("idconto").Value
            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The existing target row is edited in place, or AddNew creates one, which makes this
            ' an upsert keyed on IDConto. Rows added by the INSERT above are therefore written
            ' again with the same values.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            ' Every banche column is copied unconditionally, so a null in the source overwrites
            ' the target value.
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idValuta").Value = rrcd0.Fields("idValuta").Value
            rrcd1.Fields("idSede").Value = rrcd0.Fields("idSede").Value
            rrcd1.Fields("Luogo").Value = rrcd0.Fields("Luogo").Value
            rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
            rrcd1.Fields("Banca").Value = rrcd0.Fields("Banca").Value
            rrcd1.Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
            rrcd1.Fields("SWIFT").Value = rrcd0.Fields("SWIFT").Value

            rrcd1.Fields("Abi").Value = rrcd0.Fields("Abi").Value
            rrcd1.Fields("Cab").Value = rrcd0.Fields("Cab").Value
            rrcd1.Fields("CIN").Value = rrcd0.Fields("CIN").Value
            rrcd1.Fields("cc").Value = rrcd0.Fields("cc").Value
            ' The key is assigned even on an existing row, where it already matches, because a row
            ' created by AddNew needs it.
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            rrcd1.Close()
            ' Avanzamento restarts at 0 before it would pass Maximum, so ProgressBar1.Value stays
            ' in range. With 12.5 per row and Maximum 100, the eighth row reaches exactly 100 and
            ' does not wrap.
            If (Avanzamento + IncrementoProgBar) > ImportaParziale.ProgressBar1.Maximum Then
                Avanzamento = 0
            End If
            Avanzamento = Avanzamento + IncrementoProgBar

            ' CInt rounds half to even, so 12.5 displays as 12 and 37.5 as 38.
            ImportaParziale.ProgressBar1.Value = CInt(Avanzamento)

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        ' This runs only after both passes finish, so an import that fails midway is not logged as
        ' done.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Banche")
        Exit Sub
Err_io:
        ' The exception is captured before cleanup, so any error raised inside
        ' ChiudiRecordsetImportHq1 cannot replace it before the rethrow.
        Dim ErroreImport As Exception = Err.GetException()
        ChiudiRecordsetImportHq1()
        Throw ErroreImport
    End Sub
    ''' <summary>
    ''' Applies the same two-pass import as Import_banche to BancheSedi, which carries extra columns
    ''' such as Intestatario, Citta, Stato and ContoAnticipi.
    ''' </summary>
    Public Sub Import_BancheSedi(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim IncrementoProgBar As Double


        On Error GoTo Err_io
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[BancheSedi] ("
        Ssql = Ssql & vbCrLf & "ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,ccorrente"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,IBAN"
        Ssql = Ssql & vbCrLf & " ,Swift"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,Citta"
        Ssql = Ssql & vbCrLf & " ,Stato"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDProgetto"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,IDValuta"
        Ssql = Ssql & vbCrLf & " ,IDStato"
        Ssql = Ssql & vbCrLf & " ,ContoAnticipi"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,ccorrente"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,IBAN"
        Ssql = Ssql & vbCrLf & " ,Swift"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,Citta"
        Ssql = Ssql & vbCrLf & " ,Stato"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDProgetto"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,IDValuta"
        Ssql = Ssql & vbCrLf & " ,IDStato"
        Ssql = Ssql & vbCrLf & " ,ContoAnticipi"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[BancheSedi]"
        Ssql = Ssql & vbCrLf & " where "
        ' The same site filters as for banche apply, each ending in "and" so the NOT EXISTS clause
        ' closes the WHERE.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "

        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "

        End If
        ' Existence is checked on IDConto only, so a source row sharing an IDConto with any target
        ' row is never inserted here.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IDConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[BancheSedi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDConto = [" & DbSource & "].[dbo].[BancheSedi].IDConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)


        CnS.Open(StringaSynchro)

        Ssql = "select * from BancheSedi"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"

        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            ' As in banche, " and" extends the WHERE opened when Id_SedeGlobale = 1, otherwise "
            ' where" starts it.
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "BancheSedi"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True

            rrcd0.MoveLast()
            IncrementoProgBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount

            Avanzamento = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(Avanzamento)


        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " BancheSedi"
            Ssql = Ssql & vbCrLf & " where "

            ' The key is spliced in unquoted, as in banche, so IDConto must be numeric.
            Ssql = Ssql & vbCrLf & " IDConto =" & rrcd0.Fields("idconto").Value
            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            ' Bank coordinates and identifiers are copied as-is, so nulls in these columns
            ' overwrite the target.
            rrcd1.Fields("Abi").Value = rrcd0.Fields("Abi").Value
            rrcd1.Fields("Cab").Value = rrcd0.Fields("Cab").Value
            rrcd1.Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
            rrcd1.Fields("Cin").Value = rrcd0.Fields("Cin").Value
            rrcd1.Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
            rrcd1.Fields("Swift").Value = rrcd0.Fields("Swift").Value
            rrcd1.Fields("NomeConto").Value = rrcd0.Fields("NomeConto").Value

            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
            If Not IsDBNull(rrcd0.Fields("NomeConto").Value) Then
                rrcd1.Fields("NomeConto").Value = rrcd0.Fields("NomeConto").Value
            End If
            ' Columns guarded by IsDBNull keep the target's current value on an update when the
            ' source is null, and stay at the column default on a row created by AddNew.
            If Not IsDBNull(rrcd0.Fields("Intestatario").Value) Then
                rrcd1.Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
            End If
            If Not IsDBNull(rrcd0.Fields("Citta").Value) Then
                rrcd1.Fields("Citta").Value = rrcd0.Fields("Citta").Value
            End If
            If Not IsDBNull(rrcd0.Fields("Stato").Value) Then
                rrcd1.Fields("Stato").Value = rrcd0.Fields("Stato").Value
            End If
            If Not IsDBNull(rrcd0.Fields("IdStato").Value) Then
                rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
            End If
            If Not IsDBNull(rrcd0.Fields("ContoAnticipi").Value) Then
                rrcd1.Fields("ContoAnticipi").Value = rrcd0.Fields("ContoAnticipi").Value
            End If

            ' idsedelocale is copied last, unconditionally, so the target row carries the source
            ' site number that the filters above tested.
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value


            rrcd1.Update()
            rrcd1.Close()
            ' This uses the same wrap rule as banche, keeping the progress value at or below
            ' Maximum.
            If (Avanzamento + IncrementoProgBar) > ImportaParziale.ProgressBar1.Maximum Then
                Avanzamento = 0
            End If
            Avanzamento = Avanzamento + IncrementoProgBar

            ImportaParziale.ProgressBar1.Value = CInt(Avanzamento)


            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        ' The sync log entry names the target database and this table.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Banche sedi ")
        Exit Sub
Err_io:
        Dim ErroreImport As Exception = Err.GetException()
        ChiudiRecordsetImportHq1()
        Throw ErroreImport
    End Sub

End Module
