' Looks up exchange rates in the CambiInfoEuro, CambiUIC, CambiUn and Cambi tables over the ADODB
' connection cn, and turns them into cross rates or converted amounts for a project. The
' single-table readers (TassoInforEuro, TassoUn, TassoUIC, the averaging and DiffCambi readers)
' each build one SQL query, read Tasso from the first row returned and fall back to 1 when input
' is missing or no row matches. The F_Tasso* cross-rate functions combine two such reads: they
' invert the source currency's rate, round it to 6 decimals and multiply by the rate of the target
' or report currency. F_TassoRendiconto and F_TassoMedioRendiconto choose between the
' InfoEuro-based and the CambiUn-based path through the flag Id_TassoUsd. Carica_Tassi writes
' placeholder rows into Cambi for each project, currency and report period, and sets Id_Progetto,
' which F_TassoC reads.
Imports ADODB

Module Funzioni_Tassi_Di_cambio
    ''' <summary>
    ''' Query text kept at module level; only F_CambioInforEuro builds its SQL in it, while the
    ''' other readers declare a local Ssql$ that hides this field.
    ''' </summary>
    Private Ssql As String

    ''' <summary>
    ''' Yearly cross rate for a project: the rate of idValutaP for year AnnoPrev is inverted and
    ''' multiplied by the rate of the project's report currency for the same year, giving 1 when the
    ''' two coincide. Example: source rate 2.0 and report rate 1.5 give Round(1/2.0, 6) * 1.5 =
    ''' 0.75.
    ''' </summary>
    Public Function F_TassoC(ByRef idValutaP As String, Optional ByRef C_Progetto As Double = 0) As Double
        F_TassoC = 1
        ' When Id_Progetto holds a value it replaces the caller's project, and because C_Progetto
        ' is ByRef the caller's variable is overwritten as well.
        If IsNt(Id_Progetto) = False Then
            C_Progetto = Id_Progetto
        End If
        If IsNt(idValutaP) Then Exit Function

        ' A currency equal to the string form of the report currency needs no conversion and
        ' leaves the result at 1.
        Select Case idValutaP
            Case StringaValuta(F_ValutaReport(C_Progetto))
                F_TassoC = 1
                F_TassoC = 1
            Case Else
                F_TassoC = 1

                If IsNt(idValutaP) Then

                    F_TassoC = 1
                Else

                    ' Currencies matching "eur*" keep rate 1 on this side, so only the
                    ' report-currency rate shapes the result.
                    If idValutaP Like "eur*" Then
                        F_TassoC = 1
                    Else
                        Select Case idValutaP
                            Case StringaValuta(F_ValutaReport(C_Progetto))
                                F_TassoC = 1
                            Case Else
                                ' The yearly average for AnnoPrev is tried first; a result of
                                ' exactly 1, which is also what the reader gives when nothing is
                                ' found, switches to the latest rate whose start year is at most
                                ' AnnoPrev + 1.
                                If F_TassoMedioInforEuro(idValutaP, DateSerial(CInt(AnnoPrev), 12, 31)) = 1 Then
                                    F_TassoC = F_CambioMaxDataInforEuro(0, AnnoPrev, idValutaP)
                                Else
                                    F_TassoC = F_TassoMedioInforEuro(idValutaP, DateSerial(CInt(AnnoPrev), 12, 31))
                                End If

                        End Select
                    End If
                End If
                ' Inverting turns the source rate into its reciprocal rounded to 6 decimals; a
                ' rate of 1.25 becomes 0.8.
                F_TassoC = Math.Round(1 / F_TassoC, 6)

                Dim idval_cp$ = F_ValutaReport(C_Progetto)
                Dim tasso_c As Double = 1
                ' When the report value is 1001, tasso_c stays 1 and the result is just the
                ' inverted source rate.
                Select Case F_ValutaReport(C_Progetto)
                    Case 1001
                    Case Else
                        If IsNt(idval_cp) Then
                            tasso_c = 1
                        ElseIf idval_cp = idValutaP Then
                            tasso_c = 1
                        Else
                            ' The report currency's rate uses the same average-then-latest
                            ' fallback as the source currency, for the same year.
                            If F_TassoMedioInforEuro(F_ValutaReport(C_Progetto), DateSerial(CInt(AnnoPrev), 12, 31)) = 1 Then
                                tasso_c = F_CambioMaxDataInforEuro(0, AnnoPrev, idval_cp)
                            Else
                                tasso_c = F_TassoMedioInforEuro(idval_cp, DateSerial(CInt(AnnoPrev), 12, 31))
                            End If
                        End If

                End Select
                ' The product equals rate(report) / rate(source), with the reciprocal already
                ' rounded to 6 decimals.
                F_TassoC = F_TassoC * tasso_c
        End Select
    End Function

    ''' <summary>
    ''' Cross rate on a movement date: the source rate from TassoInforEuro for DataMov is inverted,
    ''' rounded to 6 decimals and multiplied by the report currency's rate for the same date. A
    ''' numeric idValutaP is first mapped to an ISO code with F_ValutaIso, and since the parameter
    ''' is ByRef the caller sees the mapped code.
    ''' </summary>
    Public Function F_TassoRend(ByRef idValutaP As String, ByRef DataMov As Object, ByRef C_Progetto As Object) As Double
        F_TassoRend = 1
        If IsNumeric(idValutaP) Then
            Dim cc_valuta As Double = idValutaP
            idValutaP = F_ValutaIso(cc_valuta)
        End If

        If IsNt(idValutaP) = True Then Exit Function
        ' From here on a runtime error shows its description in a message box and execution
        ' resumes at the next statement, so the function still returns whatever value it had
        ' reached.
        On Error GoTo errori

        Dim Tasso_r As Double = F_ValutaReport(C_Progetto)
        Dim tasso_r_iso As String
        Select Case idValutaP
            ' A currency equal to StringaValuta of the report value returns 1 at once, with no
            ' table read.
            Case StringaValuta(Tasso_r)
                F_TassoRend = 1
            Case Else
                F_TassoRend = 1
                If IsNt(idValutaP) Then
                    F_TassoRend = 1
                Else
                    If LCase(idValutaP) Like "eur*" Then
                        F_TassoRend = 1
                        ' With an "eur*" source and a report value of 1001 both sides are at rate
                        ' 1, so the function returns before any lookup.
                        If Tasso_r = 1001 Then
                            F_TassoRend = 1
                            Exit Function
                        End If
                    Else
                        F_TassoRend = TassoInforEuro(idValutaP, DataMov)
                    End If
                End If
                ' Example: source rate 1.6 gives Round(1/1.6, 6) = 0.625, and a report rate of 1.2
                ' then yields 0.75 after the multiplication below.
                F_TassoRend = Math.Round(1 / F_TassoRend, 6)
                tasso_r_iso = StringaValuta(Tasso_r)
                Dim tasso_rend As Double = 1
                ' The report currency's rate is read for the same DataMov, so both sides come from
                ' the same monthly lookup in TassoInforEuro.
                tasso_rend = TassoInforEuro(tasso_r_iso, DataMov)
                F_TassoRend = F_TassoRend * tasso_rend

        End Select
        Exit Function
