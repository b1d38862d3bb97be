' Copies payment rows for pay envelopes and exchange-rate rows from a source database into a
' target database, using three-part [db].[dbo].[table] names, so both databases must be reachable
' from one connection. The T-SQL is built as text in the shared sSql variable and run by
' CreaEseguiSpImport. Import_BusteTestaPagamento first tries one set-based INSERT…SELECT for one
' site and a date window. When errorImp is True after that call, it repeats the copy row by row
' with ADODB recordsets, reading through CnS, writing through cn and moving the ImportaParziale
' progress bar. Import_cambi replaces rate rows through a DELETE followed by an INSERT. Both log
' the run with AggiornaSynchro and show errors in a message box before resuming.
Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Imports the BusteTestaPagamento rows of the site C_Sede into DbOut, with a recordset-based
    ''' fallback path.
    ''' </summary>
    Public Sub Import_BusteTestaPagamento(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        Dim ProgressL As Double, step1 As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        ' The INSERT column list and the SELECT list below map by position, so a column added to
        ' one must go at the same place in the other.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[BusteTestaPagamento] ("
        sSql = sSql & vbCrLf & "IdBusta"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDgruppo"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,numerotransazione"
        sSql = sSql & vbCrLf & " ,idvaluta"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,Datapagamento"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"

        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "

        sSql = sSql & vbCrLf & "IdBusta"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDgruppo"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,numerotransazione"
        sSql = sSql & vbCrLf & " ,idvaluta"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,Datapagamento"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[BusteTestaPagamento]"
        sSql = sSql & vbCrLf & " where "
        ' A payment is copied only when DbOut.bustetesta already has a header with the same
        ' IdBusta whose DataBusta falls in the window built below, so headers must be imported
        ' before their payments.
        sSql = sSql & vbCrLf & " Exists ( select IdBusta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdBusta = [" & DbSource & "].[dbo].[BusteTestaPagamento].IdBusta"
        sSql = sSql & vbCrLf & " and "
        ' Picks the DataBusta window. Where the code compares LaDataDefSede with F_DataBilancio
        ' and uses '>', the lower bound is the later of the two dates: with a balance date D1 and
        ' a site date D2 later than D1, the filter is DataBusta > D2. Site 1 and the coordinating
        ' site use MinoreStringaData instead of StringaData.
        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio())
            Else
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
            End If

        Else
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio())
            Else
                If Is_Coordinamento And C_Sede = Id_SedeGlobale Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio())
                    Else
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))
                    End If
                Else 'PER SEDE In LOCALE SINGOLA...La data inizio è la data del bilancio precedente, la data fine è la data della sede
                    ' For a single local site whose date is not before the balance date, the
                    ' window is closed on both ends, from the balance date to the site date.
                    ' Otherwise only the balance date bounds it.
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio())
                    Else
                        sSql = sSql & vbCrLf & " DataBusta  between " & StringaData(F_DataBilancio())
                        sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                    End If
                End If
            End If
        End If
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        ' Skips source rows whose ComodoAutoNumberSede already exists in DbOut, so running the
        ' import again does not duplicate payments.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[BusteTestaPagamento]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[BusteTestaPagamento].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        ' C_Sede is a Double concatenated into the text, so a value of 3 becomes "idsedelocale =
        ' 3".
        sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede

        CreaEseguiSpImport(sSql)
        ' The fallback opens CnS with StringaSynchro and copies each selected row individually.
        If errorImp = True Then
            CnS.Open(StringaSynchro)

            sSql = "select * from BusteTestaPagamento"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "

            ' Here the window applies to the payment's own DataPagamento, and there is no check
            ' for a matching header in bustetesta.
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio())
                Else
                    sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(LaDataDefSede(C_Sede))
                End If

            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio())
                Else
                    ' This test compares C_Sede with Id_sede, while the set-based branch compares
                    ' it with Id_SedeGlobale, so the two paths can pick different windows for the
                    ' same site.
                    If Is_Coordinamento And C_Sede <> Id_sede Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio())
                        Else
                            sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    Else 'PER SEDE In LOCALE SINGOLA...La data inizio è la data del bilancio precedente, la data fine è la data della sede
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio())
                        Else
                            sSql = sSql & vbCrLf & " DataPagamento  between " & MinoreStringaData(F_DataBilancio())
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If

            ' The keyset cursor lets the code move to the last row and back, so RecordCount can
            ' size the progress step before the loop.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "BusteTestaPagamento"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' Each row advances the bar by Maximum divided by the row count: a Maximum of 100
                ' with 8 rows gives 12.5 per row. With no rows, step1 stays 0 and the loop below
                ' does not run.
                step1 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ProgressL = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(ProgressL)
            End If
            ' Checking State guards the loop when the Open above failed and Resume Next continued
            ' with a closed recordset.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " BusteTestaPagamento"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " comodoautonumbersede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Works as an upsert on ComodoAutoNumberSede. With no match, a new row is added.
                ' With a match, the existing row is overwritten with every source field.
                If rrcd1.EOF = True Then rrcd1.AddNew()
                rrcd1.Fields("IdBusta").Value = rrcd0.Fields("IdBusta").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                rrcd1.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
                rrcd1.Fields("datareport").Value = rrcd0.Fields("datareport").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                rrcd1.Update()
                rrcd1.Close()
                ' Resets to 0 before the step would push Value past Maximum, so CInt never sets a
                ' value above the bar's range.
                If ProgressL + step1 > ImportaParziale.ProgressBar1.Maximum Then
                    ProgressL = 0
                End If
                ProgressL = ProgressL + step1
                ImportaParziale.ProgressBar1.Value = CInt(ProgressL)
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()

            CnS.Close()

        End If

        ' Runs on both paths. After an error, Resume Next also reaches this line unless the error
        ' happened past it.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Buste Paga - pagamenti")
        Exit Sub
