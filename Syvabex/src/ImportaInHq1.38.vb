' Copies rows of PercipientiTesta from the source database into the output database, one local
' branch (idsedelocale) at a time. Import_PercipientiTesta returns at once for global site 1.
' Otherwise it opens CnS, reads the distinct branches that have rows dated after the balance date
' into the shared arrInd/NumInd array, and closes CnS. For each branch it runs a set-based
' INSERT…SELECT through CreaEseguiSpImport. When errorImp is set afterwards, it copies that branch
' row by row through rrcd0/rrcd1 instead, updating existing rows and adding missing ones. It logs
' the run with AggiornaSynchro, and every error goes to one handler that shows the message and
' resumes at the next statement.
Partial Module ImportaInHq1
    Public Sub Import_PercipientiTesta(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo Errore
        Err.Clear()

        If Id_SedeGlobale = 1 Then
            Exit Sub
        End If
        ' Incommesso is the progress-bar step per fallback row and IncP is the bar's running
        ' value; both are only used in the row-by-row path.
        Dim Incommesso As Double
        Dim IncP As Double

        On Error GoTo Errore
        Err.Clear()
        ' arrInd and NumInd are shared state and are rebuilt from scratch here, so a previous
        ' call's branch list never leaks into this one.
        NumInd = 0
        ReDim arrInd(0)

        CnS.Open(StringaSynchro)

        Ssql = "select idsedelocale from PercipientiTesta "
        Ssql = Ssql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        Dim N As Double
        ' N is nonzero for a coordinating site, and then the branch list also leaves out the
        ' global site itself.
        N = F_Coordinamento(Id_SedeGlobale)


        ' N is a Double combined with a Boolean, so And works bitwise on whole numbers: True is
        ' -1, and N And -1 is nonzero exactly when N converts to a nonzero integer. The clause is
        ' added only then and only when the global site differs from Id_sede.
        If N And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Each optional clause ends in " and ", so this condition always completes the WHERE.
        ' Branches are listed by DataPercipienti, the same column the rows are copied by.
        Ssql = Ssql & vbCrLf & " DataPercipienti  > " & StringaData(F_DataBilancio)
        ' Grouping returns one row per distinct branch, so each branch is imported once even if it
        ' has many rows.
        Ssql = Ssql & vbCrLf & " group by idsedelocale "
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        NumInd = 0
        ' If no branch qualifies, the site's own Id_sede is stored instead, so the loop below
        ' still runs once.
        If Not rrcd0.EOF Then
            arrInd(NumInd) = rrcd0!idsedelocale.Value
        Else
            arrInd(NumInd) = Id_sede
        End If

        ' The first row is already in arrInd(0), so the cursor moves past it before the loop
        ' appends the rest. For example, branches 3, 5 and 7 give arrInd = {3, 5, 7} and NumInd =
        ' 2.
        If Not rrcd0.EOF Then
            rrcd0.MoveNext()
        End If

        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rrcd0!idsedelocale.Value
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        ' CnS is closed here because the fallback path below reopens it for each branch; opening
        ' an already open connection would fail.
        CnS.Close()

        ' PS and C_Sede are not declared in this method, so C_Sede holds the last branch processed
        ' once the loop ends.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            Ssql = ""

            Ssql = ""
            ' The INSERT and SELECT column lists must stay in the same order and have the same
            ' count, because the values are matched by position, not by name.
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiTesta] ("
            Ssql = Ssql & vbCrLf & "IDContatto"
            Ssql = Ssql & vbCrLf & " ,Debito_Credito"
            Ssql = Ssql & vbCrLf & " ,DataPercipienti"
            Ssql = Ssql & vbCrLf & " ,DataFattura"
            Ssql = Ssql & vbCrLf & " ,NumeroFattura"
            Ssql = Ssql & vbCrLf & " ,DataPagamento"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,InpsDipendente"
            Ssql = Ssql & vbCrLf & " ,InailDipendente"
            Ssql = Ssql & vbCrLf & " ,InpsDatore"
            Ssql = Ssql & vbCrLf & " ,InailDatore"
            Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
            Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
            Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
            Ssql = Ssql & vbCrLf & " ,IrpefLorda"
            Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
            Ssql = Ssql & vbCrLf & " ,Acconti"
            Ssql = Ssql & vbCrLf & " ,IdPercipienti"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
            Ssql = Ssql & vbCrLf & " ,Donazione"
            Ssql = Ssql & vbCrLf & " ,NettoInPercipienti"
            Ssql = Ssql & vbCrLf & " ,IrpefNetta"
            Ssql = Ssql & vbCrLf & " ,AddRegionale"
            Ssql = Ssql & vbCrLf & " ,AddComunale"
            Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
            Ssql = Ssql & vbCrLf & " ,ArrAttuale"
            Ssql = Ssql & vbCrLf & " ,ImportoIva"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,Oneri0"
            Ssql = Ssql & vbCrLf & " ,Oneri1"
            Ssql = Ssql & vbCrLf & " ,Oneri2"
            Ssql = Ssql & vbCrLf & " ,Oneri3"
            Ssql = Ssql & vbCrLf & " ,Oneri4"
            Ssql = Ssql & vbCrLf & " ,OneriOng0"
            Ssql = Ssql & vbCrLf & " ,OneriOng1"
            Ssql = Ssql & vbCrLf & " ,OneriOng2"
            Ssql = Ssql & vbCrLf & " ,OneriOng3"
            Ssql = Ssql & vbCrLf & " ,OneriOng4"

            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " SELECT "
            Ssql = Ssql & vbCrLf & "IDContatto"
            Ssql = Ssql & vbCrLf & " ,Debito_Credito"
            Ssql = Ssql & vbCrLf & " ,DataPercipienti"
            Ssql = Ssql & vbCrLf & " ,DataFattura"
            Ssql = Ssql & vbCrLf & " ,NumeroFattura"
            Ssql = Ssql & vbCrLf & " ,DataPagamento"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,InpsDipendente"
            Ssql = Ssql & vbCrLf & " ,InailDipendente"
            Ssql = Ssql & vbCrLf & " ,InpsDatore"
            Ssql = Ssql & vbCrLf & " ,InailDatore"
            Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
            Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
            Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
            Ssql = Ssql & vbCrLf & " ,IrpefLorda"
            Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
            Ssql = Ssql & vbCrLf & " ,Acconti"
            Ssql = Ssql & vbCrLf & " ,IdPercipienti"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
            Ssql = Ssql & vbCrLf & " ,Donazione"
            Ssql = Ssql & vbCrLf & " ,NettoInPercipienti"
            Ssql = Ssql & vbCrLf & " ,IrpefNetta"
            Ssql = Ssql & vbCrLf & " ,AddRegionale"
            Ssql = Ssql & vbCrLf & " ,AddComunale"
            Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
            Ssql = Ssql & vbCrLf & " ,ArrAttuale"
            Ssql = Ssql & vbCrLf & " ,ImportoIva"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,Oneri0"
            Ssql = Ssql & vbCrLf & " ,Oneri1"
            Ssql = Ssql & vbCrLf & " ,Oneri2"
            Ssql = Ssql & vbCrLf & " ,Oneri3"
            Ssql = Ssql & vbCrLf & " ,Oneri4"
            Ssql = Ssql & vbCrLf & " ,OneriOng0"
            Ssql = Ssql & vbCrLf & " ,OneriOng1"
            Ssql = Ssql & vbCrLf & " ,OneriOng2"
            Ssql = Ssql & vbCrLf & " ,OneriOng3"
            Ssql = Ssql & vbCrLf & " ,OneriOng4"


            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiTesta]"
            Ssql = Ssql & vbCrLf & " where "
            ' Requiring idsedelocale > 1 as well means a branch value of 1 (possible through the
            ' Id_sede fallback) selects no rows at all.
            Ssql = Ssql & vbCrLf & " idsedelocale > " & 1 & " and " & " idsedelocale = " & C_Sede

            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " DataPercipienti  > " & StringaData(F_DataBilancio)

            ' Rows must be newer than both the balance date and this branch's own synchro date, so
            ' the effective cutoff is the later of the two.
            Ssql = Ssql & vbCrLf & " and DataPercipienti > " & StringaData(LaDataDefSedeSynchro(C_Sede))
            Ssql = Ssql & vbCrLf & " and "
            ' NOT EXISTS skips any IdPercipienti already in the output table, so running the
            ' import twice inserts nothing new the second time.
            Ssql = Ssql & vbCrLf & " NOT Exists ( select IdPercipienti  "
            Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiTesta]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdPercipienti = [" & DbSource & "].[dbo].[PercipientiTesta].IdPercipienti"
            Ssql = Ssql & vbCrLf & ")"
            ' errorImp is read right after the call; when it is True, this branch's rows are
            ' copied one at a time below.
            CreaEseguiSpImport(Ssql)
            If errorImp = True Then
                CnS.Open(StringaSynchro)
                ' This query has no NOT EXISTS filter: each row is matched by IdPercipienti on the
                ' cn side, so the fallback updates rows that already exist and adds the ones that
                ' are missing.
                Ssql = "select * from PercipientiTesta"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > " & 1 & " and " & " idsedelocale = " & C_Sede
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " DataPercipienti  > " & StringaData(F_DataBilancio)
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " DataPercipienti  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                ' Rows are read through CnS and written through cn.
                rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If Not rrcd0.EOF Then
                    ImportaParziale.Comunica.Text = "PercipientiTesta"
                    ImportaParziale.Refresh()
                    ImportaParziale.ProgressBar1.Visible = True
                    ' The cursor moves to the last row so that RecordCount holds the full count on
                    ' the keyset cursor before the step is computed. For example, a Maximum of 100
                    ' and 400 rows give a step of 0.25 per row.
                    rrcd0.MoveLast()
                    Incommesso = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                    IncP = 0
                    rrcd0.MoveFirst()
                    ImportaParziale.ProgressBar1.Value = IncP
                End If
                Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                    Ssql = "select * from "
                    Ssql = Ssql & vbCrLf & " PercipientiTesta"
                    Ssql = Ssql & vbCrLf & " where "
                    Ssql = Ssql & vbCrLf & " IdPercipienti = " & rrcd0!IdPercipienti.Value
                    ' A keyset cursor with pessimistic locking on a single IdPercipienti lets the
                    ' same recordset either edit the existing row or add a new one.
                    rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF Then
                        ' When the row is missing, AddNew starts a new record; otherwise the
                        ' assignments below overwrite the fields of the existing row.
                        rrcd1.AddNew()
                    End If

                    rrcd1!idContatto.Value = rrcd0!idContatto.Value
                    rrcd1!Debito_Credito.Value = rrcd0!Debito_Credito.Value
                    rrcd1!DataPercipienti.Value = rrcd0!DataPercipienti.Value
                    rrcd1!DataFattura.Value = rrcd0!DataFattura.Value
                    rrcd1!NumeroFattura.Value = rrcd0!NumeroFattura.Value
                    rrcd1!Datapagamento.Value = rrcd0!Datapagamento.Value
                    rrcd1!idsede.Value = rrcd0!idsede.Value
                    rrcd1!IdValuta.Value = rrcd0!IdValuta.Value
                    rrcd1!NumeroTransazione.Value = rrcd0!NumeroTransazione.Value
                    rrcd1!InpsDipendente.Value = rrcd0!InpsDipendente.Value
                    rrcd1!InailDipendente.Value = rrcd0!InailDipendente.Value
                    rrcd1!InpsDatore.Value = rrcd0!InpsDatore.Value
                    rrcd1!InailDatore.Value = rrcd0!InailDatore.Value
                    rrcd1!DetrazioneIrpef.Value = rrcd0!DetrazioneIrpef.Value
                    rrcd1!ConguaglioIrpef.Value = rrcd0!ConguaglioIrpef.Value
                    rrcd1!Debito_CreditoConguaglio.Value = rrcd0!Debito_CreditoConguaglio.Value
                    rrcd1!IrpefLorda.Value = rrcd0!IrpefLorda.Value
                    rrcd1!AltreTrattenute.Value = rrcd0!AltreTrattenute.Value
                    rrcd1!Acconti.Value = rrcd0!Acconti.Value
                    ' The key IdPercipienti is copied from the source row, so source and output
                    ' keep the same identifier.
                    rrcd1!IdPercipienti.Value = rrcd0!IdPercipienti.Value
                    rrcd1!ComodoAutoNumberSede.Value = rrcd0!ComodoAutoNumberSede.Value
                    rrcd1!idsedelocale.Value = rrcd0!idsedelocale.Value
                    rrcd1!idprogetto.Value = rrcd0!idprogetto.Value
                    rrcd1!DataReport.Value = rrcd0!DataReport.Value
                    rrcd1!AccontiPagamenti.Value = rrcd0!AccontiPagamenti.Value
                    rrcd1!Donazione.Value = rrcd0!Donazione.Value
                    rrcd1!NettoInPercipienti.Value = rrcd0!NettoInPercipienti.Value
                    rrcd1!IrpefNetta.Value = rrcd0!IrpefNetta.Value
                    rrcd1!AddRegionale.Value = rrcd0!AddRegionale.Value
                    rrcd1!AddComunale.Value = rrcd0!AddComunale.Value
                    rrcd1!ArrPrecedente.Value = rrcd0!ArrPrecedente.Value
                    rrcd1!ArrAttuale.Value = rrcd0!ArrAttuale.Value
                    rrcd1!ImportoIva.Value = rrcd0!ImportoIva.Value
                    rrcd1!IdSedeAmm.Value = rrcd0!IdSedeAmm.Value
                    rrcd1!Oneri0.Value = rrcd0!Oneri0.Value
                    rrcd1!Oneri1.Value = rrcd0!Oneri1.Value
                    rrcd1!Oneri2.Value = rrcd0!Oneri2.Value
                    rrcd1!Oneri3.Value = rrcd0!Oneri3.Value
                    rrcd1!Oneri4.Value = rrcd0!Oneri4.Value
                    rrcd1!OneriOng0.Value = rrcd0!OneriOng0.Value
                    rrcd1!OneriOng1.Value = rrcd0!OneriOng1.Value
                    rrcd1!OneriOng2.Value = rrcd0!OneriOng2.Value
                    rrcd1!OneriOng3.Value = rrcd0!OneriOng3.Value
                    rrcd1!OneriOng4.Value = rrcd0!OneriOng4.Value

                    rrcd1.Update()
                    ' If Update fails, the handler resumes here with the record still in edit
                    ' mode; CancelUpdate discards the pending change so that Close and the next
                    ' row can go ahead.
                    If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                    rrcd1.Close()
                    ' The bar wraps to zero instead of going past Maximum. For example, with
                    ' Maximum 100 and a step of 30, the values run 30, 60, 90, then 90 + 30 > 100
                    ' resets to 0 and the next value is 30.
                    If IncP + Incommesso > ImportaParziale.ProgressBar1.Maximum Then
                        IncP = 0
                    End If
                    IncP = IncP + Incommesso
                    ImportaParziale.ProgressBar1.Value = IncP
                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                CnS.Close()

            End If

        Next
        ' The synchro log entry is written once, after every branch has been processed, whether
        ' that was by the set-based copy or by the fallback.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Percipienti - Intestazioni", "")
        Exit Sub
Errore:
        ' Resume Next continues at the statement after the one that failed, so a failed open,
        ' insert or field copy shows a message box but does not stop the loop over branches or
        ' rows.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
