' Looks up configured account ids by reading single rows of the TabellaContiUtiliTransfersHq
' lookup table, plus one row of tabellacontiutili, through the shared connection cn. Each getter
' is keyed by a fixed row id and returns that row's idconto or idconto1 as a Double, or 0 when the
' row is missing or IsNothing.IsNt holds for the field. F_ProventiRegistrati builds on
' Id_ContoProventi to sum movements in partitadoppia for one project and date range. The introiti
' wrappers chain pairs of getters, trying one row first and falling back to row 21 through
' Id_ContoITemp, which also leaves its result in the module-level C_Temp2. Apart from
' F_ContoTransfersPartner, errors from the database or from converting a field to Double reach the
' caller.
Imports ADODB

Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns idconto of row 36. The result is set to 0 first, so a missing row, a field for which
    ''' IsNothing.IsNt holds, or an error raised before the field is read all leave 0 as the answer.
    ''' </summary>
    Public Function F_ContoTransfersPartner() As Double
        F_ContoTransfersPartner = 0


        ' Any error jumps to errore, which falls straight through to End Function. The caller then
        ' gets whatever value was assigned so far, and the Close call below is skipped.
        On Error GoTo errore
        Dim L_Rs As New Recordset

        ' Uses a keyset cursor with pessimistic locking, the options used by every query in this
        ' module; only the first matching row is read.
        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 36 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            ' The If branch is empty, so when IsNothing.IsNt holds for the field the result stays
            ' 0. Otherwise the Object value is converted to Double on assignment, which throws if
            ' it is not numeric.
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                F_ContoTransfersPartner = L_Rs.Fields("idconto").Value
            End If
        End If
        ' Closing the recordset releases the row read above.
        L_Rs.Close()

        Exit Function
