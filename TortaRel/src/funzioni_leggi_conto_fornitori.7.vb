' Resolves configured account ids for the rest of the program. Most functions read one row, chosen
' by a fixed id, from TabellaContiUtiliTransfersHq, TabellaContiUtili or bustetabellacontiutili,
' and return its idconto, or 0 when the row is missing or IsNt flags the field. Several pairs are
' chained so that one row serves as a fallback for another. F_ProventiRegistrati builds on
' Id_ContoProventi to total movements in partitadoppia, and Id_NuovoContatto allocates the next
' contact id inside a per-site numeric block. Every query runs on the shared connection cn, which
' must already be open, and some functions write module-level variables (sSql, C_Temp1, C_Temp2)
' rather than locals.
Partial Module funzioni_leggi_conto_fornitori


    ''' <summary>
    ''' Template for the lookups below: it opens row 1 of TabellaContiUtiliTransfersHq and copies
    ''' idconto into the Double result. A missing row or an IsNt-flagged field leaves the preset 0,
    ''' so callers should read 0 as "slot not configured".
    ''' </summary>
    Public Function F_ContoTransfersInvii() As Double
        Dim Rk As New ADODB.Recordset

        F_ContoTransfersInvii = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                F_ContoTransfersInvii = Rk.Fields("idconto").Value
            End If
        End If
        ' The recordset is closed on both the found and not-found paths, so no lookup leaves a
        ' cursor open on cn.
        Rk.Close()

    End Function

    ''' <summary>
    ''' Row 22 holds two values: idconto is returned here, and idconto1 is returned by
    ''' Id_GruppoAnticipazioni.
    ''' </summary>
    Public Function Id_ContoAnticipazioni() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoAnticipazioni = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 22 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoAnticipazioni = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    ''' <summary>
    ''' Selects only IDConto1 from the same row 22 but reads it back as idconto1; this works because
    ''' ADO matches field names without regard to case.
    ''' </summary>
    Public Function Id_GruppoAnticipazioni() As Double
        Dim Rk As New ADODB.Recordset

        Id_GruppoAnticipazioni = 0

        Rk.Open("SELECT  IDConto1 From TabellaContiUtiliTransfersHq where id = 22 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto1").Value) Then
                Id_GruppoAnticipazioni = Rk.Fields("idconto1").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Same lookup pattern, reading row 2.
    ''' </summary>
    Public Function F_ContoTransfersPrec() As Double
        Dim Rk As New ADODB.Recordset

        F_ContoTransfersPrec = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                F_ContoTransfersPrec = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function


    ''' <summary>
    ''' Same lookup pattern, reading row 4.
    ''' </summary>
    Public Function Id_ContoProventiDonor() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoProventiDonor = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 4 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoProventiDonor = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    ''' <summary>
    ''' Same lookup pattern, reading row 13.
    ''' </summary>
    Public Function Id_ContoProventiTerzi() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoProventiTerzi = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 13 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoProventiTerzi = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Same lookup pattern, reading row 15.
    ''' </summary>
    Public Function Id_ContoProventiOngValorizzati() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoProventiOngValorizzati = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 15 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoProventiOngValorizzati = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Row 18 of TabellaContiUtiliTransfersHq. F_ProventiRegistrati uses this account as its
    ''' filter; row 18 of bustetabellacontiutili is a different slot, read by Id_ContoOneriLocali.
    ''' </summary>
    Public Function Id_ContoProventi() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoProventi = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 18 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoProventi = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    ''' <summary>
    ''' Returns the net amount (deposits minus withdrawals) posted to the Id_ContoProventi account
    ''' for one project between two dates. The untyped ByRef arguments are converted inside: CDbl
    ''' for the project and StringaData for the dates.
    ''' </summary>
    Public Function F_ProventiRegistrati(ByRef C_Progetto, ByRef DataInizio, ByRef DataFine) As Double

        F_ProventiRegistrati = 0

        ' Any missing argument, or a date argument that IsDate rejects, returns 0 before any query
        ' runs.
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(DataInizio) Then Exit Function
        If IsNothing.IsNt(DataFine) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function

        Dim Rk As New ADODB.Recordset
        Dim sSql1 As String

        ' Example: rows with deposits 1000 and 0 and withdrawals 0 and 200 give (1000-0)+(0-200) =
        ' 800. The result is negative when withdrawals exceed deposits.
        sSql1 = "SELECT  SUM(M.EuroDepositi  - M.EuroPrelievi) AS Proventi"
        sSql1 = sSql1 & "   from partitadoppia M "
        sSql1 = sSql1 & "   where "
        sSql1 = sSql1 & "   M.idprogettorendiconto =  " & CDbl(C_Progetto)
        sSql1 = sSql1 & "   and "
        sSql1 = sSql1 & "  ("
        ' BETWEEN includes both ends, so transactions dated exactly on DataInizio or DataFine are
        ' counted.
        sSql1 = sSql1 & "   M.DataTransazione between "
        sSql1 = sSql1 & StringaData(DataInizio)
        sSql1 = sSql1 & " and "
        sSql1 = sSql1 & StringaData(DataFine)
        sSql1 = sSql1 & ")"
        sSql1 = sSql1 & "   and   "
        ' Id_ContoProventi runs its own query while the SQL string is being built. If row 18 is
        ' unconfigured, the filter becomes idconto = 0.
        sSql1 = sSql1 & "   (M.idconto = " & Id_ContoProventi() & " )"

        Rk.Open(sSql1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            ' SUM over no matching rows returns a single Null row rather than EOF, so this IsNt
            ' check is what keeps the result at 0.
            If Not IsNt(Rk.Fields("Proventi").Value) Then
                F_ProventiRegistrati = Rk.Fields("Proventi").Value
            End If
        End If
        Rk.Close()


    End Function

    ''' <summary>
    ''' Same lookup pattern, reading row 12.
    ''' </summary>
    Public Function Id_ContoProventiOng() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoProventiOng = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 12 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoProventiOng = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Same lookup pattern, reading row 17.
    ''' </summary>
    Public Function Id_ContoProventiCParte() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoProventiCParte = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 17 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoProventiCParte = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    ''' <summary>
    ''' Same lookup pattern, reading row 11.
    ''' </summary>
    Public Function Id_ContoContributiPrivatiVincolati() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoContributiPrivatiVincolati = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 11 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoContributiPrivatiVincolati = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Returns the idprogetto owning the account C_Conto in the conti table, or 0 if that account
    ''' is absent or has no project.
    ''' </summary>
    Public Function Id_Progetto_conto(ByRef C_Conto) As Double

        Dim Rk As New ADODB.Recordset
        Id_Progetto_conto = 0
        ' CDbl raises an error before the query runs if C_Conto is not numeric.
        Rk.Open("SELECT  idprogetto From conti where idconto = " & CDbl(C_Conto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idprogetto").Value) Then
                Id_Progetto_conto = Rk.Fields("idprogetto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Same lookup pattern, reading row 3.
    ''' </summary>
    Public Function Id_ContoCreditiDonor() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoCreditiDonor = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 3 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoCreditiDonor = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Row 23. This lookup and the next four (rows 16, 24, 25, 26) skip MoveFirst; a freshly opened
    ''' non-empty recordset already sits on its first row, so the result is the same.
    ''' </summary>
    Public Function Id_PatrApportoDonor() As Double
        Dim Rk As New ADODB.Recordset

        Id_PatrApportoDonor = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 23 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_PatrApportoDonor = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    Public Function Id_PatrApportoCParte() As Double
        Dim Rk As New ADODB.Recordset

        Id_PatrApportoCParte = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 16 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_PatrApportoCParte = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    Public Function Id_PatrApportoONG() As Double
        Dim Rk As New ADODB.Recordset

        Id_PatrApportoONG = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 24 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_PatrApportoONG = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    Public Function Id_PatrApportoTerzi() As Double
        Dim Rk As New ADODB.Recordset

        Id_PatrApportoTerzi = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 25 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_PatrApportoTerzi = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    Public Function Id_PatrApportoPrivati() As Double
        Dim Rk As New ADODB.Recordset

        Id_PatrApportoPrivati = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 26 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_PatrApportoPrivati = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    ''' <summary>
    ''' Same lookup pattern, reading row 9.
    ''' </summary>
    Public Function Id_ContoCreditiTerzi() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoCreditiTerzi = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 9 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoCreditiTerzi = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Prefers the account in row 21 (via Id_ContoITemp) and falls back to row 33 (via
    ''' F_AvereIDonorTemp). The other *Introiti* wrappers check their own row first and use row 21
    ''' as the fallback.
    ''' </summary>
    Public Function Id_ContoIntroiti() As Double

        Id_ContoIntroiti = 0

        Dim C_Temp As Double

        C_Temp = Id_ContoITemp()
        ' C_Temp is a Double holding 0 rather than Null when row 21 is unset. Whether the fallback
        ' runs therefore depends on how IsNt treats 0.
        If Not IsNothing.IsNt(C_Temp) Then
            Id_ContoIntroiti = C_Temp
            Exit Function
        End If

        C_Temp = F_AvereIDonorTemp()
        Id_ContoIntroiti = C_Temp

    End Function
    ''' <summary>
    ''' Reads row 21, staging the value in the module-level C_Temp2, which is reset to 0 on each
    ''' call and left holding the last value read.
    ''' </summary>
    Public Function Id_ContoITemp() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoITemp = 0

        C_Temp2 = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 21 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                C_Temp2 = Rk.Fields("idconto").Value
            End If
            ' Assigned only when the row exists. A Null idconto still assigns C_Temp2's 0, so
            ' every failure case returns 0.
            Id_ContoITemp = C_Temp2
        End If
        Rk.Close()

    End Function


    ''' <summary>
    ''' Row 33 first (F_AvereIDonorTemp), then row 21 as the fallback.
    ''' </summary>
    Public Function F_AvereIntroitiDonor() As Double

        F_AvereIntroitiDonor = 0

        Dim C_Temp As Double

        C_Temp = F_AvereIDonorTemp()
        If Not IsNothing.IsNt(C_Temp) Then
            F_AvereIntroitiDonor = C_Temp
            Exit Function
        End If

        C_Temp = Id_ContoITemp()
        F_AvereIntroitiDonor = C_Temp

    End Function
    ''' <summary>
    ''' Same lookup pattern, reading row 33. It is used directly as the first choice of
    ''' F_AvereIntroitiDonor and as the fallback of Id_ContoIntroiti.
    ''' </summary>
    Public Function F_AvereIDonorTemp() As Double
        Dim Rk As New ADODB.Recordset

        F_AvereIDonorTemp = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 33 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                F_AvereIDonorTemp = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function
    ''' <summary>
    ''' Row 35 first (F_AvereILocoDonorTemp), then row 21 as the fallback.
    ''' </summary>
    Public Function F_AvereIntroitiLocoDonor() As Double

        F_AvereIntroitiLocoDonor = 0

        Dim C_Temp As Double

        C_Temp = F_AvereILocoDonorTemp()
        If Not IsNothing.IsNt(C_Temp) Then
            F_AvereIntroitiLocoDonor = C_Temp
            Exit Function
        End If

        C_Temp = Id_ContoITemp()
        F_AvereIntroitiLocoDonor = C_Temp

    End Function
    ''' <summary>
    ''' Same lookup pattern, reading row 35.
    ''' </summary>
    Public Function F_AvereILocoDonorTemp() As Double
        Dim Rk As New ADODB.Recordset

        F_AvereILocoDonorTemp = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 35 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                F_AvereILocoDonorTemp = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Row 34 first (F_DareIDonorTemp), then row 21 as the fallback.
    ''' </summary>
    Public Function F_DareIntroitiDonor() As Double

        F_DareIntroitiDonor = 0

        Dim C_Temp As Double

        C_Temp = F_DareIDonorTemp()
        If Not IsNothing.IsNt(C_Temp) Then
            F_DareIntroitiDonor = C_Temp
            Exit Function
        End If

        C_Temp = Id_ContoITemp()
        F_DareIntroitiDonor = C_Temp

    End Function
    ''' <summary>
    ''' Same lookup pattern, reading row 34.
    ''' </summary>
    Public Function F_DareIDonorTemp() As Double
        Dim Rk As New ADODB.Recordset

        F_DareIDonorTemp = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 34 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                F_DareIDonorTemp = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Takes the row 21 account, the same one Id_ContoITemp returns, and returns whatever
    ''' funzioni.Conto_Collegato gives for it. It returns 0 without calling Conto_Collegato when row
    ''' 21 is missing or Null.
    ''' </summary>
    Public Function Id_GruppoIntroiti() As Double
        Dim Rk As New ADODB.Recordset
        Dim C_Conto As Double

        Id_GruppoIntroiti = 0

        Rk.Open("SELECT  IDConto From TabellaContiUtiliTransfersHq where id = 21 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then

            If Not IsNt(Rk.Fields("idconto").Value) Then
                C_Conto = Rk.Fields("idconto").Value
                Id_GruppoIntroiti = funzioni.Conto_Collegato(C_Conto)
            End If
        End If
        Rk.Close()

    End Function

    ''' <summary>
    ''' Allocates the next contact id inside the block reserved for the current site: ids run from
    ''' Id_sedeglobale*100000 to that value plus 99999. The function computes the id but inserts
    ''' nothing.
    ''' </summary>
    Public Function Id_NuovoContatto() As Double

        Dim Rk As ADODB.Recordset
        Dim MioMax As Integer
        Dim C_Contatore As Double
        Dim C_Base As Long

        Id_NuovoContatto = 0

        ' Calls IdSedeGlobal before the base is derived, because the block depends entirely on
        ' Id_sedeglobale.
        If IsNothing.IsNt(Id_sedeglobale) Then IdSedeGlobal()

        ' Example: Id_sedeglobale = 3 gives C_Base = 300000, so the search range is 300000 to
        ' 399999.
        C_Base = Int(Id_sedeglobale * 100000)

        Rk = New ADODB.Recordset
        ' sSql is a module-level variable, not a local, so this call overwrites whatever SQL text
        ' it held.
        sSql = "Select Max(idcontatto) as Massimo  from contatti where Idcontatto between " & C_Base & " and " & C_Base + 99999
        Rk.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            If Not IsNothing.IsNt(Rk.Fields("Massimo").Value) Then
                ' The offset within the block fits in Integer because the range caps it at 99999.
                ' Example: a maximum of 300041 gives MioMax = 41.
                MioMax = Rk.Fields("Massimo").Value - C_Base
                If Not IsNothing.IsNt(MioMax) Then
                    ' An offset of 0 (only C_Base itself exists) and an empty block (Massimo Null)
                    ' both reset the counter to 0.
                    If MioMax > 0 Then
                        C_Contatore = MioMax
                    Else
                        C_Contatore = 0
                    End If
                Else
                    C_Contatore = 0
                End If
            Else
                C_Contatore = 0
            End If
        Else
            C_Contatore = 0
        End If
        Rk.Close()
        Rk = Nothing

        ' Continuing the example: 300000 + 41 + 1 = 300042. An empty block yields 300001, so
        ' C_Base itself is never returned.
        C_Contatore = C_Base + C_Contatore + 1
        Id_NuovoContatto = C_Contatore

    End Function

    ''' <summary>
    ''' Same pattern, but reads row 18 of bustetabellacontiutili rather than the transfers table.
    ''' </summary>
    Public Function Id_ContoOneriLocali() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoOneriLocali = 0
        Rk.Open("Select * from bustetabellacontiutili where id = 18", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoOneriLocali = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()


    End Function

    ''' <summary>
    ''' Reads row 20 of TabellaContiUtili. Id_ContoRecupero reads row 20 of the transfers table,
    ''' which is a separate slot.
    ''' </summary>
    Public Function Id_ContoOneriNonRendicontabili() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoOneriNonRendicontabili = 0

        Rk.Open("SELECT  * From TabellaContiUtili where id = 20 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoOneriNonRendicontabili = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()


    End Function

    ''' <summary>
    ''' Same lookup pattern, reading row 20 of TabellaContiUtiliTransfersHq.
    ''' </summary>
    Public Function Id_ContoRecupero() As Double
        Dim Rk As New ADODB.Recordset

        Id_ContoRecupero = 0

        Rk.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 20 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                Id_ContoRecupero = Rk.Fields("idconto").Value
            End If
        End If
        Rk.Close()


    End Function

    ''' <summary>
    ''' Reads row 16 of TabellaContiUtili, staging the value in the module-level C_Temp1.
    ''' </summary>
    Public Function F_IdContoTransitorio() As Double
        Dim Rk As New ADODB.Recordset

        F_IdContoTransitorio = 0
        ' C_Temp1 is reset before the query, so a Null idconto on an existing row also returns 0.
        C_Temp1 = 0

        Rk.Open("SELECT  * From TabellaContiUtili where id = 16 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rk.EOF Then
            Rk.MoveFirst()
            If Not IsNt(Rk.Fields("idconto").Value) Then
                C_Temp1 = Rk.Fields("idconto").Value
            End If
            F_IdContoTransitorio = C_Temp1
        End If
        Rk.Close()

    End Function

End Module
