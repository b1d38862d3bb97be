' Copies project recovery detail rows and project dependency rows from a source database into the
' output database, then mirrors the synchronisation store row by row into the connection held in
' cn. Each sub first builds one set-based SQL batch, with the database names spliced into
' bracketed identifiers, and hands it to CreaEseguiSpImport. It then opens the source behind
' Variabili.StringaSynchro on CnS and upserts every row through rrcd1 while advancing the
' ImportaParziale progress bar. Ssql, cn, CnS, rrcd0 and rrcd1 are shared state, so each recordset
' and CnS is closed before the sub ends to leave them reopenable. Errors show a message box and
' resume at the following statement.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Refreshes one account's recovery details: it deletes the output rows for C_ContoOng, for
    ''' Anno when given, and for C_Sede, inserts missing source rows, then overwrites or adds each
    ''' synchronisation row in cn. When IsNt reports true for C_ContoOng, nothing runs.
    ''' </summary>
    Public Sub Import_ProgettiDettaglioRecuperi(ByRef DbOut As String, ByRef DbSource As String, ByRef C_ContoOng As Double, ByRef C_Sede As Double, ByRef Anno As Integer)


        Dim indice As Double
        Dim IncProgress As Double
        Dim DsrSource As String

        On Error GoTo errore


        Err.Clear()

        ' Ssql starts empty and every piece is prefixed with vbCrLf, so the DELETE and the INSERT
        ' end up in one batch that is executed together.
        Ssql = ""

        If IsNt(C_ContoOng) = True Then
            Exit Sub
        End If

        Ssql = Ssql & vbCrLf & "Delete from [" & DbOut & "].[dbo].[ProgettiDettaglioRecuperi] "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdContoOng = " & C_ContoOng


        ' Anno is added to the filter only when IsNt reports false for it; otherwise the delete
        ' covers every year for the account and site.
        If IsNt(Anno) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & Anno
        End If


        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdSede = " & C_Sede

        ' The INSERT is not filtered by account. It copies every source row that has no output row
        ' with the same IdContoOng, anno, IdSede and IdContoProgetto, so rows removed by the
        ' DELETE above come back along with any other absent ones.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProgettiDettaglioRecuperi] ("

        Ssql = Ssql & vbCrLf & "IdValutaOrigine"

        Ssql = Ssql & vbCrLf & " ,IdValuta"

        Ssql = Ssql & vbCrLf & " ,IdContoOng"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,IdContoProgetto"

        Ssql = Ssql & vbCrLf & " ,idContatto"

        Ssql = Ssql & vbCrLf & " ,IdSede"

        Ssql = Ssql & vbCrLf & " ,Descrizione"

        Ssql = Ssql & vbCrLf & " ,dataInizio"

        Ssql = Ssql & vbCrLf & " ,dataFine"

        Ssql = Ssql & vbCrLf & " ,ValMensile"

        Ssql = Ssql & vbCrLf & " ,EuroMensile"

        Ssql = Ssql & vbCrLf & " ,Valore"
        Ssql = Ssql & vbCrLf & " ,Euro"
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
        Ssql = Ssql & vbCrLf & " ,TotaleOng"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValutaOrigine"

        Ssql = Ssql & vbCrLf & " ,IdValuta"

        Ssql = Ssql & vbCrLf & " ,IdContoOng"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"

        Ssql = Ssql & vbCrLf & " ,IdContoProgetto"

        Ssql = Ssql & vbCrLf & " ,idContatto"

        Ssql = Ssql & vbCrLf & " ,IdSede"

        Ssql = Ssql & vbCrLf & " ,Descrizione"

        Ssql = Ssql & vbCrLf & " ,dataInizio"

        Ssql = Ssql & vbCrLf & " ,dataFine"

        Ssql = Ssql & vbCrLf & " ,ValMensile"

        Ssql = Ssql & vbCrLf & " ,EuroMensile"

        Ssql = Ssql & vbCrLf & " ,Valore"
        Ssql = Ssql & vbCrLf & " ,Euro"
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
        Ssql = Ssql & vbCrLf & " ,TotaleOng"
        Ssql = Ssql & vbCrLf & " ,Tasso"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdContoOng  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiDettaglioRecuperi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdContoOng = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].IdContoOng"

        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " anno = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].anno"

        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].IdSede"

        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdContoProgetto = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].IdContoProgetto"

        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)


        DsrSource = Variabili.StringaSynchro
        CnS = New ADODB.Connection
        ' When ExpTabelle1_14.errorImp is set, the row-by-row pass is skipped entirely. CnS gets a
        ' fresh Connection here, and Import_ProgettiDipendenze opens CnS without creating one.
        If ExpTabelle1_14.errorImp = True Then Exit Sub Else CnS.Open(DsrSource)

        Ssql = "select * from ProgettiDettaglioRecuperi"

        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then

            ImportaParziale.Comunica.Text = "ProgettiDettaglioRecuperi"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True
            ' RecordCount is read after MoveLast so the keyset cursor has reached the end. The
            ' step is Maximum divided by that count: for example, a Maximum of 100 with 400 rows
            ' gives 0.25 per row. MoveFirst then returns to the start.
            rrcd0.MoveLast()

            IncProgress = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            indice = 0

            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = indice
        End If

        ' The State test keeps the loop from touching rrcd0 when its Open failed and Resume Next
        ' carried on past it.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False


            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " ProgettiDettaglioRecuperi"
            Ssql = Ssql & vbCrLf & " where "
            ' The lookup key is idprogetto, anno, IdContoOng and IdContoProgetto, plus idContatto
            ' only when it has a value. This is not the key used by the NOT EXISTS test above,
            ' which uses IdSede instead of idprogetto.
            Ssql = Ssql & vbCrLf & " idprogetto = " & rrcd0!idprogetto
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & rrcd0!Anno
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " IdContoOng = " & rrcd0!IdContoOng

            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " IdContoProgetto = " & rrcd0!IdContoProgetto

            If IsNt(rrcd0!idContatto) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idContatto = " & rrcd0!idContatto
            End If

            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


            ' With no match a new row is added; otherwise the first matching row is overwritten.
            ' Every column below is copied in both cases.
            If rrcd1.EOF Then
                rrcd1.AddNew()

            End If


            rrcd1!IdValutaOrigine = rrcd0!IdValutaOrigine
            rrcd1!IdValuta = rrcd0!IdValuta
            rrcd1!IdContoOng = rrcd0!IdContoOng
            rrcd1!idprogetto = rrcd0!idprogetto
            rrcd1!IdContoProgetto = rrcd0!IdContoProgetto
            rrcd1!idContatto = rrcd0!idContatto
            rrcd1!idsede = rrcd0!idsede
            rrcd1!descrizione = rrcd0!descrizione
            rrcd1!DataInizio = rrcd0!DataInizio
            rrcd1!DataFine = rrcd0!DataFine
            rrcd1!ValMensile = rrcd0!ValMensile
            rrcd1!EuroMensile = rrcd0!EuroMensile
            rrcd1!valore = rrcd0!valore
            rrcd1!Euro = rrcd0!Euro
            rrcd1!Anno = rrcd0!Anno
            rrcd1!Precedente = rrcd0!Precedente
            rrcd1!Mese1 = rrcd0!Mese1
            rrcd1!Mese2 = rrcd0!Mese2
            rrcd1!Mese3 = rrcd0!Mese3
            rrcd1!Mese4 = rrcd0!Mese4
            rrcd1!Mese5 = rrcd0!Mese5
            rrcd1!Mese6 = rrcd0!Mese6
            rrcd1!Mese7 = rrcd0!Mese7
            rrcd1!Mese8 = rrcd0!Mese8
            rrcd1!Mese9 = rrcd0!Mese9
            rrcd1!Mese10 = rrcd0!Mese10
            rrcd1!Mese11 = rrcd0!Mese11
            rrcd1!Mese12 = rrcd0!Mese12
            rrcd1!Successivo = rrcd0!Successivo
            rrcd1!TotaleOng = rrcd0!TotaleOng
            rrcd1!Tasso = rrcd0!Tasso
            rrcd1.Update()
            ' rrcd1 is reopened for the next source row, so it must be closed here, or the next
            ' Open fails because the recordset is still open.
            rrcd1.Close()

            ' Starts the bar over when the next step would pass Maximum, so the Value assignment
            ' below stays within the bar's range.
            If indice + IncProgress > ImportaParziale.ProgressBar1.Maximum Then


                indice = 0
            End If

            indice = indice + IncProgress

            ImportaParziale.ProgressBar1.Value = indice

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        Exit Sub

' Resume Next continues at the statement after the failing one, so a failed field or row shows a
' message and the loop carries on with the rest.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Adds source dependency rows whose Id is absent from the output and removes rows whose
    ''' project no longer exists. For qualifying sites it also mirrors the synchronisation store
    ''' into cn by Id. The AggiornaSynchro log entry is written in every case.
    ''' </summary>
    Public Sub Import_ProgettiDipendenze(ByRef DbOut As String, ByRef DbSource As String)


        Dim indice As Double
        Dim IncProgress As Double
        Dim DsrSource As String

        On Error GoTo errore

        Err.Clear()

        Ssql = ""

        ' Only Id is matched, so an existing output row keeps its IDSede even when the source row
        ' differs.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProgettiDipendenze] ("
        Ssql = Ssql & vbCrLf & "Id"

        Ssql = Ssql & vbCrLf & " ,IDSede"

        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"

        Ssql = Ssql & vbCrLf & " ,IDSede"


        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ProgettiDipendenze]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Id  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiDipendenze]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Id = [" & DbSource & "].[dbo].[ProgettiDipendenze].Id"

        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        ' This DELETE names no database and runs on cn. It drops every ProgettiDipendenze row
        ' whose Id has no row in progetti.
        Ssql = "DELETE FROM ProgettiDipendenze "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Id  "
        Ssql = Ssql & vbCrLf & " from progetti "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Id = ProgettiDipendenze.Id"

        Ssql = Ssql & vbCrLf & ")"
        cn.Execute(Ssql)


        ' ora si deve importare in hq


        If Identificasede.Id_SedeGlobale <> 1 And Identificasede.Id_SedeGlobale = F_Coordinamento(Identificasede.Id_SedeGlobale) And Identificasede.Id_SedeGlobale <> VariabiliComuni.Id_sede Then


            ' The row-by-row copy runs only when the global site id is not 1, equals its own
            ' F_Coordinamento result, and differs from VariabiliComuni.Id_sede. Otherwise the sub
            ' goes straight to logging.
            DsrSource = Variabili.StringaSynchro
            ' CnS is opened without a New, so a closed Connection object must already be assigned
            ' to it, as Import_ProgettiDettaglioRecuperi leaves it.
            CnS.Open(DsrSource)

            Ssql = "select * from ProgettiDipendenze"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then

                ImportaParziale.Comunica.Text = "ProgettiDipendenze"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()

                IncProgress = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                indice = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = indice
            End If

            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False


                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProgettiDipendenze"
                Ssql = Ssql & vbCrLf & " where "
                ' Id alone identifies the target row. The row is added when absent; otherwise its
                ' Id and idsede are overwritten.
                Ssql = Ssql & vbCrLf & " Id = " & rrcd0!Id

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                If rrcd1.EOF Then
                    rrcd1.AddNew()

                End If


                rrcd1!Id = rrcd0!Id
                rrcd1!idsede = rrcd0!idsede


                rrcd1.Update()
                ' If Update failed and Resume Next moved on, the record would still be in edit
                ' mode. Cancelling the pending edit lets Close succeed and lets the next Open
                ' reuse rrcd1.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                If indice + IncProgress > ImportaParziale.ProgressBar1.Maximum Then


                    indice = 0
                End If

                indice = indice + IncProgress

                ImportaParziale.ProgressBar1.Value = indice

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If

        ' Runs whether or not the conditional copy took place, and records the import against
        ' IdSource.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Elenco sedi di pertinenza", "")


        Exit Sub

' As in the first sub, errors are reported and execution resumes at the next statement, so the log
' call above still runs after failures.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
