' Copies payment rows for percipienti headers from DbSource into DbOut with a single INSERT ...
' SELECT run through CreaEseguiSpImport. When that call leaves errorImp set, the same rows are
' copied one at a time from the StringaSynchro connection into cn. Payments are copied only for
' headers already present in DbOut, so Import_PercipientiTesta must run first. C_Sede is not set
' here, so the date filter uses whatever branch the module variable holds on entry.
Imports ADODB

Partial Module ImportaInHq1
    Public Sub Import_PercipientiTestaPagamento(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double, Addizione As Double
        On Error GoTo Errore

        Err.Clear()
        ' Doubling "]" keeps a database name inside the square-bracket quoting below: a name a]b
        ' becomes [a]]b].
        Dim DbOutNome As String = Replace(DbOut, "]", "]]")
        Dim DbSourceNome As String = Replace(DbSource, "]", "]]")
        Ssql = ""
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOutNome & "].[dbo].[PercipientiTestaPagamento] ("
        Ssql = Ssql & vbNewLine & "IdPercipienti"
        Ssql = Ssql & vbNewLine & " ,IDConto"
        Ssql = Ssql & vbNewLine & " ,IDgruppo"
        Ssql = Ssql & vbNewLine & " ,ImportoPrelievi"
        Ssql = Ssql & vbNewLine & " ,EuroPrelievi"
        Ssql = Ssql & vbNewLine & " ,Description"
        Ssql = Ssql & vbNewLine & " ,Ref_Nr"
        Ssql = Ssql & vbNewLine & " ,DataReport"
        Ssql = Ssql & vbNewLine & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & " ,idSedeLocale"
        Ssql = Ssql & vbNewLine & " ,numerotransazione"
        Ssql = Ssql & vbNewLine & " ,Idsede"
        Ssql = Ssql & vbNewLine & " ,idValuta"
        Ssql = Ssql & vbNewLine & " ,idprogettorendiconto"
        Ssql = Ssql & vbNewLine & " ,Datapagamento"
        Ssql = Ssql & vbNewLine & " ,IdSedeAmm"
        Ssql = Ssql & vbNewLine & " )"
        Ssql = Ssql & vbNewLine & " SELECT "
        Ssql = Ssql & vbNewLine & "IdPercipienti"
        Ssql = Ssql & vbNewLine & " ,IDConto"
        Ssql = Ssql & vbNewLine & " ,IDgruppo"
        Ssql = Ssql & vbNewLine & " ,ImportoPrelievi"
        Ssql = Ssql & vbNewLine & " ,EuroPrelievi"
        Ssql = Ssql & vbNewLine & " ,Description"
        Ssql = Ssql & vbNewLine & " ,Ref_Nr"
        Ssql = Ssql & vbNewLine & " ,DataReport"
        Ssql = Ssql & vbNewLine & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & " ,idSedeLocale"
        Ssql = Ssql & vbNewLine & " ,numerotransazione"
        Ssql = Ssql & vbNewLine & " ,Idsede"
        Ssql = Ssql & vbNewLine & " ,idValuta"
        Ssql = Ssql & vbNewLine & " ,idprogettorendiconto"
        Ssql = Ssql & vbNewLine & " ,Datapagamento"
        Ssql = Ssql & vbNewLine & " ,IdSedeAmm"
        Ssql = Ssql & vbNewLine & " from [" & DbSourceNome & "].[dbo].[PercipientiTestaPagamento]"
        Ssql = Ssql & vbNewLine & " where "
        ' Each optional clause ends in " and ", so the Datapagamento condition always completes
        ' the WHERE.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbNewLine & " idsedelocale > 1 "
            Ssql = Ssql & vbNewLine & " and "
        End If
        ' Not binds after the comparison and before And, so this filter is added only when
        ' F_Coordinamento's result is true or nonzero and the two branch ids differ.
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbNewLine & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbNewLine & " and "
        End If
        ' Rows must be newer than both the balance date and the date LaDataDefSedeSynchro gives
        ' for C_Sede.
        Ssql = Ssql & vbNewLine & " Datapagamento > " & StringaData(F_DataBilancio)
        Ssql = Ssql & vbNewLine & " and Datapagamento > " & StringaData(LaDataDefSedeSynchro(C_Sede))
        Ssql = Ssql & vbNewLine & " and "
        ' A payment whose IdPercipienti has no header in DbOut is left out.
        Ssql = Ssql & vbNewLine & " Exists ( select IdPercipienti  "
        Ssql = Ssql & vbNewLine & " from [" & DbOutNome & "].[dbo].[PercipientiTesta]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " IdPercipienti = [" & DbSourceNome & "].[dbo].[PercipientiTestaPagamento].IdPercipienti"
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " and "
        ' ComodoAutoNumberSede is the only match key, so running the import again inserts no
        ' payment twice.
        Ssql = Ssql & vbNewLine & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbNewLine & " from [" & DbOutNome & "].[dbo].[PercipientiTestaPagamento]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " ComodoAutoNumberSede = [" & DbSourceNome & "].[dbo].[PercipientiTestaPagamento].ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & ")"
        CreaEseguiSpImport(Ssql)

        ' The fallback repeats the branch and date filters but not the Exists and NOT EXISTS
        ' checks. CnS must be closed here, because it is opened again.
        If errorImp Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from PercipientiTestaPagamento"
            Ssql = Ssql & vbNewLine & " where "
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbNewLine & " idsedelocale > 1 "
                Ssql = Ssql & vbNewLine & " and "
            End If
            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                Ssql = Ssql & vbNewLine & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                Ssql = Ssql & vbNewLine & " and "
            End If
            Ssql = Ssql & vbNewLine & " Datapagamento > " & StringaData(F_DataBilancio)
            Ssql = Ssql & vbNewLine & " and Datapagamento > " & StringaData(LaDataDefSedeSynchro(C_Sede))
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "PercipientiTestaPagamento"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' RecordCount is read after MoveLast so it covers the whole keyset. For example, a
                ' Maximum of 100 and 8 rows give 12.5 per row, and CInt(12.5) shows 12 because it
                ' rounds to even.
                rrcd0.MoveLast()
                Addizione = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)
                Avanzamento = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(Avanzamento)
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbNewLine & " PercipientiTestaPagamento"
                Ssql = Ssql & vbNewLine & " where "
                Ssql = Ssql & vbNewLine & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
                ' An existing payment with the same ComodoAutoNumberSede is overwritten on cn;
                ' otherwise a new row is added.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1!IdPercipienti = rrcd0!IdPercipienti
                rrcd1!idconto = rrcd0!idconto
                rrcd1!IdGruppo = rrcd0!IdGruppo
                rrcd1!ImportoPrelievi = rrcd0!ImportoPrelievi
                rrcd1!EuroPrelievi = rrcd0!EuroPrelievi
                rrcd1!Description = rrcd0!Description
                rrcd1!Ref_Nr = rrcd0!Ref_Nr
                rrcd1!DataReport = rrcd0!DataReport
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1!NumeroTransazione = rrcd0!NumeroTransazione
                rrcd1!idsede = rrcd0!idsede
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!idprogettorendiconto = rrcd0!idprogettorendiconto
                rrcd1!Datapagamento = rrcd0!Datapagamento
                rrcd1!IdSedeAmm = rrcd0!IdSedeAmm

                rrcd1.Update()
                ' A record still in edit mode after Update has its pending changes discarded, so
                ' the Close that follows does not fail.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                ' Resetting to 0 keeps the summed Double step from pushing Value past Maximum.
                If Avanzamento + Addizione > ImportaParziale.ProgressBar1.Maximum Then
                    Avanzamento = 0
                End If
                Avanzamento = Avanzamento + Addizione
                ImportaParziale.ProgressBar1.Value = CInt(Avanzamento)

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' The log entry is written only when no error occurred, because the error path ends at
        ' Chiudi without reaching this line.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Percipienti - Pagamenti", "")
        Exit Sub
' Any error shows its message, then jumps to Chiudi, which ends the import for this table.
Errore:
        MsgBox(Err.Description)
        Resume Chiudi
Chiudi:
        ' Cleanup ignores its own errors, so a recordset that is already closed does not raise a
        ' second message.
        On Error Resume Next
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' Only the fallback opens CnS, so it is closed only when errorImp is set.
        If errorImp And CnS.State <> ObjectStateEnum.adStateClosed Then CnS.Close()
    End Sub
End Module
