' Copies purchase rows (Acquisti) from a source database into an output database, one local sede
' at a time, within a date window that each sede gets. Import_Acquisti first asks the synchro
' connection CnS which sedi have purchases after the balance date. For each sede it may first
' delete the target rows in that window, together with payment rows left without a purchase. It
' then bulk-inserts the missing rows with one INSERT ... SELECT. Depending on Sostituisci and
' Id_SedeGlobale, it also copies each row one at a time over cn, overwriting rows that already
' exist. The module-level state (sSql, arrInd, NumInd, C_Sede, rrcd0, rrcd1, CnS) is reset or
' overwritten here, and each finished sede is logged with AggiornaSynchro.
Imports ADODB
Partial Module ImportaInHq1
    Public Sub Import_Acquisti(ByRef DbOut As String, ByRef DbSource As String)
        ' Any error shows its message and stops the import. The open recordsets and the connection
        ' are closed, and no synchronisation log entry is written for that sede.
        On Error GoTo errori
        Dim Passo As Double, Avg As Double
        ' Database names go inside [ ] in the SQL below, so every "]" is doubled to keep a name
        ' such as a]b as one bracketed identifier.
        Dim DbOutSql As String = Replace(DbOut, "]", "]]")
        Dim DbSourceSql As String = Replace(DbSource, "]", "]]")
        Err.Clear()
        ' Clears the sede list left by an earlier call, so arrInd starts with a single slot.
        NumInd = 0
        ReDim arrInd(0)
        Dim RT As ADODB.Recordset
        CnS.Open(StringaSynchro)
        sSql = "select idsedelocale from Acquisti "
        sSql = sSql & vbCrLf & " where "
        ' Only sedi with a purchase after the balance date are collected; when Id_SedeGlobale is
        ' 1, sede 1 is left out of the list.
        sSql = sSql & vbCrLf & "  dataTransazione  >" & StringaData(F_DataBilancio)
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " and idsedelocale > " & 1
        End If
        sSql = sSql & vbCrLf & " group by idsedelocale "
        RT = rrcd0
        RT.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        NumInd = 0
        ' When the query returns no sede, the loop still runs once, using the caller's own
        ' Id_sede.
        If Not RT.EOF Then
            arrInd(0) = RT.Fields("idsedelocale").Value
        Else
            arrInd(0) = Id_sede
        End If

        ' The first row is already stored in arrInd(0), so the loop starts from the second row;
        ' NumInd ends as the last valid index, not the count.
        If Not RT.EOF Then RT.MoveNext()
        While Not RT.EOF
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = RT.Fields("idsedelocale").Value
            RT.MoveNext()
        End While
        RT.Close()
        CnS.Close()
        RT = Nothing
        ' PS runs from 0 to NumInd inclusive, so every collected sede is processed once, in the
        ' order the GROUP BY returned them.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            ' Deletion happens when the caller asked for replacement, or always when this is not
            ' the global sede (Id_SedeGlobale other than 1).
            If Sostituisci = True Or Id_SedeGlobale <> 1 Then
                sSql = "delete from [" & DbOutSql & "].[dbo].[acquisti]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and "
                ' Date window: the global sede, and a coordinating site handling another sede, use
                ' "after the later of the balance date and LaDataDefSede". Sede 1 uses only the
                ' balance date. Any other sede, when its LaDataDefSede is not earlier than the
                ' balance date, uses a closed range from MinoreStringaData(F_DataBilancio) to
                ' LaDataDefSede. The same branching is repeated for the insert and the row copy,
                ' so the three stay in step only if all three are edited together.
                If Id_SedeGlobale = 1 Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                    End If

                Else
                    If C_Sede = 1 Then
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                    Else
                        If Is_Coordinamento = True And C_Sede <> Id_sede Then
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                            Else
                                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        Else
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                            Else

                                sSql = sSql & vbCrLf & " dataTransazione  between " & MinoreStringaData(F_DataBilancio)
                                sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        End If

                    End If

                End If
                ' Appended to the same batch, so it runs after the purchases are deleted. It
                ' removes every payment of this sede whose purchase no longer exists in the output
                ' database, whatever its date.
                sSql = sSql & vbCrLf & " delete from [" & DbOutSql & "].[dbo].[AcquistiPagamenti]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idacquisto"
                sSql = sSql & vbCrLf & "                     FROM  [" & DbOutSql & "].[dbo].[acquisti] AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idacquisto = [" & DbOutSql & "].[dbo].[AcquistiPagamenti].idacquisto) "
                sSql = sSql & vbCrLf & "  )"
                ' The delete batch runs before the insert below, so rows removed in the window are
                ' then refilled from the source.
                CreaEseguiSpImport(sSql)
            End If
            ' A fresh statement is started here, so the delete batch is not sent again.
            sSql = ""
            sSql = sSql & vbCrLf & "INSERT INTO [" & DbOutSql & "].[dbo].[Acquisti] ("
            sSql = sSql & vbCrLf & "IdAcquisto"
            sSql = sSql & vbCrLf & " ,IDContatto"
            sSql = sSql & vbCrLf & " ,IDConto"
            sSql = sSql & vbCrLf & " ,DataTransazione"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,ImportoAcquisto"
            sSql = sSql & vbCrLf & " ,Arrotondamento"
            sSql = sSql & vbCrLf & " ,Description"
            sSql = sSql & vbCrLf & " ,Ref_Nr"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
            sSql = sSql & vbCrLf & " ,Vat"
            sSql = sSql & vbCrLf & " ,IdContoIva"
            sSql = sSql & vbCrLf & " ,Iva"
            sSql = sSql & vbCrLf & " )"
            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "IdAcquisto"
            sSql = sSql & vbCrLf & " ,IDContatto"
            sSql = sSql & vbCrLf & " ,IDConto"
            sSql = sSql & vbCrLf & " ,DataTransazione"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,ImportoAcquisto"
            sSql = sSql & vbCrLf & " ,Arrotondamento"
            sSql = sSql & vbCrLf & " ,Description"
            sSql = sSql & vbCrLf & " ,Ref_Nr"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
            sSql = sSql & vbCrLf & " ,Vat"
            sSql = sSql & vbCrLf & " ,IdContoIva"
            sSql = sSql & vbCrLf & " ,Iva"
            sSql = sSql & vbCrLf & " from [" & DbSourceSql & "].[dbo].[Acquisti]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                Else
                    sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                End If

            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                Else
                    If Is_Coordinamento = True And C_Sede <> Id_sede Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " dataTransazione  between " & MinoreStringaData(F_DataBilancio)
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))

                        End If
                    End If

                End If

            End If
            ' The NOT EXISTS, matched on IdAcquisto, skips rows already in the output database, so
            ' this insert never hits a duplicate key. Rows kept because no delete ran are left
            ' unchanged by this step.
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " NOT Exists ( select IdAcquisto  "
            sSql = sSql & vbCrLf & " from [" & DbOutSql & "].[dbo].[Acquisti]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdAcquisto = [" & DbSourceSql & "].[dbo].[Acquisti].IdAcquisto"
            sSql = sSql & vbCrLf & ")"
            CreaEseguiSpImport(sSql)
            ' The row-by-row copy runs when there was no replacement, so existing rows also
            ' receive the source values, and always for a non-global sede. When Id_SedeGlobale is
            ' 1 and Sostituisci is True, only the delete and the insert run.
            If Not Sostituisci Or Id_SedeGlobale <> 1 Then
                CnS.Open(StringaSynchro)
                sSql = "select * from Acquisti"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and "
                If Id_SedeGlobale = 1 Then
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                    End If

                Else
                    If C_Sede = 1 Then
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                    Else
                        If Is_Coordinamento = True And C_Sede <> Id_sede Then
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                            Else
                                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        Else
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
                            Else

                                sSql = sSql & vbCrLf & " dataTransazione  between " & MinoreStringaData(F_DataBilancio)
                                sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        End If
                    End If

                End If


                ' The rows are read again over CnS with the same window as the insert, so the same
                ' set of purchases is processed.
                rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    ImportaParziale.Comunica.Text = "Acquisti"
                    ImportaParziale.Refresh()
                    ImportaParziale.ProgressBar1.Visible = True
                    ' Moving to the last row before reading RecordCount gives a full count on the
                    ' keyset cursor. RecordCount is at least 1 here, so the division cannot be by
                    ' zero.
                    rrcd0.MoveLast()
                    ' Passo is the share of the bar for one row. For example, with Maximum 100 and
                    ' 4 rows, Passo is 25 and the bar shows 25, 50, 75, 100.
                    Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                    Avg = 0
                    rrcd0.MoveFirst()
                    ImportaParziale.ProgressBar1.Value = Avg
                End If
                While Not rrcd0.EOF
                    sSql = "select * from "
                    sSql = sSql & vbCrLf & " Acquisti"
                    sSql = sSql & vbCrLf & " where "
                    sSql = sSql & vbCrLf & " IdAcquisto = " & rrcd0.Fields("IdAcquisto").Value
                    ' The target row is looked up by IdAcquisto on cn, not on CnS. If it is
                    ' missing, a new row is added; otherwise the existing row is overwritten field
                    ' by field.
                    rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF Then
                        rrcd1.AddNew()
                    End If
                    rrcd1.Fields("IdAcquisto").Value = rrcd0.Fields("IdAcquisto").Value
                    rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                    rrcd1.Fields("datareport").Value = rrcd0.Fields("datareport").Value
                    rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                    rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                    rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                    rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                    rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                    rrcd1.Fields("ImportoAcquisto").Value = rrcd0.Fields("ImportoAcquisto").Value
                    rrcd1.Fields("Arrotondamento").Value = rrcd0.Fields("Arrotondamento").Value
                    rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                    rrcd1.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
                    rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                    rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value
                    rrcd1.Fields("Vat").Value = rrcd0.Fields("Vat").Value
                    rrcd1.Fields("IdContoiva").Value = rrcd0.Fields("IdContoiva").Value
                    rrcd1.Fields("Iva").Value = rrcd0.Fields("Iva").Value
                    ' Each row is saved and its recordset closed before the next IdAcquisto is
                    ' looked up, because rrcd1 is opened again on every pass.
                    rrcd1.Update()
                    rrcd1.Close()


                    ' If the next step would pass Maximum, Avg restarts from 0, so the value
                    ' assigned to the bar never goes above its Maximum.
                    If Avg + Passo > ImportaParziale.ProgressBar1.Maximum Then
                        Avg = 0
                    End If
                    Avg = Avg + Passo
                    ImportaParziale.ProgressBar1.Value = Avg
                    rrcd0.MoveNext()
                End While
                rrcd0.Close()
                CnS.Close()
            End If
            ' Written once per sede, only after that sede's delete, insert and copy have all
            ' finished; the message uses the unescaped DbOut.
            AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Acquisti - Sede " & C_Sede, "")
        Next
' Reached both after the last sede and from the error handler. With errors ignored here, each
' object is closed only if still open, and a pending AddNew or edit on rrcd1 is cancelled first.
exiterr:
        On Error Resume Next
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        If CnS.State <> ObjectStateEnum.adStateClosed Then CnS.Close()
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume clears the error state and continues at the cleanup, so the sub returns normally
        ' after the message.
        Resume exiterr

    End Sub

End Module
