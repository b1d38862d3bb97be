' Copies three tables (PartitaDoppiaRipartizioni, PercipientiDettaglio and PercipientiIrpef) from
' the DbSource database into DbOut, each with the same two-stage pattern. First a single INSERT
' ... SELECT is built in the shared Ssql and passed to CreaEseguiSpImport. Its NOT EXISTS subquery
' copies only source rows whose key is not yet in DbOut, so repeated runs add no duplicates. When
' errorImp is True after that call, the routine instead opens CnS with StringaSynchro, walks the
' rows through rrcd0 and upserts each one over cn through rrcd1, advancing the ImportaParziale
' progress bar. Every routine ends with AggiornaSynchro, and all of them share the module-level
' Ssql, recordsets and connections, so they cannot overlap.
Partial Module ImportaInHq1
    ''' <summary>
    ''' Each row is identified by all four of its columns, so the bulk insert skips a source row
    ''' only when DbOut already holds an identical row.
    ''' </summary>
    Public Sub Import_PartitaDoppiaRipartizioni(ByRef DbOut As String, ByRef DbSource As String)
        Dim IncPerc As Double, PercImp As Double
        ' Any error shows its description in a message box, and Resume Next continues with the
        ' following statement, so a failed step does not stop the routine and AggiornaSynchro is
        ' still reached.
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PartitaDoppiaRipartizioni] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & " ,IdSedeOrigine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & " ,IdSedeOrigine"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated subquery refers to the outer source table by its fully qualified name
        ' because the FROM line gives it no alias, so both must name the table the same way.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[PartitaDoppiaRipartizioni]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and IdSede = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].IdSede"
        Ssql = Ssql & vbCrLf & " and NumeroTransazioneOrigine = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & " and IdSedeOrigine = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].IdSedeOrigine"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        ' The row-by-row fallback runs only when errorImp is True after the bulk statement.
        If errorImp = True Then
            CnS.Open(StringaSynchro)

            Ssql = "select * from PartitaDoppiaRipartizioni"
            Ssql = Ssql & vbCrLf & " where "
            ' Unlike the bulk insert, this fallback reads only rows whose idSede is above 1.
            Ssql = Ssql & vbCrLf & " idSede > " & 1

            ' Cursor type 1 is a keyset cursor and lock type 2 is pessimistic; a keyset cursor can
            ' report RecordCount for the progress step below.
            rrcd0.Open(Ssql, CnS, 1, 2)

            ' On an empty result the bar is left untouched and IncPerc stays 0, and the loop below
            ' does not run.
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "PartitaDoppiaRipartizioni"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last record makes RecordCount reliable before the step is
                ' computed, and MoveFirst then rewinds. For example, a Maximum of 100 and 400 rows
                ' gives IncPerc 0.25, so the bar reaches 100 on the last row.
                rrcd0.MoveLast()
                IncPerc = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PercImp = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = PercImp
            End If
            ' The State check keeps the loop from touching rrcd0 if its Open failed and execution
            ' resumed past it.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " PartitaDoppiaRipartizioni"
                Ssql = Ssql & vbCrLf & " where "
                ' Looks up the destination row by the same four columns that key the bulk insert.
                ' The values are appended without quotes, so they are read as numeric literals.
                Ssql = Ssql & vbCrLf & " NumeroTransazione = " & rrcd0!NumeroTransazione
                Ssql = Ssql & vbCrLf & " and IdSede = " & rrcd0!idsede
                Ssql = Ssql & vbCrLf & " and NumeroTransazioneOrigine = " & rrcd0!NumeroTransazioneOrigine
                Ssql = Ssql & vbCrLf & " and IdSedeOrigine = " & rrcd0!IdSedeOrigine

                rrcd1.Open(Ssql, cn, 1, 2)

                ' No match means a new row is added; otherwise the assignments below overwrite the
                ' row that was found. Here that rewrites the same four key values.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1!NumeroTransazione = rrcd0!NumeroTransazione
                rrcd1!idsede = rrcd0!idsede
                rrcd1!NumeroTransazioneOrigine = rrcd0!NumeroTransazioneOrigine
                rrcd1!IdSedeOrigine = rrcd0!IdSedeOrigine

                rrcd1.Update()
                ' If Update raised an error and Resume Next continued here, the record would still
                ' be in edit mode. CancelUpdate discards those pending changes so that Close and
                ' the next row can proceed.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' If accumulated floating-point steps would carry PercImp past Maximum, the
                ' counter restarts so that it ends at one step. This keeps the value assigned to
                ' the bar from exceeding its Maximum.
                If (PercImp + IncPerc) > ImportaParziale.ProgressBar1.Maximum Then
                    PercImp = 0
                End If
                PercImp = PercImp + IncPerc
                ImportaParziale.ProgressBar1.Value = PercImp
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Runs even after errors or an empty fallback, recording the import under IdSource with a
        ' fixed description.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " " & "Contabilità - Ripartizioni ai Progetti")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rows are keyed by ComodoAutoNumberSede alone, both in the NOT EXISTS test and in the
    ''' fallback lookup, so every other column is copied as plain data.
    ''' </summary>
    Public Sub Import_PercipientiDettaglio(ByRef DbOut As String, ByRef DbSource As String)
        Dim IncPerc As Double, PercImp As Double
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiDettaglio] ("
        Ssql = Ssql & vbCrLf & "IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,AliquotaIrpef"
        Ssql = Ssql & vbCrLf & " ,ImpIva"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,AliquotaIrpef"
        Ssql = Ssql & vbCrLf & " ,ImpIva"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiDettaglio]"
        Ssql = Ssql & vbCrLf & " where "
        ' With Id_SedeGlobale 1, rows whose idsedelocale is 1 or lower are left out. The trailing
        ' and joins this to the next condition.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' When F_Coordinamento is true and Id_SedeGlobale differs from Id_sede, rows of that site
        ' and rows with idsedelocale of 1 or lower are also excluded. Both filters can apply
        ' together, and each ends with and, so the NOT EXISTS clause always completes the WHERE.
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiDettaglio]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiDettaglio].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        If errorImp = True Then
            CnS.Open(StringaSynchro)

            Ssql = "select * from PercipientiDettaglio"
            ' The fallback has no closing NOT EXISTS, so the WHERE keyword is written only when a
            ' filter is added.
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                ' Uses and when the first filter has already opened the WHERE clause, and where
                ' otherwise. For example, Id_SedeGlobale 3 with F_Coordinamento true and Id_sede 2
                ' yields where idsedelocale > 1 and not idsedelocale = 3.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(Ssql, CnS, 1, 2)

            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "PercipientiDettaglio"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                IncPerc = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PercImp = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = PercImp
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " PercipientiDettaglio"
                Ssql = Ssql & vbCrLf & " where "
                ' Fetches the destination row with the same ComodoAutoNumberSede; all other
                ' columns are then overwritten from the source row.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede

                rrcd1.Open(Ssql, cn, 1, 2)

                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1!IdPercipienti = rrcd0!IdPercipienti
                rrcd1!idprogetto = rrcd0!idprogetto
                rrcd1!idconto = rrcd0!idconto
                rrcd1!PercentualeProgetto = rrcd0!PercentualeProgetto
                rrcd1!ImportoDepositi = rrcd0!ImportoDepositi
                rrcd1!ImportoPrelievi = rrcd0!ImportoPrelievi
                rrcd1!EuroDepositi = rrcd0!EuroDepositi
                rrcd1!EuroPrelievi = rrcd0!EuroPrelievi
                rrcd1!AliquotaIrpef = rrcd0!AliquotaIrpef
                rrcd1!ImpIva = rrcd0!ImpIva
                rrcd1!Description = rrcd0!Description
                rrcd1!Ref_Nr = rrcd0!Ref_Nr
                rrcd1!DataReport = rrcd0!DataReport
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1!idconto1 = rrcd0!idconto1
                rrcd1!IdProgettoAdmin = rrcd0!IdProgettoAdmin

                rrcd1.Update()
                ' Same recovery as in the first routine: a failed Update leaves edit mode open,
                ' and CancelUpdate clears it before Close.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Same wrap rule as above, keeping the bar value within Maximum.
                If (PercImp + IncPerc) > ImportaParziale.ProgressBar1.Maximum Then
                    PercImp = 0
                End If
                PercImp = PercImp + IncPerc
                ImportaParziale.ProgressBar1.Value = PercImp
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Reached after the bulk path, after the fallback and after any handled error alike.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " " & "Percipienti - Dettagli")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern keyed on ComodoAutoNumberSede, but the bulk insert also requires a matching
    ''' header row in DbOut.
    ''' </summary>
    Public Sub Import_PercipientiIrpef(ByRef DbOut As String, ByRef DbSource As String)
        Dim IncPerc As Double, PercImp As Double
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiIrpef] ("
        Ssql = Ssql & vbCrLf & "idPercipienti"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,ImportoDare"
        Ssql = Ssql & vbCrLf & " ,ImportoAvere"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,ComodoautonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idPercipienti"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,ImportoDare"
        Ssql = Ssql & vbCrLf & " ,ImportoAvere"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,ComodoautonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiIrpef]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiIrpef]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiIrpef].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        ' A source row is copied only when DbOut's PercipientiTesta already has a row with the
        ' same ComodoAutoNumberSede, so PercipientiTesta has to be imported first. Rows without
        ' one are skipped now and copied by a later run once their header exists.
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiIrpef].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        If errorImp = True Then
            CnS.Open(StringaSynchro)

            ' The fallback applies the same site filters but does not check PercipientiTesta.
            Ssql = "select * from PercipientiIrpef"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                ' The " and" literal has no trailing space, but the appended text starts with one,
                ' so the resulting SQL still parses.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(Ssql, CnS, 1, 2)

            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "PercipientiIrpef"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                IncPerc = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PercImp = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = PercImp
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " PercipientiIrpef"
                Ssql = Ssql & vbCrLf & " where "
                ' The fallback looks up the destination row by ComodoAutoNumberSede only, matching
                ' the key of the bulk insert.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede

                rrcd1.Open(Ssql, cn, 1, 2)

                ' If no row exists yet, a new one is added; otherwise the existing row is updated
                ' in place with the source values.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1!IdPercipienti = rrcd0!IdPercipienti
                rrcd1!idconto = rrcd0!idconto
                rrcd1!ImportoDare = rrcd0!ImportoDare
                rrcd1!ImportoAvere = rrcd0!ImportoAvere
                rrcd1!NumeroTransazione = rrcd0!NumeroTransazione
                rrcd1!idsede = rrcd0!idsede
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale

                rrcd1.Update()
                ' Discards the pending changes left by a failed Update so that the recordset can
                ' be closed and reopened for the next row.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If (PercImp + IncPerc) > ImportaParziale.ProgressBar1.Maximum Then
                    PercImp = 0
                End If
                PercImp = PercImp + IncPerc
                ImportaParziale.ProgressBar1.Value = PercImp
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Logs the import under IdSource whether rows were copied in bulk, row by row or not at
        ' all.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " " & "Percipienti - Tasse")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
