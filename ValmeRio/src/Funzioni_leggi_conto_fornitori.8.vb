' Looks up account ids kept in configuration rows, mostly of TabellaContiUtiliTransfersHq and
' TabellaContiUtili, with one lookup in bustetabellacontiutili. Each function opens a Recordset on
' the module-level connection cn for a fixed row id and returns that row's idconto or idconto1.
' Each lookup starts at 0 and keeps 0 when no row matches or IsNt is true for the field, so
' callers cannot tell a missing row from a zero id. Some wrappers chain two lookups, and
' Id_ContoITemp and F_IdContoTransitorio also leave their result in C_Temp2 and C_Temp1.
' Id_NuovoContatto instead computes the next free contact id within the block reserved for the
' current site.
Imports ADODB


Partial Module Funzioni_leggi_conto_fornitori


    ''' <summary>
    ''' Returns idconto of row 23 in TabellaContiUtiliTransfersHq, or the preset 0 when the query
    ''' finds no row.
    ''' </summary>
    Public Function Id_PatrApportoDonor() As Double
        Dim K As Recordset
        Id_PatrApportoDonor = 0
        K = New Recordset
        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 23 ", cn, CursorTypeEnum.adOpenKeyset,
    LockTypeEnum.adLockPessimistic)
        ' EOF straight after Open means the filter matched nothing; otherwise ADO has already
        ' placed the Recordset on the first row, so no MoveFirst is needed.
        If Not K.EOF Then
            If Not IsNt(K.Fields("idconto").Value) Then

                ' The field value is converted to Double on assignment, so a non-numeric value
                ' raises a cast error instead of yielding 0.
                Id_PatrApportoDonor = K.Fields("idconto").Value

            End If

        End If
        ' If Open or the read throws, the exception reaches the caller before this Close runs.
        K.Close()


    End Function

    ''' <summary>
    ''' Row 16 of TabellaContiUtiliTransfersHq. Ids are per table, so this is not the row 16 of
    ''' TabellaContiUtili that F_IdContoTransitorio reads.
    ''' </summary>
    Public Function Id_PatrApportoCParte() As Double
        Dim K As Recordset
        Id_PatrApportoCParte = 0
        K = New Recordset
        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 16 ", cn, CursorTypeEnum.adOpenKeyset,
    LockTypeEnum.adLockPessimistic)
        If Not K.EOF Then
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_PatrApportoCParte = K.Fields("idconto").Value

            End If

        End If
        K.Close()


    End Function

    ''' <summary>
    ''' Returns idconto of row 24 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function Id_PatrApportoONG() As Double
        Dim K As Recordset
        Id_PatrApportoONG = 0

        K = New Recordset
        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 24 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_PatrApportoONG = K.Fields("idconto").Value

            End If

        End If
        K.Close()


    End Function

    ''' <summary>
    ''' Returns idconto of row 25 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function Id_PatrApportoTerzi() As Double
        Dim K As Recordset
        Id_PatrApportoTerzi = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 25 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then

            If Not IsNt(K.Fields("idconto").Value) Then

                Id_PatrApportoTerzi = K.Fields("idconto").Value

            End If

        End If
        K.Close()


    End Function

    ''' <summary>
    ''' Returns idconto of row 26 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function Id_PatrApportoPrivati() As Double
        Dim K As Recordset
        Id_PatrApportoPrivati = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 26 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then

            If Not IsNt(K.Fields("idconto").Value) Then

                Id_PatrApportoPrivati = K.Fields("idconto").Value

            End If

        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto of row 9 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function Id_ContoCreditiTerziMM() As Double
        Dim K As Recordset
        Id_ContoCreditiTerziMM = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 9 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            ' MoveFirst repeats the positioning Open already gives, and only the first matching
            ' row is read.
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_ContoCreditiTerziMM = K.Fields("idconto").Value

            End If

        End If
        K.Close()

    End Function
    ''' <summary>
    ''' Returns row 21's account through Id_ContoITemp. It falls back to row 33 through
    ''' F_AvereIDonorTemp only when IsNt flags the first value. Calling it also rewrites C_Temp2.
    ''' </summary>
    Public Function Id_ContoIntroiti() As Double
        Dim K As Double = Id_ContoITemp()

        If IsNt(K) = False Then
            Return K
        End If
        K = F_AvereIDonorTemp()

        Return K

    End Function

    ''' <summary>
    ''' Reads idconto of row 21 in TabellaContiUtiliTransfersHq. C_Temp2 is reset before the query,
    ''' so after any call it holds this call's result, or 0 when the row or value is missing.
    ''' </summary>
    Public Function Id_ContoITemp() As Double
        Dim K As Recordset
        Id_ContoITemp = 0
        C_Temp2 = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 21 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                C_Temp2 = K.Fields("idconto").Value

            End If
            ' Returning C_Temp2 rather than the field means a row whose value IsNt flags yields
            ' the 0 set above.
            Id_ContoITemp = C_Temp2


        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Same two-step lookup as Id_ContoIntroiti in the other order: row 33 first, and row 21 (which
    ''' also sets C_Temp2) only when IsNt flags that result.
    ''' </summary>
    Public Function F_AvereIntroitiDonor() As Double
        Dim K As Double = F_AvereIDonorTemp()

        If IsNt(K) = False Then
            Return K
        End If
        K = Id_ContoITemp()

        Return K

    End Function


    ''' <summary>
    ''' Returns idconto of row 33 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function F_AvereIDonorTemp() As Double
        Dim K As Recordset
        F_AvereIDonorTemp = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 33 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                F_AvereIDonorTemp = K.Fields("idconto").Value

            End If


        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Tries row 35 through F_AvereILocoDonorTemp, then row 21 through Id_ContoITemp when IsNt
    ''' flags the first result.
    ''' </summary>
    Public Function F_AvereIntroitiLocoDonor() As Double
        Dim K As Double = F_AvereILocoDonorTemp()

        If IsNt(K) = False Then
            Return K
        End If
        K = Id_ContoITemp()

        Return K

    End Function

    ''' <summary>
    ''' Returns idconto of row 35 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function F_AvereILocoDonorTemp() As Double
        Dim K As Recordset
        F_AvereILocoDonorTemp = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 35 ", cn, CursorTypeEnum.adOpenKeyset,
    LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                F_AvereILocoDonorTemp = K.Fields("idconto").Value

            End If


        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Tries row 34 through F_DareIDonorTemp, then row 21 through Id_ContoITemp when IsNt flags the
    ''' first result.
    ''' </summary>
    Public Function F_DareIntroitiDonor() As Double
        Dim K As Double = F_DareIDonorTemp()

        If IsNt(K) = False Then
            Return K
        End If
        K = Id_ContoITemp()

        Return K

    End Function


    ''' <summary>
    ''' Returns idconto of row 34 in TabellaContiUtiliTransfersHq, or 0.
    ''' </summary>
    Public Function F_DareIDonorTemp() As Double
        Dim K As Recordset
        F_DareIDonorTemp = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 34 ", cn, CursorTypeEnum.adOpenKeyset,
    LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                F_DareIDonorTemp = K.Fields("idconto").Value

            End If


        End If
        K.Close()

    End Function


    ''' <summary>
    ''' Uses the idConto1 column of the same row 21 that Id_ContoITemp reads for idconto. The value
    ''' is passed through Conto_Collegato, so the result is what that function returns, not the raw
    ''' column.
    ''' </summary>
    Public Function Id_GruppoIntroiti() As Double
        Dim K As Recordset
        Id_GruppoIntroiti = 0
        K = New Recordset

        ' Aliasing idConto1 as IDConto lets the code below read it as idconto; ADO field lookup by
        ' name ignores case.
        K.Open("SELECT  idConto1 as IDConto From TabellaContiUtiliTransfersHq where id = 21 ", cn,
    CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then


            If Not IsNt(K.Fields("idconto").Value) Then
                Dim XIDConto As Double = K.Fields("idconto").Value

                Id_GruppoIntroiti = Conto_Collegato(XIDConto)

            End If

        End If
        K.Close()



    End Function

    ''' <summary>
    ''' Builds the next contact id for the current site. Ids for site S occupy S*100000 to
    ''' S*100000+99999, the highest existing id in contatti gives the starting offset, and offsets
    ''' recorded as idCancella in contattiraggruppa are skipped. Example: site 3 gives Codici
    ''' 300000, and a maximum of 300042 gives offset 42. If idCancella 300043 exists but 300044 does
    ''' not, the loop advances once and the function returns 300044.
    ''' </summary>
    Public Function Id_NuovoContatto() As Double
        Dim K As Recordset


        Id_NuovoContatto = 0

        ' IdSedeGlobal is called when IsNt flags Id_SedeGlobale, before that value is used to
        ' compute the block base.
        If IsNt(Id_SedeGlobale) Then
            IdSedeGlobal()
        End If
        ' Int truncates toward negative infinity, so a site value of 3.000004 still gives 300000.
        Dim Codici As Long = Int(Id_SedeGlobale * 100000)

        K = New Recordset

        ' BETWEEN includes both ends, so the block base itself counts as an existing id.
        Ssql = "Select Max(idcontatto) as Massimo  from contatti where Idcontatto between " & Codici & " and " & Codici + 99999

        K.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Dim m As Integer
        If Not K.EOF Then

            ' MAX over an empty range gives one row with a NULL Massimo. When IsNt flags it, the
            ' offset stays 0 and the first id issued is Codici + 1.
            If Not IsNt(K.Fields("Massimo").Value) Then
                ' The offset within the block lies between 0 and 99999 and fits the Integer m. An
                ' offset of 0, meaning only the base id exists, is treated like an empty block.
                m = K.Fields("Massimo").Value - Codici
                If Not IsNt(m) Then
                    If m > 0 Then
                        Id_NuovoContatto = m
                    Else
                        Id_NuovoContatto = 0
                    End If

                Else
                    Id_NuovoContatto = 0
                End If
            Else
                Id_NuovoContatto = 0
            End If

        Else
            Id_NuovoContatto = 0

        End If

        K.Close()
        ' Each pass tests the candidate Codici + m + 1 against idCancella, and each hit moves the
        ' candidate up by one. The loop has no bound tied to the block size, so a long run of hits
        ' can carry the candidate past Codici + 99999.
        Do
            m = Id_NuovoContatto
            Ssql = "Select * from contattiraggruppa where idCancella = " & Codici + m + 1

            K.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If K.EOF Then
                Exit Do
            End If
            Id_NuovoContatto = Id_NuovoContatto + 1
            ' K is closed before the next pass reopens it. On the exit path it stays open until
            ' the Close after the loop.
            K.Close()
        Loop


        K.Close()
        K = Nothing

        ' Adding one turns the last taken offset into the next free one, and Codici restores the
        ' block base. With offset 43 and base 300000 this gives 300044.
        Id_NuovoContatto = Codici + Id_NuovoContatto + 1

    End Function


    ''' <summary>
    ''' Unlike its neighbours, this reads bustetabellacontiutili, row 18, and returns its idconto or
    ''' 0.
    ''' </summary>
    Public Function Id_ContoOneriLocali() As Double
        Dim K As Recordset
        Id_ContoOneriLocali = 0
        K = New Recordset

        K.Open("Select * from bustetabellacontiutili where id = 18", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_ContoOneriLocali = K.Fields("idconto").Value

            End If


        End If
        K.Close()

    End Function


    ''' <summary>
    ''' Returns idconto of row 20 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_ContoOneriNonRendicontabili() As Double
        Dim K As Recordset
        Id_ContoOneriNonRendicontabili = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 20 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_ContoOneriNonRendicontabili = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Row 20 of TabellaContiUtiliTransfersHq. This is a different table from the one
    ''' Id_ContoOneriNonRendicontabili reads with the same id.
    ''' </summary>
    Public Function Id_ContoRecupero() As Double
        Dim K As Recordset
        Id_ContoRecupero = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 20 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_ContoRecupero = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Reads idconto of row 16 in TabellaContiUtili and also leaves it in C_Temp1. C_Temp1 is reset
    ''' to 0 first, so a missing row or flagged value leaves 0 in both.
    ''' </summary>
    Public Function F_IdContoTransitorio() As Double
        Dim K As Recordset
        F_IdContoTransitorio = 0
        C_Temp1 = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 16 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                C_Temp1 = K.Fields("idconto").Value

            End If
            F_IdContoTransitorio = C_Temp1

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto of row 7 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_ContoRimanenze() As Double
        Dim K As Recordset
        Id_ContoRimanenze = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 7 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_ContoRimanenze = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Reads the same row 7 idconto as Id_ContoRimanenze, so both return the same value.
    ''' </summary>
    Public Function Id_CreditiProgettiRealizzati() As Double
        Dim K As Recordset
        Id_CreditiProgettiRealizzati = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 7 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_CreditiProgettiRealizzati = K.Fields("idconto").Value

            End If

        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto1 of row 7 in TabellaContiUtili. Only that column is selected, so no other
    ''' field can be read from this Recordset.
    ''' </summary>
    Public Function Id_GruppoRimanenze() As Double
        Dim K As Recordset
        Id_GruppoRimanenze = 0
        K = New Recordset

        K.Open("SELECT  IDConto1 From TabellaContiUtili where id = 7 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto1").Value) Then

                Id_GruppoRimanenze = K.Fields("idconto1").Value

            End If

        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto1 of row 1 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_GruppoApertura() As Double
        Dim K As Recordset
        Id_GruppoApertura = 0
        K = New Recordset

        K.Open("SELECT  IDConto1 From TabellaContiUtili where id = 1 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then

            K.MoveFirst()
            If Not IsNt(K.Fields("idconto1").Value) Then

                Id_GruppoApertura = K.Fields("idconto1").Value

            End If

        End If

        K.Close()

    End Function
    ''' <summary>
    ''' Reads the same row 1 idconto as Id_contoApertura but returns Integer. The conversion rounds
    ''' fractions to the nearest integer, with halves going to even, and throws OverflowException
    ''' outside the Integer range.
    ''' </summary>
    Public Function AperturaPatrimoniale() As Integer
        Dim K As Recordset
        K = New Recordset
        AperturaPatrimoniale = 0

        ' The query text is held in the module-level sqll, which the next function that builds a
        ' query there overwrites.
        sqll = " select * from tabellacontiutili where id = 1"
        K.Open(sqll, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then

            If Not IsNt(K.Fields("idconto").Value) Then

                AperturaPatrimoniale = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function
    ''' <summary>
    ''' Picks the row by the sign of importo. A positive value selects row 19, as in
    ''' Id_contoDiffCambioP; zero or negative selects row 18, as in Id_contoDiffCambioA. For
    ''' example, importo = 0 gives row 18. importo is taken ByRef but is never changed.
    ''' </summary>
    Public Function Id_contoDifferenzaCambio(ByRef importo As Decimal) As Double
        Dim K As Recordset
        Id_contoDifferenzaCambio = 0

        K = New Recordset
        sqll = "SELECT  * From TabellaContiUtili "
        sqll = sqll & " where id = "
        If importo > 0 Then
            sqll = sqll & " 19 "
        Else
            sqll = sqll & " 18"
        End If



        K.Open(sqll, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then

            K.MoveFirst()


            If Not IsNt(K.Fields("idconto").Value) Then


                Id_contoDifferenzaCambio = K.Fields("idconto").Value


            End If

        End If

        K.Close()

    End Function


    ''' <summary>
    ''' Returns idconto of row 18 in TabellaContiUtili, the row Id_contoDifferenzaCambio uses for
    ''' non-positive amounts.
    ''' </summary>
    Public Function Id_contoDiffCambioA() As Double
        Dim K As Recordset
        Id_contoDiffCambioA = 0
        K = New Recordset
        sqll = "SELECT  * From TabellaContiUtili "
        sqll = sqll & " where id = 18"


        K.Open(sqll, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then

            K.MoveFirst()


            If Not IsNt(K.Fields("idconto").Value) Then


                Id_contoDiffCambioA = K.Fields("idconto").Value


            End If

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto of row 19 in TabellaContiUtili, the row Id_contoDifferenzaCambio uses for
    ''' positive amounts.
    ''' </summary>
    Public Function Id_contoDiffCambioP() As Double
        Dim K As Recordset
        Id_contoDiffCambioP = 0

        K = New Recordset
        sqll = "SELECT  * From TabellaContiUtili "
        sqll = sqll & " where id =  19 "


        K.Open(sqll, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then

            K.MoveFirst()


            If Not IsNt(K.Fields("idconto").Value) Then


                Id_contoDiffCambioP = K.Fields("idconto").Value


            End If

        End If

        K.Close()

    End Function
    ''' <summary>
    ''' Returns idconto of row 27 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_contoRischiCambioNReal() As Double
        Dim K As Recordset
        K = New Recordset
        Id_contoRischiCambioNReal = 0

        K.Open("SELECT  * From TabellaContiUtili where id = 27 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_contoRischiCambioNReal = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function
    ''' <summary>
    ''' Row 26 of TabellaContiUtili. This is not the row 26 of TabellaContiUtiliTransfersHq that
    ''' Id_PatrApportoPrivati reads.
    ''' </summary>
    Public Function Id_contoFdoRischiCambioP() As Double
        Dim K As Recordset
        K = New Recordset
        Id_contoFdoRischiCambioP = 0

        K.Open("SELECT  * From TabellaContiUtili where id = 26 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_contoFdoRischiCambioP = K.Fields("idconto").Value

            End If

        End If
        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto of row 29 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_contoSpravvRischiCambioA() As Double
        Dim K As Recordset
        K = New Recordset
        Id_contoSpravvRischiCambioA = 0

        K.Open("SELECT  * From TabellaContiUtili where id = 29 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then
            K.MoveFirst()
            If Not IsNt(K.Fields("idconto").Value) Then

                Id_contoSpravvRischiCambioA = K.Fields("idconto").Value

            End If

        End If
        K.Close()

    End Function


    ''' <summary>
    ''' Returns idconto of row 28 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_contoSpravvRischiCambioP() As Double
        Dim K As Recordset
        K = New Recordset
        Id_contoSpravvRischiCambioP = 0

        K.Open("SELECT  * From TabellaContiUtili where id = 28 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then

            If Not IsNt(K.Fields("idconto").Value) Then

                Id_contoSpravvRischiCambioP = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto of row 1 in TabellaContiUtili as a Double, so no Integer conversion applies,
    ''' unlike AperturaPatrimoniale.
    ''' </summary>
    Public Function Id_contoApertura() As Double
        Dim K As Recordset
        Id_contoApertura = 0

        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 1 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then

            If Not IsNt(K.Fields("idconto").Value) Then

                Id_contoApertura = K.Fields("idconto").Value

            End If

        End If

        K.Close()

    End Function


    ''' <summary>
    ''' Returns idconto of row 2 in TabellaContiUtili, or 0.
    ''' </summary>
    Public Function Id_contoChiusuraE() As Double
        Dim K As Recordset
        Id_contoChiusuraE = 0


        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 2 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not K.EOF Then


            If Not IsNt(K.Fields("idconto").Value) Then


                Id_contoChiusuraE = K.Fields("idconto").Value


            End If

        End If

        K.Close()

    End Function

    ''' <summary>
    ''' Returns idconto of row 3 in TabellaContiUtili, or 0 when the row is missing or IsNt flags
    ''' the value.
    ''' </summary>
    Public Function F_ContoAvanzoEsercizioE() As Double

        Dim K As Recordset
        F_ContoAvanzoEsercizioE = 0
        K = New Recordset

        K.Open("SELECT  * From TabellaContiUtili where id = 3 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not K.EOF Then

            K.MoveFirst()

            If Not IsNt(K.Fields("idconto").Value) Then

                F_ContoAvanzoEsercizioE = K.Fields("idconto").Value

            End If

        End If

        K.Close()


    End Function

End Module
