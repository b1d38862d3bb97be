' Refreshes the transfershq table for a date window after F_DataBilancio, one idsedelocale value
' at a time. The list of values comes from the synchro connection CnS. For each value, rows in the
' window are first deleted from the output database when replacement applies, then reinserted from
' the source database. Finally the synchro rows are written by ID through the main connection cn.
' The same date-window rule is rebuilt for the delete, the insert and the synchro read, so a
' change to one must be repeated in the other two. Module-level state (sSql, rrcd0, rrcd1, CnS,
' arrInd, NumInd, C_Sede) is reused across steps, so CnS and rrcd0 must be closed before the next
' step reopens them.
Imports ADODB
Imports System.Math
Imports System.Data.SqlClient

Partial Module ImportaInHq1

    Public Sub Import_transfershq(ByRef DbOut As String, ByRef DbSource As String)
        ' Questa prcedura sostituisce tutti i movimenti, tranne quelli che contano nel Passaggio di Proprietà, 
        ' effettuati in Coordinamento nel periodo bloccato dalla Data Attuazione Piano Contabile fino alla Data del Bilancio Consuntivo
        Dim PCent As Double, Incr As Double
        ' Doubling each closing bracket keeps a database name that contains ] valid inside the
        ' [..] identifier quotes used below; a name a]b is written as [a]]b].
        Dim DbOutSql As String = Replace(DbOut, "]", "]]")
        Dim DbSourceSql As String = Replace(DbSource, "]", "]]")

        ' Any runtime error jumps to Errore, which shows the message and resumes at the statement
        ' after the failing one, so the procedure carries on rather than stopping.
        On Error GoTo Errore
        Err.Clear()

        ' NumInd holds the upper bound of arrInd, not a count: it is 0 with one value and 2 with
        ' three, and both loops below run from 0 To NumInd.
        NumInd = 0
        ReDim arrInd(0)
        CnS.Open(StringaSynchro)
        ' Collects each distinct idsedelocale in the synchro database that has rows dated after
        ' F_DataBilancio; the group by yields one row per value.
        sSql = "select idsedelocale from transfershq "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & "  IdDate  > " & StringaData(F_DataBilancio())
        ' When Id_SedeGlobale is 1, idsedelocale 1 is left out of the list, so its rows are
        ' neither deleted nor reloaded by the loops below.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If
        ' With Is_Coordinamento set and Id_SedeGlobale different from Id_sede, both 1 and
        ' Id_SedeGlobale itself are left out.
        If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
            sSql = sSql & vbCrLf & " and not idsedelocale = 1 and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        sSql = sSql & vbCrLf & " group by idsedelocale "

        With rrcd0
            .Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            NumInd = 0
            ' If the query returns nothing, arrInd(0) falls back to Id_sede, so the loops still
            ' run once for that value instead of over an empty list.
            If Not .EOF Then
                arrInd(0) = .Fields("idsedelocale").Value
            Else
                arrInd(0) = Id_sede
            End If
            ' The first row is already stored in arrInd(0), so the loop starts from the second row
            ' and grows the array by one slot per row with ReDim Preserve.
            If Not .EOF Then .MoveNext()
            Do While .State = ObjectStateEnum.adStateOpen AndAlso Not .EOF
                NumInd = NumInd + 1
                ReDim Preserve arrInd(NumInd)
                arrInd(NumInd) = .Fields("idsedelocale").Value
                .MoveNext()
            Loop
            .Close()
            ' CnS is closed here because the second loop reopens it for each value.
            CnS.Close()
        End With


        ' All deletes run before any insert, so the insert's NOT EXISTS check sees the output
        ' table already cleared for every listed value.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            ' And binds tighter than Or, so this reads (Sostituisci And Id_SedeGlobale = 1) Or
            ' Id_SedeGlobale > 1. With Id_SedeGlobale equal to 1 the delete needs Sostituisci;
            ' above 1 it always runs; at 0 or below it never runs.
            If Sostituisci And Id_SedeGlobale = 1 Or Id_SedeGlobale > 1 Then
                sSql = "delete from [" & DbOutSql & "].[dbo].[transfershq]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and "
                ' Every branch except the last gives an open window after the later of
                ' F_DataBilancio and LaDataDefSede(C_Sede). For example, if LaDataDefSede is
                ' earlier than F_DataBilancio, only rows after F_DataBilancio are touched.
                If Id_SedeGlobale = 1 Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                    Else
                        sSql = sSql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSede(C_Sede))
                    End If
                Else
                    ' Value 1 always uses F_DataBilancio alone and ignores LaDataDefSede.
                    If C_Sede = 1 Then
                        sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                    Else
                        If Is_Coordinamento And Not C_Sede = Id_sede Then
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                            Else
                                sSql = sSql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        Else
                            ' This branch is reached when C_Sede is not 1 and either
                            ' Is_Coordinamento is false or C_Sede equals Id_sede. Here a
                            ' LaDataDefSede on or after F_DataBilancio gives a closed window
                            ' instead of an open one.
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                            Else
                                ' The window runs from the bound MinoreStringaData builds from
                                ' F_DataBilancio up to LaDataDefSede inclusive, so rows after
                                ' LaDataDefSede are kept. Because the test above is strict, this
                                ' branch is also taken when the two dates are equal.
                                sSql = sSql & vbCrLf & " IdDate  between " & MinoreStringaData(F_DataBilancio())
                                sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        End If
                    End If
                End If
                ' The built statement is handed to CreaEseguiSpImport to run.
                CreaEseguiSpImport(sSql)
            End If
        Next


        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            sSql = ""
            ' Err is cleared for each value so an error from the previous pass does not linger.
            On Error GoTo Errore
            Err.Clear()

            sSql = ""
            ' The column lists of the insert and of the select must stay in the same order,
            ' because INSERT ... SELECT matches them by position.
            sSql = sSql & vbCrLf & "INSERT INTO [" & DbOutSql & "].[dbo].[transfershq] ("
            sSql = sSql & vbCrLf & "ID"
            sSql = sSql & vbCrLf & " ,IdDate"
            sSql = sSql & vbCrLf & " ,GrossTransferred"
            sSql = sSql & vbCrLf & " ,TransferCharges"
            sSql = sSql & vbCrLf & " ,NetTransferred"
            sSql = sSql & vbCrLf & " ,GrossBirr"
            sSql = sSql & vbCrLf & " ,BankCharges"
            sSql = sSql & vbCrLf & " ,Received"
            sSql = sSql & vbCrLf & " ,ExchangeRate"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,IDContoBanca"
            sSql = sSql & vbCrLf & " ,IDContoSpese"
            sSql = sSql & vbCrLf & " ,Valuta"
            sSql = sSql & vbCrLf & " ,ExchangeRateAltraValuta"
            sSql = sSql & vbCrLf & " ,AmountInCurrency"
            sSql = sSql & vbCrLf & " ,TransferChargesAV"
            sSql = sSql & vbCrLf & " ,ValutaCaricata"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdSede1"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,idgruppo1"
            sSql = sSql & vbCrLf & " ,idgruppo2"
            sSql = sSql & vbCrLf & " ,idgruppo3"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
            sSql = sSql & vbCrLf & " ,numerotransazionedc"
            sSql = sSql & vbCrLf & " ,DCambio"
            sSql = sSql & vbCrLf & " ,IDContoDC"
            sSql = sSql & vbCrLf & " ,IdDestinazione"
            sSql = sSql & vbCrLf & " ,IdOrigine"
            sSql = sSql & vbCrLf & " )"
            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "ID"
            sSql = sSql & vbCrLf & " ,IdDate"
            sSql = sSql & vbCrLf & " ,GrossTransferred"
            sSql = sSql & vbCrLf & " ,TransferCharges"
            sSql = sSql & vbCrLf & " ,NetTransferred"
            sSql = sSql & vbCrLf & " ,GrossBirr"
            sSql = sSql & vbCrLf & " ,BankCharges"
            sSql = sSql & vbCrLf & " ,Received"
            sSql = sSql & vbCrLf & " ,ExchangeRate"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,IDContoBanca"
            sSql = sSql & vbCrLf & " ,IDContoSpese"
            sSql = sSql & vbCrLf & " ,Valuta"
            sSql = sSql & vbCrLf & " ,ExchangeRateAltraValuta"
            sSql = sSql & vbCrLf & " ,AmountInCurrency"
            sSql = sSql & vbCrLf & " ,TransferChargesAV"
            sSql = sSql & vbCrLf & " ,ValutaCaricata"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdSede1"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,idgruppo1"
            sSql = sSql & vbCrLf & " ,idgruppo2"
            sSql = sSql & vbCrLf & " ,idgruppo3"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
            sSql = sSql & vbCrLf & " ,numerotransazionedc"
            sSql = sSql & vbCrLf & " ,DCambio"
            sSql = sSql & vbCrLf & " ,IDContoDC"
            sSql = sSql & vbCrLf & " ,IdDestinazione"
            sSql = sSql & vbCrLf & " ,IdOrigine"
            sSql = sSql & vbCrLf & " from [" & DbSourceSql & "].[dbo].[transfershq]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "
            ' This window repeats the delete's window branch by branch, so the insert refills the
            ' rows the delete removed.
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    sSql = sSql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    If Is_Coordinamento And Not C_Sede = Id_sede Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            sSql = sSql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            sSql = sSql & vbCrLf & " IdDate  between " & MinoreStringaData(F_DataBilancio())
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            ' NOT EXISTS skips IDs already in the output table. This covers rows outside the
            ' window, and every row when the delete was skipped, so a rerun adds no duplicate IDs.
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
            sSql = sSql & vbCrLf & " from [" & DbOutSql & "].[dbo].[transfershq]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " ID = [" & DbSourceSql & "].[dbo].[transfershq].ID"
            sSql = sSql & vbCrLf & ")"
            CreaEseguiSpImport(sSql)


            ' A second pass reads the same window from the synchro database and writes each row
            ' through cn rather than into DbOut.
            CnS.Open(StringaSynchro)
            sSql = "select * from transfershq"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            ' These extra filters mirror the listing query. After the fallback to Id_sede they can
            ' leave this recordset empty; in that case the progress bar is untouched and the loop
            ' does nothing.
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If
            If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
                sSql = sSql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            sSql = sSql & vbCrLf & " and "
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    sSql = sSql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    If Is_Coordinamento And Not C_Sede = Id_sede Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            sSql = sSql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            sSql = sSql & vbCrLf & " IdDate  between " & MinoreStringaData(F_DataBilancio())
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            ' A keyset cursor is used so that RecordCount is available for the progress step.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "transfershq"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast before reading RecordCount makes the count cover all rows, and
                ' MoveFirst then rewinds. The EOF guard keeps the division from running with zero
                ' rows. With a Maximum of 100 and 8 rows, Incr is 12.5.
                rrcd0.MoveLast()
                Incr = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PCent = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = PCent
            End If
            ' The State check ends the loop at once if rrcd0 is not open.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " transfershq"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ID = " & rrcd0.Fields("id").Value
                ' Looks up the row by ID in the table behind cn. If none exists a new row is
                ' added; otherwise the existing row is overwritten. The result is an
                ' insert-or-update per ID.
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Every column is copied, including id, so the target row keeps the source ID.
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("Iddate").Value = rrcd0.Fields("Iddate").Value
                rrcd1.Fields("grosstransferred").Value = rrcd0.Fields("grosstransferred").Value
                rrcd1.Fields("transfercharges").Value = rrcd0.Fields("transfercharges").Value
                rrcd1.Fields("NetTransferred").Value = rrcd0.Fields("NetTransferred").Value
                rrcd1.Fields("grossbirr").Value = rrcd0.Fields("grossbirr").Value
                rrcd1.Fields("bankcharges").Value = rrcd0.Fields("bankcharges").Value
                rrcd1.Fields("Received").Value = rrcd0.Fields("Received").Value
                rrcd1.Fields("ExchangeRate").Value = rrcd0.Fields("ExchangeRate").Value
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("IDContoBanca").Value = rrcd0.Fields("IDContoBanca").Value
                rrcd1.Fields("IDContoSpese").Value = rrcd0.Fields("IDContoSpese").Value
                rrcd1.Fields("valuta").Value = rrcd0.Fields("valuta").Value
                rrcd1.Fields("ExchangeRateAltraValuta").Value = rrcd0.Fields("ExchangeRateAltraValuta").Value
                rrcd1.Fields("AmountInCurrency").Value = rrcd0.Fields("AmountInCurrency").Value
                rrcd1.Fields("TransferChargesAV").Value = rrcd0.Fields("TransferChargesAV").Value
                rrcd1.Fields("ValutaCaricata").Value = rrcd0.Fields("ValutaCaricata").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("IdSede1").Value = rrcd0.Fields("IdSede1").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idgruppo1").Value = rrcd0.Fields("idgruppo1").Value
                rrcd1.Fields("idgruppo2").Value = rrcd0.Fields("idgruppo2").Value
                rrcd1.Fields("idgruppo3").Value = rrcd0.Fields("idgruppo3").Value
                rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value
                rrcd1.Fields("NumeroTransazioneDC").Value = rrcd0.Fields("NumeroTransazioneDC").Value
                rrcd1.Fields("DCambio").Value = rrcd0.Fields("DCambio").Value
                rrcd1.Fields("IDContoDC").Value = rrcd0.Fields("IDContoDC").Value
                rrcd1.Fields("IdDestinazione").Value = rrcd0.Fields("IdDestinazione").Value
                rrcd1.Fields("idorigine").Value = rrcd0.Fields("idorigine").Value
                rrcd1.Update()
                ' If Update left the record in edit mode, the pending change is discarded so that
                ' the recordset is closed with no edit in progress.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Fractional steps can push the running total past Maximum. For example, 3 rows
                ' against 100 gives steps of about 33.33. Wrapping to 0 first keeps the value
                ' assigned to the bar within range.
                If PCent + Incr > ImportaParziale.ProgressBar1.Maximum Then
                    PCent = 0
                End If
                PCent = PCent + Incr
                ImportaParziale.ProgressBar1.Value = PCent
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
            ' Records one AggiornaSynchro entry per idsedelocale value, after that value's rows
            ' have been copied.
            AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Trasferimenti e Cambi Valuta", "")
        Next
        Exit Sub
Errore:
        ' Shows the error text. Resume Next then continues at the statement after the one that
        ' failed, so one failing value does not stop the remaining ones.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
