' Copies the rows of bustedettaglio for one site into the output database in two passes. The first
' pass builds a single INSERT…SELECT from the source database and hands it to CreaEseguiSpImport.
' It takes only rows whose IdBusta already has a header in the output bustetesta, whose
' ComodoAutoNumberSede is not there yet, and whose header date passes a cut-off that depends on
' the site. The second pass opens the synchro connection, reads rows with the same site and date
' filter, and writes each one into cn while advancing the ImportaParziale progress bar. The
' command text in sSql and the recordsets rrcd0 and rrcd1 are shared module state, and the synchro
' log is written only when both passes finish.
Partial Module ImportaInHq1

    ''' <summary>
    ''' The ByRef arguments are only read; C_Sede picks the site and is written into the SQL text as
    ''' a number, so C_Sede 3 gives "idsedelocale = 3".
    ''' </summary>
    Public Sub Import_bustedettaglio(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        Dim posizione, esegui As Double
        ' Any runtime error in either pass jumps to errori, skipping the rest of the import and
        ' the log entry.
        On Error GoTo errori
        Err.Clear()
        ' Doubling ] escapes it inside the [ ] brackets put around the database names below, so a
        ' name that contains ] still forms one identifier.
        Dim dbOutSql As String = Replace(DbOut, "]", "]]")
        Dim dbSourceSql As String = Replace(DbSource, "]", "]]")
        sSql = ""

        sSql = "INSERT INTO [" & dbOutSql & "].[dbo].[bustedettaglio] ("

        sSql = sSql & vbCrLf & "IdBusta"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,PercentualeProgetto"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IDConto1"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "

        sSql = sSql & vbCrLf & "IdBusta"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,PercentualeProgetto"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IDConto1"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " from [" & dbSourceSql & "].[dbo].[bustedettaglio]"
        sSql = sSql & vbCrLf & " where "
        ' Details are inserted only when their IdBusta already exists among the output headers, so
        ' details of headers not yet imported are skipped.
        sSql = sSql & vbCrLf & " Exists ( select IdBusta  "
        sSql = sSql & vbCrLf & " from [" & dbOutSql & "].[dbo].[bustetesta]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdBusta = [" & dbSourceSql & "].[dbo].[bustedettaglio].IdBusta"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        ' ComodoAutoNumberSede is the match key: source rows whose value already exists in the
        ' output are left out, so running the import again adds no duplicates.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & dbOutSql & "].[dbo].[bustedettaglio]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & dbSourceSql & "].[dbo].[bustedettaglio].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede

        sSql = sSql & vbCrLf & " and Exists ( select idbusta  "
        sSql = sSql & vbCrLf & " from [" & dbOutSql & "].[dbo].[bustetesta] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idbusta = bustedettaglio.idbusta"
        sSql = sSql & vbCrLf & " and "

        ' With global site 1, the cut-off is the later of F_DataBilancio and the site's
        ' LaDataDefSede, compared strictly; a site date earlier than the balance date gives
        ' DataBusta > balance date.
        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)

            Else
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))

            End If

        Else
            ' Site 1 uses MinoreStringaData on the balance date instead of StringaData.
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
            Else
                ' For the coordinating site, MinoreStringaData is applied to the later of the two
                ' dates.
                If Is_Coordinamento And C_Sede = Id_SedeGlobale Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)

                    Else
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))

                    End If

                Else
                    ' For other sites, an earlier site date keeps everything after the balance
                    ' date; otherwise only headers from the balance date to the site date are
                    ' kept, and BETWEEN includes both ends.
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)

                    Else
                        sSql = sSql & vbCrLf & " DataBusta  between " & StringaData(F_DataBilancio)
                        sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))

                    End If

                End If

            End If

        End If

        ' Closes the Exists subquery on bustetesta that was opened before the date branches.
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' inserisce record nelle tabelle NON di testata 
        'da SYNCHRO a DbOut
        CnS.Open(StringaSynchro)


        ' The second pass repeats the same site and date rules against the synchro connection's
        ' own bustetesta, so any change to the branches above must be made here as well.
        sSql = "select * from bustedettaglio"

        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idsedelocale  =" & C_Sede

        sSql = sSql & vbCrLf & " and Exists ( select idbusta  "
        sSql = sSql & vbCrLf & " from bustetesta "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idbusta = bustedettaglio.idbusta"
        sSql = sSql & vbCrLf & " and "

        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)

            Else
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))

            End If

        Else


            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)

            Else
                If Is_Coordinamento And C_Sede = Id_SedeGlobale Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)

                    Else
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))

                    End If

                Else
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)

                    Else
                        sSql = sSql & vbCrLf & " DataBusta  between " & StringaData(F_DataBilancio)
                        sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                    End If

                End If

            End If

        End If
        sSql = sSql & vbCrLf & ")"


        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The progress bar is set up only when rows exist, which also keeps RecordCount from being
        ' zero in the division.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "bustedettaglio"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' The cursor is moved to the end to read the count and then back to the start. For
            ' example, Maximum 100 with 400 rows gives a step of 0.25 per row.
            esegui = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            posizione = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(posizione)

        End If


        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " bustedettaglio"
            sSql = sSql & vbCrLf & " where comodoautonumbersede=" & rrcd0!ComodoAutoNumberSede
            ' Looks up the target row by ComodoAutoNumberSede in cn; an existing row is
            ' overwritten field by field, and otherwise a new one is added.
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!IdBusta = rrcd0!IdBusta
            rrcd1!idprogetto = rrcd0!idprogetto
            rrcd1!idconto = rrcd0!idconto
            rrcd1!percentualeprogetto = rrcd0!percentualeprogetto
            rrcd1!importodepositi = rrcd0!importodepositi
            rrcd1!importoprelievi = rrcd0!importoprelievi
            rrcd1!eurodepositi = rrcd0!eurodepositi
            rrcd1!europrelievi = rrcd0!europrelievi
            rrcd1!Description = rrcd0!Description
            rrcd1!ref_nr = rrcd0!ref_nr
            rrcd1!datareport = rrcd0!datareport
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
            rrcd1!idsedelocale = rrcd0!idsedelocale
            rrcd1!idconto1 = rrcd0!idconto1
            rrcd1!IdProgettoAdmin = rrcd0!IdProgettoAdmin

            rrcd1.Update()
            ' The recordset is closed every time because the next row opens rrcd1 again.
            rrcd1.Close()


            ' Wraps the bar back to zero before it would pass Maximum. With Maximum 100 and a step
            ' of 30, the values run 30, 60, 90, then reset, then 30.
            If posizione + esegui > ImportaParziale.ProgressBar1.Maximum Then
                posizione = 0
            End If
            posizione = posizione + esegui
            ImportaParziale.ProgressBar1.Value = CInt(posizione)
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        CnS.Close()

        ' Exit Sub stops the success path from falling into the error handler after the log is
        ' written.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Buste Paga - dettagli", "")
        Exit Sub
errori:
        ' The error is shown, what is open is closed and the import stops without the log.
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub

End Module
