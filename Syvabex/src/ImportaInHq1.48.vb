' Copies the ProgettiTitoli and ProgettiTransfers tables from a source database into a target
' database, both addressed by three-part [db].[dbo].[table] names. Each method first builds one
' set-based SQL batch in the shared Ssql string and passes it to CreaEseguiSpImport. Under certain
' conditions it then reads rows through CnS, opened on StringaSynchro, and writes them one by one
' through cn using the shared recordsets rrcd0 and rrcd1, while advancing the ImportaParziale
' progress bar. Each method ends by recording the run with AggiornaSynchro, keyed by IdSource.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Adds ProgettiTitoli rows to DbOut in two steps: a bulk insert of the ids it lacks, then, for
    ''' some sites, a row-by-row pass that adds missing ids and overwrites the ones already present.
    ''' </summary>
    Public Sub Import_ProgettiTitoli(ByRef DbOut As String, ByRef DbSource As String)
        Dim quanti As Double
        Dim passo As Double
        ' Any error shows its message, calls ChiudiRecordsetImportHq1 and leaves the sub, so
        ' AggiornaSynchro is skipped for a failed run.
        On Error GoTo VediErrore
        Err.Clear()
        Ssql = ""
        ' The correlated NOT EXISTS on id inserts only source rows whose id is absent from the
        ' target. Target rows that already have that id keep their current values in this step.
        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & DbOut & "].[dbo].[ProgettiTitoli]" & " ("
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,idfinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,NomePc"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,idfinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,NomePc"
        Ssql = Ssql & vbCrLf & " from " & "[" & DbSource & "].[dbo].[ProgettiTitoli]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from " & "[" & DbOut & "].[dbo].[ProgettiTitoli]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id = " & "[" & DbSource & "].[dbo].[ProgettiTitoli].id"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        ' The row pass is skipped when Id_SedeGlobale is 1. It is also skipped when
        ' F_Coordinamento is true for that site and the site equals Id_sede. For example, with
        ' Id_SedeGlobale = 5, F_Coordinamento(5) true and Id_sede = 5, nothing below runs; with
        ' Id_sede = 7 it does run.
        If (Identificasede.Id_SedeGlobale <> 1) And Not (F_Coordinamento(Identificasede.Id_SedeGlobale) And Identificasede.Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from ProgettiTitoli"

            ' A keyset cursor is used so that RecordCount is meaningful after MoveLast, which the
            ' step size below depends on.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiTitoli"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' The step is the bar's Maximum split evenly over the rows. With Maximum 100 and
                ' 40 rows, each row adds 2.5. The EOF check above keeps RecordCount from being
                ' zero here.
                passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                quanti = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = quanti
            End If
            ' Checking State first stops the loop from touching a closed recordset. An empty
            ' source gives zero iterations.
            Do While rrcd0.State <> ObjectStateEnum.adStateClosed AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProgettiTitoli"
                Ssql = Ssql & vbCrLf & " where "
                ' The id value is concatenated directly into the SQL text, so it must render as a
                ' valid literal for the id column.
                Ssql = Ssql & vbCrLf & " id = " & rrcd0.Fields("id").Value

                ' rrcd1 reads the target through cn. If no row matches, AddNew creates one;
                ' otherwise the matched row is overwritten field by field. Either way the result
                ' is an upsert keyed by id.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("Idfinanziatore").Value = rrcd0.Fields("Idfinanziatore").Value
                rrcd1.Fields("Type").Value = rrcd0.Fields("Type").Value
                rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("NomePc").Value = rrcd0.Fields("NomePc").Value
                rrcd1.Update()
                rrcd1.Close()

                ' Wraps the bar back to zero rather than pushing Value past Maximum. For example,
                ' with Maximum 100 and a step of 30, the bar shows 30, 60, 90, then resets and
                ' shows 30.
                If quanti + passo > ImportaParziale.ProgressBar1.Maximum Then
                    quanti = 0
                End If
                quanti = quanti + passo
                ImportaParziale.ProgressBar1.Value = quanti
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Reached whether or not the row pass ran, as long as no error occurred.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Titoli", "")

        Exit Sub
VediErrore:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub


    ''' <summary>
    ''' Replaces one project's ProgettiTransfers rows in DbOut with those from DbSource. The scope
    ''' is narrowed by the sending site when the project is 10000001, and by the year when C_Anno is
    ''' given.
    ''' </summary>
    Public Sub Import_ProgettiTransfers(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Anno As Short)
        Dim quanti As Double
        Dim passo As Double
        On Error GoTo VediErrore
        Err.Clear()
        Ssql = ""
        ' For project 10000001 with IsNt(C_Sede) true, the sub leaves immediately: nothing is
        ' deleted, copied or logged.
        If C_Progetto = 10000001 And IsNt(C_Sede) Then
            Exit Sub
        Else
            ' The DELETE and the INSERT go into one batch with identical WHERE filters, so exactly
            ' the rows removed from the target are the ones re-copied from the source.
            Ssql = Ssql & vbCrLf & "Delete from " & "[" & DbOut & "].[dbo].[ProgettiTransfers] "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdProgetto = " & C_Progetto
            If C_Progetto = 10000001 Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede
                Ssql = Ssql & vbCrLf & " )"
            End If
            ' The year filter is appended only when IsNt(C_Anno) is False; otherwise every year of
            ' the project (and site) is affected.
            If IsNt(C_Anno) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & C_Anno
            End If
            Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & DbOut & "].[dbo].[ProgettiTransfers]" & " ("
            Ssql = Ssql & vbCrLf & "IdValuta"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IdSedeInvio"
            Ssql = Ssql & vbCrLf & " ,IdSedeDestino"
            Ssql = Ssql & vbCrLf & " ,Descrizione"
            Ssql = Ssql & vbCrLf & " ,dataInizio"
            Ssql = Ssql & vbCrLf & " ,Importo"
            Ssql = Ssql & vbCrLf & " ,ImportoEuro"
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
            Ssql = Ssql & vbCrLf & "IdValuta"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IdSedeInvio"
            Ssql = Ssql & vbCrLf & " ,IdSedeDestino"
            Ssql = Ssql & vbCrLf & " ,Descrizione"
            Ssql = Ssql & vbCrLf & " ,dataInizio"
            Ssql = Ssql & vbCrLf & " ,Importo"
            Ssql = Ssql & vbCrLf & " ,ImportoEuro"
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
            ' This source filter must stay in step with the DELETE filter above. If they differ,
            ' rows would be lost or duplicated.
            Ssql = Ssql & vbCrLf & " from " & "[" & DbSource & "].[dbo].[ProgettiTransfers]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdProgetto = " & C_Progetto
            If C_Progetto = 10000001 Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede
                Ssql = Ssql & vbCrLf & " )"
            End If
            If IsNt(C_Anno) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & C_Anno
            End If

            CreaEseguiSpImport(Ssql)

            ' The row-by-row fallback runs only when errorImp is True after the batch call.
            If errorImp = True Then
                CnS.Open(StringaSynchro)
                Ssql = "select * from ProgettiTransfers"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdProgetto = " & C_Progetto
                If C_Progetto = 10000001 Then
                    Ssql = Ssql & vbCrLf & " and "
                    Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede
                    Ssql = Ssql & vbCrLf & " )"
                End If
                If IsNt(C_Anno) = False Then
                    Ssql = Ssql & vbCrLf & " and "
                    Ssql = Ssql & vbCrLf & " anno = " & C_Anno
                End If
                ' Applies the same project, site and year filter to the source read through CnS,
                ' so the fallback covers the same rows as the batch.
                rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    ImportaParziale.Comunica.Text = "ProgettiTransfers"
                    ImportaParziale.Refresh()

                    ImportaParziale.ProgressBar1.Visible = True
                    rrcd0.MoveLast()
                    ' Uses the same step calculation as in Import_ProgettiTitoli. For example, 4
                    ' rows with Maximum 100 give a step of 25.
                    passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                    quanti = 0
                    rrcd0.MoveFirst()
                    ImportaParziale.ProgressBar1.Value = quanti
                End If
                Do While rrcd0.State <> ObjectStateEnum.adStateClosed AndAlso Not rrcd0.EOF
                    Ssql = "select * from "
                    Ssql = Ssql & vbCrLf & " ProgettiTransfers"
                    Ssql = Ssql & vbCrLf & " where "
                    ' Target rows are matched on four columns: IdSedeInvio, IdProgetto,
                    ' IdSedeDestino and Anno. If several target rows share these values, only the
                    ' current one, the first returned, is overwritten.
                    Ssql = Ssql & vbCrLf & " IdSedeInvio = " & rrcd0.Fields("idsedeinvio").Value
                    Ssql = Ssql & vbCrLf & " and "
                    Ssql = Ssql & vbCrLf & " IdProgetto = " & rrcd0.Fields("idprogetto").Value
                    Ssql = Ssql & vbCrLf & " and "
                    Ssql = Ssql & vbCrLf & " IdSedeDestino = " & rrcd0.Fields("IdSedeDestino").Value
                    Ssql = Ssql & vbCrLf & " and "
                    Ssql = Ssql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value


                    ' When no target row matches, AddNew inserts one; otherwise the existing row's
                    ' columns are all replaced with the source values.
                    rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF Then
                        rrcd1.AddNew()
                    End If
                    rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                    rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                    rrcd1.Fields("idsedeinvio").Value = rrcd0.Fields("idsedeinvio").Value
                    rrcd1.Fields("IdSedeDestino").Value = rrcd0.Fields("IdSedeDestino").Value
                    rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                    rrcd1.Fields("DataInizio").Value = rrcd0.Fields("DataInizio").Value
                    rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                    rrcd1.Fields("ImportoEuro").Value = rrcd0.Fields("ImportoEuro").Value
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
                    ' Wraps the progress value to zero before it would exceed Maximum, as in the
                    ' other method.
                    If quanti + passo > ImportaParziale.ProgressBar1.Maximum Then
                        quanti = 0
                    End If
                    quanti = quanti + passo
                    ImportaParziale.ProgressBar1.Value = quanti
                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                CnS.Close()

            End If

        End If
        ' With Resume Next in the handler, this line is still reached after an error earlier in
        ' the sub.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " PianFin - Trasferimenti Fondi ", "")


        Exit Sub
' Unlike Import_ProgettiTitoli, this handler shows the message and then resumes at the statement
' after the one that failed. The row loop, the closes and AggiornaSynchro therefore keep running
' after an error.
VediErrore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