errori:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Same cross-rate scheme as F_TassoRend, but both rates come from TassoUn, the CambiUn series,
    ''' where sources matching "usd*" take rate 1 instead of "eur*" ones. Numeric codes are mapped
    ''' to ISO in place.
    ''' </summary>
    Public Function F_TassoRendUn(ByRef idValutaP As String, ByRef DataMov As Object, ByRef C_Progetto As Object) As Double
        F_TassoRendUn = 1
        If IsNumeric(idValutaP) Then
            Dim cc_valuta As Double = idValutaP
            idValutaP = F_ValutaIso(cc_valuta)
        End If
        If IsNt(idValutaP) Then Exit Function
        Dim Tasso_r As Double
        Select Case idValutaP
            Case StringaValuta(F_ValutaReport(C_Progetto))
                F_TassoRendUn = 1
                Tasso_r = 1
            Case Else
                F_TassoRendUn = 1
                If IsNt(idValutaP) Then
                    F_TassoRendUn = 1
                ElseIf idValutaP Like "usd*" Then
                    F_TassoRendUn = 1
                Else
                    F_TassoRendUn = TassoUn(idValutaP, DataMov)
                End If
                ' Example: source rate 0.9 gives 1/0.9 rounded to 1.111111, which the report
                ' currency's TassoUn rate then scales.
                F_TassoRendUn = Math.Round(1 / F_TassoRendUn, 6)

                Dim tasso_r_iso$ = F_ValutaReport(C_Progetto)
                Tasso_r = 1
                ' The report value is mapped to its ISO code so TassoUn can match it against
                ' isoValuta.
                tasso_r_iso = F_ValutaIso(F_ValutaReport(C_Progetto))
                Dim tasso_rend#
                tasso_rend = TassoUn(tasso_r_iso, DataMov)
                F_TassoRendUn = F_TassoRendUn * tasso_rend

        End Select
    End Function


    ''' <summary>
    ''' Entry point for a movement-date rate: it returns 1 for a missing currency, for the report
    ''' currency itself or for a missing or non-date DataMov, and otherwise delegates to the
    ''' InfoEuro path or the CambiUn path.
    ''' </summary>
    Public Function F_TassoRendiconto(ByRef IsoValuta As String, ByRef DataMov As Object, ByRef C_Progetto As Object) As Double
        Dim Rs As Recordset = New Recordset
        F_TassoRendiconto = 1
        If IsNt(IsoValuta) Then Exit Function
        ' The comparison with the report currency's ISO code is case-insensitive and runs before a
        ' numeric code is mapped, so only ISO input can leave here.
        If LCase(IsoValuta) Like LCase(F_ValutaIso(F_ValutaReport(C_Progetto))) Then Exit Function

        If IsDate(DataMov) = False Or IsNt(DataMov) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = F_ValutaIso(cc_valuta)
        End If
        ' The InfoEuro path is taken when Id_TassoUsd is False, or whenever the report value is
        ' 1001; otherwise the CambiUn cross rate applies.
        If Id_TassoUsd = False Or F_ValutaReport(C_Progetto) = 1001 Then
            F_TassoRendiconto = F_TassoRend(IsoValuta, DataMov, C_Progetto)
            If IsNt(F_TassoRendiconto) Then F_TassoRendiconto = 1
        Else
            F_TassoRendiconto = F_TassoRendUn(IsoValuta, DataMov, C_Progetto)
            If IsNt(F_TassoRendiconto) Then F_TassoRendiconto = 1
        End If
    End Function

    ''' <summary>
    ''' Yearly counterpart of F_TassoRendiconto with the same early exits; with Id_TassoUsd False it
    ''' uses F_TassoC, which ignores DataMov and works on year AnnoPrev, while with Id_TassoUsd True
    ''' it still uses the dated CambiUn cross rate.
    ''' </summary>
    Public Function F_TassoMedioRendiconto(ByRef IsoValuta As String, ByRef DataMov As Object, ByRef C_Progetto As Object) As Double
        Dim Rs As Recordset = New Recordset
        F_TassoMedioRendiconto = 1
        If IsNt(IsoValuta) Then Exit Function
        If LCase(IsoValuta) Like F_ValutaIso(F_ValutaReport(C_Progetto)) Then Exit Function
        If IsDate(DataMov) = False Or IsNt(DataMov) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = F_ValutaIso(cc_valuta)
        End If
        If Id_TassoUsd = False Then
            F_TassoMedioRendiconto = F_TassoC(IsoValuta, C_Progetto)
        Else
            F_TassoMedioRendiconto = F_TassoRendUn(IsoValuta, DataMov, C_Progetto)
        End If
    End Function

    ''' <summary>
    ''' Reads the raw CambiInfoEuro rate of the latest row starting before the limit
    ''' MinoreStringaData builds from DataMov, with no inversion. It returns 1 for the string
    ''' "1001", for "eur*" codes, for a bad date, when nothing matches or when IsNt flags Tasso.
    ''' </summary>
    Public Function F_TassoInforEuroDiffCambi(ByRef IsoValuta As String, ByRef DataMov As Object) As Double
        Dim Rs As Recordset = New Recordset
        F_TassoInforEuroDiffCambi = 1
        Select Case IsoValuta
            Case "1001"
            Case Else

                If LCase(IsoValuta) Like "eur*" Then Exit Function
                If IsDate(DataMov) = False Or IsNt(DataMov) Then Exit Function
                If IsNt(IsoValuta) Then Exit Function
                If IsNumeric(IsoValuta) Then
                    Dim cc_valuta As Double = IsoValuta
                    IsoValuta = F_ValutaIso(cc_valuta)
                End If
                Dim Ssql$
                Ssql = "select * from   "
                Ssql = Ssql & " CambiInfoEuro  "
                Ssql = Ssql & " where ("
                Ssql = Ssql & " inizio < " & MinoreStringaData(DataMov)
                Ssql = Ssql & ") AND "
                Ssql = Ssql & " ("
                ' Both sides of the code get % wildcards, so any isoValuta containing the code
                ' matches; doubling single quotes keeps the code inside the SQL string literal.
                Ssql = Ssql & " isoValuta like '%" & Replace(IsoValuta, "'", "''") & "%' )"
                ' Descending order puts the most recent start date first, and only that first row
                ' is read.
                Ssql = Ssql & " order by inizio desc "
                Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If (Rs.EOF Or Rs.BOF) Then
                    F_TassoInforEuroDiffCambi = 1
                Else

                    If IsNt(Rs.Fields("Tasso").Value) = False Then F_TassoInforEuroDiffCambi = Rs.Fields("Tasso").Value


                End If
                Rs.Close()

        End Select

    End Function

    ''' <summary>
    ''' Same lookup as F_TassoInforEuroDiffCambi but against CambiUIC, with DataMov typed as Date;
    ''' it returns the raw rate of the latest row before the MinoreStringaData limit, or 1.
    ''' </summary>
    Public Function F_TassoUICDiffCambi(ByRef IsoValuta As String, ByRef DataMov As Date) As Double
        Dim Rs As Recordset = New Recordset
        F_TassoUICDiffCambi = 1
        Select Case IsoValuta
            Case "1001"
            Case Else
                If LCase(IsoValuta) Like "eur*" Then Exit Function
                If IsDate(DataMov) = False Or IsNt(DataMov) Then Exit Function
                If IsNt(IsoValuta) Then Exit Function
                If IsNumeric(IsoValuta) Then
                    Dim cc_valuta As Double = IsoValuta
                    IsoValuta = F_ValutaIso(cc_valuta)
                End If
                Dim Ssql$
                Ssql = "select * from   "
                Ssql = Ssql & " CambiUIC  "
                Ssql = Ssql & " where ("
                Ssql = Ssql & " inizio < " & MinoreStringaData(DataMov)
                Ssql = Ssql & ") AND "
                Ssql = Ssql & " ("
                Ssql = Ssql & " isoValuta like '%" & Replace(IsoValuta, "'", "''") & "%' )"
                Ssql = Ssql & " order by inizio desc "
                Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If (Rs.EOF Or Rs.BOF) Then

                    F_TassoUICDiffCambi = 1
                Else

                    If IsNt(Rs.Fields("Tasso").Value) = False Then F_TassoUICDiffCambi = Rs.Fields("Tasso").Value

                End If
                Rs.Close()

        End Select

    End Function

    ''' <summary>
    ''' Averages Tasso over all rows whose start date lies between DataInizio and DataFine, both
    ''' ends included as SQL BETWEEN does, reading CambiUIC or CambiInfoEuro as F_UsaUic decides. It
    ''' returns 1 for "1001", "eur*" codes, bad dates or no usable average.
    ''' </summary>
    Public Function TassoMedioInforEuro(ByRef IsoValuta As String, ByRef DataInizio As Object, ByRef DataFine As Object) As Double
        Dim Rs As Recordset = New Recordset
        TassoMedioInforEuro = 1
        Select Case IsoValuta
            Case "1001"
            Case Else
                If LCase(IsoValuta) Like "eur*" Then Exit Function
                If IsDate(DataInizio) = False Or IsNt(DataInizio) Then Exit Function
                If IsDate(DataFine) = False Or IsNt(DataFine) Then Exit Function
                If IsNt(IsoValuta) Then Exit Function
                If IsNumeric(IsoValuta) Then
                    Dim cc_valuta As Double = IsoValuta
                    IsoValuta = F_ValutaIso(cc_valuta)
                End If
                Dim Ssql$
                Ssql = "select AVG(Tasso) as tasso from   "


                If F_UsaUic() Then
                    Ssql = Ssql & " CambiUIC  "
                Else
                    Ssql = Ssql & " CambiInfoEuro  "
                End If
                Ssql = Ssql & " where ("
                Ssql = Ssql & " inizio between " & StringaData(DataInizio)
                Ssql = Ssql & " and " & StringaData(DataFine)
                Ssql = Ssql & ") "
                Ssql = Ssql & " AND ("
                ' Without wildcards this LIKE matches only the code itself, unlike the %code%
                ' search of the DiffCambi readers.
                Ssql = Ssql & " isoValuta like '" & Replace(IsoValuta, "'", "''")
                Ssql = Ssql & "' )"
                Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' An AVG with no GROUP BY returns one row even when nothing matches, so the EOF
                ' check does not catch that case and the IsNt check on Tasso decides whether the
                ' default 1 stays.
                If (Rs.EOF Or Rs.BOF) Then
                    TassoMedioInforEuro = 1
                Else
                    If IsNt(Rs.Fields("Tasso").Value) = False Then TassoMedioInforEuro = Rs.Fields("Tasso").Value
                End If
                Rs.Close()

        End Select

    End Function

    ''' <summary>
    ''' Cross rate between idValutaP and the currency C_Valuta on DataMov, both read with
    ''' TassoInforEuro: the source rate is inverted, rounded to 6 decimals and multiplied by
    ''' C_Valuta's rate. A source matching the string of F_ValutaMain takes rate 1, in place of the
    ''' "eur*" rule used elsewhere.
    ''' </summary>
    Public Function F_TassoIsoStatoIE(ByRef idValutaP As String, ByRef DataMov As Object, ByRef C_Valuta As Object) As Double
        F_TassoIsoStatoIE = 1
        If IsNumeric(idValutaP) Then
            Dim cc_valuta As Double = idValutaP
            idValutaP = F_ValutaIso(cc_valuta)
        End If
        If IsNt(idValutaP) Then Exit Function
        Select Case idValutaP
            Case StringaValuta(C_Valuta)
                F_TassoIsoStatoIE = 1
                F_TassoIsoStatoIE = 1
            Case Else
                F_TassoIsoStatoIE = 1
                If IsNt(idValutaP) Then
                    F_TassoIsoStatoIE = 1
                Else

                    If idValutaP Like StringaValuta(F_ValutaMain) Then
                        F_TassoIsoStatoIE = 1
                    Else
                        F_TassoIsoStatoIE = TassoInforEuro(idValutaP, DataMov)
                    End If

                End If
                F_TassoIsoStatoIE = Math.Round(1 / F_TassoIsoStatoIE, 6)
                Dim tasso_ciso As Double = 1
                Dim idval_c_iso As String = F_ValutaIso(C_Valuta)
                ' When C_Valuta maps to an "eur*" code or has no row, TassoInforEuro gives 1 and
                ' the result is just the inverted source rate.
                tasso_ciso = TassoInforEuro(idval_c_iso, DataMov)
                F_TassoIsoStatoIE = F_TassoIsoStatoIE * tasso_ciso

        End Select
    End Function

    ''' <summary>
    ''' Cross rate between idValutaP and C_Valuta on DataMov with TassoInforEuro for both sides and
    ''' "eur*" sources at rate 1; the result is Round(1/source, 6) * target.
    ''' </summary>
    Public Function F_TassoIso(ByRef idValutaP As String, ByRef DataMov As Date, ByRef C_Valuta As Double) As Double
        F_TassoIso = 1
        If IsNumeric(idValutaP) Then
            Dim cc_valuta As Double = idValutaP
            idValutaP = F_ValutaIso(cc_valuta)
        End If
        If IsNt(idValutaP) Then Exit Function
        Select Case idValutaP
            Case StringaValuta(C_Valuta)
                F_TassoIso = 1
                F_TassoIso = 1
            Case Else
                F_TassoIso = 1
                If IsNt(idValutaP) Then
                    F_TassoIso = 1
                Else

                    If idValutaP Like "eur*" Then
                        F_TassoIso = 1
                    Else
                        F_TassoIso = TassoInforEuro(idValutaP, DataMov)
                    End If
                End If
                F_TassoIso = Math.Round(1 / F_TassoIso, 6)
                Dim tasso_ciso As Double = 1
                ' Example: source 4.0 and target 2.0 give 0.25 * 2.0 = 0.5.
                tasso_ciso = TassoInforEuro(F_ValutaIso(C_Valuta), DataMov)
                F_TassoIso = F_TassoIso * tasso_ciso

        End Select
        On Error GoTo errori
        Exit Function
errori:
        MsgBox(Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Cross rate like F_TassoIso, except that the source rate comes from TassoUIC, which always
    ''' reads CambiUic, while the C_Valuta rate comes from TassoInforEuro, whose table depends on
    ''' F_UsaUic.
    ''' </summary>
    Public Function F_TassoIsoBI(ByRef idValutaP As String, ByRef DataMov As Object, ByRef C_Valuta As Double) As Double
        F_TassoIsoBI = 1
        If IsNumeric(idValutaP) Then
            Dim cc_valuta As Double = idValutaP
            idValutaP = F_ValutaIso(cc_valuta)
        End If
        If IsNt(idValutaP) Then Exit Function
        Select Case idValutaP
            Case StringaValuta(C_Valuta)

                F_TassoIsoBI = 1
                F_TassoIsoBI = 1
            Case Else
                F_TassoIsoBI = 1
                If IsNt(idValutaP) Then
                    F_TassoIsoBI = 1
                Else

                    If idValutaP Like "eur*" Then
                        F_TassoIsoBI = 1
                    Else
                        ' TassoUIC does no numeric-to-ISO mapping of its own, which is why
                        ' idValutaP is mapped at the top of this function.
                        F_TassoIsoBI = TassoUIC(idValutaP, DataMov)
                    End If
                End If
                F_TassoIsoBI = Math.Round(1 / F_TassoIsoBI, 6)
                Dim tasso_ciso As Double = 1
                tasso_ciso = TassoInforEuro(F_ValutaIso(C_Valuta), DataMov)
                F_TassoIsoBI = F_TassoIsoBI * tasso_ciso

        End Select
    End Function

    ''' <summary>
    ''' Cross rate between idValutaP and C_Valuta on DataMov from the CambiUn series; a source equal
    ''' to "usd" takes rate 1, then the inverted source rate is multiplied by C_Valuta's TassoUn
    ''' rate.
    ''' </summary>
    Public Function F_TassoIsoUn(ByRef idValutaP As String, ByRef DataMov As Object, ByRef C_Valuta As Object) As Double
        F_TassoIsoUn = 1
        If IsNumeric(idValutaP) Then
            Dim cc_valuta As Double = idValutaP
            idValutaP = F_ValutaIso(cc_valuta)
        End If
        If IsNt(idValutaP) Then Exit Function
        Select Case idValutaP
            Case StringaValuta(C_Valuta)
                F_TassoIsoUn = 1
                F_TassoIsoUn = 1
            Case Else
                F_TassoIsoUn = 1
                If IsNt(idValutaP) Then
                    F_TassoIsoUn = 1
                ElseIf idValutaP Like "usd" Then
                    F_TassoIsoUn = 1
                Else

                    ' Both rates come from TassoUn, the series in which usd is fixed at 1.
                    F_TassoIsoUn = TassoUn(idValutaP, DataMov)

                End If
                F_TassoIsoUn = Math.Round(1 / F_TassoIsoUn, 6)


                Dim tasso_z As Double = 1


                tasso_z = TassoUn(F_ValutaIso(C_Valuta), DataMov)



                F_TassoIsoUn = F_TassoIsoUn * tasso_z

        End Select
    End Function

    ''' <summary>
    ''' Monthly rate reader used by F_TassoRend, F_TassoIsoStatoIE, F_TassoIso and F_TassoIsoBI: it
    ''' takes the first day of data_report's month and returns Tasso of the latest row in CambiUIC
    ''' or CambiInfoEuro, per F_UsaUic, starting before the limit MinoreStringaData builds from that
    ''' day. It returns 1 for "1001", "eur*" codes, bad dates, no match or a flagged Tasso.
    ''' </summary>
    Public Function TassoInforEuro(ByRef IsoValuta As String, ByRef data_report As Object) As Double
        Dim Rs As Recordset = New Recordset
        TassoInforEuro = 1
        Select Case IsoValuta
            Case "1001"
                Exit Function
            Case Else
                If LCase(IsoValuta) Like "eur*" Then Exit Function
                If IsDate(data_report) = False Or IsNt(data_report) Then Exit Function

                If IsNt(IsoValuta) Then Exit Function
                If IsNumeric(IsoValuta) Then
                    Dim cc_valuta As Double = IsoValuta
                    IsoValuta = F_ValutaIso(cc_valuta)
                End If
                Dim Ssql$
                Dim data_start As Date
                data_start = data_report

                ' Normalising to the first of the month makes every date in the same month give
                ' the same rate; a movement on the 20th is looked up as of the 1st.
                data_start = DateSerial(Year(data_start), Month(data_start), 1)
                Ssql = "select * from   "
                If F_UsaUic() Then
                    Ssql = Ssql & vbCrLf & " CambiUIC  "
                Else
                    Ssql = Ssql & vbCrLf & " CambiInfoEuro  "
                End If
                Ssql = Ssql & vbCrLf & " where ("
                Ssql = Ssql & vbCrLf & " inizio < " & MinoreStringaData(data_start)
                Ssql = Ssql & vbCrLf & ") AND "
                Ssql = Ssql & vbCrLf & " ("
                Ssql = Ssql & vbCrLf & " isoValuta like '" & Replace(IsoValuta, "'", "''")
                Ssql = Ssql & "' )"
                Ssql = Ssql & vbCrLf & " order by inizio desc"
                Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If (Rs.EOF Or Rs.BOF) Then
                    TassoInforEuro = 1
                Else
                    If IsNt(Rs.Fields("Tasso").Value) = False Then TassoInforEuro = Rs.Fields("Tasso").Value

                End If
                ' An error while closing the recordset is shown in a message box and the rate
                ' already read is still returned.
                On Error GoTo errori
                Rs.Close()
                Exit Function
errori:
                MsgBox(Err.Description)
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' Reads the CambiUn rate in force on data_report, meaning the latest row starting on or before
    ''' that day, with "usd" in any case giving 1 without a query.
    ''' </summary>
    Public Function TassoUn(ByRef IsoValuta As String, ByRef data_report As Object) As Double
        Dim Rs As Recordset = New Recordset
        TassoUn = 1
        Select Case IsoValuta
            Case "1001"
            Case Else
                If LCase(IsoValuta) Like "usd" Then Exit Function
                If IsDate(data_report) = False Or IsNt(data_report) Then Exit Function
                If IsNt(IsoValuta) Then Exit Function
                If IsNumeric(IsoValuta) Then
                    Dim cc_valuta As Double = IsoValuta
                    IsoValuta = F_ValutaIso(cc_valuta)
                End If
                Dim Ssql$
                Dim data_start As Date
                ' Adding one day and using a strict less-than lets rows starting on data_report
                ' itself qualify; DateSerial rolls day overflow over, so the last day of a month
                ' becomes the first of the next.
                data_start = DateSerial(Year(data_report), Month(data_report), Day(data_report) + 1)
                Ssql = "select * from   "
                Ssql = Ssql & " CambiUn  "
                Ssql = Ssql & " where ("
                Ssql = Ssql & " inizio < " & StringaData(data_start)
                Ssql = Ssql & ") AND "
                Ssql = Ssql & " ("
                Ssql = Ssql & " isoValuta like '" & Replace(IsoValuta, "'", "''")
                Ssql = Ssql & "' ) "
                Ssql = Ssql & " order by inizio desc"
                Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If (Rs.EOF Or Rs.BOF) Then
                    TassoUn = 1
                Else
                    If IsNt(Rs.Fields("Tasso").Value) = False Then TassoUn = Rs.Fields("Tasso").Value
                End If
                Rs.Close()

        End Select
    End Function

    ''' <summary>
    ''' Returns the rate of the row starting exactly on the first day of month Mese of year Anno,
    ''' from CambiUIC or CambiInfoEuro as F_UsaUic decides. No matching row gives 1, but a matching
    ''' row whose Tasso IsNt flags leaves the local tasso at 0, so the function then returns 0.
    ''' </summary>
    Public Function F_TassoInforEuroP(ByRef IsoValuta As String, ByRef Mese As Object, ByRef Anno As Object) As Double
        Dim Rs As Recordset = New Recordset
        F_TassoInforEuroP = 1
        If LCase(IsoValuta) Like "eur*" Then Exit Function
        If IsNt(Anno) Then Exit Function
        If IsNt(Mese) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = F_ValutaIso(cc_valuta)
        End If

        Dim Ssql$
        Dim data_start As Date
        ' DateSerial carries out-of-range months into the year, so Mese 13 reads the first month
        ' of Anno + 1.
        data_start = DateSerial(Anno, Mese, 1)

        Ssql = "select * from   "
        If F_UsaUic() Then
            Ssql = Ssql & " CambiUIC  "
        Else
            Ssql = Ssql & " CambiInfoEuro  "
        End If
        Ssql = Ssql & " where ("
        Ssql = Ssql & " inizio = " & StringaData(data_start)
        Ssql = Ssql & ") AND "
        Ssql = Ssql & " ("
        Ssql = Ssql & " isoValuta like '" & Replace(IsoValuta, "'", "''")
        Ssql = Ssql & "' )"
        Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim tasso As Double = 0
        If (Rs.EOF Or Rs.BOF) Then
            tasso = 1
        Else

            If IsNt(Rs.Fields("Tasso").Value) = False Then tasso = Rs.Fields("Tasso").Value


        End If
        Rs.Close()
        F_TassoInforEuroP = tasso
    End Function

    ''' <summary>
    ''' Averages Tasso over every row whose start date falls in the calendar year of data_report;
    ''' F_TassoC passes the last day of AnnoPrev, so only the year counts. There is no "eur*"
    ''' shortcut here, so such codes get their table average or 1.
    ''' </summary>
    Public Function F_TassoMedioInforEuro(ByRef IsoValuta As String, ByRef data_report As Object) As Double
        Dim Rs As Recordset = New Recordset
        F_TassoMedioInforEuro = 1
        If IsDate(data_report) = False Or IsNt(data_report) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = F_ValutaIso(cc_valuta)
        End If

        Dim Ssql$

        Ssql = "select AVG(Tasso) AS Tasso from "
        If F_UsaUic() Then
            Ssql = Ssql & " CambiUIC  "
        Else
            Ssql = Ssql & " CambiInfoEuro  "
        End If
        Ssql = Ssql & " where ("
        ' Year() is applied to the column inside SQL, so the filter covers a whole calendar year
        ' whatever the day and month of data_report.
        Ssql = Ssql & " year(inizio) = " & Year(data_report)
        Ssql = Ssql & ") AND "
        Ssql = Ssql & " ("
        Ssql = Ssql & " isoValuta like '" & Replace(IsoValuta, "'", "''")
        Ssql = Ssql & "' )"
        Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If (Rs.EOF Or Rs.BOF) Then
            F_TassoMedioInforEuro = 1
        Else
            If IsNt(Rs.Fields("Tasso").Value) = False Then F_TassoMedioInforEuro = Rs.Fields("Tasso").Value


        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Reads a project-specific rate from Cambi: the row for currency IdValuta and project
    ''' C_Progetto whose Inizio..Fine period contains the first day of data_report's month, both
    ''' ends included. Carica_Tassi creates rows of this table with Tasso 1.
    ''' </summary>
    Public Function TassoMedioP(ByRef IdValuta, ByRef data_report, ByRef C_Progetto) As Double
        Dim Rs As Recordset = New Recordset
        TassoMedioP = 1
        If IsDate(data_report) = False Or IsNt(data_report) Then Exit Function
        If IsNt(IdValuta) Then Exit Function
        If IsNt(C_Progetto) Then Exit Function
        Dim Ssql$
        Dim data_start As Date
        data_start = DateSerial(Year(data_report), Month(data_report), 1)
        Ssql = "select * from Cambi  "
        Ssql = Ssql & " where ("
        Ssql = Ssql & " inizio < " & StringaData(data_start)
        Ssql = Ssql & " or inizio = " & StringaData(data_start)
        Ssql = Ssql & ") AND ("
        Ssql = Ssql & " fine > " & StringaData(data_start)
        Ssql = Ssql & " or fine = " & StringaData(data_start)
        Ssql = Ssql & ") AND " & " ("
        ' IdValuta is written unquoted, so it has to be a numeric id; the project is quoted with
        ' its single quotes doubled.
        Ssql = Ssql & " idValuta = " & IdValuta & " )"
        Ssql = Ssql & " AND "
        Ssql = Ssql & " ("
        Ssql = Ssql & " idprogetto = '" & Replace(C_Progetto, "'", "''") & "' )"
        ' The query has no ORDER BY, so when periods overlap the row read is whichever the
        ' provider returns first.
        Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If (Rs.EOF Or Rs.BOF) Then
            TassoMedioP = 1
        Else
            If IsNt(Rs.Fields("Tasso").Value) = False Then TassoMedioP = Rs.Fields("Tasso").Value
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Reads the latest CambiUic row starting before the MinoreStringaData limit built from the
    ''' first day of data_report's month; it does no "eur*" or numeric-code handling and falls back
    ''' to 1.
    ''' </summary>
    Public Function TassoUIC(ByRef IsoValuta As String, ByRef data_report As Object) As Double
        Dim Rs As Recordset = New Recordset
        TassoUIC = 1
        If IsDate(data_report) = False Or IsNt(data_report) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        Dim Ssql$
        Dim data_start As Date
        data_start = DateSerial(Year(data_report), Month(data_report), 1)
        Ssql = "select * from CambiUic  "
        Ssql = Ssql & " where ("
        Ssql = Ssql & " inizio < " & MinoreStringaData(data_start)
        Ssql = Ssql & ") AND "
        Ssql = Ssql & " ("
        Ssql = Ssql & " isoValuta like '" & Replace(IsoValuta, "'", "''")
        Ssql = Ssql & "' )"
        Ssql = Ssql & " order by inizio desc"
        Rs.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If (Rs.EOF Or Rs.BOF) Then
            TassoUIC = 1
        Else
            If IsNt(Rs.Fields("Tasso").Value) = False Then TassoUIC = Rs.Fields("Tasso").Value
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Converts importo by dividing it by the rate valid on the first day of data's month, rounded
    ''' to 2 decimals. It first looks for a row whose Inizio..Fine period contains that day and,
    ''' failing that, the latest row starting on or before it. A code equal to "euro" or missing
    ''' input returns importo unchanged; numeric codes go through StringaValuta rather than
    ''' F_ValutaIso.
    ''' </summary>
    Public Function F_CambioInforEuro(ByRef importo As Double, ByRef data As Date, ByRef IsoValuta As String) As Double
        F_CambioInforEuro = importo
        If IsDate(data) = False Or IsNt(data) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        If IsNt(importo) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = StringaValuta(cc_valuta)
        End If
        If IsNt(IsoValuta) Then
            F_CambioInforEuro = importo
        ElseIf LCase(IsoValuta) Like "euro" Then
            F_CambioInforEuro = importo
        Else
            Dim data_start As Date
            data_start = DateSerial(Year(data), Month(data), 1)
            Ssql = "select * from   "
            If F_UsaUic() Then
                Ssql = Ssql & vbCrLf & " CambiUIC  "
            Else
                Ssql = Ssql & vbCrLf & " CambiInfoEuro  "
            End If
            Ssql = Ssql & vbCrLf & " where ("
            Ssql = Ssql & vbCrLf & " (inizio <" & StringaData(data_start)
            Ssql = Ssql & vbCrLf & " or inizio = " & StringaData(data_start) & ")"
            Ssql = Ssql & vbCrLf & " and  "
            Ssql = Ssql & vbCrLf & " (fine >" & StringaData(data_start)
            Ssql = Ssql & vbCrLf & " or fine = " & StringaData(data_start) & ")"
            Ssql = Ssql & vbCrLf & ") AND "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & vbCrLf & " isoValuta like '" & Replace(IsoValuta, "'", "''") & "' )"
            Ssql = Ssql & vbCrLf & " ORDER BY Inizio desc"
            Dim recordset_tassi As ADODB.Recordset = New ADODB.Recordset
            Dim tasso As Double = 0
            recordset_tassi.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            If (recordset_tassi.EOF Or recordset_tassi.BOF) Then
                F_CambioInforEuro = 0
            Else
                If IsNt(recordset_tassi.Fields("Tasso").Value) = False Then
                    ' The rate is scaled to an integer count of millionths, so it is rounded to 6
                    ' decimals before the division.
                    tasso = Math.Round(recordset_tassi.Fields("Tasso").Value * 1000000#)
                End If
                If IsNt(tasso) = True Then
                    importo = 0
                Else
                    ' Example: importo 100 and rate 1.2345678 give tasso 1234568 and 100000000 /
                    ' 1234568, which rounds to 81.00.
                    importo = importo * 1000000#

                    importo = Math.Round((importo) / tasso, 2)

                End If
                ' Because importo is ByRef, the caller's variable now holds the converted amount
                ' as well.
                F_CambioInforEuro = importo
                recordset_tassi.Close()
                Exit Function
            End If
            ' Reached only when no period contained the day; the result is 0 at this point and the
            ' second query decides.
            recordset_tassi.Close()
            Ssql = "select * from "

            If F_UsaUic() Then
                Ssql = Ssql & vbCrLf & " CambiUIC  "
            Else
                Ssql = Ssql & vbCrLf & " CambiInfoEuro  "
            End If
            Ssql = Ssql & vbCrLf & " where ("
            Ssql = Ssql & vbCrLf & " (inizio <" & StringaData(data_start)
            Ssql = Ssql & vbCrLf & " or inizio = " & StringaData(data_start) & ")"
            Ssql = Ssql & vbCrLf & " and  "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & vbCrLf & " isoValuta like '" & Replace(IsoValuta, "'", "''")
            ' This query drops the Fine condition, so the most recent row starting on or before
            ' the first of the month is used even if its period has ended.
            Ssql = Ssql & "' ))"
            Ssql = Ssql & vbCrLf & " order by inizio desc"

            recordset_tassi.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            If (recordset_tassi.EOF Or recordset_tassi.BOF) Then
                F_CambioInforEuro = 0
            Else
                If IsNt(recordset_tassi.Fields("Tasso").Value) = False Then tasso = Math.Round(recordset_tassi.Fields("Tasso").Value * 1000000#)
                If IsNt(tasso) = True Then
                    importo = 0
                Else

                    ' Dividing by the scaled rate and multiplying back by 1000000 gives the same
                    ' value as the first branch: importo divided by the 6-decimal rate.
                    importo = Math.Round(((importo + 0) / tasso) * 1000000#, 2)

                End If
            End If
            ' If the second query also finds nothing, importo still holds the caller's amount, so
            ' that amount is returned unconverted.
            F_CambioInforEuro = importo
            recordset_tassi.Close()


        End If
    End Function

    ''' <summary>
    ''' Returns the Tasso of the latest row, in CambiUIC or CambiInfoEuro as F_UsaUic decides, whose
    ''' start year is at most Anno + 1; for Anno = N, rows up to year N + 1 qualify. The query text
    ''' goes into the shared sql variable.
    ''' </summary>
    Public Function F_CambioMaxDataInforEuro(ByRef importo As Double, ByRef Anno As Object, ByRef IsoValuta As String) As Double
        F_CambioMaxDataInforEuro = 1
        If IsNt(Anno) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = StringaValuta(cc_valuta)
        End If
        If IsNt(IsoValuta) Then
            F_CambioMaxDataInforEuro = 1
        ElseIf LCase(IsoValuta) Like "euro" Then
            F_CambioMaxDataInforEuro = 1
        Else
            sql = "select * from "
            If F_UsaUic() Then
                sql = sql & vbCrLf & " CambiUIC  "
            Else
                sql = sql & vbCrLf & " CambiInfoEuro  "
            End If
            sql = sql & vbCrLf & " where "
            ' Year(inizio) < Anno + 2 is the integer form of "start year no later than Anno + 1".
            sql = sql & vbCrLf & " (Year(inizio) <" & Anno + 2
            sql = sql & vbCrLf & ") AND "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " isoValuta like '" & Replace(Trim(IsoValuta), "'", "''")
            sql = sql & vbCrLf & "' ) order by inizio desc"
            Dim Rs As Recordset = New Recordset
            Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            If (Rs.EOF Or Rs.BOF) Then
                F_CambioMaxDataInforEuro = 1
            Else

                F_CambioMaxDataInforEuro = Rs.Fields("Tasso").Value

            End If
            Rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Averages CambiInfoEuro rates whose start date falls in year Anno; unlike the other averaging
    ''' readers it does not consult F_UsaUic. Missing input, "euro", no match or a flagged average
    ''' give 1.
    ''' </summary>
    Public Function F_CambioMedioInforEuro(ByRef Anno As Object, ByRef IsoValuta As String) As Double
        F_CambioMedioInforEuro = 1
        If IsNt(Anno) Then Exit Function
        If IsNt(IsoValuta) Then Exit Function
        If IsNumeric(IsoValuta) Then
            Dim cc_valuta As Double = IsoValuta
            IsoValuta = StringaValuta(cc_valuta)
        End If
        If IsNt(IsoValuta) Then
            F_CambioMedioInforEuro = 1
        ElseIf LCase(IsoValuta) Like "euro" Then
            F_CambioMedioInforEuro = 1
        Else
            sql = "select Avg(tasso) as Tasso  from "
            sql = sql & vbCrLf & " CambiInfoEuro  "

            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " (Year(inizio) =" & Anno
            sql = sql & vbCrLf & ") AND "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " isoValuta like '" & Replace(Trim(IsoValuta), "'", "''")
            sql = sql & "' )"

            Dim Rs As Recordset = New Recordset
            ' A failing Open jumps to errori, which shows the message and resumes with the
            ' statement after Open.
            On Error GoTo errori
            Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            If (Rs.EOF Or Rs.BOF) Then
                F_CambioMedioInforEuro = 1
            Else

                If IsNt(Rs.Fields("Tasso").Value) Then
                    F_CambioMedioInforEuro = 1
                Else
                    F_CambioMedioInforEuro = Rs.Fields("Tasso").Value
                End If

            End If
            Rs.Close()
            Exit Function
errori:
            MsgBox(Err.Description)
            Resume Next

        End If
    End Function

    ''' <summary>
    ''' Returns the CambiUn rate of the latest row whose isoValuta starts with "eur" and whose start
    ''' date is on or before data; with no row or a flagged value the result stays 1.
    ''' </summary>
    Public Function F_CambioUn(ByRef data) As Double
        Dim Rs As Recordset = New Recordset
        F_CambioUn = 1
        If IsNt(data) = True Or IsDate(data) = False Then Exit Function
        sql = "Select * from cambiun"
        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " isoValuta  like 'eur%'"
        sql = sql & vbCrLf & " and (inizio < " & StringaData(data)
        sql = sql & vbCrLf & " or inizio = " & StringaData(data)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " order by inizio desc"
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not (Rs.EOF) Then
            ' FormatNumber rounds the rate to 6 decimals as text, which the assignment turns back
            ' into a Double.
            If IsNt(Rs.Fields("Tasso").Value) = False Then F_CambioUn = FormatNumber(Rs.Fields("Tasso").Value, 6)
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Fills Cambi with placeholder periods (Tasso 1, TassoCalcolato 0) so every currency with id
    ''' above 1001 has rows covering the stretch from the project's IdDateStart to each of its
    ''' report dates. It walks projects, then currencies, then report dates, keeping a date cursor
    ''' Inizio that only moves forward; existing rows are reused or split so that new rows fill the
    ''' gaps between them. Projects flagged InfoEuro call Aggiorna_DateIE instead.
    ''' </summary>
    Public Sub Carica_Tassi(Optional ByRef C_Progetto As Double = Nothing)
        Dim Id1DataInizio As Date
        Dim Id1DataFine As Date
        Dim IdDataFine As Date
        Dim Inizio As Date
        Close_rrcd()
        sql = " select * from progetti"
        ' When IsNt(C_Progetto) is true every project is read; otherwise only the row with that
        ' id.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " where id = " & C_Progetto
        End If
        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd3.EOF = False
            C_Progetto = rrcd3.Fields("id").Value
            ' Id_Progetto, which F_TassoC reads, is set to each project in turn and keeps the last
            ' one after the loop.
            Id_Progetto = rrcd3.Fields("id").Value
            If rrcd3.Fields("InfoEuro").Value Then
                Aggiorna_DateIE()
            Else
                TblInput = "select valute.* from valute " & " where id > 1001"
                rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Do While rrcd2.EOF = False
                    If rrcd2.Fields("id").Value = 1001 Then
                        rrcd2.MoveNext()
                        Continue Do
                    End If
                    If IsNt(rrcd2.Fields("id").Value) = True Then
                        rrcd2.MoveNext()
                        Continue Do
                    End If
                    ' Report dates are this project's datereport rows of kind 'report' between
                    ' IdDateStart and IdDateProroga, read in ascending order so the cursor
                    ' advances period by period.
                    TblOutput = "SELECT IdData " & "From datereport " & "WHERE (ID = " & C_Progetto & " ) " & "AND (KindOfReport LIKE N'report') AND"
                    TblOutput = TblOutput & " (IdData " & " BETWEEN  " & StringaData(rrcd3.Fields("IdDateStart").Value)
                    TblOutput = TblOutput & " AND " & StringaData(rrcd3.Fields("IdDateProroga").Value) & ")"
                    TblOutput = TblOutput & " order by iddata"

                    rrcd10.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd10.EOF = True Then
                        ' A currency with no report dates in range is skipped, and the run goes
                        ' on with the next currency.
                        rrcd10.Close()
                        rrcd2.MoveNext()
                        Continue Do
                    End If
                    ' The cursor restarts at the project's start date for every currency.
                    Inizio = CDate(rrcd3.Fields("IdDateStart").Value)

                    rrcd10.MoveFirst()

                    Do While rrcd10.EOF = False
                        ' Rebuilding through DateSerial keeps only the calendar day of the report
                        ' date.
                        IdDataFine = DateSerial(Year(rrcd10.Fields("iddata").Value), Month(rrcd10.Fields("iddata").Value), Day(rrcd10.Fields("iddata").Value))
                        ' Each pass either writes a row ending at or after the cursor or jumps
                        ' past an existing row, then moves Inizio forward; the loop ends once the
                        ' cursor passes the report date.
                        Do While Inizio <= IdDataFine
                            Stringa = Inizio
                            TblInput = "SELECT * FROM  cambi  "
                            TblInput = TblInput & " where idValuta =" & rrcd2.Fields("id").Value
                            ' Only rows starting on or after the cursor are loaded, ordered by
                            ' start then end, so the first row is the next existing period.
                            TblInput = TblInput & " and Inizio >= CONVERT(DATETIME,  '" & Year(Inizio) & "-" & Month(Inizio) & "-" & Day(Inizio) & "',102)"
                            TblInput = TblInput & " and Idprogetto = " & C_Progetto
                            TblInput = TblInput & " order by inizio, fine"
                            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                            ' No later period exists, so a new row covers the cursor up to the
                            ' report date.
                            If rrcd1.EOF = True Then
                                rrcd1.AddNew()
                                rrcd1.Fields("Fine").Value = IdDataFine
                                rrcd1.Fields("Inizio").Value = Inizio
                                rrcd1.Fields("idprogetto").Value = C_Progetto
                                rrcd1.Fields("TassoCalcolato").Value = 0
                                rrcd1.Fields("Tasso").Value = 1
                                rrcd1.Fields("idsede").Value = Sede_progetto(C_Progetto)
                                rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
                                Cn_rcd1Update(rrcd1)
                                Inizio = DateSerial(Year(IdDataFine), Month(IdDataFine), Day(IdDataFine) + 1)
                            Else
                                rrcd1.MoveFirst()
                                ' A row whose start lies after its end is first reduced to a
                                ' one-day period on its end date.
                                If rrcd1.Fields("Inizio").Value > rrcd1.Fields("Fine").Value Then
                                    rrcd1.Fields("Inizio").Value = rrcd1.Fields("Fine").Value
                                    rrcd1.Update()
                                    rrcd1.MoveFirst()
                                End If

                                Id1DataInizio = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
                                ' Since the loaded rows start on or after the cursor, this branch
                                ' means the next row starts on the cursor's day.
                                If Inizio >= Id1DataInizio Then
                                    If IdDataFine > rrcd1.Fields("Fine").Value Or IdDataFine = rrcd1.Fields("Fine").Value Or Year(rrcd1.Fields("Fine").Value) = 2025 Then
                                        ' An existing row ending on or before the report date is
                                        ' kept as it is and the cursor jumps to the day after its
                                        ' end.
                                        Inizio = rrcd1.Fields("Fine").Value + 1
                                    Else
                                        ' The existing row runs beyond the report date, so it is
                                        ' split: it now starts the day after the report date, and
                                        ' a new row covers the cursor to the report date. Example
                                        ' in days of one month: cursor 5, report date 10, row 5 to
                                        ' 20 becomes 11 to 20 plus a new row 5 to 10.
                                        rrcd1.Fields("Inizio").Value = Date.FromOADate(IdDataFine.ToOADate() + 1)
                                        Cn_rcd1Update(rrcd1)
                                        rrcd1.AddNew()
                                        rrcd1.Fields("Fine").Value = IdDataFine
                                        rrcd1.Fields("Inizio").Value = Inizio
                                        If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
                                            rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
                                        End If

                                        rrcd1.Fields("idprogetto").Value = C_Progetto
                                        rrcd1.Fields("TassoCalcolato").Value = 0
                                        rrcd1.Fields("Tasso").Value = 1
                                        rrcd1.Fields("idsede").Value = Sede_progetto(C_Progetto)
                                        rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
                                        Inizio = rrcd1.Fields("Fine").Value + 1
                                        Cn_rcd1Update(rrcd1)
                                    End If
                                Else
                                    ' The next row starts later than the cursor; the gap ends the
                                    ' day before it.
                                    Id1DataFine = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value) - 1)

                                    Select Case Id1DataFine
                                        ' The next row starts the day after the report date, so a
                                        ' row covers the cursor up to the report date.
                                        Case IdDataFine
                                            rrcd1.AddNew()
                                            rrcd1.Fields("Fine").Value = IdDataFine
                                            rrcd1.Fields("Inizio").Value = Inizio
                                            rrcd1.Fields("idprogetto").Value = C_Progetto
                                            rrcd1.Fields("TassoCalcolato").Value = 0
                                            rrcd1.Fields("Tasso").Value = 1
                                            rrcd1.Fields("idsede").Value = Sede_progetto(C_Progetto)
                                            rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
                                            Cn_rcd1Update(rrcd1)
                                            Inizio = DateSerial(Year(IdDataFine), Month(IdDataFine), Day(IdDataFine) + 1)
                                        Case Else
                                            ' The gap is filled up to the day before the next row,
                                            ' with the end raised to the start if it would be
                                            ' earlier; when the gap runs past the report date the
                                            ' cursor ends up beyond it. Example: cursor 1, report
                                            ' date 10, next row starting on 5 gives a new row 1 to
                                            ' 4 and cursor 5.
                                            rrcd1.AddNew()
                                            rrcd1.Fields("Fine").Value = Id1DataFine
                                            rrcd1.Fields("Inizio").Value = Inizio
                                            If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
                                                rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
                                            End If

                                            rrcd1.Fields("idprogetto").Value = C_Progetto
                                            rrcd1.Fields("TassoCalcolato").Value = 0
                                            rrcd1.Fields("Tasso").Value = 1
                                            rrcd1.Fields("idsede").Value = Sede_progetto(C_Progetto)
                                            rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
                                            Inizio = rrcd1.Fields("Fine").Value + 1
                                            Cn_rcd1Update(rrcd1)
                                    End Select
                                End If
                            End If
                            ' rrcd1 is closed on every pass so the next pass can reopen it from
                            ' the moved cursor.
                            rrcd1.Close()

                        Loop
                        rrcd10.MoveNext()
                    Loop
                    rrcd10.Close()
                    rrcd2.MoveNext()
                Loop
                rrcd2.Close()
            End If
            rrcd3.MoveNext()
        Loop
uscita:
        Close_rrcd()

    End Sub

End Module
