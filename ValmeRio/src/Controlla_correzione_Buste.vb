''' <summary>
''' Classifies a transaction by probing the tables that can own it and by matching the Form text of
''' its row in partitadoppiaCollegate. The transaction is named by the shared pair N_transizione and
''' Sede_Passaggio, or by the N_transizioneRipartita and Sede_PassaggioRipartita pair for split
''' entries. Each check returns True on a match and leaves the ids a caller needs, such as Id_Busta,
''' Id_Transferhq or N_riga, in shared variables; several also replace N_transizione with the linked
''' row's numerotransazione, so later checks see the new number. For split entries,
''' ControllaSeRipartizioni finds the origin pair, CaricaTempRipartizioni copies the split lines
''' into TempLgg plus NomePc with each line's share of the origin amount, and
''' ControllaRipaMultiRighe can regroup them into TempLggMR plus NomePc. All SQL is built by
''' concatenation into the shared variables sql and tblinput1 and runs on the shared connection cn.
''' </summary>
Module Controlla_correzione_Buste
    ''' <summary>
    ''' Origin transaction number of a split. ControllaSeRipartizioni sets it from
    ''' Numerotransazioneorigine; the Ripartita checks and the CaricaTempRipartizioni loaders read
    ''' it, and the loaders write it into every temp row as NumeroTransazioneOrigine.
    ''' </summary>
    Public N_transizioneRipartita As Double
    ''' <summary>
    ''' Site of the split origin, set with N_transizioneRipartita from idsedeorigine. The loaders
    ''' compare it with partitadoppiaripartizioni.idsede and partitadoppia.IdSede when they look up
    ''' the origin lines.
    ''' </summary>
    Public Sede_PassaggioRipartita As Double
    ''' <summary>
    ''' Storno transaction number for the temp line being loaded. The loaders reset it to 0 before
    ''' each line. ControllaSeRipartisci fills it from the linked row, or the account-match query
    ''' fills it, and the value is then stored as NumeroTransazioneStorno.
    ''' </summary>
    Public N_transizioneStorno As Double
    ''' <summary>
    ''' Site paired with N_transizioneStorno. It follows the same reset-then-fill cycle per line and
    ''' is stored as IdSedeStorno.
    ''' </summary>
    Public Sede_PassaggioStorno As Double
    ''' <summary>
    ''' Private scratch value. It holds the contact id passed to F_LocalStaff and, in the donation
    ''' checks, the IdDonazioneRicevuta value. Because it is a Double, assigning a field value that
    ''' cannot convert to a number raises an error.
    ''' </summary>
    Private C_ContP As Double
    ''' <summary>
    ''' Reports whether the split origin pair has a row in bustetesta, matched on idsedelocale, or
    ''' in BustePaga2024, matched on IdSede. Both tables are queried in turn; a hit in either makes
    ''' the result True, and the second query can only set True, never clear it. Unlike
    ''' Controlla_BustePagaRip, rows in bustetesta whose idsedelocale is null or 0 are not moved to
    ''' Id_SedeGlobale first, so the site filter here does not find them.
    ''' </summary>
    Public Function VerificaBustePaga() As Boolean
        Dim RrStr As New ADODB.Recordset
        VerificaBustePaga = False

        ' If IsNt reports True for either member of the pair, the function returns False without
        ' touching the database.
        If IsNt(N_transizioneRipartita) = True Then Exit Function
        If IsNt(Sede_PassaggioRipartita) = True Then Exit Function

        tblinput1 = "SELECT * FROM bustetesta WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(N_transizioneRipartita)
        ' The guard above has already returned when IsNt is True for the site, so whenever
        ' execution reaches this point the site clause is appended.
        If IsNt(Sede_PassaggioRipartita) = False Then
            tblinput1 = tblinput1 + " And idsedelocale = " + CStr(Sede_PassaggioRipartita)
        End If

        ' Only emptiness is tested. The recordset is closed at once so the same RrStr object can
        ' be reopened for the second table.
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
        Else
            RrStr.Close()
            VerificaBustePaga = True
        End If

        ' The second lookup runs even when the first one matched. It filters on IdSede, because
        ' BustePaga2024 names its site column differently from bustetesta.
        tblinput1 = "SELECT * FROM BustePaga2024 WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(N_transizioneRipartita)
        If IsNt(Sede_PassaggioRipartita) = False Then
            tblinput1 = tblinput1 + " And IdSede = " + CStr(Sede_PassaggioRipartita)
        End If

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            VerificaBustePaga = True
            RrStr.Close()
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Performs the same two-table existence test as VerificaBustePaga for the pair passed as Nr
    ''' and NrSede, so a caller can test any transaction without setting the shared variables. Nr
    ''' and NrSede are only read.
    ''' </summary>
    Public Function Controlla_BustePagaRip(Nr As Double, NrSede As Double) As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_BustePagaRip = False

        If IsNt(Nr) = True Then Exit Function
        If IsNt(NrSede) = True Then Exit Function

        ' Rows in bustetesta whose idsedelocale is null or 0 are first assigned Id_SedeGlobale, so
        ' a row saved without a site matches when NrSede is the current global site. Example: with
        ' Id_SedeGlobale = 3, a row with idsedelocale 0 becomes 3; it then matches NrSede = 3 and
        ' no other site. This update changes stored data on every call.
        EseguiSqlComm("update bustetesta set idsedelocale = " + CStr(Id_SedeGlobale) + " where idsedelocale is null or idsedelocale =0")
        tblinput1 = "SELECT * FROM bustetesta WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(Nr)
        If IsNt(NrSede) = False Then
            tblinput1 = tblinput1 + " And idsedelocale = " + CStr(NrSede)
        End If

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
        Else
            RrStr.Close()
            Controlla_BustePagaRip = True
        End If

        ' The second table is checked whatever the first one returned, so a row in either table
        ' makes the result True.
        tblinput1 = "SELECT * FROM BustePaga2024 WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(Nr)
        If IsNt(NrSede) = False Then
            tblinput1 = tblinput1 + " And IdSede = " + CStr(NrSede)
        End If

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            Controlla_BustePagaRip = True
            RrStr.Close()
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Looks up the current transaction in bustetesta. If a row is found, the function leaves its
    ''' IdBusta in Id_Busta, returns True and sets CorreggiBusta, and sets Controlla_Buste_Paga_loco
    ''' when F_LocalStaff accepts the row's contact. When no row exists, the result and the loco
    ''' flag are False, and CorreggiBusta and Id_Busta keep whatever values they had before the
    ''' call.
    ''' </summary>
    Public Function Controlla_Buste_Paga() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_Buste_Paga = False
        ' The loco flag is reset on entry so that a value left by an earlier call or by
        ' Controlla_BustePagaPagamento does not carry into this result.
        Controlla_Buste_Paga_loco = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        ' Missing sites are normalised the same way as in Controlla_BustePagaRip before the site
        ' filter is applied.
        EseguiSqlComm("update bustetesta set idsedelocale = " + CStr(Id_SedeGlobale) + " where idsedelocale is null or idsedelocale =0")
        tblinput1 = "SELECT * FROM bustetesta WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(N_transizione)
        If IsNt(Sede_Passaggio) = False Then
            tblinput1 = tblinput1 + " And idsedelocale = " + CStr(Sede_Passaggio)
        End If

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
        Else
            ' Only the first matching row is read. The contact id kept in C_ContP decides which
            ' branch follows.
            RrStr.MoveFirst()
            Id_Busta = RrStr.Fields("IdBusta").Value
            C_ContP = RrStr.Fields("idContatto").Value
            ' When F_LocalStaff accepts the contact, the result, the loco flag and CorreggiBusta
            ' all become True, and the site number plays no part.
            If F_LocalStaff(C_ContP) = True Then
                Controlla_Buste_Paga_loco = True
                CorreggiBusta = True
                Controlla_Buste_Paga = True
                RrStr.Close()
            Else
                ' This branch is reached only after F_LocalStaff returned False for the same
                ' C_ContP. The function is asked again, and a True answer here gives the same
                ' outcome as the branch above.
                If Controlla_Buste_Paga_loco = False Then
                    If F_LocalStaff(C_ContP) = True Then
                        Controlla_Buste_Paga_loco = True
                        CorreggiBusta = True
                        Controlla_Buste_Paga = True
                        RrStr.Close()
                        Exit Function
                    End If
                End If
                RrStr.Close()
                Controlla_Buste_Paga = True
                CorreggiBusta = True
                ' For a contact that F_LocalStaff does not accept, CorreggiBusta is True except at
                ' site 1. Sede_Passaggio = 1 gives a True result with CorreggiBusta False, while
                ' Sede_Passaggio = 2 gives both True.
                If Sede_Passaggio = 1 Then CorreggiBusta = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Existence test only: True when BustePaga2024 holds a row for N_transizione with IdSede =
    ''' Sede_Passaggio. No id is copied out and no shared flag changes.
    ''' </summary>
    Public Function Controlla_Buste_Paga2024() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_Buste_Paga2024 = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        tblinput1 = "SELECT * FROM BustePaga2024 WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(N_transizione)
        If IsNt(Sede_Passaggio) = False Then
            tblinput1 = tblinput1 + " And IdSede = " + CStr(Sede_Passaggio)
        End If

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            Controlla_Buste_Paga2024 = True
            RrStr.Close()
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' The same existence test as Controlla_Buste_Paga2024, applied to the split origin pair that
    ''' ControllaSeRipartizioni sets.
    ''' </summary>
    Public Function Controlla_Buste_Paga2024Ripartita() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_Buste_Paga2024Ripartita = False

        If IsNt(N_transizioneRipartita) = True Then Exit Function
        If IsNt(Sede_PassaggioRipartita) = True Then Exit Function

        tblinput1 = "SELECT * FROM BustePaga2024 WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(N_transizioneRipartita)
        If IsNt(Sede_PassaggioRipartita) = False Then
            tblinput1 = tblinput1 + " And IdSede = " + CStr(Sede_PassaggioRipartita)
        End If

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            Controlla_Buste_Paga2024Ripartita = True
            RrStr.Close()
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Finds the current transaction in Percipientitesta and leaves the first row's IdPercipienti
    ''' in Id_percipienti. Errore is cleared on entry and raised when IsNt reports False for the
    ''' row's AccontiPagamenti, so a True result can come with Errore either True or False, and the
    ''' caller must read both.
    ''' </summary>
    Public Function Controlla_Percipienti() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_Percipienti = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        ' Rows in Percipientitesta without a site are moved to Id_SedeGlobale before the lookup,
        ' as is done for bustetesta elsewhere in this module.
        EseguiSqlComm("update Percipientitesta set idsedelocale = " + CStr(Id_SedeGlobale) + " where idsedelocale is null or idsedelocale =0")
        Errore = False

        tblinput1 = "SELECT * FROM Percipientitesta WHERE NumeroTransazione = "
        tblinput1 = tblinput1 + CStr(N_transizione)
        ' The guard above guarantees that IsNt reports False for the site here, so the first
        ' branch is the one that runs and the Else part appends nothing.
        If IsNt(Sede_Passaggio) = False Then
            tblinput1 = tblinput1 + " And idsedelocale = " + CStr(Sede_Passaggio)
        Else
            If IsNt(Sede_Passaggio) = False Then
                tblinput1 = tblinput1 + " And idsedelocale = " + CStr(Sede_Passaggio)
            End If
        End If

        ' The handler is installed after the SQL is built. From here on, a failure in Open or in a
        ' field read returns False, and Errore keeps the value it had reached when the failure
        ' occurred.
        On Error GoTo ControlErr

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            RrStr.MoveFirst()
            Id_percipienti = RrStr.Fields("IdPercipienti").Value
            If IsNt(RrStr.Fields("AccontiPagamenti").Value) = False Then
                Errore = True
            End If
            RrStr.Close()
            Controlla_Percipienti = True
        End If

        Exit Function
ControlErr:
        Controlla_Percipienti = False

    End Function
    ''' <summary>
    ''' Finds the current transaction in bustetestapagamento, joined to bustetesta to obtain the
    ''' contact. On success it leaves Id_Busta, Id_BustaPagamento and CorreggiBusta = True, and sets
    ''' Controlla_Buste_Paga_loco when F_LocalStaff accepts the contact. Unlike
    ''' Controlla_Buste_Paga, the site filter is appended without a test, and missing idsedelocale
    ''' values are not normalised first.
    ''' </summary>
    Public Function Controlla_BustePagaPagamento() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_BustePagaPagamento = False
        Controlla_Buste_Paga_loco = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        ' The inner join drops rows of bustetestapagamento whose idbusta has no matching
        ' bustetesta row, so such rows are not found even when they carry the right transaction
        ' number.
        tblinput1 = "SELECT bustetestapagamento.*, bustetesta.idcontatto FROM bustetestapagamento"
        tblinput1 = tblinput1 + vbCrLf + " inner join bustetesta on"
        tblinput1 = tblinput1 + vbCrLf + " bustetesta.idbusta = bustetestapagamento.idbusta"
        tblinput1 = tblinput1 + vbCrLf + " WHERE bustetestapagamento.NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + vbCrLf + " And bustetestapagamento.idsedelocale = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        RrStr.MoveFirst()
        Id_Busta = RrStr.Fields("IdBusta").Value
        Id_BustaPagamento = RrStr.Fields("id").Value
        C_ContP = RrStr.Fields("idContatto").Value
        ' The first check uses the contact returned by the join.
        If F_LocalStaff(C_ContP) = True Then
            Controlla_Buste_Paga_loco = True
            CorreggiBusta = True
        End If
        ' When the first check fails, the bustetesta row is read again by idbusta alone, with no
        ' site filter, and its contact is checked again. If that row is not found, the function
        ' returns False even though Id_Busta, Id_BustaPagamento and C_ContP have already been set.
        If Controlla_Buste_Paga_loco = False Then
            RrStr.Close()
            tblinput1 = "SELECT * FROM bustetesta WHERE idbusta = " + CStr(Id_Busta)
            RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If RrStr.EOF = True Then
                RrStr.Close()
                Exit Function
            End If
            C_ContP = RrStr.Fields("idContatto").Value
            If F_LocalStaff(C_ContP) = True Then
                Controlla_Buste_Paga_loco = True
                CorreggiBusta = True
            End If
        End If

        ' Success sets CorreggiBusta to True whatever the loco outcome, so the loco flag is the
        ' only output that tells the two cases apart.
        RrStr.Close()
        Controlla_BustePagaPagamento = True
        CorreggiBusta = True
        Exit Function
