' Synchronises Transfershq rows office by office, using one list of office ids across three
' passes. It first asks the synchro connection which idsede1 values have rows newer than the
' balance date. For each of those offices it may delete the destination database's rows in a date
' window, then bulk-inserts the source database's rows from that same window whose ID is not yet
' in the destination. It then walks the synchro rows for the office and upserts them field by
' field through cn. CnS, rrcd0 and rrcd1 are shared, so each must be closed before it is opened
' again.
Partial Module ImportaInHq1

    ''' <summary>
    ''' DbOut and DbSource are database names placed into [db].[dbo].[Transfershq] names. Any
    ''' runtime error jumps to errori.
    ''' </summary>
    Public Sub Import_Transfershq(ByRef DbOut As String, ByRef DbSource As String)
        Dim posizione As Double
        Dim unita As Double
        On Error GoTo errori
        Err.Clear()

        Dim rr0 As ADODB.Recordset
        ' NumInd is the highest used index, not a count, so arrInd always holds NumInd + 1
        ' offices.
        NumInd = 0
        ReDim arrInd(0)
        CnS.Open(StringaSynchro)

        Ssql = "select idsede1 from Transfershq "
        Ssql = Ssql & vbCrLf & " where "
        ' Only offices with at least one row after the balance date make it into the list.
        Ssql = Ssql & vbCrLf & "  IdDate  > " & StringaData(F_DataBilancio())

        ' With global office 1, office 1 itself and any id of 1 or less are left out of the list.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsede1 > 1"
        End If
        ' A coordinating global office that differs from Id_sede also drops office 1 and itself
        ' from the list.
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " and not idsede1 = 1 and idsede1 > 1 and not idsede1 = " & Id_SedeGlobale
        End If

        Ssql = Ssql & vbCrLf & " group by idsede1 "
        ' rr0 is a second reference to the rrcd0 object, so closing rr0 below also closes rrcd0,
        ' which is opened again per office. Setting rr0 to Nothing drops only this reference.
        rr0 = rrcd0
        rr0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        NumInd = 0
        If Not rr0.EOF Then
            arrInd(0) = rr0.Fields("idsede1").Value
        Else
            ' When no office qualifies, the list falls back to Id_sede alone, so both loops below
            ' still run once.
            arrInd(0) = Id_sede
        End If
        ' The first record was already stored in arrInd(0), so the loop starts from the second
        ' one.
        If Not rr0.EOF Then rr0.MoveNext()
        Do While Not rr0.EOF
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rr0.Fields("idsede1").Value
            rr0.MoveNext()
        Loop
        rr0.Close()
        CnS.Close()
        rr0 = Nothing


        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            ' And binds tighter than Or, so deletion runs when Sostituisci is set with global
            ' office 1, or always when the global office is above 1. With global office 1 and
            ' Sostituisci off, existing destination rows are kept, and the insert below only adds
            ' new IDs.
            If Sostituisci And Id_SedeGlobale = 1 Or Id_SedeGlobale > 1 Then


                Ssql = "delete from [" & DbOut & "].[dbo].[Transfershq]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsede1  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and "
                If Id_SedeGlobale = 1 Then
                    ' The lower bound is the later of the office's definitive sync date and the
                    ' balance date. If the definitive date is earlier, rows after the balance date
                    ' are taken. Otherwise only rows after the definitive date are taken.
                    If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                        Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                    Else
                        Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                    End If

                Else
                    ' Seen from any other global office, office 1 always uses the balance date as
                    ' its lower bound.
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                    Else
                        ' A coordinating global office treats other offices the same way global
                        ' office 1 does: open-ended, from the later of the two dates.
                        If F_Coordinamento(Id_SedeGlobale) And C_Sede <> Id_sede Then
                            If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                                Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                            Else
                                Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                            End If
                        Else
                            ' For its own office, a definitive date on or after the balance date
                            ' gives a closed window, from F_DataEsercizio up to the definitive
                            ' date. BETWEEN includes both ends.
                            If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                                Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                            Else
                                Ssql = Ssql & vbCrLf & " IdDate  between " & StringaData(F_DataEsercizio())
                                Ssql = Ssql & vbCrLf & " and " & StringaData(LaDataDefSedeSynchro(C_Sede))
                            End If
                        End If
                    End If
                End If
                ' Deleting before inserting lets the insert below refill the same window for this
                ' office. Rows outside the window stay untouched.
                CreaEseguiSpImport(Ssql)
            End If
        Next

        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            Ssql = ""
            ' The handler is re-armed and Err cleared for each office, so a previous office's
            ' state does not carry over.
            On Error GoTo errori
            Err.Clear()

            Ssql = ""
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Transfershq] ("
            Ssql = Ssql & vbCrLf & "ID"
            Ssql = Ssql & vbCrLf & " ,IdDate"
            Ssql = Ssql & vbCrLf & " ,GrossTransferred"
            Ssql = Ssql & vbCrLf & " ,TransferCharges"
            Ssql = Ssql & vbCrLf & " ,NetTransferred"
            Ssql = Ssql & vbCrLf & " ,GrossBirr"
            Ssql = Ssql & vbCrLf & " ,BankCharges"
            Ssql = Ssql & vbCrLf & " ,Received"
            Ssql = Ssql & vbCrLf & " ,ExchangeRate"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IDContoBanca"
            Ssql = Ssql & vbCrLf & " ,IDContoSpese"
            Ssql = Ssql & vbCrLf & " ,Valuta"
            Ssql = Ssql & vbCrLf & " ,ExchangeRateAltraValuta"
            Ssql = Ssql & vbCrLf & " ,AmountInCurrency"
            Ssql = Ssql & vbCrLf & " ,TransferChargesAV"
            Ssql = Ssql & vbCrLf & " ,ValutaCaricata"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdSede1"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idgruppo1"
            Ssql = Ssql & vbCrLf & " ,idgruppo2"
            Ssql = Ssql & vbCrLf & " ,idgruppo3"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,numerotransazionedc"
            Ssql = Ssql & vbCrLf & " ,DCambio"
            Ssql = Ssql & vbCrLf & " ,IDContoDC"
            Ssql = Ssql & vbCrLf & " ,IdDestinazione"
            Ssql = Ssql & vbCrLf & " ,IdOrigine"
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " SELECT "
            Ssql = Ssql & vbCrLf & "ID"
            Ssql = Ssql & vbCrLf & " ,IdDate"
            Ssql = Ssql & vbCrLf & " ,GrossTransferred"
            Ssql = Ssql & vbCrLf & " ,TransferCharges"
            Ssql = Ssql & vbCrLf & " ,NetTransferred"
            Ssql = Ssql & vbCrLf & " ,GrossBirr"
            Ssql = Ssql & vbCrLf & " ,BankCharges"
            Ssql = Ssql & vbCrLf & " ,Received"
            Ssql = Ssql & vbCrLf & " ,ExchangeRate"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IDContoBanca"
            Ssql = Ssql & vbCrLf & " ,IDContoSpese"
            Ssql = Ssql & vbCrLf & " ,Valuta"
            Ssql = Ssql & vbCrLf & " ,ExchangeRateAltraValuta"
            Ssql = Ssql & vbCrLf & " ,AmountInCurrency"
            Ssql = Ssql & vbCrLf & " ,TransferChargesAV"
            Ssql = Ssql & vbCrLf & " ,ValutaCaricata"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdSede1"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idgruppo1"
            Ssql = Ssql & vbCrLf & " ,idgruppo2"
            Ssql = Ssql & vbCrLf & " ,idgruppo3"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,numerotransazionedc"
            Ssql = Ssql & vbCrLf & " ,DCambio"
            Ssql = Ssql & vbCrLf & " ,IDContoDC"
            Ssql = Ssql & vbCrLf & " ,IdDestinazione"
            Ssql = Ssql & vbCrLf & " ,IdOrigine"
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[Transfershq]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsede1  = " & C_Sede
            Ssql = Ssql & vbCrLf & " and "
            ' This window must stay identical to the delete window above, or rows would be removed
            ' without being refilled, or refilled twice.
            If Id_SedeGlobale = 1 Then
                If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                    Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    If F_Coordinamento(Id_SedeGlobale) And C_Sede <> Id_sede Then
                        If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                            Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                        End If
                    Else
                        If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                            Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            Ssql = Ssql & vbCrLf & " IdDate  between " & StringaData(F_DataEsercizio())
                            Ssql = Ssql & vbCrLf & " and " & StringaData(LaDataDefSedeSynchro(C_Sede))
                        End If
                    End If
                End If
            End If
            Ssql = Ssql & vbCrLf & " and "
            ' NOT EXISTS matches on ID alone, so a source row is skipped when its ID is already
            ' anywhere in the destination table, even outside the window or under another office.
            Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
            Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Transfershq]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ID = [" & DbSource & "].[dbo].[Transfershq].ID"
            Ssql = Ssql & vbCrLf & ")"


            CreaEseguiSpImport(Ssql)
            ' CnS was closed after building the office list and is closed again at the end of each
            ' office, so it is reopened here.
            CnS.Open(StringaSynchro)

            Ssql = "select * from Transfershq"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsede1  = " & C_Sede
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idsede1 > 1"
            End If
            ' These filters mirror the office-list query. For the fallback office, or any office
            ' they exclude, the select returns nothing and the copy loop does not run.
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                Ssql = Ssql & vbCrLf & " and idsede1 > 1 and not idsede1 = " & Id_SedeGlobale
            End If
            Ssql = Ssql & vbCrLf & " and "
            If Id_SedeGlobale = 1 Then
                If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                    Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                Else
                    If F_Coordinamento(Id_SedeGlobale) And C_Sede <> Id_sede Then
                        If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                            Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(LaDataDefSedeSynchro(C_Sede))
                        End If
                    Else
                        If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                            Ssql = Ssql & vbCrLf & " IdDate  > " & StringaData(F_DataBilancio())
                        Else
                            Ssql = Ssql & vbCrLf & " IdDate  between " & StringaData(F_DataEsercizio())
                            Ssql = Ssql & vbCrLf & " and " & StringaData(LaDataDefSedeSynchro(C_Sede))
                        End If
                    End If
                End If
            End If
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Progress setup happens only when rows exist, which also keeps the division below
            ' from using a zero RecordCount.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "Transfershq"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' The cursor moves to the last row so RecordCount is filled in, then back to the
                ' first row before copying starts.
                rrcd0.MoveLast()
                ' unita is the bar step per row. For example, a Maximum of 100 with 8 rows gives a
                ' step of 12.5.
                unita = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                posizione = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = posizione
            End If
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " Transfershq"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & rrcd0.Fields("id").Value
                ' The target row is looked up by ID through cn. If none exists, a new row is
                ' added; otherwise the existing row is overwritten with the synchro values.
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' id is written even on an existing row, where it already equals the source value.
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("Iddate").Value = rrcd0.Fields("Iddate").Value
                rrcd1.Fields("GrossTransferred").Value = rrcd0.Fields("GrossTransferred").Value
                rrcd1.Fields("TransferCharges").Value = rrcd0.Fields("TransferCharges").Value
                rrcd1.Fields("NetTransferred").Value = rrcd0.Fields("NetTransferred").Value
                rrcd1.Fields("GrossBirr").Value = rrcd0.Fields("GrossBirr").Value
                rrcd1.Fields("BankCharges").Value = rrcd0.Fields("BankCharges").Value
                rrcd1.Fields("Received").Value = rrcd0.Fields("Received").Value
                rrcd1.Fields("ExchangeRate").Value = rrcd0.Fields("ExchangeRate").Value
                rrcd1.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("IDContoBanca").Value = rrcd0.Fields("IDContoBanca").Value
                rrcd1.Fields("IDContoSpese").Value = rrcd0.Fields("IDContoSpese").Value
                rrcd1.Fields("Valuta").Value = rrcd0.Fields("Valuta").Value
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
                rrcd1.Fields("numerotransazionedc").Value = rrcd0.Fields("numerotransazionedc").Value
                rrcd1.Fields("DCambio").Value = rrcd0.Fields("DCambio").Value
                rrcd1.Fields("IDContoDC").Value = rrcd0.Fields("IDContoDC").Value
                rrcd1.Fields("IdDestinazione").Value = rrcd0.Fields("IdDestinazione").Value
                rrcd1.Fields("idorigine").Value = rrcd0.Fields("idorigine").Value
                ' Update commits the row. The Close is needed because rrcd1 is opened again for
                ' the next ID.
                rrcd1.Update()
                rrcd1.Close()

                ' If the next step would pass Maximum, the position restarts at 0 so Value stays
                ' in range. With 8 rows of 12.5 the last step lands exactly on 100 and no reset
                ' happens. With 3 rows, a step of 33.33… can round past the limit.
                If posizione + unita > ImportaParziale.ProgressBar1.Maximum Then
                    posizione = 0
                End If
                posizione = posizione + unita
                ImportaParziale.ProgressBar1.Value = posizione
                rrcd0.MoveNext()
            Loop
            ' Both are closed here so the next office can open them again.
            rrcd0.Close()
            CnS.Close()

            ' One log entry is written for each office, after its records have been copied.
            AggiornaSynchro(IdSource, "Import in " & DbOut & " Trasferimenti e Cambi Valuta", "")
        Next
        Exit Sub
' The message is shown and the routine stops after closing whatever was left open. A failing
' statement therefore stops the remaining records and offices.
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub

End Module
