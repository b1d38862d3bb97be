' Copies payroll detail rows for one site between databases in two ways. The first is a set-based
' INSERT…SELECT from the source database into the output database, run through CreaEseguiSpImport.
' The second is a row-by-row upsert that reads through the synchronisation connection CnS and
' writes through cn, keyed on ComodoAutoNumberSede. The second routine does only the row-by-row
' part, for local-charge account rows grouped by state. Both routines share module-level
' recordsets, connections and the sSql buffer, and show progress on the ImportaParziale form. Each
' records the run with AggiornaSynchro only when it reaches its end without an error.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Partial Module ImportaInHq1

    ''' <summary>
    ''' DbOut and DbSource are database names spliced into three-part table names, and C_Sede is
    ''' concatenated into the SQL as a number; a row qualifies only when its busta header already
    ''' exists in the output database and is dated after the cutoff chosen further down.
    ''' </summary>
    Public Sub Import_BustePagaIrpef(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        Dim ti As Double
        Dim tdiv As Double

        On Error GoTo ERR_DB
        Err.Clear()
        sSql = ""

        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BustePagaIrpef] ("

        sSql = sSql & vbCrLf & "idbusta"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " ,ImportoDare"
        sSql = sSql & vbCrLf & " ,ImportoAvere"
        sSql = sSql & vbCrLf & " ,Comodoautonumbersede"
        sSql = sSql & vbCrLf & " ,idsedelocale"

        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "idbusta"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " ,ImportoDare"
        sSql = sSql & vbCrLf & " ,ImportoAvere"
        sSql = sSql & vbCrLf & " ,Comodoautonumbersede"
        sSql = sSql & vbCrLf & " ,idsedelocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[BustePagaIrpef]"
        sSql = sSql & vbCrLf & " where "
        ' Detail rows whose busta header is missing from the output database are left out, so
        ' headers have to be imported before these lines.
        sSql = sSql & vbCrLf & " Exists ( select IdBusta " & " "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdBusta = [" & DbSource & "].[dbo].[BustePagaIrpef].IdBusta"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        ' Skipping ComodoAutoNumberSede values already present in the output table keeps a rerun
        ' from inserting the same row twice; rows already there are not updated by this statement.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede " & " "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[BustePagaIrpef]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[BustePagaIrpef].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " idsedelocale = " & C_Sede
        ' This second Exists repeats the header check with a date limit added, so the cutoff is
        ' compared with the header's DataBusta, not with any date on the detail row.
        sSql = sSql & vbCrLf & " and Exists ( select idbusta " & " "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idbusta = [" & DbSource & "].[dbo].[BustePagaIrpef].idbusta"
        sSql = sSql & vbCrLf & " and "
        ' The cutoff has four cases. When Id_SedeGlobale is 1 it is the later of
        ' LaDataDefSede(C_Sede) and F_DataBilancio(). For site 1 otherwise it is the balance date
        ' via MinoreStringaData. For a coordinating site importing itself it is the later date via
        ' MinoreStringaData. Any other site takes rows after the balance date, or, when its own
        ' date is not earlier, only rows between the two. For example, balance date B and a later
        ' site date S give DataBusta between B and S.
        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio())
            Else
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
            End If
        Else
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData((F_DataBilancio()))
            Else
                If Is_Coordinamento And C_Sede = Id_SedeGlobale Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio())
                    Else
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))
                    End If
                Else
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
        ' CnS is opened only after the insert has been handed over; if it is still open from
        ' earlier, Open raises and control goes to ERR_DB.
        Call CreaEseguiSpImport(sSql)
        CnS.Open(StringaSynchro)


        ' The second pass repeats the site and date filter on the tables reached through CnS but
        ' drops the NOT Exists, so rows already present in cn are rewritten as well as missing
        ' ones added.
        sSql = "select * from BustePagaIrpef"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idsedelocale  =" & C_Sede
        sSql = sSql & vbCrLf & " and Exists ( select idbusta " & " "
        sSql = sSql & vbCrLf & " from bustetesta "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idbusta = BustePagaIrpef.idbusta"
        sSql = sSql & vbCrLf & " and "
        If Id_SedeGlobale = 1 Then
            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio())
            Else
                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
            End If
        Else
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData((F_DataBilancio()))
            Else
                If Is_Coordinamento And C_Sede = Id_SedeGlobale Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio())
                    Else
                        sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))
                    End If
                Else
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
        rrcd0.Open(sSql, CnS, adOpenKeyset, adLockPessimistic)

        If rrcd0.EOF = False Then
            ImportaParziale.Comunica.Text = "BustePagaIrpef"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast before MoveFirst lets RecordCount cover the whole set before it becomes the
            ' divisor; the block runs only on a non-empty set, so the count is never zero. With a
            ' Maximum of 100 and 400 rows, each row advances the bar by 0.25.
            rrcd0.MoveLast()
            tdiv = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            ti = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = ti
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
            sSql = "select * from "
            sSql = sSql & vbCrLf & " BustePagaIrpef"

            sSql = sSql & vbCrLf & " where comodoautonumbersede=" & rrcd0.Fields("ComodoAutoNumberSede").Value
            ' Each source row is looked up in cn by ComodoAutoNumberSede; when absent, AddNew
            ' creates it, otherwise the found row is overwritten, so that key is the row's
            ' identity across the two databases.
            rrcd1.Open(sSql, cn, adOpenKeyset, adLockPessimistic)
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            End If

            rrcd1.Fields("IdBusta").Value = rrcd0.Fields("IdBusta").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
            rrcd1.Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Update()
            rrcd1.Close()

            ' Resetting ti before it would pass Maximum keeps the value assigned to ProgressBar1
            ' within the bar's range, which would otherwise raise; rounding in tdiv can push the
            ' last step over.
            If ti + tdiv > ImportaParziale.ProgressBar1.Maximum Then
                ti = 0
            End If

            ti = ti + tdiv
            ImportaParziale.ProgressBar1.Value = ti
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        CnS.Close()
        ' The log entry is reached only when every row has been written; the error path leaves
        ' before it.
        Call AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Buste Paga - Tasse", "")

        Exit Sub
' An error is shown, what is open is closed and the import stops without the log.
ERR_DB:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub

    ''' <summary>
    ''' Local-charge account rows are copied per state (idStato). The states are each idStato above
    ''' 1 in the synchronisation data, or the local site's own state when there are none. A state is
    ''' filled from CnS into cn only if cn holds no row for it yet, and then with at most five rows.
    ''' </summary>
    Public Sub Import_BustePagaLocoLocalCharges(ByRef DbOut As String, ByRef DbSource As String)
        Dim ti As Double
        Dim tdiv As Double
        Dim NumAgg As Double
        Dim Idx As Short

        ' When V_vellalor is set nothing is imported and no synchronisation record is written.
        If V_vellalor = True Then
            Exit Sub
        End If

        On Error GoTo ERR_DB
        NumInd = 0
        ' arrInd starts with one slot and grows with ReDim Preserve, so index NumInd is always the
        ' last filled entry.
        ReDim arrInd(NumInd)
        CnS.Open(StringaSynchro)
        sSql = "select idStato from BustePagaLocoLocalCharges "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & "  idstato > 1"
        sSql = sSql & vbCrLf & " group by idStato "
        rrcd0.Open(sSql, CnS, adOpenKeyset, adLockPessimistic)
        NumInd = 0
        If rrcd0.EOF = False Then
            arrInd(NumInd) = rrcd0.Fields("IdStato").Value
        Else
            ' With no state above 1 in the synchronisation data, the list falls back to the state
            ' stored in elencosedi for Id_sede, so the loop below still runs once.
            arrInd(NumInd) = CaricaValore("elencosedi", "idstato", "idsede", Id_sede)
        End If

        ' The first row is already stored at index 0, so it is stepped past before the loop
        ' appends the rest.
        If rrcd0.EOF = False Then
            rrcd0.MoveNext()
        End If

        Do While rrcd0.EOF = False
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rrcd0.Fields("IdStato").Value
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        For PS = 0 To NumInd
            NumAgg = arrInd(PS)

            Err.Clear()
            sSql = ""
            ' A state that already has rows in cn is left untouched; only empty states are filled,
            ' so a rerun does not add to a state it has already populated.
            sSql = "select TOP 5 * from BustePagaLocoLocalCharges"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idstato  = " & NumAgg
            rrcd3.Open(sSql, cn, adOpenKeyset, adLockPessimistic)

            If rrcd3.EOF = False Then
                rrcd3.Close()
            Else
                rrcd3.Close()
                CnS.Open(StringaSynchro)
                sSql = sSql & vbCrLf & "delete from BustePagaLocoLocalCharges"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idstato  = " & NumAgg
                cn.Execute(sSql)

                sSql = "select TOP 5 * from BustePagaLocoLocalCharges"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idstato  = " & NumAgg
                ' Descending order with TOP 5 picks the five highest ComodoAutoNumberSede values
                ' for the state.
                sSql = sSql & vbCrLf & " order by ComodoAutoNumberSede desc"
                rrcd0.Open(sSql, CnS, adOpenKeyset, adLockPessimistic)
                If rrcd0.EOF = False Then

                    ImportaParziale.Comunica.Text = "BustePagaLocoLocalCharges"
                    ImportaParziale.Refresh()
                    ImportaParziale.ProgressBar1.Visible = True
                    rrcd0.MoveLast()
                    tdiv = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                    ti = 0
                    rrcd0.MoveFirst()
                    ImportaParziale.ProgressBar1.Value = ti
                End If
                Idx = 0
                Do While rrcd0.EOF = False
                    Idx = Idx + 1
                    ' Idx caps the copy at five rows, matching the TOP 5 of the query; any further
                    ' rows are only stepped past.
                    If Idx > 5 Then
                    Else
                        sSql = "select * from "
                        sSql = sSql & vbCrLf & " BustePagaLocoLocalCharges"
                        sSql = sSql & vbCrLf & " where "
                        sSql = sSql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
                        ' As in the IRPEF routine, a missing key gets AddNew and an existing one
                        ' is overwritten with the synchronisation values.
                        rrcd1.Open(sSql, cn, adOpenKeyset, adLockPessimistic)
                        If rrcd1.EOF = True Then
                            rrcd1.AddNew()
                        End If
                        rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                        rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                        rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                        rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                        rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                        rrcd1.Update()
                        rrcd1.Close()

                        If ti + tdiv > ImportaParziale.ProgressBar1.Maximum Then
                            ti = 0
                        End If

                        ti = ti + tdiv
                        ImportaParziale.ProgressBar1.Value = ti
                    End If

                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                ' CnS is opened for each empty state and closed here, so the next iteration can
                ' open it again.
                CnS.Close()
            End If
        Next
        Call AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Buste Paga Loco - Conti di Base Oneri", "")

        Exit Sub
ERR_DB:
        MsgBox(Err.Description)
        ' Resume ERR_CHIUDI clears the error state so the cleanup runs under On Error Resume Next.
        ' There, closing something already closed, or cancelling with no pending edit, raises
        ' nothing further. AggiornaSynchro is not reached on this path.
        Resume ERR_CHIUDI
ERR_CHIUDI:
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        rrcd0.Close()
        rrcd3.Close()
        CnS.Close()

    End Sub


End Module