' On error the result is False. Resume Next lets the Close call run even when RrStr was never
' opened.
ControlErr:
        Controlla_BustePagaPagamento = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Finds the current transaction in Percipientitestapagamento and leaves the first row's
    ''' IdPercipienti and id in Id_percipienti and id_PercipientiPagamento. Errore is cleared on
    ''' entry and raised once a row is found, before the fields are read. A field-read error
    ''' therefore returns False with Errore left True.
    ''' </summary>
    Public Function Controlla_PercipientiPagamento() As Boolean
        Dim RrStr As New ADODB.Recordset
        Errore = False
        Controlla_PercipientiPagamento = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        tblinput1 = "SELECT * FROM Percipientitestapagamento"
        tblinput1 = tblinput1 + " WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And Percipientitestapagamento.idsedelocale = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        Errore = True
        RrStr.MoveFirst()
        Id_percipienti = RrStr.Fields("IdPercipienti").Value
        id_PercipientiPagamento = RrStr.Fields("id").Value
        RrStr.Close()
        Controlla_PercipientiPagamento = True

        Exit Function
ControlErr:
        Controlla_PercipientiPagamento = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Reads the first donazioniincassi row of the current transaction. It returns True when IsNt
    ''' reports False for IdDonazioneRicevuta and leaves that row's IdAutonumber in N_riga. On the
    ''' same row it gives the opposite answer to Controlla_DonazioniLibere, barring errors.
    ''' </summary>
    Public Function Controlla_Donazioni() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_Donazioni = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        tblinput1 = "SELECT * FROM donazioniincassi WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If

        ' No MoveFirst is needed, because a freshly opened non-empty recordset is already on its
        ' first row. If the field value cannot be converted to the Double C_ContP, the error goes
        ' to the handler and the result is False.
        C_ContP = RrStr.Fields("IdDonazioneRicevuta").Value
        If IsNt(C_ContP) = False Then
            Controlla_Donazioni = True
            N_riga = RrStr.Fields("IdAutonumber").Value
            RrStr.Close()
        Else
            RrStr.Close()
        End If
        Exit Function
ControlErr:
        Controlla_Donazioni = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' The complement of Controlla_Donazioni. It returns True when IsNt reports True for the first
    ''' row's IdDonazioneRicevuta, and then leaves that row's IdAutonumber in N_riga.
    ''' </summary>
    Public Function Controlla_DonazioniLibere() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_DonazioniLibere = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        tblinput1 = "SELECT * FROM donazioniincassi WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If

        ' The field is copied into C_ContP only when it holds a value, which keeps a conversion
        ' error off the path where IsNt is True. The decision below reads the field directly
        ' rather than C_ContP.
        If IsNt(RrStr.Fields("IdDonazioneRicevuta").Value) = False Then C_ContP = RrStr.Fields("IdDonazioneRicevuta").Value
        If IsNt(RrStr.Fields("IdDonazioneRicevuta").Value) = True Then
            Controlla_DonazioniLibere = True
            N_riga = RrStr.Fields("IdAutonumber").Value
            RrStr.Close()
        Else
            RrStr.Close()
        End If
        Exit Function
ControlErr:
        Controlla_DonazioniLibere = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Existence test on donazioniinviate for the current transaction. On a hit, the first row's
    ''' IdDistinta is left in Id_Distinta.
    ''' </summary>
    Public Function Controlla_SadInvii() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_SadInvii = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        tblinput1 = "SELECT * FROM donazioniinviate WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If

        RrStr.MoveFirst()
        Id_Distinta = RrStr.Fields("IdDistinta").Value
        RrStr.Close()
        Controlla_SadInvii = True

        Exit Function
ControlErr:
        Controlla_SadInvii = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Decides whether the current transaction is a plain Transfershq entry. The more specific
    ''' checks run first, and a True from any of them makes this function return False. Their side
    ''' effects on N_transizione and Id_Transferhq remain after the return. Only when all of them
    ''' return False is Transfershq searched for the number as NumeroTransazione or
    ''' NumeroTransazioneDC, and a hit leaves the first row's id in Id_Transferhq.
    ''' </summary>
    Public Function Controlla_Transfers() As Boolean
        Controlla_Transfers = False

        If IsNt(Sede_Passaggio) = True Then Exit Function
        If IsNt(N_transizione) = True Then Exit Function
        ' Order matters, because each check reads N_transizione as the previous one left it.
        ' Controlla_Prestiti and ControllaSeInviaProj can replace N_transizione and still return
        ' False when their Transfershq row is missing, so every later check, and the final query,
        ' use the new number.
        If Controlla_Prestiti() = True Then Exit Function
        If ControllaSeAcquistoValuta() = True Then Exit Function

        If ControllaSeInviaProj() = True Then Exit Function
        If ControllaSeCambio() = True Then Exit Function

        ' ControllaSeIntroito and ControllaSeIntroitoLoco each call ControllaSeCambio first. After
        ' the ControllaSeCambio call above has returned False, that repeat sees the same
        ' N_transizione, so only their own Form test decides.
        If ControllaSeIntroito() = True Then Exit Function
        If ControllaSeIntroitoLoco() = True Then Exit Function
        If ControllaSeProjToOng() = True Then Exit Function

        ' The parentheses keep the OR of the two number columns apart from the site filter.
        ' Without them, the idsede1 condition would bind only to NumeroTransazioneDC.
        tblinput1 = "SELECT * FROM Transfershq WHERE "
        tblinput1 = tblinput1 + " ("
        tblinput1 = tblinput1 + vbCrLf + " NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + "  OR "
        tblinput1 = tblinput1 + vbCrLf + " NumeroTransazioneDC = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " )"
        tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)

        ' When the F_ContoInviiDaloco account differs from F_ContoTransfers, the transaction is
        ' excluded if partitadoppia holds a line with the same number on the F_ContoInviiDaloco or
        ' F_ContoTransfersDaLoco account. Example with accounts 12 and 15: the appended text is
        ' "and not exists ( SELECT * FROM partitadoppia WHERE NumeroTransazione = N And idsede1 =
        ' S and ( idconto = 12 or idconto = 15) )".
        If F_ContoInviiDaloco() <> F_ContoTransfers() Then
            If IsNt(F_ContoInviiDaloco()) = False Or IsNt(F_ContoTransfersDaLoco()) = False Then
                tblinput1 = tblinput1 + " and not exists ("
                tblinput1 = tblinput1 + " SELECT * FROM partitadoppia WHERE NumeroTransazione = " + CStr(N_transizione)
                tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)
                tblinput1 = tblinput1 + " and (    "
                ' The word "or" is added only when both accounts are present. The outer test
                ' guarantees that at least one account is present, so the bracket never ends up
                ' empty.
                If IsNt(F_ContoInviiDaloco()) = False Then
                    tblinput1 = tblinput1 + vbCrLf + " idconto = " + CStr(F_ContoInviiDaloco())
                    If IsNt(F_ContoTransfersDaLoco()) = False Then
                        tblinput1 = tblinput1 + " or"
                    End If
                End If

                If IsNt(F_ContoTransfersDaLoco()) = False Then
                    tblinput1 = tblinput1 + vbCrLf + "  idconto = " + CStr(F_ContoTransfersDaLoco())
                End If
                tblinput1 = tblinput1 + ")"
                tblinput1 = tblinput1 + " ) "
            End If
        End If

        ' Applies the same exclusion for the F_ContoCompensazioni account, only when it differs
        ' from F_ContoTransfers. Both NOT EXISTS blocks can be present at once, joined by "and".
        If F_ContoCompensazioni() <> F_ContoTransfers() Then
            If IsNt(F_ContoCompensazioni()) = False Then
                tblinput1 = tblinput1 + " and not exists ("
                tblinput1 = tblinput1 + " SELECT * FROM partitadoppia WHERE NumeroTransazione = " + CStr(N_transizione)
                tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)
                tblinput1 = tblinput1 + " and (    "
                If IsNt(F_ContoCompensazioni()) = False Then
                    tblinput1 = tblinput1 + vbCrLf + "  idconto = " + CStr(F_ContoCompensazioni())
                End If
                tblinput1 = tblinput1 + ")"
                tblinput1 = tblinput1 + " ) "
            End If
        End If
        ' From here on, an error shows its description and the SQL text in two message boxes, and
        ' the function returns False because the result was set to False at the start.
        On Error GoTo ControlErr

        Dim RrStr As New ADODB.Recordset
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        RrStr.MoveFirst()
        Id_Transferhq = RrStr.Fields("id").Value
        RrStr.Close()
        Controlla_Transfers = True
        Exit Function
ControlErr:
        MsgBox(Err.Description)
        MsgBox(tblinput1)
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Tests the Form of the first partitadoppiaCollegate row that lists N_transizione in any of
    ''' its four number columns at Sede_Passaggio. A lowercase Form containing "change" or "cambia"
    ''' gives True and replaces N_transizione with that row's numerotransazione. Otherwise
    ''' ControllaSeDiffCambioCambio tries the NumeroTransazioneDC link. In both paths, N_transizione
    ''' changes only when the result is True.
    ''' </summary>
    Public Function ControllaSeCambio() As Boolean
        ControllaSeCambio = False
        If IsNt(Sede_Passaggio) = True Then Exit Function
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        ' When several linked rows mention the number, only the first row returned is examined, so
        ' the row order the server returns decides which Form is tested.
        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            ' The Form is lowercased first, so a Form such as "TransfersChange" becomes
            ' "transferschange" and matches "*change*".
            If Stringa Like "*change*" Or Stringa Like "*cambia*" Then
                ControllaSeCambio = True
                N_transizione = RrPd.Fields("numerotransazione").Value
                RrPd.Close()
                Exit Function
            End If
        End If
        RrPd.Close()
        RrPd = Nothing
        ' The fallback runs when no linked row exists and also when the row's Form does not match.
        If ControllaSeDiffCambioCambio() = True Then
            ControllaSeCambio = True
        End If
        Exit Function
        MsgBox(Err.Description)
ControlErr:
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Performs the same linked-row test as ControllaSeCambio, looking for
    ''' "TransfersHQCompensazioni" in the Form. On a match, N_transizione is replaced by the row's
    ''' numerotransazione. Otherwise ControllaSeDiffCambioCambioComp tries the NumeroTransazioneDC
    ''' link.
    ''' </summary>
    Public Function ControllaSeCompensazioni() As Boolean
        ControllaSeCompensazioni = False
        If IsNt(Sede_Passaggio) = True Then Exit Function
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)


        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            ' Here the Form is not lowercased, so the mixed-case spelling and the all-lowercase
            ' spelling are tested as two separate patterns.
            Stringa = RrPd.Fields("Form").Value
            If Stringa Like "*TransfersHQCompensazioni*" Then
                ControllaSeCompensazioni = True
                N_transizione = RrPd.Fields("numerotransazione").Value
                RrPd.Close()
                Exit Function
            ElseIf Stringa Like "*transfershqcompensazioni*" Then
                ControllaSeCompensazioni = True
                N_transizione = RrPd.Fields("numerotransazione").Value
                RrPd.Close()
                Exit Function
            End If
        End If
        RrPd.Close()
        RrPd = Nothing
        If ControllaSeDiffCambioCambioComp() = True Then
            ControllaSeCompensazioni = True
        End If
        Exit Function
        MsgBox(Err.Description)
ControlErr:
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' True when the first linked row's lowercase Form contains "transfersprojtoong", and then
    ''' N_transizione is replaced by that row's numerotransazione. Otherwise
    ''' ControllaSeDiffCambioCambioProjToOng tries the NumeroTransazioneDC link.
    ''' </summary>
    Public Function ControllaSeProjToOng() As Boolean
        ControllaSeProjToOng = False
        If IsNt(Sede_Passaggio) = True Then
            Exit Function
        End If
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)


        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If LCase(Stringa) Like "*transfersprojtoong*" Then
                N_transizione = RrPd.Fields("numerotransazione").Value
                ControllaSeProjToOng = True
                RrPd.Close()
                Exit Function
            End If
        End If
        RrPd.Close()
        RrPd = Nothing
        If ControllaSeDiffCambioCambioProjToOng() = True Then
            ControllaSeProjToOng = True
        End If
    End Function

    ''' <summary>
    ''' True when the first linked row's lowercase Form contains "locoincassodonor", with
    ''' N_transizione replaced by that row's numerotransazione. It returns False without looking
    ''' when ControllaSeCambio returns True, and that call may already have replaced N_transizione
    ''' and Id_Transferhq. Nothing in Transfershq is checked here.
    ''' </summary>
    Public Function ControllaSeIntroitoLoco() As Boolean
        ControllaSeIntroitoLoco = False
        If IsNt(Sede_Passaggio) = True Then
            Exit Function
        End If
        If IsNt(N_transizione) = True Then Exit Function
        If ControllaSeCambio() = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)


        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            ' The second pattern has no wildcards, so it matches only a Form exactly equal to it,
            ' and such a Form already matches the first pattern.
            If Stringa Like "*locoincassodonor*" Or Stringa Like "transferhqlocoincassodonor" Then
                ControllaSeIntroitoLoco = True
                N_transizione = RrPd.Fields("numerotransazione").Value
                RrPd.Close()
                Exit Function
            End If
        End If
        RrPd.Close()
        RrPd = Nothing

    End Function
    ''' <summary>
    ''' True when the first linked row's lowercase Form contains "transferhqincassodonor", with
    ''' N_transizione replaced by that row's numerotransazione. A Form of
    ''' "transferhqlocoincassodonor" does not match, because "loco" sits between "transferhq" and
    ''' "incassodonor"; that Form belongs to ControllaSeIntroitoLoco. As there, a True from
    ''' ControllaSeCambio makes this function return False first.
    ''' </summary>
    Public Function ControllaSeIntroito() As Boolean
        ControllaSeIntroito = False
        If IsNt(Sede_Passaggio) = True Then
            Exit Function
        End If
        If IsNt(N_transizione) = True Then Exit Function
        If ControllaSeCambio() = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)


        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If Stringa Like "*transferhqincassodonor*" Then

                ControllaSeIntroito = True
                N_transizione = RrPd.Fields("numerotransazione").Value
                RrPd.Close()
                Exit Function
            End If
        End If
        RrPd.Close()
        RrPd = Nothing

    End Function
    ''' <summary>
    ''' With no wildcards, the lowercase Form must equal "transfersinviapr" exactly. On a match,
    ''' N_transizione is replaced first, and Transfershq is then searched for the new number at
    ''' idsede1 = Sede_Passaggio. A missing Transfershq row makes the result False while the
    ''' replaced N_transizione stays. A found row leaves its id in Id_Transferhq.
    ''' </summary>
    Public Function ControllaSeInviaProj() As Boolean
        ControllaSeInviaProj = False
        If IsNt(Sede_Passaggio) = True Then
            Exit Function
        End If
        If IsNt(N_transizione) = True Then Exit Function

        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)


        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If Stringa Like "transfersinviapr" Then
                ControllaSeInviaProj = True
                N_transizione = RrPd.Fields("numerotransazione").Value
            End If
        End If
        RrPd.Close()
        RrPd = Nothing
        If ControllaSeInviaProj = True Then
            sql = "SELECT * FROM Transfershq WHERE NumeroTransazione = " + CStr(N_transizione)
            sql = sql + vbCrLf + " And idsede1 = " + CStr(Sede_Passaggio)
            RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RrStr.EOF = True Then
                ControllaSeInviaProj = False
                RrStr.Close()
                Exit Function
            End If
            RrStr.MoveFirst()
            Id_Transferhq = RrStr.Fields("id").Value
            RrStr.Close()
            ControllaSeInviaProj = True
        End If

    End Function
    ''' <summary>
    ''' Follows the same pattern as ControllaSeInviaProj, with an exact match on "transferhqtohq".
    ''' The replaced N_transizione must also have a Transfershq row at idsede1 = Sede_Passaggio for
    ''' the result to stay True, and that row's id goes into Id_Transferhq.
    ''' </summary>
    Public Function Controlla_Prestiti() As Boolean
        Controlla_Prestiti = False
        If IsNt(Sede_Passaggio) = True Then
            Exit Function
        End If
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)
        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If Stringa Like "transferhqtohq" Then
                Controlla_Prestiti = True
                N_transizione = RrPd.Fields("numerotransazione").Value
            End If
        End If
        RrPd.Close()
        RrPd = Nothing

        If Controlla_Prestiti = True Then
            sql = "SELECT * FROM Transfershq WHERE NumeroTransazione = " + CStr(N_transizione)
            sql = sql + vbCrLf + " And idsede1 = " + CStr(Sede_Passaggio)
            RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RrStr.EOF = True Then
                Controlla_Prestiti = False
                RrStr.Close()
                Exit Function
            End If
            RrStr.MoveFirst()
            Id_Transferhq = RrStr.Fields("id").Value
            RrStr.Close()
            Controlla_Prestiti = True
        End If
    End Function
    ''' <summary>
    ''' Applies the exclusions of Controlla_Transfers except Controlla_Prestiti,
    ''' ControllaSeAcquistoValuta and ControllaSeInviaProj, each of which may replace N_transizione.
    ''' It then requires a partitadoppia line on the F_ContoInvii account for the resulting number.
    ''' Finally the first linked row's lowercase Form must contain "transfersalococorrezione", and
    ''' then N_transizione is replaced once more. A line on that account with any other Form gives
    ''' False.
    ''' </summary>
    Public Function Controlla_Invii() As Boolean
        Controlla_Invii = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        If ControllaSeCambio() = True Then
            Exit Function
        End If
        If ControllaSeIntroito() = True Then Exit Function
        If ControllaSeIntroitoLoco() = True Then Exit Function
        If ControllaSeProjToOng() = True Then Exit Function

        Dim RrStr As New ADODB.Recordset

        tblinput1 = "SELECT * FROM partitadoppia WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)
        tblinput1 = tblinput1 + " and "
        ' This filter uses the idsede column of partitadoppia. Transfershq uses idsede1 for the
        ' same role.
        tblinput1 = tblinput1 + vbCrLf + " idconto = " + CStr(F_ContoInvii())

        On Error GoTo ControlErr
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        ' Only the existence of the account line matters, so the recordset is closed without
        ' reading any field.
        RrStr.Close()
        Dim RrPd As New ADODB.Recordset
        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If Stringa Like "*transfersalococorrezione*" Then
                Controlla_Invii = True
                N_transizione = RrPd.Fields("numerotransazione").Value
                RrPd.Close()
                Exit Function
            End If
        End If
        RrPd.Close()
        RrPd = Nothing

        Exit Function