' Shows the error text, then Resume Next continues with the statement after the one that failed,
' so the rest of the import still runs.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Replaces DbOut's exchange-rate rows with the source's rows that have the same IdValuta,
    ''' IdProgetto, inizio and Fine, and adds source rows with no such match. DbOut rows with no
    ''' source counterpart are left unchanged.
    ''' </summary>
    Public Sub Import_cambi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        ' The DELETE must run before the INSERT. Otherwise the NOT Exists test below would block
        ' every source row whose key is already in DbOut, and that row's old Tasso would remain.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[cambi] "
        sSql = sSql & vbCrLf & " WHERE Exists ( select IdValuta  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[cambi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdValuta = [" & DbOut & "].[dbo].[cambi].IdValuta"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbOut & "].[dbo].[cambi].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbOut & "].[dbo].[cambi].inizio"
        sSql = sSql & vbCrLf & " and Fine = [" & DbOut & "].[dbo].[cambi].Fine"
        sSql = sSql & vbCrLf & ")"
        ' Rows with NULL in any key column never satisfy the '=' tests, so they are not deleted
        ' here and the NOT Exists test below does not stop them from being inserted.
        CreaEseguiSpImport(sSql)


        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[cambi] ("
        sSql = sSql & vbCrLf & "IdValuta"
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

        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[cambi]"
        sSql = sSql & vbCrLf & " where "
        ' After the delete, a source row is stopped by this test only when DbOut already holds a
        ' row with the same key that the delete did not remove.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdValuta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[cambi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdValuta = [" & DbSource & "].[dbo].[cambi].IdValuta"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[cambi].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[cambi].inizio"
        sSql = sSql & vbCrLf & " and Fine = [" & DbSource & "].[dbo].[cambi].Fine"
        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)
        ' The log entry uses Id_SedeGlobale rather than a site parameter, since this method has
        ' none and copies rates for every site.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cambi")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
