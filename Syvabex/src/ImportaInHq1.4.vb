' Copies purchase records from a source database into a target database, one local branch at a
' time. Import_Acquisti first reads from the synchro connection which branches have purchases,
' storing them in the shared arrInd and NumInd. For each branch it may delete the target's
' purchases in a date window, together with payments left without a purchase, all in one batch. It
' then bulk-inserts the purchases the target lacks, may upsert each synchro row through cn, and
' logs the branch with AggiornaSynchro. CnS, rrcd0 and rrcd1 are shared and reopened repeatedly,
' so each must be closed before its next Open.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Environment
Partial Module ImportaInHq1


    ''' <summary>
    ''' DbOut and DbSource are database names placed inside [name].[dbo] references. The flags give
    ''' three modes: the global branch 1 with Sostituisci does delete and insert; the global branch
    ''' 1 without Sostituisci does insert and row upsert; any other global branch always runs all
    ''' three steps.
    ''' </summary>
    Public Sub Import_Acquisti(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errore_locale
        Err.Clear()
        Dim fMo As Double
        Dim TT1 As Double
        ' NumInd and arrInd are module-level, so they are reset here and any values from an
        ' earlier import are dropped.
        NumInd = 0
        ReDim arrInd(0)
        CnS.Open(StringaSynchro)
        Ssql = "select idsedelocale from Acquisti "
        Ssql = Ssql & vbCrLf & " where "
        ' Only branches with purchases dated after F_DataBilancio are listed. The global branch 1
        ' further narrows this to Id_sede, the branch of the restored database.
        Ssql = Ssql & vbCrLf & "  dataTransazione  > " & StringaData(F_DataBilancio)
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " and idsedelocale  = " & Id_sede
        Else
        End If
        Ssql = Ssql & vbCrLf & " group by idsedelocale "
        With rrcd0
            .Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            NumInd = 0
            ' When no branch qualifies, arrInd(0) falls back to Id_sede. This means the loop below
            ' always runs at least once.
            If Not .EOF Then
                arrInd(0) = .Fields!idsedelocale.Value
            Else
                arrInd(0) = Id_sede
            End If
            ' The first row is already stored in arrInd(0), so it is skipped before the loop
            ' appends the rest at index 1, 2 and so on.
            If Not .EOF Then
                .MoveNext()
            End If
            Do While Not .EOF
                NumInd = NumInd + 1
                ReDim Preserve arrInd(NumInd)
                arrInd(NumInd) = .Fields!idsedelocale.Value
                .MoveNext()
            Loop
            .Close()
            CnS.Close()
        End With
        ' PS runs from 0 to NumInd inclusive. For example, three branches found give NumInd = 2
        ' and three passes.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            Dim LaDataSede As Date = LaDataDefSedeSynchro(C_Sede)
            ' The delete only runs when the target range will be rebuilt. In the non-replacing
            ' global mode, existing rows are instead overwritten by the upsert below.
            If Sostituisci Or Not Id_SedeGlobale = 1 Then
                Ssql = "delete from [" & DbOut & "].[dbo].[acquisti]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and "
                ' The same date-window choice appears in the delete, the insert and the upsert,
                ' and the three must stay identical. Otherwise rows are deleted without being
                ' reinserted, or the reverse. Outside the global branch 1, branch 1 uses
                ' F_DataBilancio; every other branch uses LaDataSede, except as noted below.
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(LaDataSede)
                Else
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                    Else
                        Dim SedeC As Double
                        SedeC = F_Coordinamento(Id_SedeGlobale)
                        ' Without Option Strict, And is bitwise here on SedeC and the Boolean
                        ' comparison. The window F_DataEsercizio..LaDataSede therefore applies
                        ' when SedeC is nonzero and the branch being imported is the global branch
                        ' itself.
                        If SedeC And C_Sede = Id_SedeGlobale Then
                            Ssql = Ssql & vbCrLf & " dataTransazione  between " & StringaData(F_DataEsercizio)
                            Ssql = Ssql & vbCrLf & " and " & StringaData(LaDataSede)
                        Else
                            Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(LaDataSede)
                        End If
                    End If
                End If

                ' This second statement runs in the same batch after the purchase delete. It
                ' removes every payment of this branch whose IdAcquisto no longer exists in the
                ' target Acquisti, including payments orphaned by the delete just above.
                Ssql = Ssql & vbCrLf & " delete from [" & DbOut & "].[dbo].[AcquistiPagamenti]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idacquisto"
                Ssql = Ssql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[acquisti] AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idacquisto = [" & DbOut & "].[dbo].[AcquistiPagamenti].idacquisto) "
                Ssql = Ssql & vbCrLf & "  )"

                CreaEseguiSpImport(Ssql)
            End If

            ' The insert is built from scratch. Its column list and SELECT list must stay in the
            ' same order, since values are matched by position.
            Ssql = ""
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Acquisti] ("

            Ssql = Ssql & vbCrLf & "IdAcquisto"
            Ssql = Ssql & vbCrLf & " ,IDContatto"
            Ssql = Ssql & vbCrLf & " ,IDConto"
            Ssql = Ssql & vbCrLf & " ,DataTransazione"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,ImportoAcquisto"
            Ssql = Ssql & vbCrLf & " ,Arrotondamento"
            Ssql = Ssql & vbCrLf & " ,Description"
            Ssql = Ssql & vbCrLf & " ,Ref_Nr"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,Vat"
            Ssql = Ssql & vbCrLf & " ,IdContoIva"
            Ssql = Ssql & vbCrLf & " ,Iva"
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " SELECT "
            Ssql = Ssql & vbCrLf & "IdAcquisto"
            Ssql = Ssql & vbCrLf & " ,IDContatto"
            Ssql = Ssql & vbCrLf & " ,IDConto"
            Ssql = Ssql & vbCrLf & " ,DataTransazione"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,ImportoAcquisto"
            Ssql = Ssql & vbCrLf & " ,Arrotondamento"
            Ssql = Ssql & vbCrLf & " ,Description"
            Ssql = Ssql & vbCrLf & " ,Ref_Nr"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,Vat"
            Ssql = Ssql & vbCrLf & " ,IdContoIva"
            Ssql = Ssql & vbCrLf & " ,Iva"

            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[Acquisti]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
            Ssql = Ssql & vbCrLf & " and "
            ' This date is the same one LaDataDefSedeSynchro returned for LaDataSede above. It is
            ' fetched again for the insert and upsert filters.
            Dim LaDataSede1 As Date = LaDataDefSedeSynchro(C_Sede)
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(LaDataSede1)
            Else
                If C_Sede = 1 Then
                    Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                Else
                    Dim SedeC As Double
                    SedeC = F_Coordinamento(Id_SedeGlobale)
                    If SedeC And C_Sede = Id_SedeGlobale Then
                        Ssql = Ssql & vbCrLf & " dataTransazione  between " & StringaData(F_DataEsercizio)
                        Ssql = Ssql & vbCrLf & " and " & StringaData(LaDataSede1)
                    Else
                        Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(LaDataSede1)
                    End If

                End If
            End If

            Ssql = Ssql & vbCrLf & " and "
            ' Purchases whose IdAcquisto already exists in the target are skipped, not updated.
            ' After a delete, the only rows left to skip are those outside the deleted window.
            Ssql = Ssql & vbCrLf & " NOT Exists ( select IdAcquisto  "
            Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Acquisti]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdAcquisto = [" & DbSource & "].[dbo].[Acquisti].IdAcquisto"
            Ssql = Ssql & vbCrLf & ")"
            CreaEseguiSpImport(Ssql)
            ' The row-by-row pass runs only when the target was not cleared. Matching rows are
            ' updated in place and missing ones are added, so running it twice leaves the same
            ' data.
            If Not Sostituisci Or Not Id_SedeGlobale = 1 Then
                CnS.Open(StringaSynchro)
                Ssql = "select * from Acquisti"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and "
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(LaDataSede1)
                Else
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                    Else
                        Dim SedeC As Double
                        SedeC = F_Coordinamento(Id_SedeGlobale)
                        If SedeC And C_Sede = Id_SedeGlobale Then
                            Ssql = Ssql & vbCrLf & " dataTransazione  between " & StringaData(F_DataEsercizio)
                            Ssql = Ssql & vbCrLf & " and " & StringaData(LaDataSede1)
                        Else
                            Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(LaDataSede1)
                        End If

                    End If
                End If

                ' A keyset cursor provides a usable RecordCount and allows MoveLast and MoveFirst,
                ' which the progress computation below depends on.
                rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    ImportaParziale.Comunica.Text = "Acquisti"
                    ImportaParziale.Refresh()
                    ImportaParziale.ProgressBar1.Visible = True
                    rrcd0.MoveLast()
                    ' fMo is the bar step per record. For example, Maximum 100 with 8 records
                    ' gives 12.5, so the bar reaches 100 on the eighth row.
                    fMo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                    TT1 = 0
                    rrcd0.MoveFirst()
                    ImportaParziale.ProgressBar1.Value = TT1
                End If
                Do While Not rrcd0.EOF
                    Ssql = "select * from "
                    Ssql = Ssql & vbCrLf & " Acquisti"
                    Ssql = Ssql & vbCrLf & " where "
                    Ssql = Ssql & vbCrLf & " IdAcquisto = " & rrcd0.Fields!IdAcquisto.Value

                    ' Rows are looked up in the target through cn by IdAcquisto. When none is
                    ' found, AddNew creates one, so every source row ends as exactly one target
                    ' row.
                    rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF Then
                        rrcd1.AddNew()
                    End If
                    ' The field assignments copy the same twenty columns as the bulk insert. A
                    ' column added to one list must be added to the other.
                    rrcd1.Fields!IdAcquisto.Value = rrcd0.Fields!IdAcquisto.Value
                    rrcd1.Fields!idContatto.Value = rrcd0.Fields!idContatto.Value
                    rrcd1.Fields!idconto.Value = rrcd0.Fields!idconto.Value
                    rrcd1.Fields!dataTransazione.Value = rrcd0.Fields!dataTransazione.Value
                    rrcd1.Fields!DataReport.Value = rrcd0.Fields!DataReport.Value
                    rrcd1.Fields!NumeroTransazione.Value = rrcd0.Fields!NumeroTransazione.Value
                    rrcd1.Fields!idsede.Value = rrcd0.Fields!idsede.Value
                    rrcd1.Fields!IdValuta.Value = rrcd0.Fields!IdValuta.Value
                    rrcd1.Fields!ComodoAutoNumberSede.Value = rrcd0.Fields!ComodoAutoNumberSede.Value
                    rrcd1.Fields!idsedelocale.Value = rrcd0.Fields!idsedelocale.Value
                    rrcd1.Fields!idprogetto.Value = rrcd0.Fields!idprogetto.Value
                    rrcd1.Fields!ImportoAcquisto.Value = rrcd0.Fields!ImportoAcquisto.Value
                    rrcd1.Fields!Arrotondamento.Value = rrcd0.Fields!Arrotondamento.Value
                    rrcd1.Fields!Description.Value = rrcd0.Fields!Description.Value
                    rrcd1.Fields!Ref_Nr.Value = rrcd0.Fields!Ref_Nr.Value
                    rrcd1.Fields!IdSedeAmm.Value = rrcd0.Fields!IdSedeAmm.Value
                    rrcd1.Fields!IdProgettoAdmin.Value = rrcd0.Fields!IdProgettoAdmin.Value
                    rrcd1.Fields!Vat.Value = rrcd0.Fields!Vat.Value
                    rrcd1.Fields!IdContoIva.Value = rrcd0.Fields!IdContoIva.Value
                    rrcd1.Fields!Iva.Value = rrcd0.Fields!Iva.Value

                    rrcd1.Update()
                    rrcd1.Close()
                    ' If rounding would push the next value past Maximum, the bar restarts from
                    ' zero. Setting ProgressBar.Value above Maximum raises an exception, which
                    ' would jump to errore_locale.
                    If TT1 + fMo > ImportaParziale.ProgressBar1.Maximum Then
                        TT1 = 0
                    End If
                    TT1 = TT1 + fMo
                    ImportaParziale.ProgressBar1.Value = TT1

                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                CnS.Close()
            End If

            ' One log entry is written per branch after its steps finish. For example, branch 3 is
            ' logged as "Import in <DbOut> Acquisti - Sede 3".
            AggiornaSynchro(IdSource, "Import in " & DbOut & " Acquisti - Sede " & C_Sede, "")
        Next

        Exit Sub
' Because On Error GoTo is active for the whole method, a failure in any branch jumps here.
' Branches after the failing one are never processed.
errore_locale:
        MsgBox(Err.Description)

        ' Every error shows a message and stops the import. Open recordsets and the connection are
        ' closed, and no log entry is written for the branch that failed.
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

End Module