ControlErr:
        Controlla_Invii = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' When the first linked row's lowercase Form contains "transfersacquistovaluta", Transfershq
    ''' is searched for that row's numerotransazione1, not for N_transizione. The result becomes
    ''' True only if that Transfershq row exists; N_transizione then takes the linked row's
    ''' numerotransazione and Id_Transferhq the transfer's id. Example: a linked row (410,
    ''' numerotransazione1 411) reached with N_transizione = 411 finds Transfershq 411 and leaves
    ''' N_transizione = 410.
    ''' </summary>
    Public Function ControllaSeAcquistoValuta() As Boolean
        ControllaSeAcquistoValuta = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If Stringa Like "*transfersacquistovaluta*" Then
                ' The field value goes into the SQL through &, so its text form is used as it is,
                ' without the CStr call the other queries apply to Double values.
                tblinput1 = "SELECT * FROM Transfershq WHERE NumeroTransazione = " & RrPd.Fields("numerotransazione1").Value
                tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)
                ' The handler is installed only on this path, so an error in the first query goes
                ' to the caller, while an error from here on shows the message and the SQL text.
                On Error GoTo ControlErr
                RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If RrStr.EOF = False Then
                    ControllaSeAcquistoValuta = True
                    N_transizione = RrPd.Fields("numerotransazione").Value
                    Id_Transferhq = RrStr.Fields("id").Value
                    RrStr.Close()
                Else
                    RrStr.Close()
                End If
                RrPd.Close()
            Else
                RrPd.Close()
                Exit Function
            End If
        Else
            RrPd.Close()
            Exit Function
        End If
        RrPd = Nothing

        Exit Function
ControlErr:
        MsgBox(Err.Description)
        MsgBox(tblinput1)
        On Error Resume Next
        RrStr.Close()
    End Function

    ''' <summary>
    ''' Loads the NotaIntestazione row of the current transaction into Id_Nota and Data_Nota, and
    ''' copies its numerotransazione and idsede back into N_transizione and Sede_Passaggio. On error
    ''' the result is False, and any shared variable assigned before the failure keeps its new
    ''' value.
    ''' </summary>
    Public Function Controlla_NotaDonatori() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_NotaDonatori = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        tblinput1 = "SELECT * FROM NotaIntestazione WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        Id_Nota = RrStr.Fields("NumeroNota").Value
        Data_Nota = RrStr.Fields("DataNota").Value
        N_transizione = RrStr.Fields("numerotransazione").Value
        ' Id_Nota ends up holding idnota, which replaces the NumeroNota value assigned a few lines
        ' above.
        Id_Nota = RrStr.Fields("idnota").Value
        Sede_Passaggio = RrStr.Fields("idsede").Value
        RrStr.Close()
        Controlla_NotaDonatori = True
        Exit Function