' The handler target does nothing, so an error returns either 0 or the account id already read.
errore:
    End Function


    ''' <summary>
    ''' Reads idconto of row 11, the same row that Id_ContoContributiPrivatiVincolati reads. There
    ''' is no error handler here, so a failed Open or Update reaches the caller.
    ''' </summary>
    Public Function F_ContoCompensazioni() As Double 'riferimento passante
        F_ContoCompensazioni = 0


        Dim L_RsT As New Recordset
        L_RsT.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 11 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_RsT.EOF = False Then
            L_RsT.MoveFirst()
            ' When IsNothing.IsNt does not hold for idconto, Update is called on the row held by
            ' the pessimistic lock and its idconto is returned; otherwise the result stays 0.
            If IsNothing.IsNt(L_RsT.Fields("idconto").Value) = False Then
                If IsNothing.IsNt(L_RsT.Fields("idconto").Value) = False Then
                    L_RsT.Update()
                    F_ContoCompensazioni = L_RsT.Fields("idconto").Value
                Else

                    Dim L_Rs As New Recordset
                    L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 7 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If L_Rs.EOF = False Then
                        L_RsT.Fields("idconto").Value = L_Rs.Fields("idconto").Value
                        L_RsT.Update()
                        F_ContoCompensazioni = L_RsT.Fields("idconto").Value
                    End If
                    L_Rs.Close()
                End If
                ' Reads idconto again after the branch, so the returned value matches the row as
                ' it stands after any Update.
                F_ContoCompensazioni = L_RsT.Fields("idconto").Value
            End If
        End If
        L_RsT.Close()

    End Function

    ''' <summary>
    ''' Differs from its neighbours: it queries tabellacontiutili rather than the Transfers table,
    ''' and selects only idconto of row 7.
    ''' </summary>
    Public Function F_ContoCreditiProgettiRealizzati() As Double
        F_ContoCreditiProgettiRealizzati = 0

        Dim L_Rs As New Recordset
        L_Rs.Open("select idconto from tabellacontiutili where id =7", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' No MoveFirst is needed, because after Open a non-empty recordset is already positioned
        ' on its first row.
        If L_Rs.EOF = False Then
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                F_ContoCreditiProgettiRealizzati = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()
    End Function

    Public Function F_ContoTransfersInvii() As Double
        F_ContoTransfersInvii = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 1 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                F_ContoTransfersInvii = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()
    End Function


    ''' <summary>
    ''' Row 22 holds both the account (idconto, read here) and the group (idconto1, read by
    ''' Id_GruppoAnticipazioni).
    ''' </summary>
    Public Function Id_ContoAnticipazioni() As Double
        Id_ContoAnticipazioni = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 22 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoAnticipazioni = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    Public Function Id_GruppoAnticipazioni() As Double
        Id_GruppoAnticipazioni = 0


        Dim L_Rs As New Recordset

        ' Only IDConto1 is selected, so the field must be looked up as idconto1; there is no
        ' idconto column in this recordset.
        L_Rs.Open("SELECT  IDConto1 From TabellaContiUtiliTransfersHq where id = 22 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto1").Value) Then
            Else
                Id_GruppoAnticipazioni = L_Rs.Fields("idconto1").Value
            End If
        End If
        L_Rs.Close()

    End Function

    Public Function F_ContoTransfersPrec() As Double
        F_ContoTransfersPrec = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 2 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                F_ContoTransfersPrec = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    Public Function Id_ContoProventiDonor() As Double
        Id_ContoProventiDonor = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 4 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoProventiDonor = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    Public Function Id_ContoProventiTerzi() As Double
        Id_ContoProventiTerzi = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 13 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoProventiTerzi = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    Public Function Id_ContoProventiOngValorizzati() As Double
        Id_ContoProventiOngValorizzati = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 15 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoProventiOngValorizzati = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    ''' <summary>
    ''' Reads row 18. F_ProventiRegistrati filters partitadoppia by this account, so a missing row
    ''' makes that query match idconto = 0.
    ''' </summary>
    Public Function Id_ContoProventi() As Double
        Id_ContoProventi = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 18 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoProventi = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    ''' <summary>
    ''' Sums EuroDepositi minus EuroPrelievi over partitadoppia rows for one project
    ''' (idprogettorendiconto) whose DataTransazione lies between the two dates and whose account
    ''' comes from Id_ContoProventi. Example: rows with (500 deposited, 200 withdrawn) and (100, 0)
    ''' give 300 + 100 = 400.
    ''' </summary>
    Public Function F_ProventiRegistrati(ByRef C_Progetto As Object, ByRef DataInizio As Object, ByRef DataFine As Object) As Double
        F_ProventiRegistrati = 0

        ' A null-like or non-date argument returns 0 before any query runs.
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(DataInizio) Then Exit Function
        If IsNothing.IsNt(DataFine) Then Exit Function
        If Not IsDate(DataInizio) Then Exit Function
        If Not IsDate(DataFine) Then Exit Function


        Dim L_Rs As New Recordset

        Dim Sql As String
        Sql = "SELECT  SUM(M.EuroDepositi  - M.EuroPrelievi) AS Proventi"
        Sql = Sql & "   from partitadoppia M "
        Sql = Sql & "   where "
        ' CDbl throws on a project value that is not numeric, even after the date checks have
        ' passed; the resulting number is concatenated straight into the SQL text.
        Sql = Sql & "   M.idprogettorendiconto =  " & CDbl(C_Progetto)
        Sql = Sql & "   and "
        Sql = Sql & "  ("
        ' BETWEEN includes both ends, so transactions dated DataInizio and DataFine are both
        ' counted. StringaData supplies the date literal text.
        Sql = Sql & "   M.DataTransazione between "
        Sql = Sql & StringaData(DataInizio)
        Sql = Sql & " and "
        Sql = Sql & StringaData(DataFine)
        Sql = Sql & ")"
        Sql = Sql & "   and   "
        ' Id_ContoProventi runs its own query on the same connection while this statement is being
        ' built.
        Sql = Sql & "   (M.idconto = " & Id_ContoProventi() & " )"

        L_Rs.Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            ' SUM over no matching rows gives NULL rather than 0. Unless IsNothing.IsNt holds for
            ' that value, it is converted to Double; otherwise the result stays 0.
            If IsNothing.IsNt(L_Rs.Fields("Proventi").Value) Then
            Else
                F_ProventiRegistrati = L_Rs.Fields("Proventi").Value
            End If
        End If
        L_Rs.Close()
    End Function

    Public Function Id_ContoProventiOng() As Double
        Id_ContoProventiOng = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 12 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoProventiOng = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    Public Function Id_ContoProventiCParte() As Double
        Id_ContoProventiCParte = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 17 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoProventiCParte = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    ''' <summary>
    ''' Reads the same row 11 as F_ContoCompensazioni, but only reads it and never calls Update.
    ''' </summary>
    Public Function Id_ContoContributiPrivatiVincolati() As Double
        Id_ContoContributiPrivatiVincolati = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 11 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoContributiPrivatiVincolati = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    ''' <summary>
    ''' Looks up the project of an account in conti. C_Conto goes through CDbl, which throws for a
    ''' non-numeric argument, and 0 is returned when the account or its idprogetto is absent.
    ''' </summary>
    Public Function Id_Progetto_conto(ByRef C_Conto As Object) As Double
        Id_Progetto_conto = 0

        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  idprogetto From conti where idconto = " & CDbl(C_Conto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idprogetto").Value) Then
            Else
                Id_Progetto_conto = L_Rs.Fields("idprogetto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    Public Function Id_ContoCreditiDonor() As Double
        Id_ContoCreditiDonor = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 3 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoCreditiDonor = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    ''' <summary>
    ''' Reads row 23. This getter and the other Id_PatrApporto getters (rows 16, 24, 25 and 26) skip
    ''' MoveFirst, which changes nothing because a freshly opened non-empty recordset starts on its
    ''' first row.
    ''' </summary>
    Public Function Id_PatrApportoDonor() As Double
        Id_PatrApportoDonor = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 23 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_PatrApportoDonor = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    Public Function Id_PatrApportoCParte() As Double
        Id_PatrApportoCParte = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 16 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_PatrApportoCParte = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()
    End Function

    Public Function Id_PatrApportoONG() As Double
        Id_PatrApportoONG = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 24 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_PatrApportoONG = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    Public Function Id_PatrApportoTerzi() As Double
        Id_PatrApportoTerzi = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 25 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_PatrApportoTerzi = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function
    Public Function Id_PatrApportoPrivati() As Double
        Id_PatrApportoPrivati = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 26 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_PatrApportoPrivati = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()

    End Function

    Public Function Id_ContoCreditiTerzi() As Double
        Id_ContoCreditiTerzi = 0


        Dim L_Rs As New Recordset

        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 9 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Id_ContoCreditiTerzi = L_Rs.Fields("idconto").Value
            End If
        End If
        L_Rs.Close()
    End Function

    ''' <summary>
    ''' Tries row 21 through Id_ContoITemp first, and turns to row 33 through F_AvereIDonorTemp only
    ''' when IsNothing.IsNt holds for the Double it got back. F_AvereIntroitiDonor tries the same
    ''' two rows in the opposite order.
    ''' </summary>
    Public Function Id_ContoIntroiti() As Double

        Id_ContoIntroiti = 0
        Dim C As Double
        C = Id_ContoITemp()

        ' Whether the fallback runs depends on how IsNothing.IsNt treats a numeric value such as
        ' 0, which is what a missing row yields.
        If Not IsNothing.IsNt(C) Then
            Id_ContoIntroiti = C
        Else
            C = F_AvereIDonorTemp()
            Id_ContoIntroiti = C
        End If

    End Function

    ''' <summary>
    ''' Returns idconto of row 21 and also stores it in C_Temp2, a variable declared outside this
    ''' method, so other code can read the last value after the call.
    ''' </summary>
    Public Function Id_ContoITemp() As Double
        Id_ContoITemp = 0

        ' Resetting C_Temp2 first means a missing row or empty field leaves it at 0 rather than at
        ' the value from a previous call.
        C_Temp2 = 0
        Dim L_Rs As New Recordset
        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 21 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else

                C_Temp2 = L_Rs.Fields("idconto").Value

            End If
            ' Assigned inside the EOF check but outside the null check, so a present row with an
            ' empty field returns the 0 just stored in C_Temp2.
            Id_ContoITemp = C_Temp2

        End If
        L_Rs.Close()


    End Function


    ''' <summary>
    ''' Prefers row 33 (F_AvereIDonorTemp) and falls back to row 21 (Id_ContoITemp). The fallback
    ''' uses the same IsNothing.IsNt test as Id_ContoIntroiti.
    ''' </summary>
    Public Function F_AvereIntroitiDonor() As Double
        F_AvereIntroitiDonor = 0
        Dim C As Double
        C = F_AvereIDonorTemp()

        If Not IsNothing.IsNt(C) Then
            F_AvereIntroitiDonor = C
        Else
            C = Id_ContoITemp()
            F_AvereIntroitiDonor = C
        End If
    End Function

    Public Function F_AvereIDonorTemp() As Double
        F_AvereIDonorTemp = 0

        Dim L_Rs As New Recordset
        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 33 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else

                F_AvereIDonorTemp = L_Rs.Fields("idconto").Value

            End If
        End If
        L_Rs.Close()
    End Function

    ''' <summary>
    ''' Follows the same pattern, with row 35 (F_AvereILocoDonorTemp) as the first choice and row 21
    ''' as the fallback.
    ''' </summary>
    Public Function F_AvereIntroitiLocoDonor() As Double
        F_AvereIntroitiLocoDonor = 0
        Dim C As Double
        C = F_AvereILocoDonorTemp()

        If Not IsNothing.IsNt(C) Then
            F_AvereIntroitiLocoDonor = C
        Else
            C = Id_ContoITemp()
            F_AvereIntroitiLocoDonor = C
        End If
    End Function
    Public Function F_AvereILocoDonorTemp() As Double
        F_AvereILocoDonorTemp = 0


        Dim L_Rs As New Recordset
        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 35 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else

                F_AvereILocoDonorTemp = L_Rs.Fields("idconto").Value

            End If

        End If
        L_Rs.Close()
    End Function

    ''' <summary>
    ''' Follows the same pattern, with row 34 (F_DareIDonorTemp) first and row 21 as the fallback,
    ''' so the three introiti wrappers share Id_ContoITemp as their fallback.
    ''' </summary>
    Public Function F_DareIntroitiDonor() As Double
        F_DareIntroitiDonor = 0
        Dim C As Double
        C = F_DareIDonorTemp()

        If Not IsNothing.IsNt(C) Then
            F_DareIntroitiDonor = C
        Else
            C = Id_ContoITemp()
            F_DareIntroitiDonor = C
        End If
    End Function
    Public Function F_DareIDonorTemp() As Double
        F_DareIDonorTemp = 0


        Dim L_Rs As New Recordset
        L_Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 34 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            L_Rs.MoveFirst()
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else

                F_DareIDonorTemp = L_Rs.Fields("idconto").Value

            End If

        End If
        L_Rs.Close()
    End Function

    ''' <summary>
    ''' Reads idconto1 of row 21, the same row whose idconto Id_ContoITemp returns, and maps it
    ''' through Conto_Collegato.
    ''' </summary>
    Public Function Id_GruppoIntroiti() As Double
        Id_GruppoIntroiti = 0

        Dim L_Rs As New Recordset

        ' The alias exposes IDConto1 under the name IDConto, so the field lookups below can use
        ' idconto.
        L_Rs.Open("SELECT  idConto1 as IDConto From TabellaContiUtiliTransfersHq where id = 21 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If L_Rs.EOF = False Then
            Dim Conto As Double
            If IsNothing.IsNt(L_Rs.Fields("idconto").Value) Then
            Else
                Conto = L_Rs.Fields("idconto").Value
                ' Conto_Collegato is called only when a value was read; otherwise the result stays
                ' 0.
                Id_GruppoIntroiti = Conto_Collegato(Conto)
            End If
        End If
        L_Rs.Close()

    End Function

End Module
