' Copies PercipientiTesta header rows from a source database into a target database, one local
' office at a time. The routine first opens the synchro connection and collects the distinct
' idsedelocale values whose DataPercipienti is later than F_DataBilancio into the shared
' arrInd/NumInd pair. For each office it builds an INSERT ... SELECT that hands CreaEseguiSpImport
' the rows newer than both the balance date and that office's own date from LaDataDefSede,
' skipping IdPercipienti values already in the target. When errorImp is set afterwards, it
' re-reads the same rows over the synchro connection and writes them one by one through cn, moving
' the ImportaParziale progress bar. Once every office is processed, the run is recorded with
' AggiornaSynchro.
Imports ADODB

Partial Module ImportaInHq1
    ''' <summary>
    ''' DbOut and DbSource are pasted inside square brackets as the database part of three-part
    ''' table names, so each must be a bare database name. Neither is changed here.
    ''' </summary>
    Public Sub Import_PercipientiTesta(ByRef DbOut As String, ByRef DbSource As String)
        Dim Perc As Double
        ' Any runtime error jumps to the handler at the end, which shows the message and resumes
        ' at the statement after the failing one, so the routine keeps going instead of aborting.
        On Error GoTo ErrorHandler

        Err.Clear()

        ' When the global office id is 1 the routine returns before touching any connection, so
        ' nothing is imported and AggiornaSynchro is not called.
        If Id_SedeGlobale = 1 Then Exit Sub
        On Error GoTo ErrorHandler

        Err.Clear()
        ' NumInd and arrInd are shared with other code, so they are reset here before this
        ' routine's office list is built.
        NumInd = 0
        ReDim arrInd(0)


        CnS.Open(StringaSynchro)


        sSql = "select idsedelocale from PercipientiTesta "
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' When coordinating from an office other than the global one, office 1 and the global
        ' office are excluded from the list.
        If Is_Coordinamento = True And Not (Id_SedeGlobale = Id_sede) Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        ' The office list is filtered on DataPercipienti, the same column the copy below filters
        ' on.
        sSql = sSql & vbCrLf & " DataPercipienti  > " & StringaData(F_DataBilancio)

        ' Grouping on idsedelocale yields one row per office, so each office is copied once.
        sSql = sSql & vbCrLf & " group by idsedelocale "

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' Slot 0 already exists from the ReDim above, so the first office is stored directly and
        ' later ones are appended by growing the array. If the query returns nothing, the current
        ' Id_sede is used so the copy loop still runs once. Example: offices 3, 5 and 7 give
        ' arrInd = {3, 5, 7} and NumInd = 2, while no rows give {Id_sede} and NumInd = 0.
        NumInd = 0
        If rrcd0.EOF = False Then
            arrInd(0) = rrcd0("idsedelocale").Value
        Else
            arrInd(0) = Id_sede

        End If
        If rrcd0.EOF = False Then
            rrcd0.MoveNext()
        End If

        ' The State check stops the loop when the recordset is not open, for example after a
        ' failed Open followed by Resume Next.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rrcd0("idsedelocale").Value

            rrcd0.MoveNext()
        Loop
        ' rrcd0 and CnS are closed here because the fallback branch below reopens both with the
        ' same variables.
        rrcd0.Close()
        CnS.Close()


        ' The bounds are inclusive, so NumInd = 0 still processes arrInd(0).
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)


            sSql = ""
            sSql = ""
            ' INSERT ... SELECT matches columns by position, so this list and the SELECT list
            ' below must keep the same columns in the same order.
            sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiTesta] ("
            sSql = sSql & vbCrLf & "IDContatto"
            sSql = sSql & vbCrLf & " ,Debito_Credito"
            sSql = sSql & vbCrLf & " ,DataPercipienti"
            sSql = sSql & vbCrLf & " ,DataFattura"
            sSql = sSql & vbCrLf & " ,NumeroFattura"
            sSql = sSql & vbCrLf & " ,DataPagamento"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,InpsDipendente"
            sSql = sSql & vbCrLf & " ,InailDipendente"
            sSql = sSql & vbCrLf & " ,InpsDatore"
            sSql = sSql & vbCrLf & " ,InailDatore"
            sSql = sSql & vbCrLf & " ,DetrazioneIrpef"
            sSql = sSql & vbCrLf & " ,ConguaglioIrpef"
            sSql = sSql & vbCrLf & " ,Debito_CreditoConguaglio"
            sSql = sSql & vbCrLf & " ,IrpefLorda"
            sSql = sSql & vbCrLf & " ,AltreTrattenute"
            sSql = sSql & vbCrLf & " ,Acconti"
            sSql = sSql & vbCrLf & " ,IdPercipienti"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,AccontiPagamenti"
            sSql = sSql & vbCrLf & " ,Donazione"
            sSql = sSql & vbCrLf & " ,NettoInPercipienti"
            sSql = sSql & vbCrLf & " ,IrpefNetta"
            sSql = sSql & vbCrLf & " ,AddRegionale"
            sSql = sSql & vbCrLf & " ,AddComunale"
            sSql = sSql & vbCrLf & " ,ArrPrecedente"
            sSql = sSql & vbCrLf & " ,ArrAttuale"
            sSql = sSql & vbCrLf & " ,ImportoIva"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,Oneri0"
            sSql = sSql & vbCrLf & " ,Oneri1"
            sSql = sSql & vbCrLf & " ,Oneri2"
            sSql = sSql & vbCrLf & " ,Oneri3"
            sSql = sSql & vbCrLf & " ,Oneri4"
            sSql = sSql & vbCrLf & " ,OneriOng0"
            sSql = sSql & vbCrLf & " ,OneriOng1"
            sSql = sSql & vbCrLf & " ,OneriOng2"
            sSql = sSql & vbCrLf & " ,OneriOng3"
            sSql = sSql & vbCrLf & " ,OneriOng4"
            sSql = sSql & vbCrLf & " )"

            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "IDContatto"
            sSql = sSql & vbCrLf & " ,Debito_Credito"
            sSql = sSql & vbCrLf & " ,DataPercipienti"
            sSql = sSql & vbCrLf & " ,DataFattura"
            sSql = sSql & vbCrLf & " ,NumeroFattura"
            sSql = sSql & vbCrLf & " ,DataPagamento"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,InpsDipendente"
            sSql = sSql & vbCrLf & " ,InailDipendente"
            sSql = sSql & vbCrLf & " ,InpsDatore"
            sSql = sSql & vbCrLf & " ,InailDatore"
            sSql = sSql & vbCrLf & " ,DetrazioneIrpef"
            sSql = sSql & vbCrLf & " ,ConguaglioIrpef"
            sSql = sSql & vbCrLf & " ,Debito_CreditoConguaglio"
            sSql = sSql & vbCrLf & " ,IrpefLorda"
            sSql = sSql & vbCrLf & " ,AltreTrattenute"
            sSql = sSql & vbCrLf & " ,Acconti"
            sSql = sSql & vbCrLf & " ,IdPercipienti"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,AccontiPagamenti"
            sSql = sSql & vbCrLf & " ,Donazione"
            sSql = sSql & vbCrLf & " ,NettoInPercipienti"
            sSql = sSql & vbCrLf & " ,IrpefNetta"
            sSql = sSql & vbCrLf & " ,AddRegionale"
            sSql = sSql & vbCrLf & " ,AddComunale"
            sSql = sSql & vbCrLf & " ,ArrPrecedente"
            sSql = sSql & vbCrLf & " ,ArrAttuale"
            sSql = sSql & vbCrLf & " ,ImportoIva"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,Oneri0"
            sSql = sSql & vbCrLf & " ,Oneri1"
            sSql = sSql & vbCrLf & " ,Oneri2"
            sSql = sSql & vbCrLf & " ,Oneri3"
            sSql = sSql & vbCrLf & " ,Oneri4"
            sSql = sSql & vbCrLf & " ,OneriOng0"
            sSql = sSql & vbCrLf & " ,OneriOng1"
            sSql = sSql & vbCrLf & " ,OneriOng2"
            sSql = sSql & vbCrLf & " ,OneriOng3"
            sSql = sSql & vbCrLf & " ,OneriOng4"


            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiTesta]"

            sSql = sSql & vbCrLf & " where "
            ' The idsedelocale > 1 condition means an office id of 1 selects no rows here, even if
            ' it reached arrInd through the Id_sede fallback.
            sSql = sSql & vbCrLf & " idsedelocale > " & 1 & " and " & " idsedelocale = " & C_Sede
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " DataPercipienti  > " & StringaData(F_DataBilancio)
            ' A row must be later than both dates, which in effect means later than whichever of
            ' F_DataBilancio and the office's own date is more recent.
            sSql = sSql & vbCrLf & " and DataPercipienti > " & StringaData(LaDataDefSede(C_Sede))
            sSql = sSql & vbCrLf & " and "
            ' The NOT EXISTS test on IdPercipienti skips rows already in the target, so a repeated
            ' run does not insert duplicates.
            sSql = sSql & vbCrLf & " NOT Exists ( select IdPercipienti  "
            sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiTesta]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdPercipienti = [" & DbSource & "].[dbo].[PercipientiTesta].IdPercipienti"
            sSql = sSql & vbCrLf & ")"

            ' errorImp is read right after this call to decide whether the row-by-row fallback is
            ' needed for this office.
            CreaEseguiSpImport(sSql)

            If errorImp Then
                CnS.Open(StringaSynchro)
                ' The fallback uses the same office and date filters as the insert but drops the
                ' existence test, because each row is upserted below.
                sSql = "select * from PercipientiTesta"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > " & 1 & " and " & " idsedelocale = " & C_Sede
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " DataPercipienti  > " & StringaData(F_DataBilancio)
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " DataPercipienti  > " & StringaData(LaDataDefSede(C_Sede))
                rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Dim valStep As Double
                If rrcd0.EOF = False Then
                    ImportaParziale.Comunica.Text = "PercipientiTesta"
                    ImportaParziale.Refresh()
                    ImportaParziale.ProgressBar1.Visible = True
                    ' MoveLast makes the keyset cursor report a full RecordCount. The step is
                    ' Maximum divided by the row count: a Maximum of 100 with 400 rows gives 0.25
                    ' per row.
                    rrcd0.MoveLast()
                    Dim appRec As Long
                    appRec = rrcd0.RecordCount
                    Dim appProg As Double
                    appProg = ImportaParziale.ProgressBar1.Maximum
                    valStep = appProg / appRec
                    Perc = 0
                    rrcd0.MoveFirst()
                    ImportaParziale.ProgressBar1.Value = Perc
                End If
                ' With no rows, valStep stays 0 and the loop body never runs.
                Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                    sSql = "select * from "
                    sSql = sSql & vbCrLf & " PercipientiTesta"
                    sSql = sSql & vbCrLf & " where "
                    sSql = sSql & vbCrLf & " IdPercipienti = " & rrcd0("IdPercipienti").Value
                    ' The target row is looked up by IdPercipienti on cn. AddNew is called only
                    ' when it is missing, otherwise the existing row is overwritten in place.
                    rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF Then
                        rrcd1.AddNew()
                    End If

                    rrcd1("idContatto").Value = rrcd0("idContatto").Value
                    rrcd1("Debito_Credito").Value = rrcd0("Debito_Credito").Value
                    rrcd1("DataPercipienti").Value = rrcd0("DataPercipienti").Value
                    rrcd1("DataFattura").Value = rrcd0("DataFattura").Value
                    rrcd1("NumeroFattura").Value = rrcd0("NumeroFattura").Value
                    rrcd1("DataPagamento").Value = rrcd0("DataPagamento").Value
                    rrcd1("idsede").Value = rrcd0("idsede").Value
                    rrcd1("IdValuta").Value = rrcd0("IdValuta").Value
                    rrcd1("numerotransazione").Value = rrcd0("numerotransazione").Value
                    rrcd1("InpsDipendente").Value = rrcd0("InpsDipendente").Value
                    rrcd1("InailDipendente").Value = rrcd0("InailDipendente").Value
                    rrcd1("InpsDatore").Value = rrcd0("InpsDatore").Value
                    rrcd1("InailDatore").Value = rrcd0("InailDatore").Value
                    rrcd1("DetrazioneIrpef").Value = rrcd0("DetrazioneIrpef").Value
                    rrcd1("ConguaglioIrpef").Value = rrcd0("ConguaglioIrpef").Value
                    rrcd1("Debito_CreditoConguaglio").Value = rrcd0("Debito_CreditoConguaglio").Value
                    rrcd1("IrpefLorda").Value = rrcd0("IrpefLorda").Value
                    rrcd1("AltreTrattenute").Value = rrcd0("AltreTrattenute").Value
                    rrcd1("Acconti").Value = rrcd0("Acconti").Value
                    ' IdPercipienti is copied explicitly, so the target keeps the source key,
                    ' which the lookup above and the NOT EXISTS test both rely on.
                    rrcd1("IdPercipienti").Value = rrcd0("IdPercipienti").Value
                    rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
                    rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
                    rrcd1("idprogetto").Value = rrcd0("idprogetto").Value
                    rrcd1("datareport").Value = rrcd0("datareport").Value
                    rrcd1("AccontiPagamenti").Value = rrcd0("AccontiPagamenti").Value
                    rrcd1("Donazione").Value = rrcd0("Donazione").Value
                    rrcd1("NettoInPercipienti").Value = rrcd0("NettoInPercipienti").Value
                    rrcd1("IrpefNetta").Value = rrcd0("IrpefNetta").Value
                    rrcd1("AddRegionale").Value = rrcd0("AddRegionale").Value
                    rrcd1("AddComunale").Value = rrcd0("AddComunale").Value
                    rrcd1("ArrPrecedente").Value = rrcd0("ArrPrecedente").Value
                    rrcd1("ArrAttuale").Value = rrcd0("ArrAttuale").Value
                    rrcd1("ImportoIva").Value = rrcd0("ImportoIva").Value
                    rrcd1("IdSedeAmm").Value = rrcd0("IdSedeAmm").Value
                    rrcd1("Oneri0").Value = rrcd0("Oneri0").Value
                    rrcd1("Oneri1").Value = rrcd0("Oneri1").Value
                    rrcd1("Oneri2").Value = rrcd0("Oneri2").Value
                    rrcd1("Oneri3").Value = rrcd0("Oneri3").Value
                    rrcd1("Oneri4").Value = rrcd0("Oneri4").Value
                    rrcd1("OneriOng0").Value = rrcd0("OneriOng0").Value
                    rrcd1("OneriOng1").Value = rrcd0("OneriOng1").Value
                    rrcd1("OneriOng2").Value = rrcd0("OneriOng2").Value
                    rrcd1("OneriOng3").Value = rrcd0("OneriOng3").Value
                    rrcd1("OneriOng4").Value = rrcd0("OneriOng4").Value

                    rrcd1.Update()
                    ' If the record is still in edit mode after Update, for example because Update
                    ' raised an error and execution resumed, the pending change is discarded so
                    ' Close does not act on it.
                    If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                    rrcd1.Close()
                    ' Rounding in the Double steps can carry Perc past Maximum on the last rows.
                    ' Resetting to 0 first keeps the value assigned to the progress bar within its
                    ' range.
                    If Perc + valStep > ImportaParziale.ProgressBar1.Maximum Then
                        Perc = 0
                    End If
                    Perc = Perc + valStep
                    ImportaParziale.ProgressBar1.Value = Perc
                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                CnS.Close()

            End If

        Next PS
        ' The log entry uses the global office id and names DbOut, and is written once after all
        ' offices are processed.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Percipienti - Intestazioni", "")

        ' Exit Sub keeps the normal path from falling through into the error handler.
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        ' Resume Next returns to the statement after the one that failed, so a bad row or a failed
        ' Open leads to the following steps running rather than ending the import.
        Resume Next
    End Sub
End Module