ControlErr:
        Controlla_NotaDonatori = False
        On Error Resume Next
        RrStr.Close()
    End Function
    ''' <summary>
    ''' acquisti is filtered on idsedelocale rather than idsede. On a hit, the first row's
    ''' IdAcquisto goes into Id_Acquisto.
    ''' </summary>
    Public Function Controlla_Acquisti() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_Acquisti = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        tblinput1 = "SELECT * FROM acquisti WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + vbCrLf + " And idsedelocale = " + CStr(Sede_Passaggio)


        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            RrStr.MoveFirst()
            Id_Acquisto = RrStr.Fields("IdAcquisto").Value
            RrStr.Close()
            Controlla_Acquisti = True
        End If
    End Function
    ''' <summary>
    ''' Unlike the other linked-row tests, this one matches N_transizione only in numerotransazione
    ''' and numerotransazione1, and it never replaces N_transizione. The result is True when the
    ''' first row's lowercase Form contains "giroconto".
    ''' </summary>
    Public Function Controlla_GConti() As Boolean
        Controlla_GConti = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        tblinput1 = "select * from partitadoppiaCollegate"
        tblinput1 = tblinput1 + " where"
        tblinput1 = tblinput1 + vbCrLf + " (numerotransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + vbCrLf + " or numerotransazione1 = " + CStr(N_transizione)
        tblinput1 = tblinput1 + vbCrLf + ") and IdSede = " + CStr(Sede_Passaggio)

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        Stringa = LCase(RrStr.Fields("Form").Value)
        If LCase(Stringa) Like "*giroconto*" = True Then Controlla_GConti = True
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Only rows whose own numerotransazione is N_transizione count. The pattern contains no * or
    ''' ?, and an underscore is not a wildcard in the Like operator, so the lowercase Form must be
    ''' exactly "i_diffcambi".
    ''' </summary>
    Public Function Controlla_IDiffCambi() As Boolean
        Controlla_IDiffCambi = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        tblinput1 = "select * from partitadoppiaCollegate"
        tblinput1 = tblinput1 + " where"
        tblinput1 = tblinput1 + vbCrLf + " (numerotransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + vbCrLf + ") and IdSede = " + CStr(Sede_Passaggio)

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        Stringa = LCase(RrStr.Fields("Form").Value)
        If LCase(Stringa) Like "i_diffcambi" = True Then Controlla_IDiffCambi = True
        RrStr.Close()
    End Function
    ''' <summary>
    ''' Existence test on CespitiAmmortamenti for the current transaction. On a hit, the first row's
    ''' idcespite goes into Id_Cespite, the same variable that Controlla_Cespiti fills.
    ''' </summary>
    Public Function Controlla_CespitiAmmortamento() As Boolean
        Controlla_CespitiAmmortamento = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        Dim RrStr As New ADODB.Recordset
        tblinput1 = "SELECT * FROM CespitiAmmortamenti WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            RrStr.MoveFirst()
            Id_Cespite = RrStr.Fields("idcespite").Value
            RrStr.Close()
            Controlla_CespitiAmmortamento = True
        End If

    End Function
    ''' <summary>
    ''' Existence test on cespiti for the current transaction. On a hit, the first row's idcespite
    ''' goes into Id_Cespite.
    ''' </summary>
    Public Function Controlla_Cespiti() As Boolean
        Controlla_Cespiti = False

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        Dim RrStr As New ADODB.Recordset
        tblinput1 = "SELECT * FROM cespiti WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + " And idsede = " + CStr(Sede_Passaggio)

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            RrStr.MoveFirst()
            Id_Cespite = RrStr.Fields("idcespite").Value
            RrStr.Close()
            Controlla_Cespiti = True
        End If

    End Function
    ''' <summary>
    ''' True when the first linked row's lowercase Form ends with "ripartisci"; the pattern has only
    ''' a leading *, so "ripartiscitemp" would not match. On a match, the row's numerotransazione
    ''' and idsede go into the storno pair, and N_transizione is left as it is. The loaders rely on
    ''' this to fill NumeroTransazioneStorno and IdSedeStorno.
    ''' </summary>
    Public Function ControllaSeRipartisci() As Boolean
        ControllaSeRipartisci = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If LCase(Stringa) Like "*ripartisci" Then
                N_transizioneStorno = RrPd.Fields("numerotransazione").Value
                Sede_PassaggioStorno = RrPd.Fields("idsede").Value
                ControllaSeRipartisci = True
            End If
        End If
        RrPd.Close()
        RrPd = Nothing
    End Function
    ''' <summary>
    ''' Looks in partitadoppiaripartizioni for the current pair, either as a split transaction or as
    ''' an origin. On a hit, it sets the Ripartita pair from the origin columns and loads TempLgg.
    ''' Example: if split 500 at site 2 comes from origin 120 at site 1, passing (500, 2) or (120,
    ''' 1) both leave N_transizioneRipartita = 120 and Sede_PassaggioRipartita = 1.
    ''' </summary>
    Public Function ControllaSeRipartizioni() As Boolean
        ControllaSeRipartizioni = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaripartizioni "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " and idsede = " + CStr(Sede_Passaggio)
        sql = sql + ")  or (NumeroTransazioneOrigine = " + CStr(N_transizione)
        sql = sql + "  and IdSedeOrigine = " + CStr(Sede_Passaggio)
        sql = sql + " ) "
        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            N_transizioneRipartita = RrPd.Fields("Numerotransazioneorigine").Value
            Sede_PassaggioRipartita = RrPd.Fields("idsedeorigine").Value
            ControllaSeRipartizioni = True
            RrPd.Close()

            ' This call runs only on a hit, and it overwrites N_transizione, Sede_Passaggio and
            ' the storno pair while it loads. Callers that still need the original numbers must
            ' save them before calling this function.
            CaricaTempRipartizioni()
        Else
            RrPd.Close()
            RrPd = Nothing
        End If

    End Function
    ''' <summary>
    ''' Decides from TempLgg plus NomePc, which CaricaTempRipartizioni must have filled first,
    ''' whether the split needs regrouping into TempLggMR. The rows are grouped per split
    ''' transaction, site, account and origin. Only the first group in the sort order is read. The
    ''' function returns False when no group exists.
    ''' </summary>
    Public Function ControllaRipaMultiRighe() As Boolean
        ControllaRipaMultiRighe = False
        Dim SqlComm As String
        SqlComm = " SELECT "
        SqlComm = SqlComm + vbCrLf + " numerotransazione"
        SqlComm = SqlComm + vbCrLf + " , idsede "
        SqlComm = SqlComm + vbCrLf + " , NumeroTransazioneOrigine"
        SqlComm = SqlComm + vbCrLf + " , IdSedeorigine"
        SqlComm = SqlComm + vbCrLf + " , IdConto"
        SqlComm = SqlComm + vbCrLf + " , Sum(ImportoPrelievi) as ImportoPrelievi"
        SqlComm = SqlComm + vbCrLf + " , Sum(ImportoDepositi) as ImportoDepositi"
        SqlComm = SqlComm + vbCrLf + " , Sum(EuroPrelievi) as EuroPrelievi"
        SqlComm = SqlComm + vbCrLf + " , Sum(EuroDepositi) as EuroDepositi"
        ' ContaRip counts all TempLgg rows on the same IdConto, across every split transaction. It
        ' is computed but does not enter the decision below.
        SqlComm = SqlComm + vbCrLf + " , (SELECT Count(idTransazione) from TempLgg" + NomePc + " C WHERE IdConto = TempLgg" + NomePc + ".idconto) AS ContaRip"
        ' ContaOrigine counts the partitadoppia lines of the origin transaction on the same
        ' account. The site it compares is the temp row's IdSede, not IdSedeorigine.
        SqlComm = SqlComm + vbCrLf + " , (SELECT Count(idTransazione) from Partitadoppia C "
        SqlComm = SqlComm + vbCrLf + "         WHERE IdConto = TempLgg" + NomePc + ".idconto "
        SqlComm = SqlComm + vbCrLf + "         AND NumeroTransazione =TempLgg" + NomePc + ".NumeroTransazioneOrigine "
        SqlComm = SqlComm + vbCrLf + "         AND IdSede = TempLgg" + NomePc + ".IdSede) AS ContaOrigine"
        SqlComm = SqlComm + vbCrLf + " FROM TempLgg" + NomePc & ""
        SqlComm = SqlComm + vbCrLf + "  GROUP BY numerotransazione"
        SqlComm = SqlComm + vbCrLf + " , idsede "
        SqlComm = SqlComm + vbCrLf + " , IdConto"
        SqlComm = SqlComm + vbCrLf + " , NumeroTransazioneOrigine"
        SqlComm = SqlComm + vbCrLf + " , IdSedeorigine"
        SqlComm = SqlComm + vbCrLf + " "
        SqlComm = SqlComm + vbCrLf + " ORDER BY numerotransazione"
        SqlComm = SqlComm + vbCrLf + " , idsede "
        SqlComm = SqlComm + vbCrLf + " , IdConto"

        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset
        RrPd.Open(SqlComm, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            ' A ContaOrigine of exactly 1 means a single origin line on that account and gives
            ' False. A count of 0, 2 or more gives True and builds TempLggMR. Example: an origin
            ' with two lines on account 40 yields ContaOrigine = 2, so the split is treated as
            ' multi-row.
            If RrPd.Fields("ContaOrigine").Value = 1 Then
                ControllaRipaMultiRighe = False
            Else
                ControllaRipaMultiRighe = True
            End If
            RrPd.Close()

            If ControllaRipaMultiRighe = True Then
                CaricaTempRipartizioniMR()
            End If
        Else
            RrPd.Close()
            RrPd = Nothing
        End If

    End Function
    ''' <summary>
    ''' The Form test runs in SQL with LIKE "chiusurap%", so any linked row whose Form starts with
    ''' "chiusurap" counts, not only the first one. Case sensitivity follows the database collation.
    ''' N_transizione is not changed.
    ''' </summary>
    Public Function ControllaSeChiusurePatrimoniali() As Boolean
        ControllaSeChiusurePatrimoniali = False
        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiacollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or numerotransazione3 = " + CStr(N_transizione)
        sql = sql + ")  "
        sql = sql + " and idsede = " + CStr(Sede_Passaggio)
        sql = sql + " and Form like 'chiusurap%' "

        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            ControllaSeChiusurePatrimoniali = True
            RrPd.Close()
        Else
            RrPd.Close()
            RrPd = Nothing
        End If
    End Function
    ''' <summary>
    ''' Finds the current transaction in acquistipagamenti and leaves the first row's IdAcquisto and
    ''' IdAutonumber in Id_Acquisto and Id_AcquistoPagamento. CorreggiBusta is set to True only for
    ''' sites above 1; at site 1 or lower it keeps its previous value.
    ''' </summary>
    Public Function Controlla_AcquistiPagamento() As Boolean
        Dim RrStr As New ADODB.Recordset
        Controlla_AcquistiPagamento = False

        ' This bustetesta normalisation runs before the guards, so it runs even when the function
        ' then returns at once.
        EseguiSqlComm("update bustetesta set idsedelocale = " + CStr(Id_SedeGlobale) + " where idsedelocale is null or idsedelocale =0")

        If IsNt(N_transizione) = True Then Exit Function
        If IsNt(Sede_Passaggio) = True Then Exit Function

        tblinput1 = "SELECT * FROM acquistipagamenti WHERE NumeroTransazione = " + CStr(N_transizione)
        tblinput1 = tblinput1 + vbCrLf + " And idsede = " + CStr(Sede_Passaggio)

        RrStr.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        Else
            RrStr.MoveFirst()
            Id_Acquisto = RrStr.Fields("IdAcquisto").Value
            Id_AcquistoPagamento = RrStr.Fields("IdAutonumber").Value
            If Sede_Passaggio > 1 Then
                CorreggiBusta = True
            End If
            RrStr.Close()
            Controlla_AcquistiPagamento = True
        End If
    End Function

    ''' <summary>
    ''' Returns the numerotransazione of the first partitadoppiaCollegate row whose
    ''' numerotransazione1 is Num at site C_Sede. It returns 0 when no row exists or when IsNt
    ''' reports True for the value. Num and C_Sede are ByRef but are never assigned here. Example: a
    ''' row (130, numerotransazione1 120, idsede 2) makes F_NrRegStorno(120, 2) return 130.
    ''' </summary>
    Public Function F_NrRegStorno(ByRef Num As Double, ByRef C_Sede As Double) As Double
        F_NrRegStorno = 0
        If IsNt(Num) = True Then Exit Function
        If IsNt(C_Sede) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        sql = "select * from partitadoppiaCollegate where numerotransazione1 =" + CStr(Num) + " and idsede = " + CStr(C_Sede)

        RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = False Then
            If IsNt(RrStr.Fields("numerotransazione").Value) = False Then
                F_NrRegStorno = RrStr.Fields("numerotransazione").Value
            End If
        End If
        RrStr.Close()
        RrStr = Nothing
    End Function
    ''' <summary>
    ''' Requires an exact match on "transfersloanhq" and then a Transfershq row for the replaced
    ''' N_transizione at idsede1 = Sede_Passaggio. When that row is missing, the result is False but
    ''' N_transizione stays replaced. The function is not part of the Controlla_Transfers chain.
    ''' </summary>
    Public Function ControllaSeLoanHQ() As Boolean
        ControllaSeLoanHQ = False
        If IsNt(Sede_Passaggio) = True Then
            Exit Function
        End If
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset

        sql = "select * from partitadoppiaCollegate "
        sql = sql + " where ("
        sql = sql + " numerotransazione = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione1 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione2 = " + CStr(N_transizione)
        sql = sql + " or"
        sql = sql + " numerotransazione3 = " + CStr(N_transizione)
        sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)


        RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrPd.EOF = False Then
            Stringa = LCase(RrPd.Fields("Form").Value)
            If Stringa Like "transfersloanhq" Then
                ControllaSeLoanHQ = True
                N_transizione = RrPd.Fields("numerotransazione").Value
            End If
        End If
        RrPd.Close()
        RrPd = Nothing

        If ControllaSeLoanHQ = True Then
            sql = "SELECT * FROM Transfershq WHERE NumeroTransazione = " + CStr(N_transizione)
            sql = sql + vbCrLf + " And idsede1 = " + CStr(Sede_Passaggio)
            RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RrStr.EOF = True Then
                ControllaSeLoanHQ = False
                RrStr.Close()
            Else
                Id_Transferhq = RrStr.Fields("id").Value
                RrStr.Close()
                ControllaSeLoanHQ = True
            End If
        End If
    End Function
    ''' <summary>
    ''' A loader with the same loop as CaricaTempRipartizioni, with three differences: lines are not
    ''' filtered by date, IDPagamento is copied, and IdAttivita is written as 0. It also leaves
    ''' ImportoOrigine, EuroOrigine and QuotaPR uncomputed. It rebuilds TempLgg itself rather than
    ''' calling CreaTemp, but writes its rows into TempLggBis.
    ''' </summary>
    Public Sub CaricaTempRipartizioniBis()
        Stringa = "TempLgg" + NomePc
        ' Resume Next covers dropping and creating TempLgg. From the load on, an error shows its
        ' text and Resume Next continues with the next statement.
        On Error Resume Next
        sql = " drop TABLE " + Stringa
        EseguiSqlComm(sql)
        sql = " CREATE TABLE " + Stringa + "("
        sql = sql + vbCrLf + " [IDTransazione] int NOT NULL identity(1,1), "
        sql = sql + vbCrLf + " [NumeroTransazioneTemp] nvarchar (50) NULL, "
        sql = sql + vbCrLf + " [NumeroTransazione] int NULL, "                                                'numero transazione testata
        sql = sql + vbCrLf + " [DataTransazione] smalldatetime NULL, "                                        'data transazione
        sql = sql + vbCrLf + " [IDConto] int NULL, "                                                          'id conto (cioe' x es. cassa, banca...)
        sql = sql + vbCrLf + " [IDContatto] int NULL, "                                                       'id contatto (id estratto conto)
        sql = sql + vbCrLf + " [IdValuta] int NULL, "                                                         'tipo valuta
        sql = sql + vbCrLf + " [ImportoDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [Description] nvarchar (255) NULL, "                                           'descrizione della transazione
        sql = sql + vbCrLf + " [Ref_Nr] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [EuroDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoOrigine] Decimal (18,2) NULL , "                                         'importo origine
        sql = sql + vbCrLf + " [EuroOrigine] Decimal (18,2) NULL , "                                         'euro origine
        sql = sql + vbCrLf + " [QuotaPR] Decimal (18,8) NULL , "                                         'quotaPR
        sql = sql + vbCrLf + " [IdProgetto] int NULL, "                                                       'id progetto (se si utilizza lo schedario progetti)
        sql = sql + vbCrLf + " [DataReport] smalldatetime NULL, "                                             'data report
        sql = sql + vbCrLf + " [ID_CPartita] int NULL, "                                                      'id conto partita doppia 
        sql = sql + vbCrLf + " [IDContatto1] int NULL, "                                                      'id contatto (se si utilizza schedario dati personale ONG)
        sql = sql + vbCrLf + " [IdAutoNumber] int NULL, "                                                     'id autonumber
        sql = sql + vbCrLf + " [IdSede] int NULL, "                                                           'id sede
        sql = sql + vbCrLf + " [IdProgettoAdmin] int NULL, "                                                  'id progetto amministrazione
        sql = sql + vbCrLf + " [ProgressivoEuro] Decimal (18,2) NULL , "                                      'progressivo euro
        sql = sql + vbCrLf + " [ProgressivoLocal] Decimal (18,2) NULL , "                                     'progressivo local
        sql = sql + vbCrLf + " [IdProgettoRendiconto] int NULL, "                                             'id progetto rendiconto
        sql = sql + vbCrLf + " [idGruppo] int NULL, "                                                         'id gruppo di conti
        sql = sql + vbCrLf + " [SezIva] int NULL, "                                                           'sezione iva
        sql = sql + vbCrLf + " [TipoIva] nvarchar (2) NULL, "                                                 'tipo iva
        sql = sql + vbCrLf + " [NumeroFattura] int NULL, "                                                    'numero fattura
        sql = sql + vbCrLf + " [NumeroFatturaAcquisto] nvarchar (15) NULL, "                                  'numero di fattura di acquisto interno
        sql = sql + vbCrLf + " [DataFattura] smalldatetime NULL, "                                            'data di fatturazione
        sql = sql + vbCrLf + " [TraIva] int NULL, "                                                           'tra iva
        sql = sql + vbCrLf + " [Aliquota] float NULL, "                                                       'aliquota iva
        sql = sql + vbCrLf + " [QuotaDeduzione] float NULL, "                                                 'quota deducibile
        sql = sql + vbCrLf + " [TassoCambio] Decimal (18,2) NULL , "                                          'tasso di cambio
        sql = sql + vbCrLf + " [IdSedeCompetenza] int NULL, "                                                 'sede di competenza
        sql = sql + vbCrLf + " [Correzione] int NULL ,"
        sql = sql + vbCrLf + " [spunta] int NULL,"                                                            'uso libero
        sql = sql + vbCrLf + " [definito] int NULL,"                                                          'uso libero
        sql = sql + vbCrLf + " [IdImpegnoDettaglio] int NULL, "                                               'id della riga di budget
        sql = sql + vbCrLf + " [IdSedeAmm] int NULL, "                                                        'id della sede di amministrazione
        sql = sql + vbCrLf + " [idpagamento] int null default 1, "                                        'id del tipo di pagamento
        sql = sql + vbCrLf + " [IdAttivita] int NULL, "                                                       'id attivita
        sql = sql + vbCrLf + " [NumeroTransazioneOrigine] int NULL, "                                         'numero transazione origine (ad es. dove e' stato fatturato il cespite)
        sql = sql + vbCrLf + " [IdSedeorigine] int NULL, "                                                    'id sede origine(ad es. dove e' stato fatturato il cespite)
        sql = sql + vbCrLf + " [NumeroTransazioneStorno] int NULL, "                                          'numero transazione storno successivamente ripartizione
        sql = sql + vbCrLf + " [IdSedeStorno] int NULL, "                                                     'id sede storno  successivamente ripartizione
        sql = sql + vbCrLf + " [Badge] nvarchar (20) NULL "
        sql = sql + vbCrLf + ",[NrRes] INT NULL"
        sql = sql + vbCrLf + ",[Quantita] Decimal(12,2) NULL"
        sql = sql + vbCrLf + ",[Prezzo] Decimal(18,2) NULL"
        sql = sql + vbCrLf + ",[NrPr] nvarchar(20) NULL"
        sql = sql + vbCrLf + " )"
        EseguiSqlComm(sql)
        On Error GoTo ControlErr
        ' The pair check comes after the table rebuild, so TempLgg is reset even when there is
        ' nothing to load.
        If IsNt(N_transizioneRipartita) = True Or IsNt(Sede_PassaggioRipartita) = True Then Exit Sub

        ' Rows go to TempLggBis plus NomePc, which CreaTemp creates and this procedure does not;
        ' that table must exist before the call.
        Stringa = "TempLggBis" + NomePc

        Dim RrPd As New ADODB.Recordset
        Dim RrStr As New ADODB.Recordset
        Dim RrRip As New ADODB.Recordset
        Dim RrRipOr As New ADODB.Recordset

        ' The grouping yields one row per split transaction and site, so each split's lines are
        ' read once. The site filter compares idsede, not idsedeorigine, with
        ' Sede_PassaggioRipartita.
        sql = "select numerotransazione,idsede,numerotransazioneorigine,idsedeorigine from partitadoppiaripartizioni "
        sql = sql + " where ("
        sql = sql + " numerotransazioneorigine = " + CStr(N_transizioneRipartita)
        sql = sql + " ) and idsede = " + CStr(Sede_PassaggioRipartita)
        sql = sql + " group by numerotransazione,idsede,numerotransazioneorigine,idsedeorigine "

        RrRipOr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' rrcd1 is a shared recordset opened on the table by name, so that AddNew and Update can
        ' append rows. ADO rejects Open on a recordset that is already open, so rrcd1 must be
        ' closed when this runs; it is closed at the end.
        rrcd1.Open(Stringa, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While RrRipOr.EOF = False
            sql = "select * from partitadoppia P"
            sql = sql + " where "
            sql = sql + " (numerotransazione = " + CStr(RrRipOr.Fields("numerotransazione").Value)
            sql = sql + "  and idsede = " + CStr(RrRipOr.Fields("idsede").Value)
            sql = sql + " ) "
            ' Lines on the transitory account are skipped. F_UsaCaEconomico decides which of the
            ' two transitory account ids is excluded.
            If F_UsaCaEconomico() Then
                sql = sql + " and not ( p.idconto = " + CStr(F_IdContoTransitorioE()) + " )"
            Else
                sql = sql + " and not ( p.idconto = " + CStr(F_IdContoTransitorio()) + " )"
            End If

            RrRip.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While RrRip.EOF = False
                ' The shared pair is pointed at the current line so that ControllaSeRipartisci can
                ' test it. After the loops, the pair holds the last line's numbers.
                N_transizione = RrRip.Fields("numerotransazione").Value
                Sede_Passaggio = RrRip.Fields("idsede").Value
                N_transizioneStorno = 0
                Sede_PassaggioStorno = 0


                ' When the line's linked Form does not end with "ripartisci", the line's own
                ' transaction becomes the storno if it has a line matching an origin line on
                ' idsedecompetenza, idsedeamm, idprogetto, idprogettorendiconto and idconto.
                If Not ControllaSeRipartisci() Then
                    sql = "select * from PartitaDoppia P"
                    sql = sql + " where "
                    sql = sql + " (numerotransazione = " + CStr(RrRip.Fields("numerotransazione").Value)
                    sql = sql + "  and idsede = " + CStr(RrRip.Fields("idsede").Value)
                    sql = sql + " ) "

                    sql = sql + " and exists "
                    sql = sql + " (select numerotransazione from partitadoppia PP"
                    sql = sql + " where "
                    sql = sql + " PP.numerotransazione = " + CStr(N_transizioneRipartita)
                    sql = sql + "  and PP.idsede = " + CStr(Sede_PassaggioRipartita)
                    sql = sql + "  and P.idsedecompetenza = PP.idsedecompetenza"
                    sql = sql + "  and P.idsedeamm = PP.idsedeamm"
                    sql = sql + "  and P.idprogetto = PP.idprogetto"
                    sql = sql + "  and P.idprogettorendiconto = PP.idprogettorendiconto"
                    sql = sql + "  and P.idconto = PP.idconto"
                    sql = sql + " ) "

                    ' Only the first match is read. It belongs to the same transaction and site as
                    ' the current line, so a match sets the storno pair to the line's own numbers;
                    ' otherwise the pair stays 0.
                    RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If RrStr.EOF = False Then
                        N_transizioneStorno = RrStr.Fields("numerotransazione").Value
                        Sede_PassaggioStorno = RrStr.Fields("idsede").Value
                    End If
                    RrStr.Close()
                End If

                rrcd1.AddNew()
                ' The source line's idtransazione is kept in IdAutonumber, and the origin and
                ' storno pairs are stamped on every row.
                rrcd1.Fields("IdAutonumber").Value = RrRip.Fields("idtransazione").Value
                rrcd1.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
                rrcd1.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
                rrcd1.Fields("NumeroTransazioneStorno").Value = N_transizioneStorno
                rrcd1.Fields("idsedeStorno").Value = Sede_PassaggioStorno
                rrcd1.Fields("numerotransazione").Value = RrRip.Fields("numerotransazione").Value
                rrcd1.Fields("idsede").Value = RrRip.Fields("idsede").Value
                rrcd1.Fields("dataTransazione").Value = RrRip.Fields("dataTransazione").Value
                rrcd1.Fields("DataReport").Value = RrRip.Fields("DataReport").Value
                rrcd1.Fields("DataFattura").Value = RrRip.Fields("DataFattura").Value
                rrcd1.Fields("idconto").Value = RrRip.Fields("idconto").Value
                rrcd1.Fields("IdGruppo").Value = RrRip.Fields("IdGruppo").Value
                rrcd1.Fields("idContatto").Value = RrRip.Fields("idContatto").Value
                rrcd1.Fields("Badge").Value = RrRip.Fields("Badge").Value

                rrcd1.Fields("IdValuta").Value = RrRip.Fields("IdValuta").Value
                rrcd1.Fields("importodepositi").Value = RrRip.Fields("importodepositi").Value
                rrcd1.Fields("importoprelievi").Value = RrRip.Fields("importoprelievi").Value
                rrcd1.Fields("eurodepositi").Value = RrRip.Fields("eurodepositi").Value
                rrcd1.Fields("europrelievi").Value = RrRip.Fields("europrelievi").Value
                rrcd1.Fields("TassoCambio").Value = RrRip.Fields("TassoCambio").Value

                ' The three flags start at 0 and take the source value only when IsNt reports
                ' False for it, so a source flag that fails that test is stored as 0.
                rrcd1.Fields("Correzione").Value = 0
                rrcd1.Fields("Spunta").Value = 0
                rrcd1.Fields("definito").Value = 0
                If IsNt(RrRip.Fields("Correzione").Value) = False Then
                    rrcd1.Fields("Correzione").Value = RrRip.Fields("Correzione").Value
                End If
                If IsNt(RrRip.Fields("Spunta").Value) = False Then
                    rrcd1.Fields("Spunta").Value = RrRip.Fields("Spunta").Value
                End If
                If IsNt(RrRip.Fields("definito").Value) = False Then
                    rrcd1.Fields("definito").Value = RrRip.Fields("definito").Value
                End If


                rrcd1.Fields("idprogetto").Value = RrRip.Fields("idprogetto").Value
                rrcd1.Fields("idprogettorendiconto").Value = RrRip.Fields("idprogettorendiconto").Value

                rrcd1.Fields("idsedecompetenza").Value = RrRip.Fields("idsedecompetenza").Value
                rrcd1.Fields("idsedeamm").Value = RrRip.Fields("idsedeamm").Value
                rrcd1.Fields("Description").Value = RrRip.Fields("Description").Value
                rrcd1.Fields("Ref_Nr").Value = RrRip.Fields("Ref_Nr").Value

                ' ID_CPartita, IDContatto1, both progressive totals and IdAttivita are written as
                ' constants rather than copied from the source line.
                rrcd1.Fields("ID_CPartita").Value = 0
                rrcd1.Fields("IDContatto1").Value = 0
                rrcd1.Fields("idprogettoadmin").Value = RrRip.Fields("idprogettoadmin").Value
                rrcd1.Fields("ProgressivoEuro").Value = 0
                rrcd1.Fields("ProgressivoLocal").Value = 0
                rrcd1.Fields("SezIva").Value = RrRip.Fields("SezIva").Value
                rrcd1.Fields("tipoiva").Value = RrRip.Fields("tipoiva").Value
                rrcd1.Fields("NumeroFattura").Value = RrRip.Fields("NumeroFattura").Value
                rrcd1.Fields("NumerofatturaAcquisto").Value = RrRip.Fields("NumerofatturaAcquisto").Value
                rrcd1.Fields("TraIva").Value = RrRip.Fields("TraIva").Value
                rrcd1.Fields("Aliquota").Value = RrRip.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = RrRip.Fields("QuotaDeduzione").Value
                rrcd1.Fields("IDImpegnoDettaglio").Value = RrRip.Fields("IDImpegnoDettaglio").Value
                rrcd1.Fields("IDPagamento").Value = RrRip.Fields("IDPagamento").Value

                rrcd1.Fields("IdAttivita").Value = 0
                rrcd1.Update()
                RrRip.MoveNext()
            Loop
            RrRip.Close()
            RrRipOr.MoveNext()
        Loop
        RrRipOr.Close()
        RrRipOr = Nothing
        rrcd1.Close()

        Exit Sub
' Each error shows its description, and Resume Next continues with the next statement, so a failed
' field copy leaves that field unset and the row can still be saved by Update.
ControlErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds the temp tables and copies into TempLgg plus NomePc every line of every split of
    ''' the origin pair, dated after F_DataBilancio and excluding the transitory account. Each row
    ''' is stamped with the origin pair and a storno pair. Each row's QuotaPR then gets its share of
    ''' the origin amount. The procedure overwrites N_transizione, Sede_Passaggio and the storno
    ''' pair while it runs.
    ''' </summary>
    Public Sub CaricaTempRipartizioni()

        ' CreaTemp drops and recreates TempLgg, empties or creates TempLggBis, and recreates
        ' TotaliIva, so earlier contents are lost even when the pair check below exits.
        CreaTemp()

        If IsNt(N_transizioneRipartita) = True Or IsNt(Sede_PassaggioRipartita) = True Then Exit Sub

        Stringa = "TempLgg" + NomePc

        Dim RrPd As New ADODB.Recordset
        Dim RrStr As New ADODB.Recordset
        Dim RrRip As New ADODB.Recordset
        Dim RrRipOr As New ADODB.Recordset

        sql = "select numerotransazione,idsede,numerotransazioneorigine,idsedeorigine from partitadoppiaripartizioni "
        sql = sql + " where ("
        sql = sql + " numerotransazioneorigine = " + CStr(N_transizioneRipartita)
        sql = sql + " ) and idsede = " + CStr(Sede_PassaggioRipartita)
        sql = sql + " group by numerotransazione,idsede,numerotransazioneorigine,idsedeorigine "

        RrRipOr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        rrcd1.Open(Stringa, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While RrRipOr.EOF = False
            sql = "select * from partitadoppia P"
            sql = sql + " where "
            sql = sql + " (numerotransazione = " + CStr(RrRipOr.Fields("numerotransazione").Value)
            sql = sql + "  and idsede = " + CStr(RrRipOr.Fields("idsede").Value)
            sql = sql + " ) "
            If F_UsaCaEconomico() Then
                sql = sql + " and not ( p.idconto = " + CStr(F_IdContoTransitorioE()) + " )"
            Else
                sql = sql + " and not ( p.idconto = " + CStr(F_IdContoTransitorio()) + " )"
            End If
            ' Only lines dated after F_DataBilancio are loaded. StringaData formats that date for
            ' the SQL text.
            sql = sql + " and (datatransazione >  " + StringaData(F_DataBilancio()) + " )"
            RrRip.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While RrRip.EOF = False
                N_transizione = RrRip.Fields("numerotransazione").Value
                Sede_Passaggio = RrRip.Fields("idsede").Value
                N_transizioneStorno = 0
                Sede_PassaggioStorno = 0


                If Not ControllaSeRipartisci() Then
                    sql = "select * from PartitaDoppia P"
                    sql = sql + " where "
                    sql = sql + " (numerotransazione = " + CStr(RrRip.Fields("numerotransazione").Value)
                    sql = sql + "  and idsede = " + CStr(RrRip.Fields("idsede").Value)
                    sql = sql + " ) "

                    sql = sql + " and exists "
                    sql = sql + " (select numerotransazione from partitadoppia PP"
                    sql = sql + " where "
                    sql = sql + " PP.numerotransazione = " + CStr(N_transizioneRipartita)
                    sql = sql + "  and PP.idsede = " + CStr(Sede_PassaggioRipartita)
                    sql = sql + "  and P.idsedecompetenza = PP.idsedecompetenza"
                    sql = sql + "  and P.idsedeamm = PP.idsedeamm"
                    sql = sql + "  and P.idprogetto = PP.idprogetto"
                    sql = sql + "  and P.idprogettorendiconto = PP.idprogettorendiconto"
                    sql = sql + "  and P.idconto = PP.idconto"
                    sql = sql + " ) "

                    RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If RrStr.EOF = False Then
                        N_transizioneStorno = RrStr.Fields("numerotransazione").Value
                        Sede_PassaggioStorno = RrStr.Fields("idsede").Value
                    End If
                    RrStr.Close()
                End If


                ' The handler becomes active at the first copied row and stays active for the rest
                ' of the procedure. An error raised in the queries before the first row reaches
                ' this point goes to the caller.
                On Error GoTo ControlErr
                rrcd1.AddNew()
                rrcd1.Fields("IdAutonumber").Value = RrRip.Fields("idtransazione").Value
                rrcd1.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
                rrcd1.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
                rrcd1.Fields("NumeroTransazioneStorno").Value = N_transizioneStorno
                rrcd1.Fields("idsedeStorno").Value = Sede_PassaggioStorno
                rrcd1.Fields("numerotransazione").Value = RrRip.Fields("numerotransazione").Value
                rrcd1.Fields("idsede").Value = RrRip.Fields("idsede").Value
                rrcd1.Fields("dataTransazione").Value = RrRip.Fields("dataTransazione").Value
                rrcd1.Fields("DataReport").Value = RrRip.Fields("DataReport").Value
                rrcd1.Fields("DataFattura").Value = RrRip.Fields("DataFattura").Value
                rrcd1.Fields("idconto").Value = RrRip.Fields("idconto").Value
                rrcd1.Fields("IdGruppo").Value = RrRip.Fields("IdGruppo").Value
                rrcd1.Fields("idContatto").Value = RrRip.Fields("idContatto").Value
                rrcd1.Fields("Badge").Value = RrRip.Fields("Badge").Value

                rrcd1.Fields("IdValuta").Value = RrRip.Fields("IdValuta").Value
                rrcd1.Fields("importodepositi").Value = RrRip.Fields("importodepositi").Value
                rrcd1.Fields("importoprelievi").Value = RrRip.Fields("importoprelievi").Value
                rrcd1.Fields("eurodepositi").Value = RrRip.Fields("eurodepositi").Value
                rrcd1.Fields("europrelievi").Value = RrRip.Fields("europrelievi").Value
                rrcd1.Fields("TassoCambio").Value = RrRip.Fields("TassoCambio").Value

                rrcd1.Fields("Correzione").Value = 0
                rrcd1.Fields("Spunta").Value = 0
                rrcd1.Fields("definito").Value = 0
                If IsNt(RrRip.Fields("Correzione").Value) = False Then
                    rrcd1.Fields("Correzione").Value = RrRip.Fields("Correzione").Value
                End If
                If IsNt(RrRip.Fields("SPunta").Value) = False Then
                    rrcd1.Fields("Spunta").Value = RrRip.Fields("Spunta").Value
                End If
                If IsNt(RrRip.Fields("Definito").Value) = False Then
                    rrcd1.Fields("definito").Value = RrRip.Fields("definito").Value
                End If


                rrcd1.Fields("idprogetto").Value = RrRip.Fields("idprogetto").Value
                rrcd1.Fields("idprogettorendiconto").Value = RrRip.Fields("idprogettorendiconto").Value

                rrcd1.Fields("idsedecompetenza").Value = RrRip.Fields("idsedecompetenza").Value
                rrcd1.Fields("idsedeamm").Value = RrRip.Fields("idsedeamm").Value
                rrcd1.Fields("Description").Value = RrRip.Fields("Description").Value
                rrcd1.Fields("Ref_Nr").Value = RrRip.Fields("Ref_Nr").Value

                rrcd1.Fields("ID_CPartita").Value = 0
                rrcd1.Fields("IDContatto1").Value = 0
                rrcd1.Fields("idprogettoadmin").Value = RrRip.Fields("idprogettoadmin").Value
                rrcd1.Fields("ProgressivoEuro").Value = 0
                rrcd1.Fields("ProgressivoLocal").Value = 0
                rrcd1.Fields("SezIva").Value = RrRip.Fields("SezIva").Value
                rrcd1.Fields("tipoiva").Value = RrRip.Fields("tipoiva").Value
                rrcd1.Fields("NumeroFattura").Value = RrRip.Fields("NumeroFattura").Value
                rrcd1.Fields("NumerofatturaAcquisto").Value = RrRip.Fields("NumerofatturaAcquisto").Value
                rrcd1.Fields("TraIva").Value = RrRip.Fields("TraIva").Value
                rrcd1.Fields("Aliquota").Value = RrRip.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = RrRip.Fields("QuotaDeduzione").Value
                rrcd1.Fields("IDImpegnoDettaglio").Value = RrRip.Fields("IDImpegnoDettaglio").Value

                rrcd1.Update()
                RrRip.MoveNext()
            Loop
            RrRip.Close()
            RrRipOr.MoveNext()
        Loop
        RrRipOr.Close()
        RrRipOr = Nothing
        rrcd1.Close()
        Stringa = "TempLgg" + NomePc
        ' Every row gets the same ImportoOrigine: the net sum of ImportoDepositi minus
        ' ImportoPrelievi over the origin transaction's lines whose account has Conti.IdMastro 4
        ' or 1. The subquery is not tied to the temp row.
        sql = "UPDATE " & Stringa
        sql = sql + vbCrLf + " SET  ImportoOrigine = (SELECT SUM(ImportoDepositi-ImportoPrelievi) "
        sql = sql + vbCrLf + " FROM  PARTITADOPPIA P"
        sql = sql + vbCrLf + " INNER JOIN Conti C on C.idconto=P.idconto"
        sql = sql + vbCrLf + " WHERE (C.IdMastro = 4 OR C.IDMastro=1)"
        sql = sql + vbCrLf + " AND NumeroTransazione = " + CStr(N_transizioneRipartita)
        sql = sql + vbCrLf + " AND P.IdSede = " + CStr(Sede_PassaggioRipartita) + ")"
        cn.Execute(sql)
        ' The same sum is computed in euro from EuroDepositi and EuroPrelievi.
        sql = "UPDATE " & Stringa
        sql = sql + vbCrLf + " Set  EuroOrigine = (Select SUM(EuroDepositi-EuroPrelievi) "
        sql = sql + vbCrLf + " FROM  PARTITADOPPIA P"
        sql = sql + vbCrLf + " INNER JOIN Conti C On C.idconto=P.idconto"
        sql = sql + vbCrLf + " WHERE (C.IdMastro = 4 Or C.IDMastro=1)"
        sql = sql + vbCrLf + " And NumeroTransazione = " + CStr(N_transizioneRipartita)
        sql = sql + vbCrLf + " And P.IdSede = " + CStr(Sede_PassaggioRipartita) + ")"
        cn.Execute(sql)
        ' QuotaPR is the row's gross amount as a percentage of ImportoOrigine. Example: origin
        ' deposits of 1000 and a row with a withdrawal of 250 give (0+250)/1000*100 = 25; an
        ' origin net of -1000 gives -25. An ImportoOrigine of 0 raises a division error, which the
        ' handler reports.
        sql = "UPDATE " & Stringa
        sql = sql + vbCrLf + " SET  QuotaPR = Round((importoDepositi+ImportoPrelievi)/ImportoOrigine*100,10) "
        cn.Execute(sql)
        Exit Sub
ControlErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Prepares the temp tables used by the split loaders. TempLgg plus NomePc is dropped and
    ''' recreated, TempLggBis plus NomePc is emptied or created, and TotaliIva plus NomePc is
    ''' dropped and recreated. NomeTemp is set to the TempLgg name. Each distinct NomePc value gets
    ''' its own set of tables.
    ''' </summary>
    Public Sub CreaTemp()

        Stringa = "TempLgg" + NomePc
        NomeTemp = Stringa
        ' Errors are ignored for the whole procedure, so a failed DROP on a table that does not
        ' exist yet still lets the CREATE run.
        On Error Resume Next
        sql = " drop TABLE " + Stringa
        EseguiSqlComm(sql)
        sql = " CREATE TABLE " + Stringa + "("
        sql = sql + vbCrLf + " [IDTransazione] int NOT NULL identity(1,1), "
        sql = sql + vbCrLf + " [NumeroTransazioneTemp] nvarchar (50) NULL, "
        sql = sql + vbCrLf + " [NumeroTransazione] int NULL, "                                                'numero transazione testata
        sql = sql + vbCrLf + " [DataTransazione] smalldatetime NULL, "                                        'data transazione
        sql = sql + vbCrLf + " [IDConto] int NULL, "                                                          'id conto (cioe' x es. cassa, banca...)
        sql = sql + vbCrLf + " [IDContatto] int NULL, "                                                       'id contatto (id estratto conto)
        sql = sql + vbCrLf + " [IdValuta] int NULL, "                                                         'tipo valuta
        sql = sql + vbCrLf + " [ImportoDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [Description] nvarchar (255) NULL, "                                           'descrizione della transazione
        sql = sql + vbCrLf + " [Ref_Nr] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [EuroDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoOrigine] Decimal (18,2) NULL , "                                         'importo origine
        sql = sql + vbCrLf + " [EuroOrigine] Decimal (18,2) NULL , "                                         'euro origine
        sql = sql + vbCrLf + " [QuotaPR] Decimal (18,8) NULL , "                                         'quotaPR
        sql = sql + vbCrLf + " [IdProgetto] int NULL, "                                                       'id progetto (se si utilizza lo schedario progetti)
        sql = sql + vbCrLf + " [DataReport] smalldatetime NULL, "                                             'data report
        sql = sql + vbCrLf + " [ID_CPartita] int NULL, "                                                      'id conto partita doppia 
        sql = sql + vbCrLf + " [IDContatto1] int NULL, "                                                      'id contatto (se si utilizza schedario dati personale ONG)
        sql = sql + vbCrLf + " [IdAutoNumber] int NULL, "                                                     'id autonumber
        sql = sql + vbCrLf + " [IdSede] int NULL, "                                                           'id sede
        sql = sql + vbCrLf + " [IdProgettoAdmin] int NULL, "                                                  'id progetto amministrazione
        sql = sql + vbCrLf + " [ProgressivoEuro] Decimal (18,2) NULL , "                                      'progressivo euro
        sql = sql + vbCrLf + " [ProgressivoLocal] Decimal (18,2) NULL , "                                     'progressivo local
        sql = sql + vbCrLf + " [IdProgettoRendiconto] int NULL, "                                             'id progetto rendiconto
        sql = sql + vbCrLf + " [idGruppo] int NULL, "                                                         'id gruppo di conti
        sql = sql + vbCrLf + " [SezIva] int NULL, "                                                           'sezione iva
        sql = sql + vbCrLf + " [TipoIva] nvarchar (2) NULL, "                                                 'tipo iva
        sql = sql + vbCrLf + " [NumeroFattura] int NULL, "                                                    'numero fattura
        sql = sql + vbCrLf + " [NumeroFatturaAcquisto] nvarchar (15) NULL, "                                  'numero di fattura di acquisto interno
        sql = sql + vbCrLf + " [DataFattura] smalldatetime NULL, "                                            'data di fatturazione
        sql = sql + vbCrLf + " [TraIva] int NULL, "                                                           'tra iva
        sql = sql + vbCrLf + " [Aliquota] float NULL, "                                                       'aliquota iva
        sql = sql + vbCrLf + " [QuotaDeduzione] float NULL, "                                                 'quota deducibile
        sql = sql + vbCrLf + " [TassoCambio] Decimal (18,2) NULL , "                                          'tasso di cambio
        sql = sql + vbCrLf + " [IdSedeCompetenza] int NULL, "                                                 'sede di competenza
        sql = sql + vbCrLf + " [Correzione] int NULL ,"
        sql = sql + vbCrLf + " [spunta] int NULL,"                                                            'uso libero
        sql = sql + vbCrLf + " [definito] int NULL,"                                                          'uso libero
        sql = sql + vbCrLf + " [IdImpegnoDettaglio] int NULL, "                                               'id della riga di budget
        sql = sql + vbCrLf + " [IdSedeAmm] int NULL, "                                                        'id della sede di amministrazione
        sql = sql + vbCrLf + " [idpagamento] int null default 1, "                                        'id del tipo di pagamento
        sql = sql + vbCrLf + " [IdAttivita] int NULL, "                                                       'id attivita
        sql = sql + vbCrLf + " [NumeroTransazioneOrigine] int NULL, "                                         'numero transazione origine (ad es. dove e' stato fatturato il cespite)
        sql = sql + vbCrLf + " [IdSedeorigine] int NULL, "                                                    'id sede origine(ad es. dove e' stato fatturato il cespite)
        sql = sql + vbCrLf + " [NumeroTransazioneStorno] int NULL, "                                          'numero transazione storno successivamente ripartizione
        sql = sql + vbCrLf + " [IdSedeStorno] int NULL, "                                                     'id sede storno  successivamente ripartizione
        sql = sql + vbCrLf + " [Badge] nvarchar (20) NULL "
        sql = sql + vbCrLf + ",[NrRes] INT NULL"
        sql = sql + vbCrLf + ",[Quantita] Decimal(12,2) NULL"
        sql = sql + vbCrLf + ",[Prezzo] Decimal(18,2) NULL"
        sql = sql + vbCrLf + ",[NrPr] nvarchar(20) NULL"
        sql = sql + vbCrLf + " )"
        EseguiSqlComm(sql)
        On Error Resume Next
        ' TempLggBis is emptied rather than dropped. When it exists, the DELETE clears it and the
        ' CREATE below fails quietly. When it does not exist, the DELETE fails and the CREATE
        ' builds it.
        sql = " DELETE FROM TempLggBis" + NomePc
        EseguiSqlComm(sql)
        ' TempLggBis has no QuotaPR column, which fits CaricaTempRipartizioniBis, the procedure
        ' that never writes one.
        sql = " CREATE TABLE TempLggBis" + NomePc + "("
        sql = sql + vbCrLf + " [IDTransazione] int NOT NULL identity(1,1), "
        sql = sql + vbCrLf + " [NumeroTransazioneTemp] nvarchar (50) NULL, "
        sql = sql + vbCrLf + " [NumeroTransazione] int NULL, "                                                'numero transazione testata
        sql = sql + vbCrLf + " [DataTransazione] smalldatetime NULL, "                                        'data transazione
        sql = sql + vbCrLf + " [IDConto] int NULL, "                                                          'id conto (cioe' x es. cassa, banca...)
        sql = sql + vbCrLf + " [IDContatto] int NULL, "                                                       'id contatto (id estratto conto)
        sql = sql + vbCrLf + " [IdValuta] int NULL, "                                                         'tipo valuta
        sql = sql + vbCrLf + " [ImportoDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [Description] nvarchar (255) NULL, "                                           'descrizione della transazione
        sql = sql + vbCrLf + " [Ref_Nr] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [EuroDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoOrigine] Decimal (18,2) NULL , "                                         'importo origine
        sql = sql + vbCrLf + " [EuroOrigine] Decimal (18,2) NULL , "                                         'euro origine
        sql = sql + vbCrLf + " [IdProgetto] int NULL, "                                                       'id progetto (se si utilizza lo schedario progetti)
        sql = sql + vbCrLf + " [DataReport] smalldatetime NULL, "                                             'data report
        sql = sql + vbCrLf + " [ID_CPartita] int NULL, "                                                      'id conto partita doppia 
        sql = sql + vbCrLf + " [IDContatto1] int NULL, "                                                      'id contatto (se si utilizza schedario dati personale ONG)
        sql = sql + vbCrLf + " [IdAutoNumber] int NULL, "                                                     'id autonumber
        sql = sql + vbCrLf + " [IdSede] int NULL, "                                                           'id sede
        sql = sql + vbCrLf + " [IdProgettoAdmin] int NULL, "                                                  'id progetto amministrazione
        sql = sql + vbCrLf + " [ProgressivoEuro] Decimal (18,2) NULL , "                                      'progressivo euro
        sql = sql + vbCrLf + " [ProgressivoLocal] Decimal (18,2) NULL , "                                     'progressivo local
        sql = sql + vbCrLf + " [IdProgettoRendiconto] int NULL, "                                             'id progetto rendiconto
        sql = sql + vbCrLf + " [idGruppo] int NULL, "                                                         'id gruppo di conti
        sql = sql + vbCrLf + " [SezIva] int NULL, "                                                           'sezione iva
        sql = sql + vbCrLf + " [TipoIva] nvarchar (2) NULL, "                                                 'tipo iva
        sql = sql + vbCrLf + " [NumeroFattura] int NULL, "                                                    'numero fattura
        sql = sql + vbCrLf + " [NumeroFatturaAcquisto] nvarchar (15) NULL, "                                  'numero di fattura di acquisto interno
        sql = sql + vbCrLf + " [DataFattura] smalldatetime NULL, "                                            'data di fatturazione
        sql = sql + vbCrLf + " [TraIva] int NULL, "                                                           'tra iva
        sql = sql + vbCrLf + " [Aliquota] float NULL, "                                                       'aliquota iva
        sql = sql + vbCrLf + " [QuotaDeduzione] float NULL, "                                                 'quota deducibile
        sql = sql + vbCrLf + " [TassoCambio] Decimal (18,2) NULL , "                                          'tasso di cambio
        sql = sql + vbCrLf + " [IdSedeCompetenza] int NULL, "                                                 'sede di competenza
        sql = sql + vbCrLf + " [Correzione] int NULL ,"
        sql = sql + vbCrLf + " [spunta] int NULL,"                                                            'uso libero
        sql = sql + vbCrLf + " [definito] int NULL,"                                                          'uso libero
        sql = sql + vbCrLf + " [IdImpegnoDettaglio] int NULL, "                                               'id della riga di budget
        sql = sql + vbCrLf + " [IdSedeAmm] int NULL, "                                                        'id della sede di amministrazione
        sql = sql + vbCrLf + " [idpagamento] int null default 1, "                                        'id del tipo di pagamento
        sql = sql + vbCrLf + " [IdAttivita] int NULL, "                                                       'id attivita
        sql = sql + vbCrLf + " [NumeroTransazioneOrigine] int NULL, "                                         'numero transazione origine (ad es. dove e' stato fatturato il cespite)
        sql = sql + vbCrLf + " [IdSedeorigine] int NULL, "                                                    'id sede origine(ad es. dove e' stato fatturato il cespite)
        sql = sql + vbCrLf + " [NumeroTransazioneStorno] int NULL, "                                          'numero transazione storno successivamente ripartizione
        sql = sql + vbCrLf + " [IdSedeStorno] int NULL, "                                                     'id sede storno  successivamente ripartizione
        sql = sql + vbCrLf + " [Badge] nvarchar (20) NULL "
        sql = sql + vbCrLf + ",[NrRes] INT NULL"
        sql = sql + vbCrLf + ",[Quantita] Decimal(12,2) NULL"
        sql = sql + vbCrLf + ",[Prezzo] Decimal(18,2) NULL"
        sql = sql + vbCrLf + ",[NrPr] nvarchar(20) NULL"
        sql = sql + vbCrLf + " )"
        EseguiSqlComm(sql)
        ' NomeTempTotali is set here for other code to use. Nothing in this module writes to the
        ' TotaliIva table.
        NomeTempTotali = "TotaliIva" & NomePc
        On Error Resume Next
        sql = " drop TABLE " & NomeTempTotali
        EseguiSqlComm(sql)
        sql = " CREATE TABLE " & NomeTempTotali & "("
        sql = sql + vbCrLf + "[Sigla] nvarchar (255) NULL, "
        sql = sql + vbCrLf + "[Descrizione] nvarchar (255) NULL, "
        sql = sql + vbCrLf + "[Aliquota] float NULL, "
        sql = sql + vbCrLf + "[QuotaDeduzione] float NULL, "
        sql = sql + vbCrLf + "[IvaEuro] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + "[Imponibile] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + "[IDConto] int NULL, "
        sql = sql + vbCrLf + "[idGruppo] int NULL, "
        sql = sql + vbCrLf + "[TipoIva] nvarchar (2) NULL, "
        sql = sql + vbCrLf + "[TraIva] int NULL, "
        sql = sql + vbCrLf + "[id] int NOT NULL identity(1,1)"
        sql = sql + vbCrLf + ")"
        EseguiSqlComm(sql)
    End Sub
    ''' <summary>
    ''' Regroups the TempLgg rows into TempLggMR plus NomePc with two INSERT…SELECT statements, then
    ''' computes ImportoOrigine, EuroOrigine and QuotaPR exactly as CaricaTempRipartizioni does.
    ''' TempLgg must already be filled, which is the order ControllaSeRipartizioni and
    ''' ControllaRipaMultiRighe follow.
    ''' </summary>
    Public Sub CaricaTempRipartizioniMR()
        CreaTempMR()
        If IsNt(N_transizioneRipartita) = True Or IsNt(Sede_PassaggioRipartita) = True Then Exit Sub
        On Error GoTo ControlErr
        Stringa = "TempLggMR" + NomePc

        ' The first insert collapses the rows whose storno is their own transaction into one row
        ' per group. The grouping leaves out account and project, so IDConto is written as 0 and
        ' IdProgetto takes the group's Max.
        sql = "INSERT INTO " & Stringa
        sql = sql + vbCrLf + "           ( NumeroTransazioneTemp "
        sql = sql + vbCrLf + "           , NumeroTransazione "
        sql = sql + vbCrLf + "           , IdSede "
        sql = sql + vbCrLf + "           , Ref_Nr "
        sql = sql + vbCrLf + "           , NumeroTransazioneOrigine "
        sql = sql + vbCrLf + "           , IdSedeorigine "
        sql = sql + vbCrLf + "           , NumeroTransazioneStorno "
        sql = sql + vbCrLf + "           , IdSedeStorno "
        sql = sql + vbCrLf + "           ,  EuroDepositi "
        sql = sql + vbCrLf + "           ,  EuroPrelievi "
        sql = sql + vbCrLf + "           ,  ImportoDepositi "
        sql = sql + vbCrLf + "           ,  ImportoPrelievi "
        sql = sql + vbCrLf + "           , QuotaPR"
        sql = sql + vbCrLf + "           , TassoCambio "
        sql = sql + vbCrLf + "           , Aliquota "
        sql = sql + vbCrLf + "           , Badge "
        sql = sql + vbCrLf + "           , DataFattura "
        sql = sql + vbCrLf + "           , DataReport "
        sql = sql + vbCrLf + "           , DataTransazione "
        sql = sql + vbCrLf + "           , Correzione "
        sql = sql + vbCrLf + "           , definito "
        sql = sql + vbCrLf + "           , spunta "
        sql = sql + vbCrLf + "           , Description "
        sql = sql + vbCrLf + "           , IdAutoNumber "
        sql = sql + vbCrLf + "           , IDContatto "
        sql = sql + vbCrLf + "           , IDConto "
        sql = sql + vbCrLf + "           , idGruppo "
        sql = sql + vbCrLf + "           , IdImpegnoDettaglio "
        sql = sql + vbCrLf + "           , idpagamento "
        sql = sql + vbCrLf + "           , IdProgetto "
        sql = sql + vbCrLf + "           , IdProgettoRendiconto "
        sql = sql + vbCrLf + "           , IdSedeAmm "
        sql = sql + vbCrLf + "           , IdSedeCompetenza "
        sql = sql + vbCrLf + "           , IdValuta "
        sql = sql + vbCrLf + "           , NumeroFattura "
        sql = sql + vbCrLf + "           , NumeroFatturaAcquisto "
        sql = sql + vbCrLf + "           , Prezzo "
        sql = sql + vbCrLf + "           , Quantita "
        sql = sql + vbCrLf + "           , SezIva "
        sql = sql + vbCrLf + "           , QuotaDeduzione "
        sql = sql + vbCrLf + "           , TipoIva "
        sql = sql + vbCrLf + "           , TraIva "
        sql = sql + vbCrLf + "           , NrRes "
        sql = sql + vbCrLf + "           , NrPr )"
        sql = sql + vbCrLf + "SELECT "
        sql = sql + vbCrLf + "           NumeroTransazioneTemp "
        sql = sql + vbCrLf + "           , NumeroTransazione "
        sql = sql + vbCrLf + "           , IdSede "
        sql = sql + vbCrLf + "           , Ref_Nr "
        sql = sql + vbCrLf + "           , NumeroTransazioneOrigine "
        sql = sql + vbCrLf + "           , IdSedeorigine "
        sql = sql + vbCrLf + "           , NumeroTransazioneStorno "
        sql = sql + vbCrLf + "           , IdSedeStorno "
        sql = sql + vbCrLf + "           ,  Sum(EuroDepositi ) AS EuroDepositi "
        sql = sql + vbCrLf + "           ,  Sum(EuroPrelievi ) AS EuroPrelievi "
        sql = sql + vbCrLf + "           ,  Sum(ImportoDepositi ) AS ImportoDepositi "
        sql = sql + vbCrLf + "           ,  Sum(ImportoPrelievi ) AS ImportoPrelievi "
        ' QuotaPR is inserted as 0 and filled by the update at the end.
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , TassoCambio "
        sql = sql + vbCrLf + "           , Aliquota "
        sql = sql + vbCrLf + "           , Badge "
        sql = sql + vbCrLf + "           , DataFattura "
        sql = sql + vbCrLf + "           , DataReport "
        sql = sql + vbCrLf + "           , DataTransazione "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , Min(Description) "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        ' idpagamento is written as 1, since the column is NOT NULL in TempLggMR.
        sql = sql + vbCrLf + "           , 1 "
        sql = sql + vbCrLf + "           , Max(IdProgetto) "
        sql = sql + vbCrLf + "           , IdProgettoRendiconto "
        sql = sql + vbCrLf + "           , IdSedeAmm "
        sql = sql + vbCrLf + "           , IdSedeCompetenza "
        sql = sql + vbCrLf + "           , IdValuta "
        sql = sql + vbCrLf + "           , NumeroFattura "
        sql = sql + vbCrLf + "           , NumeroFatturaAcquisto "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , SezIva "
        sql = sql + vbCrLf + "           , QuotaDeduzione "
        sql = sql + vbCrLf + "           , TipoIva "
        sql = sql + vbCrLf + "           , TraIva "
        sql = sql + vbCrLf + "           , NrRes "
        sql = sql + vbCrLf + "           , NrPr "
        sql = sql + vbCrLf + " FROM TempLgg" + NomePc & ""
        ' A row whose NumeroTransazioneStorno equals its own number falls here. Rows with storno 0
        ' go to the second insert, and a null storno would satisfy neither comparison and would be
        ' copied by neither insert.
        sql = sql + vbCrLf + " WHERE  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql + vbCrLf + " GROUP BY"
        sql = sql + vbCrLf + "           NumeroTransazioneTemp "
        sql = sql + vbCrLf + "           , NumeroTransazione "
        sql = sql + vbCrLf + "           , IdSede "
        sql = sql + vbCrLf + "           , Ref_Nr "
        sql = sql + vbCrLf + "           , NumeroTransazioneOrigine "
        sql = sql + vbCrLf + "           , IdSedeorigine "
        sql = sql + vbCrLf + "           , NumeroTransazioneStorno "
        sql = sql + vbCrLf + "           , IdSedeStorno "
        sql = sql + vbCrLf + "           , Aliquota "
        sql = sql + vbCrLf + "           , Badge "
        sql = sql + vbCrLf + "           , DataFattura "
        sql = sql + vbCrLf + "           , DataReport "
        sql = sql + vbCrLf + "           , DataTransazione "
        sql = sql + vbCrLf + "           , TassoCambio "
        sql = sql + vbCrLf + "           , IdImpegnoDettaglio "
        sql = sql + vbCrLf + "           , idpagamento "
        sql = sql + vbCrLf + "           , IdProgettoRendiconto "
        sql = sql + vbCrLf + "           , IdSedeAmm "
        sql = sql + vbCrLf + "           , IdSedeCompetenza "
        sql = sql + vbCrLf + "           , IdValuta "
        sql = sql + vbCrLf + "           , NumeroFattura "
        sql = sql + vbCrLf + "           , NumeroFatturaAcquisto "
        sql = sql + vbCrLf + "           , SezIva "
        sql = sql + vbCrLf + "           , QuotaDeduzione "
        sql = sql + vbCrLf + "           , TipoIva "
        sql = sql + vbCrLf + "           , TraIva "
        sql = sql + vbCrLf + "           , NrRes "
        sql = sql + vbCrLf + "           , NrPr "
        cn.Execute(sql)

        ' The second insert keeps IDConto and IdProgetto in the grouping, so the rows not matched
        ' by the first insert stay split per account and project, with their amounts summed.
        sql = "INSERT INTO " & Stringa
        sql = sql + vbCrLf + "           ( NumeroTransazioneTemp "
        sql = sql + vbCrLf + "           , NumeroTransazione "
        sql = sql + vbCrLf + "           , IdSede "
        sql = sql + vbCrLf + "           , Ref_Nr "
        sql = sql + vbCrLf + "           , NumeroTransazioneOrigine "
        sql = sql + vbCrLf + "           , IdSedeorigine "
        sql = sql + vbCrLf + "           , NumeroTransazioneStorno "
        sql = sql + vbCrLf + "           , IdSedeStorno "
        sql = sql + vbCrLf + "           ,  EuroDepositi "
        sql = sql + vbCrLf + "           ,  EuroPrelievi "
        sql = sql + vbCrLf + "           ,  ImportoDepositi "
        sql = sql + vbCrLf + "           ,  ImportoPrelievi "
        sql = sql + vbCrLf + "           , QuotaPR"
        sql = sql + vbCrLf + "           , TassoCambio "
        sql = sql + vbCrLf + "           , Aliquota "
        sql = sql + vbCrLf + "           , Badge "
        sql = sql + vbCrLf + "           , DataFattura "
        sql = sql + vbCrLf + "           , DataReport "
        sql = sql + vbCrLf + "           , DataTransazione "
        sql = sql + vbCrLf + "           , Correzione "
        sql = sql + vbCrLf + "           , definito "
        sql = sql + vbCrLf + "           , spunta "
        sql = sql + vbCrLf + "           , Description "
        sql = sql + vbCrLf + "           , IdAutoNumber "
        sql = sql + vbCrLf + "           , IDContatto "
        sql = sql + vbCrLf + "           , IDConto "
        sql = sql + vbCrLf + "           , idGruppo "
        sql = sql + vbCrLf + "           , IdImpegnoDettaglio "
        sql = sql + vbCrLf + "           , idpagamento "
        sql = sql + vbCrLf + "           , IdProgetto "
        sql = sql + vbCrLf + "           , IdProgettoRendiconto "
        sql = sql + vbCrLf + "           , IdSedeAmm "
        sql = sql + vbCrLf + "           , IdSedeCompetenza "
        sql = sql + vbCrLf + "           , IdValuta "
        sql = sql + vbCrLf + "           , NumeroFattura "
        sql = sql + vbCrLf + "           , NumeroFatturaAcquisto "
        sql = sql + vbCrLf + "           , Prezzo "
        sql = sql + vbCrLf + "           , Quantita "
        sql = sql + vbCrLf + "           , SezIva "
        sql = sql + vbCrLf + "           , QuotaDeduzione "
        sql = sql + vbCrLf + "           , TipoIva "
        sql = sql + vbCrLf + "           , TraIva "
        sql = sql + vbCrLf + "           , NrRes "
        sql = sql + vbCrLf + "           , NrPr )"
        sql = sql + vbCrLf + "SELECT "
        sql = sql + vbCrLf + "           NumeroTransazioneTemp "
        sql = sql + vbCrLf + "           , NumeroTransazione "
        sql = sql + vbCrLf + "           , IdSede "
        sql = sql + vbCrLf + "           , Ref_Nr "
        sql = sql + vbCrLf + "           , NumeroTransazioneOrigine "
        sql = sql + vbCrLf + "           , IdSedeorigine "
        sql = sql + vbCrLf + "           , NumeroTransazioneStorno "
        sql = sql + vbCrLf + "           , IdSedeStorno "
        sql = sql + vbCrLf + "           ,  Sum(EuroDepositi ) AS EuroDepositi "
        sql = sql + vbCrLf + "           ,  Sum(EuroPrelievi ) AS EuroPrelievi "
        sql = sql + vbCrLf + "           ,  Sum(ImportoDepositi ) AS ImportoDepositi "
        sql = sql + vbCrLf + "           ,  Sum(ImportoPrelievi ) AS ImportoPrelievi "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , TassoCambio "
        sql = sql + vbCrLf + "           , Aliquota "
        sql = sql + vbCrLf + "           , Badge "
        sql = sql + vbCrLf + "           , DataFattura "
        sql = sql + vbCrLf + "           , DataReport "
        sql = sql + vbCrLf + "           , DataTransazione "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , Min(Description) "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , IDConto "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 1 "
        sql = sql + vbCrLf + "           , IdProgetto "
        sql = sql + vbCrLf + "           , IdProgettoRendiconto "
        sql = sql + vbCrLf + "           , IdSedeAmm "
        sql = sql + vbCrLf + "           , IdSedeCompetenza "
        sql = sql + vbCrLf + "           , IdValuta "
        sql = sql + vbCrLf + "           , NumeroFattura "
        sql = sql + vbCrLf + "           , NumeroFatturaAcquisto "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , 0 "
        sql = sql + vbCrLf + "           , SezIva "
        sql = sql + vbCrLf + "           , QuotaDeduzione "
        sql = sql + vbCrLf + "           , TipoIva "
        sql = sql + vbCrLf + "           , TraIva "
        sql = sql + vbCrLf + "           , NrRes "
        sql = sql + vbCrLf + "           , NrPr "
        sql = sql + vbCrLf + " FROM TempLgg" + NomePc & ""
        sql = sql + vbCrLf + " WHERE NOT NumeroTransazione = NumeroTransazioneStorno"
        sql = sql + vbCrLf + " GROUP BY"
        sql = sql + vbCrLf + "           NumeroTransazioneTemp "
        sql = sql + vbCrLf + "           , NumeroTransazione "
        sql = sql + vbCrLf + "           , IdSede "
        sql = sql + vbCrLf + "           , Ref_Nr "
        sql = sql + vbCrLf + "           , NumeroTransazioneOrigine "
        sql = sql + vbCrLf + "           , IdSedeorigine "
        sql = sql + vbCrLf + "           , NumeroTransazioneStorno "
        sql = sql + vbCrLf + "           , IdSedeStorno "
        sql = sql + vbCrLf + "           , Aliquota "
        sql = sql + vbCrLf + "           , Badge "
        sql = sql + vbCrLf + "           , DataFattura "
        sql = sql + vbCrLf + "           , DataReport "
        sql = sql + vbCrLf + "           , DataTransazione "
        sql = sql + vbCrLf + "           , TassoCambio "
        sql = sql + vbCrLf + "           , IDConto "
        sql = sql + vbCrLf + "           , IdImpegnoDettaglio "
        sql = sql + vbCrLf + "           , idpagamento "
        sql = sql + vbCrLf + "           , IdProgetto "
        sql = sql + vbCrLf + "           , IdProgettoRendiconto "
        sql = sql + vbCrLf + "           , IdSedeAmm "
        sql = sql + vbCrLf + "           , IdSedeCompetenza "
        sql = sql + vbCrLf + "           , IdValuta "
        sql = sql + vbCrLf + "           , NumeroFattura "
        sql = sql + vbCrLf + "           , NumeroFatturaAcquisto "
        sql = sql + vbCrLf + "           , SezIva "
        sql = sql + vbCrLf + "           , QuotaDeduzione "
        sql = sql + vbCrLf + "           , TipoIva "
        sql = sql + vbCrLf + "           , TraIva "
        sql = sql + vbCrLf + "           , NrRes "
        sql = sql + vbCrLf + "           , NrPr "
        cn.Execute(sql)
        ' The origin totals and QuotaPR are recomputed on TempLggMR with the same formulas used
        ' for TempLgg, so the worked example given there applies here too.
        Stringa = "TempLggMR" + NomePc
        sql = "UPDATE " & Stringa
        sql = sql + vbCrLf + " SET  ImportoOrigine = (SELECT SUM(ImportoDepositi-ImportoPrelievi) "
        sql = sql + vbCrLf + " FROM  PARTITADOPPIA P"
        sql = sql + vbCrLf + " INNER JOIN Conti C on C.idconto=P.idconto"
        sql = sql + vbCrLf + " WHERE (C.IdMastro = 4 OR C.IDMastro=1)"
        sql = sql + vbCrLf + " AND NumeroTransazione = " + CStr(N_transizioneRipartita)
        sql = sql + vbCrLf + " AND P.IdSede = " + CStr(Sede_PassaggioRipartita) + ")"
        cn.Execute(sql)
        sql = "UPDATE " & Stringa
        sql = sql + vbCrLf + " Set  EuroOrigine = (Select SUM(EuroDepositi-EuroPrelievi) "
        sql = sql + vbCrLf + " FROM  PARTITADOPPIA P"
        sql = sql + vbCrLf + " INNER JOIN Conti C On C.idconto=P.idconto"
        sql = sql + vbCrLf + " WHERE (C.IdMastro = 4 Or C.IDMastro=1)"
        sql = sql + vbCrLf + " And NumeroTransazione = " + CStr(N_transizioneRipartita)
        sql = sql + vbCrLf + " And P.IdSede = " + CStr(Sede_PassaggioRipartita) + ")"
        cn.Execute(sql)
        sql = "UPDATE " & Stringa
        sql = sql + vbCrLf + " SET  QuotaPR = Round((importoDepositi+ImportoPrelievi)/ImportoOrigine*100,10) "
        cn.Execute(sql)
        Exit Sub
