' Copies purchase payments, account-to-area links, project-to-area links and balance areas from a
' source database into DbOut. Each routine first builds an INSERT ... SELECT as text in the shared
' sSql and runs it through CreaEseguiSpImport. The AreaBilOng routine deletes the target rows of
' the imported accounts before this insert. Three routines then, always or under a condition, open
' CnS on StringaSynchro, read the same table there into rrcd0, and upsert each row through cn with
' rrcd1 while advancing ImportaParziale's progress bar. Because rrcd0, rrcd1, CnS and cn are
' shared module state, each routine expects the recordsets and CnS to be closed when it starts.
' Each routine logs its import through AggiornaSynchro on its normal path.
Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' C_Sede sets both the office filter (idsedelocale) and the date bound, while DbOut and
    ''' DbSource are database names pasted into bracketed three-part table names.
    ''' </summary>
    Public Sub Import_AcquistiPagamenti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        Dim Avanza As Double
        Dim IncBarra As Double
        On Error GoTo errImp
        Err.Clear()

        sSql = ""

        ' Source payments are inserted only when their parent purchase already exists in DbOut's
        ' Acquisti and their ComodoAutoNumberSede is not yet in the target, then limited by
        ' payment date and to office C_Sede.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AcquistiPagamenti] ("
        sSql = sSql & vbCrLf & "IdAcquisto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,idvaluta"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,Datapagamento"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,numerotransazione"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdAcquisto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,idvaluta"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,Datapagamento"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,numerotransazione"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AcquistiPagamenti]"

        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Exists ( select IdAcquisto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Acquisti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdAcquisto = [" & DbSource & "].[dbo].[AcquistiPagamenti].IdAcquisto"
        sSql = sSql & vbCrLf & ")"

        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AcquistiPagamenti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[AcquistiPagamenti].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        sSql = sSql & vbCrLf & " and "
        ' The lower date bound is the later of F_DataBilancio and LaDataDefSede(C_Sede) in the
        ' global case and for a coordinating site importing another office; it is F_DataBilancio
        ' alone when C_Sede is 1. For any other office whose LaDataDefSede is not earlier than
        ' F_DataBilancio, the filter becomes a closed range from MinoreStringaData(F_DataBilancio)
        ' up to LaDataDefSede, so later payments are left out.
        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
            Else
                sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(LaDataDefSede(C_Sede))
            End If
        Else
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
            Else
                If Is_Coordinamento = True And C_Sede <> Id_sede Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(LaDataDefSede(C_Sede))
                    End If
                Else
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " DataPagamento  between " & MinoreStringaData(F_DataBilancio)
                        sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                    End If
                End If
            End If

        End If
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " idsedelocale = " & C_Sede


        ' The set-based insert runs before CnS is opened. CnS must be closed here, since Open on
        ' an already open connection raises an error.
        CreaEseguiSpImport(sSql)
        CnS.Open(StringaSynchro)


        ' This query repeats the parent-purchase, date and office filters but drops the NOT EXISTS
        ' test, so rows already in the target are read again and overwritten below.
        ' AcquistiPagamenti has no database prefix, so it is read from the CnS database, while the
        ' Acquisti check still points at DbOut.
        sSql = "select * from AcquistiPagamenti"

        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Exists ( select IdAcquisto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Acquisti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdAcquisto = AcquistiPagamenti.IdAcquisto"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "

        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
            Else
                sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(LaDataDefSede(C_Sede))
            End If
        Else
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
            Else
                If Is_Coordinamento = True And C_Sede <> Id_sede Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(LaDataDefSede(C_Sede))
                    End If
                Else
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " DataPagamento  between " & MinoreStringaData(F_DataBilancio)
                        sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                    End If
                End If
            End If
        End If

        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " idsedelocale = " & C_Sede


        ' A keyset cursor gives a usable RecordCount, which the progress step below is computed
        ' from.
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AcquistiPagamenti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast lets the cursor reach the end before RecordCount is read, and MoveFirst
            ' rewinds for the loop. With an empty result this block is skipped, IncBarra stays 0
            ' and the loop never runs.
            rrcd0.MoveLast()
            ' With a bar Maximum of 100 and 8 rows, IncBarra is 12.5, so the eighth row brings
            ' Avanza to exactly 100.
            IncBarra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Avanza = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Avanza
        End If

        ' Each source row opens its own rrcd1 on cn and closes it before moving on, so at most one
        ' target recordset is open at a time.
        Do While Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " AcquistiPagamenti"

            sSql = sSql & vbCrLf & " where "
            ' The key is written into the SQL without quotes, so ComodoAutoNumberSede is compared
            ' as a number.
            sSql = sSql & vbCrLf & " comodoautonumbersede = " & rrcd0!ComodoAutoNumberSede

            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' With no match a new row is appended; otherwise the first matching row is overwritten
            ' field by field with the synchro values.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!IdAcquisto = rrcd0!IdAcquisto
            rrcd1!idconto = rrcd0!idconto
            rrcd1!IdValuta = rrcd0!IdValuta
            rrcd1!importoprelievi = rrcd0!importoprelievi
            rrcd1!europrelievi = rrcd0!europrelievi
            rrcd1!Description = rrcd0!Description
            rrcd1!ref_nr = rrcd0!ref_nr
            rrcd1!DataPagamento = rrcd0!DataPagamento
            rrcd1!datareport = rrcd0!datareport
            rrcd1!numerotransazione = rrcd0!numerotransazione
            rrcd1!idsede = rrcd0!idsede
            rrcd1!idprogettorendiconto = rrcd0!idprogettorendiconto
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
            rrcd1!idsedelocale = rrcd0!idsedelocale
            rrcd1!IdSedeAmm = rrcd0!IdSedeAmm
            rrcd1.Update()
            rrcd1.Close()

            ' If rounding would push Avanza past Maximum it wraps back to 0, because a ProgressBar
            ' rejects a Value above its Maximum.
            If Avanza + IncBarra > ImportaParziale.ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + IncBarra
            ImportaParziale.ProgressBar1.Value = Avanza
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' Logging happens only after every row is copied and rrcd0 and CnS are closed.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Pagamenti Acquisti", "")
        Exit Sub

' Any error shows its message, closes the open recordsets and CnS and stops the import, so the
' synchronisation is not logged.
errImp:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()

    End Sub
    Public Sub Import_AreaBilOng(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errImp

        Err.Clear()

        sSql = ""

        ' Every target row whose IdConto appears in the source is deleted first, so each imported
        ' account's old area links are replaced by the source's rather than merged with them. This
        ' statement runs directly on cn, not through CreaEseguiSpImport.
        sSql = "DELETE FROM [" & DbOut & "].[dbo].[AreaBilOng] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreaBilOng]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdConto = [" & DbOut & "].[dbo].[AreaBilOng].IdConto)"

        cn.Execute(sSql)

        sSql = "INSERT INTO [" & DbOut & "].[dbo].[AreaBilOng] ("
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,IdAreaBil"
        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,IdAreaBil"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreaBilOng]"

        sSql = sSql & vbCrLf & " where "
        ' After the delete this pair test only rejects rows that are still present, as when the
        ' DELETE raised an error and Resume Next moved on.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AreaBilOng]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[AreaBilOng].IdConto"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " IdAreaBil = [" & DbSource & "].[dbo].[AreaBilOng].IdAreaBil"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Aree Bilanci", "")

        Exit Sub

errImp:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so a failed DELETE
        ' still leads to the INSERT, and the import is still logged.
        Resume Next

    End Sub
    Public Sub Import_AreaBilProgetti(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanza As Double
        Dim IncBarra As Double
        On Error GoTo errImp

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreaBilProgetti] ("
        sSql = sSql & vbCrLf & "Idprogetto"
        sSql = sSql & vbCrLf & " ,IdAreaBil"
        sSql = sSql & vbCrLf & " ,CoFin"
        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Idprogetto"
        sSql = sSql & vbCrLf & " ,IdAreaBil"
        sSql = sSql & vbCrLf & " ,CoFin"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreaBilProgetti]"

        sSql = sSql & vbCrLf & " where "
        ' The test is on Idprogetto alone, so only projects with no row at all in the target are
        ' inserted. A project already present gets no further areas from this statement.
        sSql = sSql & vbCrLf & " NOT Exists ( select Idprogetto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AreaBilProgetti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Idprogetto = [" & DbSource & "].[dbo].[AreaBilProgetti].Idprogetto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Aree Bilancio dei progetti", "")

        ' With Id_SedeGlobale = 1 the routine ends after the set-based insert, which is already
        ' logged. Other sites also run the row-by-row upsert from the synchro database.
        If Id_SedeGlobale = 1 Then
            Exit Sub
        End If

        CnS.Open(StringaSynchro)

        sSql = "select * from AreaBilProgetti"
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreaBilProgetti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            IncBarra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Avanza = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Avanza
        End If
        ' The State check skips the loop whenever rrcd0 is not open, which can happen since errors
        ' here resume at the next statement instead of stopping.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " AreaBilProgetti"
            sSql = sSql & vbCrLf & " where "
            ' rrcd1 sits on the first row for the project, so when several rows share an
            ' Idprogetto only that one is overwritten.
            sSql = sSql & vbCrLf & " Idprogetto = " & rrcd0!idprogetto
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            rrcd1!idprogetto = rrcd0!idprogetto
            rrcd1!IdAreaBil = rrcd0!IdAreaBil
            rrcd1!CoFin = rrcd0!CoFin
            rrcd1.Update()

            rrcd1.Close()

            If Avanza + IncBarra > ImportaParziale.ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + IncBarra
            ImportaParziale.ProgressBar1.Value = Avanza

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        CnS.Close()

        Exit Sub

errImp:
        MsgBox(Err.Description)
        ' Under Resume Next, a failing statement is skipped and the routine carries on from the
        ' next one, so one failed row does not stop the copy.
        Resume Next
    End Sub
    Public Sub Import_AreeBilanci(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanza As Double
        Dim IncBarra As Double
        On Error GoTo errImp

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeBilanci] ("
        sSql = sSql & vbCrLf & "IdAreaBil"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdAreaBil"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeBilanci]"

        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdAreaBil  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeBilanci]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdAreaBil = [" & DbSource & "].[dbo].[AreeBilanci].IdAreaBil"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' The row-by-row copy from the synchro database runs only when errorImp is True after
        ' CreaEseguiSpImport; otherwise only the set-based insert applies.
        If errorImp = True Then
            CnS.Open(StringaSynchro)

            sSql = "select * from AreeBilanci"
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "AreeBilanci"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                IncBarra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanza = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Avanza
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " AreeBilanci"
                sSql = sSql & vbCrLf & " where "
                ' Areas are matched on IdAreaBil, so an existing area gets its Descrizione
                ' replaced by the synchro value.
                sSql = sSql & vbCrLf & " IdAreaBil = " & rrcd0!IdAreaBil
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!IdAreaBil = rrcd0!IdAreaBil
                rrcd1!descrizione = rrcd0!descrizione
                rrcd1.Update()

                rrcd1.Close()


                If Avanza + IncBarra > ImportaParziale.ProgressBar1.Maximum Then
                    Avanza = 0
                End If
                Avanza = Avanza + IncBarra
                ImportaParziale.ProgressBar1.Value = Avanza

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()

            CnS.Close()
        End If

        ' The import is logged whether or not the row pass ran.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Aree Bilanci", "")
        Exit Sub

errImp:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
