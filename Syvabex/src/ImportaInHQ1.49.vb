' Copies ProventiPartners and Risorse rows from a source database into a target database. Each
' routine builds a T-SQL script that copies from [DbSource] into [DbOut] only rows whose
' ComodoAutoNumberSede is absent from the target, then passes the script to CreaEseguiSpImport.
' When errorImp is True afterwards, the routine falls back to a row-by-row ADO copy: it reads
' through CnS, writes through cn, and advances ImportaParziale's progress bar. Both routines share
' module-level Ssql, rrcd0, rrcd1, CnS and cn, and send errors to ChiudiRecordsetImportHq1. After
' a completed run each routine logs the import through AggiornaSynchro.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Replaces one project's ProventiPartners rows in DbOut. The scope narrows to C_Sede when the
    ''' project is 10000001, and to C_Anno when IsNt(C_Anno) is false; none of the ByRef arguments
    ''' is written back.
    ''' </summary>
    Public Sub Import_ProventiPartners(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Anno As Short)

        On Error GoTo ErroreModulo
        ' i is the per-row progress step and Platino the running bar position; both are Double so
        ' fractional steps add up across rows.
        Dim i As Double
        Dim Platino As Double


        Err.Clear()

        Ssql = ""


        ' Project 10000001 needs the sede filter, so when IsNt(C_Sede) is true the routine returns
        ' at once, with no delete, no copy and no AggiornaSynchro entry.
        If C_Progetto = 10000001 And IsNt(C_Sede) Then
            Exit Sub
        End If

        ' The DELETE and the INSERT share one script and the same filters, so target rows in scope
        ' are removed before source rows are copied. The NOT EXISTS test then only skips
        ' ComodoAutoNumberSede values that still exist outside that scope.
        Ssql = Ssql & vbCrLf & "Delete from [" & DbOut & "].[dbo].[ProventiPartners] "
        Ssql = Ssql & vbCrLf & " where "
        ' Example: C_Progetto 10000001, C_Sede 4 and C_Anno 7 give "where IdProgetto = 10000001
        ' and IdSede = 4 and anno = 7".
        Ssql = Ssql & vbCrLf & " IdProgetto = " & C_Progetto
        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " IdSede = " & C_Sede
        End If
        If Not IsNt(C_Anno) Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & C_Anno
        End If

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProventiPartners] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ProventiPartners]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProgetto = " & C_Progetto
        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " IdSede = " & C_Sede
        End If
        If Not IsNt(C_Anno) Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & C_Anno
        End If
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ProventiPartners]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[ProventiPartners].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        ' The whole script is handed over at once; only errorImp is checked afterwards to decide
        ' whether the row-by-row copy is needed.
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            ' On this path rows are read through CnS, opened on StringaSynchro, and written
            ' through cn with unqualified table names, so source and target are whatever those
            ' connections point to. Nothing is deleted here.
            CnS.Open(StringaSynchro)

            Ssql = "select * from ProventiPartners"

            Ssql = Ssql & vbCrLf & " where "

            Ssql = Ssql & vbCrLf & " idProgetto = " & C_Progetto

            If C_Progetto = 10000001 Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " IdSede = " & C_Sede

            End If
            If Not IsNt(C_Anno) Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & C_Anno

            End If


            ' The keyset cursor lets MoveLast, RecordCount and MoveFirst work, and the EOF check
            ' keeps RecordCount from being zero in the division.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProventiPartners"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                ' Moving to the last row before reading RecordCount makes the count cover the
                ' whole set. The step i spreads the bar's Maximum over those rows: Maximum 100 and
                ' 8 rows give 12.5 per row.
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Platino = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Platino
            End If
            ' Each source row is matched in the target on ComodoAutoNumberSede. A matching row is
            ' overwritten field by field, otherwise AddNew creates one, so rerunning updates rows
            ' rather than duplicating them.
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProventiPartners"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

                ' rrcd1 gets a new query on every pass, so it is opened and closed once per source
                ' row.
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                rrcd1.Fields("IdTipoContributo").Value = rrcd0.Fields("IdTipoContributo").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value


                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value
                rrcd1.Fields("Precedente").Value = rrcd0.Fields("Precedente").Value
                rrcd1.Fields("Mese1").Value = rrcd0.Fields("Mese1").Value
                rrcd1.Fields("Mese2").Value = rrcd0.Fields("Mese2").Value
                rrcd1.Fields("Mese3").Value = rrcd0.Fields("Mese3").Value
                rrcd1.Fields("Mese4").Value = rrcd0.Fields("Mese4").Value
                rrcd1.Fields("Mese5").Value = rrcd0.Fields("Mese5").Value
                rrcd1.Fields("Mese6").Value = rrcd0.Fields("Mese6").Value
                rrcd1.Fields("Mese7").Value = rrcd0.Fields("Mese7").Value
                rrcd1.Fields("Mese8").Value = rrcd0.Fields("Mese8").Value
                rrcd1.Fields("Mese9").Value = rrcd0.Fields("Mese9").Value
                rrcd1.Fields("Mese10").Value = rrcd0.Fields("Mese10").Value
                rrcd1.Fields("Mese11").Value = rrcd0.Fields("Mese11").Value
                rrcd1.Fields("Mese12").Value = rrcd0.Fields("Mese12").Value
                rrcd1.Fields("Successivo").Value = rrcd0.Fields("Successivo").Value

                rrcd1.Update()
                rrcd1.Close()

                ' Keeps Value within Maximum. With 8 rows and step 12.5, Platino reaches exactly
                ' 100; any further step would reset it to 0 and then add one step.
                If Platino + i > ImportaParziale.ProgressBar1.Maximum Then
                    Platino = 0
                End If
                Platino = Platino + i
                ImportaParziale.ProgressBar1.Value = Platino
                rrcd0.MoveNext()
            Loop
            ' Closing the source recordset and CnS here lets a later import routine reopen them.
            rrcd0.Close()
            CnS.Close()
        End If


        'Scrivi sui synchro che hai aggiornato
        AggiornaSynchro(IdSource, "Import in " & DbOut & " PianFin - Proventi dai Partner", "")

        ' Keeps the normal path from falling into the error handler.
        Exit Sub

' An error ends the import without writing the log entry. Open recordsets and the connection are
' closed first.
ErroreModulo:

        MsgBox(Err.Description)

        ' Resume Chiusura clears the pending error before the cleanup call, so the routine returns
        ' normally after the message.
        Resume Chiusura
Chiusura:
        ChiudiRecordsetImportHq1()
    End Sub
    ''' <summary>
    ''' Copies Risorse rows (NomeFornitore, ComodoAutoNumberSede, idSedeLocale) from DbSource into
    ''' DbOut with no delete, so the batch path only adds rows missing from the target. Which
    ''' idsedelocale values qualify depends on Id_SedeGlobale, Id_sede and F_Coordinamento.
    ''' </summary>
    Public Sub Import_Risorse(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo ErroreModulo
        Dim i As Double
        Dim Platino As Double


        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Risorse] ("
        Ssql = Ssql & vbCrLf & "NomeFornitore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NomeFornitore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[Risorse]"
        ' WHERE is always emitted and each optional filter ends with "and", so the NOT EXISTS test
        ' always completes a valid condition.
        Ssql = Ssql & vbCrLf & " where "
        ' When Id_SedeGlobale is 1, source rows with idsedelocale 1 are left out.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If

        Dim Resp As Long
        Resp = F_Coordinamento(Id_SedeGlobale)

        ' Holds when F_Coordinamento returns non-zero and Id_SedeGlobale differs from Id_sede.
        ' Example: Id_SedeGlobale 3, Id_sede 5 and a non-zero Resp give "where idsedelocale > 1
        ' and not idsedelocale = 3 and NOT Exists (...)".
        If Resp And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Risorse]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[Risorse].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            CnS.Open(StringaSynchro)

            ' The fallback query has no leading WHERE: the first filter that applies adds the
            ' keyword, and with no filter every Risorse row is read.
            Ssql = "select * from Risorse"

            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "

            End If

            Resp = F_Coordinamento(Id_SedeGlobale)

            If Resp And Not Id_SedeGlobale = Id_sede Then
                ' When the Id_SedeGlobale = 1 filter has already opened the WHERE clause, this
                ' condition is joined with "and" instead.
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " and "
                Else
                    Ssql = Ssql & vbCrLf & " where "
                End If
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale

            End If

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "Risorse"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Platino = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Platino
            End If
            ' The batch INSERT skips existing ComodoAutoNumberSede values, but this loop
            ' overwrites the three fields of a matching target row.
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " Risorse"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("NomeFornitore").Value = rrcd0.Fields("NomeFornitore").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                rrcd1.Close()

                ' Same reset as in Import_ProventiPartners, so Value stays within Maximum.
                If Platino + i > ImportaParziale.ProgressBar1.Maximum Then
                    Platino = 0
                End If
                Platino = Platino + i
                ImportaParziale.ProgressBar1.Value = Platino
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If


        'Scrivi sui synchro che hai aggiornato
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Risorse", "")

        ' Keeps the normal path from falling into the error handler.
        Exit Sub

ErroreModulo:

        MsgBox(Err.Description)

        Resume Chiusura
Chiusura:
        ChiudiRecordsetImportHq1()
    End Sub
End Module