' After the message, the failing SQL text is passed to SalvaInTxtComando, and Resume Next
' continues with the next statement.
ControlErr:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Drops and recreates TempLggMR plus NomePc with errors ignored, and points NomeTemp at it.
    ''' NomeTemp therefore names whichever of TempLgg or TempLggMR was created last.
    ''' </summary>
    Public Sub CreaTempMR()
        Stringa = "TempLggMR" + NomePc
        NomeTemp = Stringa
        On Error Resume Next
        sql = " drop TABLE " + Stringa
        EseguiSqlComm(sql)
        sql = " CREATE TABLE " + Stringa + "("
        sql = sql + vbCrLf + " [IDTransazione] int NOT NULL identity(1,1), "
        sql = sql + vbCrLf + " [NumeroTransazioneTemp] nvarchar (50) NULL, "
        sql = sql + vbCrLf + " [NumeroTransazione] int NULL, "
        sql = sql + vbCrLf + " [IdSede] int NULL, "
        sql = sql + vbCrLf + " [NumeroTransazioneOrigine] int NULL, "
        sql = sql + vbCrLf + " [IdSedeorigine] int NULL, "
        sql = sql + vbCrLf + " [NumeroTransazioneStorno] int NULL, "
        sql = sql + vbCrLf + " [IdSedeStorno] int NULL, "
        sql = sql + vbCrLf + " [IdAutoNumber] int NULL, "
        sql = sql + vbCrLf + " [DataTransazione] smalldatetime NULL, "
        sql = sql + vbCrLf + " [DataReport] smalldatetime NULL, "
        sql = sql + vbCrLf + " [DataFattura] smalldatetime NULL, "
        sql = sql + vbCrLf + " [IDConto] int NULL, "
        sql = sql + vbCrLf + " [IDContatto] int NULL, "
        sql = sql + vbCrLf + " [IdProgetto] int NULL, "
        sql = sql + vbCrLf + " [IdProgettoRendiconto] int NULL, "
        sql = sql + vbCrLf + " [idGruppo] int NULL, "
        sql = sql + vbCrLf + " [IdValuta] int NULL, "
        sql = sql + vbCrLf + " [ImportoDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoOrigine] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroOrigine] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [QuotaPR] Decimal (18,8) NULL , "
        sql = sql + vbCrLf + " [Description] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [Ref_Nr] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [SezIva] int NULL, "
        sql = sql + vbCrLf + " [TipoIva] nvarchar (2) NULL, "
        sql = sql + vbCrLf + " [NumeroFattura] int NULL, "
        sql = sql + vbCrLf + " [NumeroFatturaAcquisto] nvarchar (15) NULL, "
        sql = sql + vbCrLf + " [TraIva] int NULL, "
        sql = sql + vbCrLf + " [Aliquota] float NULL, "
        sql = sql + vbCrLf + " [QuotaDeduzione] float NULL, "
        sql = sql + vbCrLf + " [TassoCambio] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [IdSedeCompetenza] int NULL, "
        sql = sql + vbCrLf + " [Correzione] int NULL ,"
        sql = sql + vbCrLf + " [spunta] int NULL,"
        sql = sql + vbCrLf + " [definito] int NULL,"
        sql = sql + vbCrLf + " [IdImpegnoDettaglio] int NULL, "
        sql = sql + vbCrLf + " [IdSedeAmm] int NULL, "
        ' Unlike TempLgg, idpagamento is NOT NULL here, so every insert must supply a value or
        ' rely on the default 1.
        sql = sql + vbCrLf + " [idpagamento] int not null default 1, "
        sql = sql + vbCrLf + " [IdAttivita] int NULL, "
        sql = sql + vbCrLf + " [Badge] nvarchar (20) NULL "
        sql = sql + vbCrLf + ",[NrRes] INT NULL"
        sql = sql + vbCrLf + ",[Quantita] Decimal(12,2) NULL"
        sql = sql + vbCrLf + ",[Prezzo] Decimal(18,2) NULL"
        sql = sql + vbCrLf + ",[NrPr] nvarchar(20) NULL"
        sql = sql + vbCrLf + " )"
        EseguiSqlComm(sql)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Follows the NumeroTransazioneDC link. It finds the Transfershq row whose numerotransazionedc
    ''' is N_transizione, takes that row's numerotransazione, and tests the first linked Form of
    ''' that number for "change" or "cambia". On a match, N_transizione takes the linked row's
    ''' numerotransazione, and Id_Transferhq that transaction's Transfershq id when one exists.
    ''' </summary>
    Public Function ControllaSeDiffCambioCambio() As Boolean
        ControllaSeDiffCambioCambio = False
        If IsNt(Sede_Passaggio) = True Then Exit Function
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset
        Dim N_Tr As Double = 0
        sql = "SELECT * FROM Transfershq WHERE numerotransazionedc = " + CStr(N_transizione)
        sql = sql + " And idsede1 = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        ' Example: N_transizione = 300 stored as the DC number of transfer 250 gives N_Tr = 250,
        ' and the linked rows of 250 are tested next.
        N_Tr = RrStr.Fields("numerotransazione").Value
        RrStr.Close()
        If IsNt(N_Tr) = False Then
            sql = "select * from partitadoppiaCollegate "
            sql = sql + " where ("
            sql = sql + " numerotransazione = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione1 = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione2 = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione3 = " + CStr(N_Tr)
            sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

            RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RrPd.EOF = False Then
                Stringa = LCase(RrPd.Fields("Form").Value)
                If Stringa Like "*change*" Or Stringa Like "*cambia*" Then
                    N_transizione = RrPd.Fields("numerotransazione").Value
                    ' The result is set to True before the Transfershq lookup, so an error in that
                    ' lookup shows its message and the function still returns True.
                    ControllaSeDiffCambioCambio = True
                    Dim RrPdTra As New ADODB.Recordset

                    tblinput1 = "SELECT * FROM Transfershq WHERE NumeroTransazione = " + CStr(N_transizione)
                    tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)

                    On Error GoTo ControlErr
                    RrPdTra.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If RrPdTra.EOF = False Then
                        Id_Transferhq = RrPdTra.Fields("id").Value
                        RrPdTra.Close()
                    Else
                        RrPdTra.Close()
                    End If
                End If
            End If
            RrPd.Close()
        End If
        RrPd = Nothing
        Exit Function

