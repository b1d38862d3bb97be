' Copies the yearly forecast rows (PrevisionaleAnno) and the debt forecast rows
' (PrevisionaleDebiti) of one proposal from the DbSource database into the DbOut database,
' narrowed to a site when the proposal is 10000001 and to a year when one is given. Each sub first
' builds a single Delete-then-Insert...Select batch and passes it to CreaEseguiSpImport. When
' ExpTabelle1_14.errorImp is True afterwards, it copies the same rows one record at a time through
' ADO recordsets. Both subs share the module-level Ssql string, the rrcd0 and rrcd1 recordsets,
' the CnS and cn connections and the ImportaParziale progress form, so CnS and both recordsets
' must be closed when either sub starts.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Management
Partial Module ImportaInHq1

   

   
    ''' <summary>
    ''' Gets its filter from three values: the proposal id C_Progetto, the site C_Sede (used only
    ''' for proposal 10000001) and the year C_Anno (used only when IsNothing.IsNt reports it as not
    ''' empty). All parameters are ByRef, but the sub only reads them.
    ''' </summary>
    Sub Import_PrevisionaleAnno(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Progetto As Double _
      , ByRef C_Sede As Double, ByRef C_Anno As Short)
        ' Each failing statement shows its message and the sub then carries on with the next
        ' statement, so one bad row or query does not stop the import.
        On Error GoTo errori
        Err.Clear()

        ' MySecondProgressBar holds the progress step per record, and MyIncSP holds the current
        ' bar position.
        Dim MySecondProgressBar As Double
        Dim MyIncSP As Double

        Ssql = ""
        ' Every statement built below adds a site filter for proposal 10000001, so the sub returns
        ' without touching either database when that proposal comes without a usable C_Sede.
        If C_Progetto = 10000001 And IsNothing.IsNt(C_Sede) = True Then Exit Sub

        ' Existing target rows for the same proposal, site and year are removed first, so the
        ' Insert below replaces them instead of adding duplicates. The Delete and Insert go into
        ' one string and run as one batch.
        Ssql = "Delete from [" & DbOut & "].[dbo].[PrevisionaleAnno] "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProposta = " & C_Progetto

        ' Only proposal 10000001 is split by site. For any other proposal, every site's rows are
        ' deleted and copied.
        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        ' When no year is given, all years of the proposal are replaced.
        If IsNothing.IsNt(C_Anno) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & C_Anno
        End If


        ' The Insert column list and the Select column list below must stay in the same order,
        ' because the values are matched by position and not by name.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PrevisionaleAnno] ("
        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & "           ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & "           ,ANNO"
        Ssql = Ssql & vbCrLf & "           ,IdConto"
        Ssql = Ssql & vbCrLf & "           ,IdValuta"
        Ssql = Ssql & vbCrLf & "           ,Tasso"
        Ssql = Ssql & vbCrLf & "           ,Precedente"
        Ssql = Ssql & vbCrLf & "           ,Mese1"
        Ssql = Ssql & vbCrLf & "           ,Mese2"
        Ssql = Ssql & vbCrLf & "           ,Mese3"
        Ssql = Ssql & vbCrLf & "           ,Mese4"
        Ssql = Ssql & vbCrLf & "           ,Mese5"
        Ssql = Ssql & vbCrLf & "           ,Mese6"
        Ssql = Ssql & vbCrLf & "           ,Mese7"
        Ssql = Ssql & vbCrLf & "           ,Mese8"
        Ssql = Ssql & vbCrLf & "           ,Mese9"
        Ssql = Ssql & vbCrLf & "           ,Mese10"
        Ssql = Ssql & vbCrLf & "           ,Mese11"
        Ssql = Ssql & vbCrLf & "           ,Mese12"
        Ssql = Ssql & vbCrLf & "           ,Successivo"

        Ssql = Ssql & vbCrLf & "           ,idsedecompetenza"



        Ssql = Ssql & vbCrLf & "           ,IdContoRec"
        Ssql = Ssql & vbCrLf & "           ,SpeseP"
        Ssql = Ssql & vbCrLf & "           ,Spese1"
        Ssql = Ssql & vbCrLf & "           ,Spese2"
        Ssql = Ssql & vbCrLf & "           ,Spese3"
        Ssql = Ssql & vbCrLf & "           ,Spese4"
        Ssql = Ssql & vbCrLf & "           ,Spese5"
        Ssql = Ssql & vbCrLf & "           ,Spese6"
        Ssql = Ssql & vbCrLf & "           ,Spese7"
        Ssql = Ssql & vbCrLf & "           ,Spese8"
        Ssql = Ssql & vbCrLf & "           ,Spese9"
        Ssql = Ssql & vbCrLf & "           ,Spese10"
        Ssql = Ssql & vbCrLf & "           ,Spese11"
        Ssql = Ssql & vbCrLf & "           ,Spese12"
        Ssql = Ssql & vbCrLf & "           ,SpeseD"

        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & "           ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & "           ,ANNO"
        Ssql = Ssql & vbCrLf & "           ,IdConto"
        Ssql = Ssql & vbCrLf & "           ,IdValuta"
        Ssql = Ssql & vbCrLf & "           ,Tasso"
        Ssql = Ssql & vbCrLf & "           ,Precedente"
        Ssql = Ssql & vbCrLf & "           ,Mese1"
        Ssql = Ssql & vbCrLf & "           ,Mese2"
        Ssql = Ssql & vbCrLf & "           ,Mese3"
        Ssql = Ssql & vbCrLf & "           ,Mese4"
        Ssql = Ssql & vbCrLf & "           ,Mese5"
        Ssql = Ssql & vbCrLf & "           ,Mese6"
        Ssql = Ssql & vbCrLf & "           ,Mese7"
        Ssql = Ssql & vbCrLf & "           ,Mese8"
        Ssql = Ssql & vbCrLf & "           ,Mese9"
        Ssql = Ssql & vbCrLf & "           ,Mese10"
        Ssql = Ssql & vbCrLf & "           ,Mese11"
        Ssql = Ssql & vbCrLf & "           ,Mese12"
        Ssql = Ssql & vbCrLf & "           ,Successivo"

        Ssql = Ssql & vbCrLf & "           ,idsedecompetenza"



        Ssql = Ssql & vbCrLf & "           ,IdContoRec"
        Ssql = Ssql & vbCrLf & "           ,SpeseP"
        Ssql = Ssql & vbCrLf & "           ,Spese1"
        Ssql = Ssql & vbCrLf & "           ,Spese2"
        Ssql = Ssql & vbCrLf & "           ,Spese3"
        Ssql = Ssql & vbCrLf & "           ,Spese4"
        Ssql = Ssql & vbCrLf & "           ,Spese5"
        Ssql = Ssql & vbCrLf & "           ,Spese6"
        Ssql = Ssql & vbCrLf & "           ,Spese7"
        Ssql = Ssql & vbCrLf & "           ,Spese8"
        Ssql = Ssql & vbCrLf & "           ,Spese9"
        Ssql = Ssql & vbCrLf & "           ,Spese10"
        Ssql = Ssql & vbCrLf & "           ,Spese11"
        Ssql = Ssql & vbCrLf & "           ,Spese12"
        Ssql = Ssql & vbCrLf & "           ,SpeseD"


        ' This Where clause must match the Delete filter above. That way the rows removed from
        ' DbOut are exactly the set re-read from DbSource.
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PrevisionaleAnno]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProposta = " & C_Progetto
        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        If IsNothing.IsNt(C_Anno) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & C_Anno
        End If

        ' The whole Delete-plus-Insert text goes out in one call. Its outcome is read only through
        ' ExpTabelle1_14.errorImp just below.
        CreaEseguiSpImport(Ssql)


        ' Row-by-row path. It runs only when the flag is True after the batch. Here the tables are
        ' named without a database prefix, so each connection's default database decides where
        ' rows come from and go to.
        If ExpTabelle1_14.errorImp = True Then
            ' rrcd0 reads through CnS, opened here with StringaSynchro, while rrcd1 writes through
            ' the already-open cn. CnS is closed again after the loop.
            CnS.Open(StringaSynchro)

            Ssql = "select * from PrevisionaleAnno"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdProposta = " & C_Progetto
            If C_Progetto = 10000001 Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idsedecompetenza = " & C_Sede
            End If

            If IsNothing.IsNt(C_Anno) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & C_Anno
            End If
            ' The filter repeats the batch filter, so the same proposal, site and year rows are
            ' walked.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The progress setup is skipped on an empty result. The loop below then does not run
            ' either, because EOF is already True.
            If rrcd0.EOF = False Then
                With ImportaParziale
                    .Comunica.Text = "PrevisionaleAnno"
                    .Refresh()
                    .ProgressBar1.Visible = True
                    ' Moving to the last row before RecordCount is read makes the count cover the
                    ' whole keyset. MoveFirst then puts the cursor back at the start for the loop.
                    rrcd0.MoveLast()
                End With

                ' Step per record: for example, Maximum 100 and 4 records give a step of 25. The
                ' bar then shows 25, 50, 75 and 100.
                MySecondProgressBar = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)

                MyIncSP = 0
                rrcd0.MoveFirst()
                With ImportaParziale
                    .ProgressBar1.Value = MyIncSP
                End With
            End If


            ' The State test keeps the loop from touching rrcd0 when its Open failed and the error
            ' handler resumed past it.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " PrevisionaleAnno"
                Ssql = Ssql & vbCrLf & " where "
                ' The target row is found by the five fields idconto, idproposta,
                ' idsedecompetenza, IdRisorsa and anno. Values are placed into the SQL text
                ' unquoted.
                Ssql = Ssql & vbCrLf & " Idconto = " & rrcd0.Fields("idconto").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " IdProposta = " & rrcd0.Fields("idproposta").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idsedecompetenza = " & rrcd0.Fields("IdSedeCompetenza").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " IdRisorsa = " & rrcd0.Fields("IdRisorsa").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value
                ' Opened with a keyset cursor and pessimistic locking so the found row can be
                ' edited in place.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' Upsert: when no row has this key, a new one is added. Otherwise the first
                ' matching row is overwritten. Target rows missing from the source are left as
                ' they are on this path.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Every copied column is assigned, including the key fields, so a new row gets its
                ' key from the source row.
                rrcd1.Fields("idproposta").Value = rrcd0.Fields("idproposta").Value
                rrcd1.Fields("DescrizioneAttività").Value = rrcd0.Fields("DescrizioneAttività").Value

                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value

                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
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
                rrcd1.Fields("IdRisorsa").Value = rrcd0.Fields("IdRisorsa").Value
                rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd1.Fields("IdContoRec").Value = rrcd0.Fields("IdContoRec").Value
                rrcd1.Fields("SpeseP").Value = rrcd0.Fields("SpeseP").Value
                rrcd1.Fields("Spese1").Value = rrcd0.Fields("Spese1").Value
                rrcd1.Fields("Spese2").Value = rrcd0.Fields("Spese2").Value
                rrcd1.Fields("Spese3").Value = rrcd0.Fields("Spese3").Value
                rrcd1.Fields("Spese4").Value = rrcd0.Fields("Spese4").Value
                rrcd1.Fields("Spese5").Value = rrcd0.Fields("Spese5").Value
                rrcd1.Fields("Spese6").Value = rrcd0.Fields("Spese6").Value
                rrcd1.Fields("Spese7").Value = rrcd0.Fields("Spese7").Value
                rrcd1.Fields("Spese8").Value = rrcd0.Fields("Spese8").Value
                rrcd1.Fields("Spese9").Value = rrcd0.Fields("Spese9").Value
                rrcd1.Fields("Spese10").Value = rrcd0.Fields("Spese10").Value
                rrcd1.Fields("Spese11").Value = rrcd0.Fields("Spese11").Value
                rrcd1.Fields("Spese12").Value = rrcd0.Fields("Spese12").Value
                rrcd1.Fields("SpeseD").Value = rrcd0.Fields("SpeseD").Value

                ' If Update fails, the handler resumes here. CancelUpdate then drops the pending
                ' edit or new row so that Close and the next record can go on.
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                ' Wraps the bar instead of exceeding Maximum. With Maximum 100 and a step of 25, a
                ' fifth record would reach 125, so the position restarts at 0 and becomes 25.
                If MyIncSP + MySecondProgressBar > ImportaParziale.ProgressBar1.Maximum Then
                    MyIncSP = 0
                End If
                MyIncSP = MyIncSP + MySecondProgressBar
                With ImportaParziale
                    .ProgressBar1.Value = MyIncSP
                End With

                rrcd0.MoveNext()
            Loop
            ' Both the recordset and CnS are closed here, so the next import sub can open them
            ' again.
            rrcd0.Close()
            CnS.Close()

        End If

        ' Reached on both paths and also after handled errors, with a message naming DbOut and the
        ' proposal id.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " PianFin - progetti e anno " & C_Progetto, "")


        Exit Sub
' Handler target for every statement in the sub. Resume Next continues after the failing line, so
' the sub still reaches AggiornaSynchro.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Same flow as Import_PrevisionaleAnno, for PrevisionaleDebiti, with the same proposal, site
    ''' and year rules. The column set is smaller, with no IdContoRec and no Spese columns.
    ''' </summary>
    Sub Import_PrevisionaleDebiti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Progetto As Double _
      , ByRef C_Sede As Double, ByRef C_Anno As Short)
        On Error GoTo errori
        Err.Clear()

        Dim MySecondProgressBar As Double
        Dim MyIncSP As Double

        ' The check comes before any SQL is built, so proposal 10000001 without a usable C_Sede
        ' leaves both databases untouched.
        If C_Progetto = 10000001 And IsNothing.IsNt(C_Sede) = True Then Exit Sub
        Ssql = ""
        ' The batch starts with a line break because Ssql is built up from an empty string. The
        ' Delete still precedes the Insert in the same text.
        Ssql = Ssql & vbCrLf & "Delete from [" & DbOut & "].[dbo].[PrevisionaleDebiti] "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProposta = " & C_Progetto

        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        If IsNothing.IsNt(C_Anno) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & C_Anno
        End If


        ' The Insert list and the Select list below must keep IdRisorsa and idsedecompetenza in
        ' the same last positions, because the columns are matched by position.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PrevisionaleDebiti] ("
        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & " ,ANNO"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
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
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "


        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & " ,ANNO"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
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

        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        ' This Where clause mirrors the Delete filter, so the deleted and re-inserted row sets
        ' coincide.
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PrevisionaleDebiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProposta = " & C_Progetto
        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If
        If IsNothing.IsNt(C_Anno) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & C_Anno
        End If

        ' The batch is executed by CreaEseguiSpImport. The row-by-row path below runs only if
        ' ExpTabelle1_14.errorImp is then True.
        CreaEseguiSpImport(Ssql)


        ' Row-by-row copy: rrcd0 reads through CnS (StringaSynchro), and rrcd1 writes through cn.
        ' Unprefixed table names resolve against each connection's default database.
        If ExpTabelle1_14.errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from PrevisionaleDebiti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdProposta = " & C_Progetto
            If C_Progetto = 10000001 Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idsedecompetenza = " & C_Sede
            End If

            If IsNothing.IsNt(C_Anno) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & C_Anno
            End If

            ' Keyset cursor so MoveLast, RecordCount and MoveFirst below work over the whole
            ' result.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If rrcd0.EOF = False Then
                With ImportaParziale
                    .Comunica.Text = "PrevisionaleDebiti"
                    .Refresh()
                    .ProgressBar1.Visible = True
                    rrcd0.MoveLast()
                End With

                ' The step is Maximum divided by the row count. For example, Maximum 100 and 5
                ' rows give 20 per record.
                MySecondProgressBar = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)

                MyIncSP = 0
                rrcd0.MoveFirst()
                With ImportaParziale
                    .ProgressBar1.Value = MyIncSP
                End With
            End If


            ' The loop runs only while rrcd0 is open and not at EOF, which also covers an Open
            ' that failed and was resumed past.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " PrevisionaleDebiti"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " Idconto = " & rrcd0.Fields("idconto").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " IdProposta = " & rrcd0.Fields("idproposta").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idsedecompetenza = " & rrcd0.Fields("IdSedeCompetenza").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " IdRisorsa = " & rrcd0.Fields("IdRisorsa").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value
                ' The target row is looked up by conto, proposal, site, resource and year. One row
                ' per key is expected to be updated.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' When the key is missing, a new row is appended. Otherwise the first matching row
                ' is overwritten field by field.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("idproposta").Value = rrcd0.Fields("idproposta").Value
                rrcd1.Fields("DescrizioneAttività").Value = rrcd0.Fields("DescrizioneAttività").Value

                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value

                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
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
                rrcd1.Fields("IdRisorsa").Value = rrcd0.Fields("IdRisorsa").Value
                rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value


                ' If Update raised an error, the edit is still pending. It is cancelled before
                ' Close so the next record starts clean.
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()


                ' Keeps the bar value within Maximum by restarting at 0 when the next step would
                ' pass it.
                If MyIncSP + MySecondProgressBar > ImportaParziale.ProgressBar1.Maximum Then
                    MyIncSP = 0
                End If
                MyIncSP = MyIncSP + MySecondProgressBar
                With ImportaParziale
                    .ProgressBar1.Value = MyIncSP
                End With

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Called even when errors were shown along the way, with a message naming DbOut and the
        ' proposal.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " PianFin  - Debiti " & C_Progetto, "")


        Exit Sub
' Shows the error text and resumes at the following statement, so the copy continues with the next
' field or row.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
