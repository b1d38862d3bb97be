' Copies one site's payroll slip detail rows and slip tax rows from a source database into an
' output database, in two passes per table. First an INSERT…SELECT is built as text, with
' bracketed database names, and run through CreaEseguiSpImport. It adds rows whose slip header
' already exists in the output and whose slip date passes a site-dependent date window. Then a
' row-by-row pass reads matching rows over CnS and writes them through cn, editing the row with
' the same site, slip and ComodoAutoNumberSede or adding one. Both methods share the module's
' Ssql, rrcd0, rrcd1 and connections, so they must not run at the same time.
Imports ADODB

Partial Module ImportaInHq1
    ''' <summary>
    ''' Imports bustedettaglio rows of site C_Sede, where the replace pass runs only when
    ''' Sostituisci is True. DbOut and DbSource are pasted into the SQL as database names inside
    ''' square brackets, so they must be plain names that fit there.
    ''' </summary>
    Public Sub Import_bustedettaglio(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        ' Any failure in the SQL or recordset work jumps to MyEr, which shows the message and
        ' closes the import recordsets. The rest of the method, including the AggiornaSynchro
        ' entry, is then skipped.
        On Error GoTo MyEr

        Err.Clear()

        Dim myVar As Double
        Dim laData As Date
        Dim Incr As Double
        Dim myCount As Double

        Ssql = ""
        Ssql = "" & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[bustedettaglio] ("
        Ssql = Ssql & vbCrLf + "IdBusta"
        Ssql = Ssql & vbCrLf + " ,IdProgetto"
        Ssql = Ssql & vbCrLf + " ,IDConto"
        Ssql = Ssql & vbCrLf + " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf + " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf + " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf + " ,EuroDepositi"
        Ssql = Ssql & vbCrLf + " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf + " ,Description"
        Ssql = Ssql & vbCrLf + " ,Ref_Nr"
        Ssql = Ssql & vbCrLf + " ,DataReport"
        Ssql = Ssql & vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf + " ,idSedeLocale"
        Ssql = Ssql & vbCrLf + " ,IDConto1"
        Ssql = Ssql & vbCrLf + " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf + " )"

        Ssql = Ssql & vbCrLf + " SELECT "
        Ssql = Ssql & vbCrLf + "IdBusta"
        Ssql = Ssql & vbCrLf + " ,IdProgetto"
        Ssql = Ssql & vbCrLf + " ,IDConto"
        Ssql = Ssql & vbCrLf + " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf + " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf + " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf + " ,EuroDepositi"
        Ssql = Ssql & vbCrLf + " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf + " ,Description"
        Ssql = Ssql & vbCrLf + " ,Ref_Nr"
        Ssql = Ssql & vbCrLf + " ,DataReport"
        Ssql = Ssql & vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf + " ,idSedeLocale"
        Ssql = Ssql & vbCrLf + " ,IDConto1"
        Ssql = Ssql & vbCrLf + " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[bustedettaglio]"
        Ssql = Ssql & vbCrLf + " where "

        ' Only slips whose header is already in the output bustetesta get detail rows, so headers
        ' have to be imported before this method is called.
        Ssql = Ssql & vbCrLf + "        Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & "                from [" & DbOut & "].[dbo].[bustetesta]"
        Ssql = Ssql & vbCrLf & "                where   IdBusta = [" & DbSource & "].[dbo].[bustedettaglio].IdBusta"
        Ssql = Ssql & vbCrLf + "                )"

        ' The duplicate check is per slip, not per row: once the output holds any detail row for
        ' an IdBusta, this statement inserts no more rows for that slip. The replace pass below,
        ' when enabled, is what writes them.
        Ssql = Ssql & vbCrLf + "  AND NOT Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & "                from [" & DbOut & "].[dbo].[bustedettaglio]"
        Ssql = Ssql & vbCrLf & "                where   IdBusta = [" & DbSource & "].[dbo].[bustedettaglio].IdBusta"
        Ssql = Ssql & vbCrLf + "                )"

        Ssql = Ssql & vbCrLf + " and "
        ' C_Sede is a Double joined as text, so a whole-number site id yields, for example,
        ' idsedelocale = 3.
        Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
        ' The date window sits inside this subquery on the source bustetesta, so it is checked
        ' against the slip header.
        Ssql = Ssql & vbCrLf + " and Exists ( select idbusta  "
        Ssql = Ssql & vbCrLf + " from [" & DbSource & "].[dbo].[bustetesta] "
        Ssql = Ssql & vbCrLf + " where "
        Ssql = Ssql & vbCrLf + " idbusta = [" & DbSource & "].[dbo].[bustedettaglio].idbusta"
        Ssql = Ssql & vbCrLf & " and "
        ' laData is the date LaDataDefSedeSynchro gives for the site. When Id_SedeGlobale is 1,
        ' slips after laData are taken. Otherwise site 1 takes slips after F_DataEsercizio, and
        ' the site that F_Coordinamento returns takes the inclusive range F_DataEsercizio to
        ' laData. Any other site takes slips after laData. Example: Id_SedeGlobale 4,
        ' F_Coordinamento(4) = 2 and C_Sede 2 give DataBusta between the two dates.
        laData = LaDataDefSedeSynchro(C_Sede)
        If Id_SedeGlobale = 1 Then

            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(laData)

        Else
            If C_Sede = 1 Then

                Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataEsercizio)

            Else

                myVar = F_Coordinamento(Id_SedeGlobale)

                If myVar = C_Sede Then
                    Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio)
                    Ssql = Ssql & vbCrLf & " and " & StringaData(laData)

                Else
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(laData)

                End If

            End If
        End If
        ' This parenthesis closes the header Exists, so any condition added to the date window
        ' must go before it to stay inside the subquery.
        Ssql = Ssql & vbCrLf + ")"

        ' After the statement runs, Ssql is rebuilt from scratch for the replace pass, and the
        ' INSERT text is not kept.
        CreaEseguiSpImport(Ssql)

        ' The replace pass reads the same site and date window over CnS without the duplicate
        ' checks, so rows the INSERT skipped are overwritten with their current values.
        If Sostituisci = True Then
            CnS.Open(StringaSynchro)
            'faccio l'import da Locale a Sede delle stesse righe con Comodoautonumber
            'ATTENZIONE A FILTRARE LE RIGHE CON COMODOAUTONUMBERSEDE NON NULLO

            Ssql = "select * from bustedettaglio"
            Ssql = Ssql & vbCrLf + " where "
            Ssql = Ssql & vbCrLf + " idsedelocale  =" & C_Sede
            Ssql = Ssql & vbCrLf + " and Exists ( select idbusta  "
            Ssql = Ssql & vbCrLf + " from bustetesta "
            Ssql = Ssql & vbCrLf + " where "
            Ssql = Ssql & vbCrLf + " idbusta = bustedettaglio.idbusta"
            Ssql = Ssql & vbCrLf + " and "

            laData = LaDataDefSedeSynchro(C_Sede)
            If Id_SedeGlobale = 1 Then

                Ssql = Ssql & vbCrLf + " DataBusta  > " & StringaData(laData)

            Else
                If C_Sede = 1 Then

                    Ssql = Ssql & vbCrLf + " DataBusta  > " & StringaData(F_DataEsercizio)

                Else

                    myVar = F_Coordinamento(Id_SedeGlobale)

                    If myVar = C_Sede Then
                        Ssql = Ssql & vbCrLf + " DataBusta  between " & StringaData(F_DataEsercizio)
                        Ssql = Ssql & vbCrLf + " and " & StringaData(laData)

                    Else
                        Ssql = Ssql & vbCrLf + " DataBusta  > " & StringaData(laData)

                    End If

                End If
            End If
            Ssql = Ssql & vbCrLf + ")"
            ' Null ComodoAutoNumberSede rows are kept out because each row is later looked up with
            ' = on that value, which a null never satisfies.
            Ssql = Ssql & vbCrLf + " AND NOT  comodoautonumbersede IS NULL"

            ' A keyset cursor lets MoveLast, MoveFirst and RecordCount work for the progress
            ' computation below.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "bustedettaglio"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                ' MoveLast walks the whole set so RecordCount is complete, and the EOF check above
                ' keeps the divisor from being zero.
                rrcd0.MoveLast()

                ' Incr is the bar step per row: with Maximum 100 and 40 rows it is 2.5, and the
                ' bar reaches 100 on the last row.
                Incr = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                myCount = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = myCount

            End If

            ' Source rows come from CnS while each target row is opened on cn, so reads and writes
            ' can go to different databases.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf + " bustedettaglio"
                Ssql = Ssql & vbCrLf + " where idsedelocale=" & C_Sede

                ' An existing row for this site, slip and ComodoAutoNumberSede is overwritten in
                ' place. Otherwise a new row is added. If several rows match, only the first one
                ' opened is written.
                Ssql = Ssql & vbCrLf + " AND IdBusta=" & rrcd0.Fields("IdBusta").Value
                Ssql = Ssql & vbCrLf + " AND ComodoAutoNumberSede=" & rrcd0.Fields("ComodoAutoNumberSede").Value

                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' Every column is copied, including the site, slip and ComodoAutoNumberSede it was
                ' searched by, so a newly added row matches the same lookup next time.
                rrcd1.Fields("idbusta").Value = rrcd0.Fields("idbusta").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("PercentualeProgetto").Value = rrcd0.Fields("PercentualeProgetto").Value
                rrcd1.Fields("ImportoDepositi").Value = rrcd0.Fields("ImportoDepositi").Value
                rrcd1.Fields("ImportoPrelievi").Value = rrcd0.Fields("ImportoPrelievi").Value
                rrcd1.Fields("EuroDepositi").Value = rrcd0.Fields("EuroDepositi").Value
                rrcd1.Fields("EuroPrelievi").Value = rrcd0.Fields("EuroPrelievi").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
                rrcd1.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idconto1").Value = rrcd0.Fields("idconto1").Value
                rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value

                ' Update writes the copied values before rrcd1 is closed, which frees it to be
                ' reopened for the next source row.
                rrcd1.Update()
                rrcd1.Close()

                ' When rounding pushes the running total past Maximum, the bar restarts from zero
                ' instead of receiving a value above its range.
                If myCount + Incr > ImportaParziale.ProgressBar1.Maximum Then
                    myCount = 0
                End If
                myCount = myCount + Incr
                ImportaParziale.ProgressBar1.Value = myCount

                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()

        End If

        ' This step is reached only when nothing failed, and it logs the step for IdSource with
        ' DbOut in its text.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Buste Paga - dettagli", "")
        Exit Sub
MyEr:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub

    End Sub
    ''' <summary>
    ''' Imports BustePagaIrpef rows of site C_Sede in the same two passes as Import_bustedettaglio.
    ''' Here, though, the row-by-row pass always runs, with no Sostituisci check and no null filter
    ''' on ComodoAutoNumberSede.
    ''' </summary>
    Public Sub Import_BustePagaIrpef(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        ' As in the detail import, an error skips the rest, including the log entry, after showing
        ' the message and closing the recordsets.
        On Error GoTo MyEr

        Err.Clear()

        Dim myVar As Double
        Dim laData As Date
        Dim Incr As Double
        Dim myCount As Double

        ' laData is computed once here and used by both the INSERT window and the row-by-row
        ' query.
        laData = LaDataDefSedeSynchro(C_Sede)
        Ssql = ""
        Ssql = "" & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[BustePagaIrpef] ("
        Ssql = Ssql & vbCrLf + "idbusta"
        Ssql = Ssql & vbCrLf + " ,idConto"
        Ssql = Ssql & vbCrLf + " ,ImportoDare"
        Ssql = Ssql & vbCrLf + " ,ImportoAvere"
        Ssql = Ssql & vbCrLf + " ,Comodoautonumbersede"
        Ssql = Ssql & vbCrLf + " ,idsedelocale"
        Ssql = Ssql & vbCrLf + " )"

        Ssql = Ssql & vbCrLf + " SELECT "
        Ssql = Ssql & vbCrLf + "idbusta"
        Ssql = Ssql & vbCrLf + " ,idConto"
        Ssql = Ssql & vbCrLf + " ,ImportoDare"
        Ssql = Ssql & vbCrLf + " ,ImportoAvere"
        Ssql = Ssql & vbCrLf + " ,Comodoautonumbersede"
        Ssql = Ssql & vbCrLf + " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[BustePagaIrpef]"
        Ssql = Ssql & vbCrLf + " where "
        Ssql = Ssql & vbCrLf + " Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta]"
        Ssql = Ssql & vbCrLf + " where "

        Ssql = Ssql & vbCrLf & " IdBusta = [" & DbSource & "].[dbo].[BustePagaIrpef].IdBusta"

        Ssql = Ssql & vbCrLf + ")"

        Ssql = Ssql & vbCrLf & " and "
        ' Duplicates are checked per row by ComodoAutoNumberSede rather than per slip, so new tax
        ' rows of an already imported slip still go in. The check covers every site in the output
        ' table, so a matching value from another site also blocks the insert.
        Ssql = Ssql & vbCrLf + " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf + " from [" & DbOut & "].[dbo].[BustePagaIrpef]"
        Ssql = Ssql & vbCrLf + " where "
        Ssql = Ssql & vbCrLf + " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[BustePagaIrpef].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf + ")"

        Ssql = Ssql & vbCrLf + " and "
        Ssql = Ssql & vbCrLf & " idsedelocale = " & C_Sede
        Ssql = Ssql & vbCrLf + " and Exists ( select idbusta  "
        Ssql = Ssql & vbCrLf + " from [" & DbSource & "].[dbo].[bustetesta] "
        Ssql = Ssql & vbCrLf + " where "
        Ssql = Ssql & vbCrLf + " idbusta = [" & DbSource & "].[dbo].[BustePagaIrpef].idbusta"
        Ssql = Ssql & vbCrLf + " and "

        ' This is the same site-dependent date window as in the detail import, and the two must
        ' change together to select the same slips.
        If Id_SedeGlobale = 1 Then

            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(laData)

        Else
            If C_Sede = 1 Then

                Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataEsercizio)

            Else

                myVar = F_Coordinamento(Id_SedeGlobale)

                If myVar = C_Sede Then
                    Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio)
                    Ssql = Ssql & vbCrLf & " and " & StringaData(laData)

                Else
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(laData)

                End If

            End If
        End If
        Ssql = Ssql & vbCrLf + ")"

        ' Unlike the detail import, the second pass below does not depend on Sostituisci and
        ' follows this statement every time.
        CreaEseguiSpImport(Ssql)


        ''''''''''''''IMPORTAZIONE DA SEDE LOCALE A HQ
        CnS.Open(StringaSynchro)
        'faccio l'import da Locale a Sede delle stesse righe con Comodoautonumber

        Ssql = "select * from BustePagaIrpef"
        Ssql = Ssql & vbCrLf + " where "
        Ssql = Ssql & vbCrLf + " idsedelocale  =" & C_Sede
        Ssql = Ssql & vbCrLf + " and Exists ( select idbusta  "
        Ssql = Ssql & vbCrLf + " from bustetesta "
        Ssql = Ssql & vbCrLf + " where "
        Ssql = Ssql & vbCrLf + " idbusta = BustePagaIrpef.idbusta"
        Ssql = Ssql & vbCrLf + " and "


        If Id_SedeGlobale = 1 Then

            Ssql = Ssql & vbCrLf + " DataBusta  > " & StringaData(laData)

        Else
            If C_Sede = 1 Then

                Ssql = Ssql & vbCrLf + " DataBusta  > " & StringaData(F_DataEsercizio)

            Else

                myVar = F_Coordinamento(Id_SedeGlobale)

                If myVar = C_Sede Then
                    Ssql = Ssql & vbCrLf + " DataBusta  between " & StringaData(F_DataEsercizio)
                    Ssql = Ssql & vbCrLf + " and " & StringaData(laData)

                Else
                    Ssql = Ssql & vbCrLf + " DataBusta  > " & StringaData(laData)

                End If

            End If
        End If
        ' This parenthesis closes the header Exists on bustetesta, so the date condition stays
        ' tied to the slip header.
        Ssql = Ssql & vbCrLf + ")"

        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "BustePagaIrpef"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True

            rrcd0.MoveLast()

            ' The per-row step is worked out as in the detail pass, with MoveLast run first so
            ' RecordCount covers every row.
            Incr = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            myCount = 0

            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = myCount

        End If

        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf + " BustePagaIrpef"
            ' Like the detail pass, this lookup matches on the site and on ComodoAutoNumberSede
            ' as well as on idbusta.
            Ssql = Ssql & vbCrLf + " where idbusta=" & rrcd0.Fields("idbusta").Value
            Ssql = Ssql & vbCrLf + " AND idsedelocale=" & C_Sede
            Ssql = Ssql & vbCrLf + " AND ComodoAutoNumberSede=" & rrcd0.Fields("ComodoAutoNumberSede").Value

            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            ' Six columns are copied, including the lookup keys, so a newly added row carries the
            ' same site, slip and ComodoAutoNumberSede it was searched by.
            rrcd1.Fields("idbusta").Value = rrcd0.Fields("idbusta").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
            rrcd1.Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            rrcd1.Close()

            ' Rounding overflow resets the bar to zero before it exceeds Maximum, so the value
            ' never goes out of range.
            If myCount + Incr > ImportaParziale.ProgressBar1.Maximum Then
                myCount = 0
            End If
            myCount = myCount + Incr
            ImportaParziale.ProgressBar1.Value = myCount

            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        CnS.Close()

        ' This log entry for IdSource is written only when every step above succeeded.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Buste Paga - Tasse", "")
        Exit Sub
MyEr:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub

    End Sub
End Module