ControlErr:
        MsgBox(Err.Description)
    End Function
    ''' <summary>
    ''' Runs the same DC-link test as ControllaSeDiffCambioCambio, on the same "change" or "cambia"
    ''' Form patterns. Here True is set only after the Transfershq lookup, so an error in that
    ''' lookup returns False with N_transizione already replaced.
    ''' </summary>
    Public Function ControllaSeDiffCambioCambioComp() As Boolean
        ControllaSeDiffCambioCambioComp = False
        If IsNt(Sede_Passaggio) = True Then Exit Function
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset
        Dim N_Tr As Double = 0
        sql = "SELECT * FROM Transfershq WHERE numerotransazionedc = " + CStr(N_transizione)
        sql = sql + " And idsede1 = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        N_Tr = RrStr.Fields("numerotransazione").Value
        RrStr.Close()
        If IsNt(N_Tr) = False Then
            sql = "select * from partitadoppiaCollegate "
            sql = sql + " where ("
            sql = sql + " numerotransazione = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione1 = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione2 = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione3 = " + CStr(N_Tr)
            sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

            RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RrPd.EOF = False Then
                Stringa = LCase(RrPd.Fields("Form").Value)
                If Stringa Like "*change*" Or Stringa Like "*cambia*" Then
                    N_transizione = RrPd.Fields("numerotransazione").Value
                    Dim RrPdTra As New ADODB.Recordset

                    tblinput1 = "SELECT * FROM Transfershq WHERE NumeroTransazione = " + CStr(N_transizione)
                    tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)

                    On Error GoTo ControlErr
                    RrPdTra.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If RrPdTra.EOF = False Then
                        Id_Transferhq = RrPdTra.Fields("id").Value
                        RrPdTra.Close()
                    Else
                        RrPdTra.Close()
                    End If
                    ControllaSeDiffCambioCambioComp = True
                End If
            End If
            RrPd.Close()
        End If
        RrPd = Nothing
        Exit Function

ControlErr:
        MsgBox(Err.Description)
    End Function
    ''' <summary>
    ''' Follows the same DC link, but the linked Form of the transfer must contain
    ''' "transfersprojtoong". As in the Comp variant, True is set after the Transfershq lookup, so
    ''' an error there returns False with N_transizione already replaced.
    ''' </summary>
    Public Function ControllaSeDiffCambioCambioProjToOng() As Boolean
        ControllaSeDiffCambioCambioProjToOng = False
        If IsNt(Sede_Passaggio) = True Then Exit Function
        If IsNt(N_transizione) = True Then Exit Function
        Dim RrStr As New ADODB.Recordset
        Dim RrPd As New ADODB.Recordset
        Dim N_Tr As Double = 0
        sql = "SELECT * FROM Transfershq WHERE numerotransazionedc = " + CStr(N_transizione)
        sql = sql + " And idsede1 = " + CStr(Sede_Passaggio)

        On Error GoTo ControlErr
        RrStr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RrStr.EOF = True Then
            RrStr.Close()
            Exit Function
        End If
        N_Tr = RrStr.Fields("numerotransazione").Value
        RrStr.Close()
        If IsNt(N_Tr) = False Then
            sql = "select * from partitadoppiaCollegate "
            sql = sql + " where ("
            sql = sql + " numerotransazione = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione1 = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione2 = " + CStr(N_Tr)
            sql = sql + " or"
            sql = sql + " numerotransazione3 = " + CStr(N_Tr)
            sql = sql + " ) and idsede = " + CStr(Sede_Passaggio)

            RrPd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RrPd.EOF = False Then
                Stringa = LCase(RrPd.Fields("Form").Value)
                If LCase(Stringa) Like "*transfersprojtoong*" Then

                    N_transizione = RrPd.Fields("numerotransazione").Value
                    Dim RrPdTra As New ADODB.Recordset

                    tblinput1 = "SELECT * FROM Transfershq WHERE NumeroTransazione = " + CStr(N_transizione)
                    tblinput1 = tblinput1 + " And idsede1 = " + CStr(Sede_Passaggio)

                    On Error GoTo ControlErr
                    RrPdTra.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If RrPdTra.EOF = False Then
                        Id_Transferhq = RrPdTra.Fields("id").Value
                        RrPdTra.Close()
                    Else
                        RrPdTra.Close()
                    End If
                    ControllaSeDiffCambioCambioProjToOng = True
                End If
            End If
            RrPd.Close()
        End If
        RrPd = Nothing
        Exit Function

ControlErr:
        MsgBox(Err.Description)
    End Function


End Module
